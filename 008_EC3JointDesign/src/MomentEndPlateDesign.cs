/*
 * Checks a bolted end-plate joint between a main beam and a secondary beam to EC3 and writes a
 * quick and a detailed report, as a COM module that the host joint system calls. GetUserPages,
 * GetUserTorsorsPage and CheckJoint each start the same way. setDefaultValues loads the efforts
 * per load case, the materials and the cut-end sizes of the secondary beam into fields.
 * readFillerData copies the joint parameters into a JointFillerData struct, and getBoltPattern
 * turns them into a RectangularBoltPattern. computeJointSituation then stores plate offsets and
 * outer bolt row counts in fields and classifies the joint as moment flange, beam-to-beam or
 * unsupported. CheckJoint repeats this per load case and runs one of two chains of inspector
 * objects that write into one shared report, while the geometry helpers query the host modeler and
 * fall back to nominal section sizes when an intersection throws.
 */
using System;
using System.Runtime.InteropServices;
using System.IO;
using AstSTEELAUTOMATIONLib;
using System.Windows.Forms;
using AstDocReport;

namespace EC3JointDesign
{
    /// <summary>
    /// The class keeps per-call state in fields rather than passing it as parameters.
    /// setDefaultValues fills the efforts, materials and secondary beam sizes, and
    /// computeJointSituation fills the offsets and outer bolt counts. The private check methods
    /// therefore read constructor values, or values from an earlier case, unless both ran earlier
    /// in the same host call. ComVisible together with a fixed Guid lets the host create the module
    /// through COM, so changing the Guid changes the identity under which COM knows the class.
    /// </summary>
    [ComVisible(true)]
    [Guid("5B7459E0-5211-496b-B1FB-7DE9898C317D")]
    public class MomentEndPlateDesign : INodeStressAppModule, INodeStressAppModuleExtension
    {
        #region // Private declarations ...

        /// <summary>
        /// Flag for LoadLibraryEx that maps a module only for reading its resources, without
        /// running its entry point. AddJointPicture uses it to reach the bitmap that holds the
        /// joint sketch.
        /// </summary>
        private const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;
        /// <summary>
        /// Created in setInputBeamData and read through the GenericString property. CheckJoint
        /// formats the load-case chapter titles with it, so setInputBeamData has to run before the
        /// case loop; otherwise GenericString would return null there.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        /// <summary>
        /// Host joint, assigned through the Joint property. Nearly every method reads InputObjects
        /// from it and casts index 0 as the main beam and index 1 as the secondary beam. Of the
        /// shown methods, only CheckJoint checks that there are exactly two input objects.
        /// </summary>
        private StressModuleJoint m_joint;
        /// <summary>
        /// Starts as Metric in the constructor and is overwritten from the joint by
        /// setDefaultValues. Every inspector object and the bolt pattern receive it.
        /// </summary>
        private DesignSystem m_DesignSystem;
        /// <summary>
        /// Torsors page for the "More" dialog. GetUserPages creates it and FreeUserPages disposes
        /// it and clears the field.
        /// </summary>
        private TorsorsDlg m_pTorsorsPage;
        /// <summary>
        /// Replacement torsors page built by GetUserTorsorsPage. It is released only by
        /// FreeUserTorsorsPage, not by FreeUserPages.
        /// </summary>
        private SimpleTorsorsDlg m_SimpleTorsorsPage;
        /// <summary>
        /// Settings page created by GetUserSettingsPages and disposed together with the torsors
        /// page in FreeUserPages.
        /// </summary>
        private SettingsDlg m_SettingsPage;
        /// <summary>
        /// Set by setDefaultValues from the module value BoltThreadCondition: 0 gives Threaded and
        /// any other value Unthreaded. Both bolt inspectors receive it unchanged.
        /// </summary>
        private eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// Decides the detailed report type (.rtf or .html) written by CheckJoint and the sketch
        /// image type (.jpg or .bmp) saved by AddJointPicture. setDefaultValues and
        /// GetLastReportFilename both write it from the same ReportFormat value, so both agree for
        /// the same joint.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat;
        /// <summary>
        /// Backing value of RecalculateSimpleMaxTorsor. The constructor sets it to 0, and the
        /// property only stores and returns it.
        /// </summary>
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// Snapshot of the joint parameters, filled by readFillerData. Because it is a struct, it
        /// is copied whenever it is passed by value. Values a callee writes into it, such as the
        /// plate height and centre distance that getBoltPattern derives, therefore stay in that
        /// callee's copy. Only checkBolts_MomentFlange takes it by ref.
        /// </summary>
        private struct JointFillerData
        {
            public double dBoltsDiameter;
            public double dHoleTolerance;
            public string sBoltsStandard ;
            public string sBoltsMaterial ;
            /// <summary>
            /// Plate height mode, 0, 1 or 2 as the comment in readFillerData lists them.
            /// getBoltPattern and getVerticalDistBtwPlateAndSecBeam branch on it to find the edge
            /// distances, and both treat any value other than 0 or 1 like 2.
            /// </summary>
            public int nPlateHeightLayout ;
            /// <summary>
            /// Read only when nPlateHeightLayout is 0. Its two meanings are opposite in the two
            /// helpers. In getBoltPattern a value of 1 makes dLayoutDistance the plain distance
            /// from the plate top to the first row. In getVerticalDistBtwPlateAndSecBeam a value of
            /// 0 makes dLayoutDistance the plain distance from the plate top to the secondary beam
            /// top.
            /// </summary>
            public int nTotalStartDistance ;
            public double dLayoutDistance ;
            public double dHeightProj1 ;
            public double dHeightProj2 ;
            public double dPlateHeight ;
            public double dPlateThickness ;
            public double dPlateClearance;
            /// <summary>
            /// Width mode for getBoltPattern. 0 centres the bolt group on dPlateWidth. 1 builds the
            /// edge distances from the secondary beam width and the two projections. Any other
            /// value uses the projections directly as edge distances.
            /// </summary>
            public int nPlateWidthLayout ;
            public int nBoltsOnGaugeLine;
            public int nBoltsDefinedByMainBeam ;
            public int nNumberOfBoltsPerSide ;
            public double dCenterDistance ;
            public double dPlateWidth ;
            public double dIntermediateDistance ;
            public double dWidthProj1 ;
            public double dWidthProj2 ;
            public double dOffsetFromCenter ;
            /// <summary>
            /// 0 places the first bolt group by its start distance from the secondary beam top. Any
            /// other value centres the bolt groups over the secondary beam height, for example (400
            /// - 225) / 2 = 87.5 above the first group row.
            /// </summary>
            public int nMainBoltLayout ;
            public int nGr1Lines ;
            public int nGr2Lines ;
            /// <summary>
            /// Which outside bolt rows exist, as getBoltPattern counts them: 1 adds the top rows, 2
            /// the bottom rows, 3 both, and 0 neither.
            /// </summary>
            public int nOutsideBolts ;
            public int nFromLastBoltTop ;
            public int nFromLastBoltBottom ;
            public int nTopLines ;
            public int nBottomLines ;
            public double dGr1StartDistance ;
            public double dGr2StartDistance ;
            public double dGr1IntermedDist ;
            public double dGr2IntermedDist ;
            public double dTopStartDistance ;
            public double dBottomStartDistance ;
            public double dTopIntermedDist ;
            public double dBottomIntermedDist ;
            /// <summary>
            /// Selects the slotted holes: 1 slots index 0 of the BoltPattern.Hole arrays, 2 slots
            /// index 1, and 3 slots both. Any other value keeps all holes round.
            /// </summary>
            public int nSlottedPart ;
            /// <summary>
            /// 0 makes the slots horizontal, and any other value makes them vertical.
            /// </summary>
            public int nSlotDirection ;
            public double dSlotOffset ;
            public double dSlotLength ;
            public bool bReinfPlates ;
            public double dReinfThickness ;
            public double dWeldThicknessOnWeb ;
            public double dWeldThicknessOnFlangeTop ;
            public double dWeldThicknessOnFlangeBottom;
            /// <summary>
            /// When 1, the web weld thickness replaces the top and bottom flange weld thicknesses
            /// in the bolt, weld, column and rotational stiffness checks.
            /// </summary>
            public int nAllAround4EndPlate;
            public double dWeldThickStiffFlange ;
            public int nWeldTypeStiffFlange ;
            public double dWeldThickStiffWeb ;
            public int nWeldTypeStiffWeb ;
            public double dSlopedStiffenerWeld ;
            /// <summary>
            /// Stiffener type codes. getStiffenerData derives a length for 1 (full), 2 (half) and 3
            /// (three quarters) and leaves 4 at its given length.
            /// setValuesForStiffenersStrengthCheck counts a stiffener as present only when the code
            /// equals 1.
            /// </summary>
            public int nStiffenerTop ;
            public int nStiffenerBottom ;
            /// <summary>
            /// Flags read from CreateTopStiffener and CreateBottomStiffener.
            /// checkBolts_MomentFlange passes the flag of the tension side as OutsideTopStiffener.
            /// </summary>
            public int nStiffenerTop_Outer;
            public int nStiffenerBottom_Outer;
            public double dStiffenerTopThickness;
            public double dStiffenerBottomThickness;
            public double dThicknessTop ;
            public double dThicknessBottom ;
            public double dValueTop ;
            public double dValueBottom ;
            public int nHorizontalTop ;
            public int nHorizontalBottom ;
            public int nCornerFinish ;
            public double dCornerFinishSize ;
            public double dThicknessSloped ;
            public double dValueSloped ;
            /// <summary>
            /// 0 means no diagonal stiffener, and any other value means one exists. Values 1 and 2,
            /// together with the sign of the moment, decide whether the diagonal is treated as
            /// being in tension.
            /// </summary>
            public int nStiffenerSloped ;
            public int nLengthSloped ;
            /// <summary>
            /// 0 means no doubler. 1 and 2 select one doubler's thickness and 3 selects both, as
            /// getWebDblData maps them.
            /// </summary>
            public int nWebDoubler ;
            public double dWebDoublerWeldThick ;
        }
        /// <summary>
        /// Win32 loader pair used only by AddJointPicture: the first call opens the bitmap resource
        /// DLL, and FreeLibrary releases the handle after the image is saved.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
        [DllImport("kernel32.dll")]
        private static extern bool FreeLibrary(IntPtr hModule);

        // efforts
        private string[] m_sCaseName;
        /// <summary>
        /// Effort arrays indexed by load case, so that index n matches m_sCaseName[n]. M, N and V
        /// come from Utils.computeTheEfforts, and the _proj arrays hold N and V after
        /// Utils.getCombinedForcesDataAtMain has projected them at the main beam. The constructor
        /// makes each array one element long so that index 0 can be read before setDefaultValues
        /// replaces them.
        /// </summary>
        private double[] m_dfV;
        private double[] m_dfN;
        private double[] m_dfM;
        private double[] m_dfV_proj;
        private double[] m_dfN_proj;

        // materials
        private Material m_MainBeamMaterial;
        /// <summary>
        /// The main and secondary materials come from the input beams. The plate and stiffener
        /// materials come from the created parts or from the C300_Material default, as chosen in
        /// setDefaultValues.
        /// </summary>
        private Material m_SecBeamMaterial;
        private Material m_PlateMaterial;
        private Material m_StiffenerMaterial;

        // some parameters
        private double m_dSecBeamHeight;
        /// <summary>
        /// Sizes of the secondary beam measured at its cut end. setDefaultValues recomputes the
        /// height and width. Those two helpers also overwrite the flange and web thickness as a
        /// side effect, so these four values always come from the latest call.
        /// </summary>
        private double m_dSecBeamFlangeThick;
        private double m_dSecBeamWidth;
        private double m_dSecBeamWebThick;

        /// <summary>
        /// Written by computeJointSituation: the number of bolt rows above the secondary beam top
        /// and below its bottom, and the distances from the plate edges to the secondary beam top
        /// and bottom. Later checks read them from these fields, so the situation must have been
        /// computed for the current case before any check runs.
        /// </summary>
        private int m_nNoTopBolts;
        private int m_nNoBottomBolts;
        private double m_dTopSecOff;
        private double m_dBottomSecOff;

        #endregion

        #region  // INodeStressAppModule interface implemention...

        /// <summary>
        /// Gives the design system, thread condition, report format, effort arrays and secondary
        /// beam sizes usable start values. The sizes of 100 and 10 and the one-element arrays are
        /// replaced as soon as setDefaultValues runs.
        /// </summary>
        public MomentEndPlateDesign()
        {
            m_DesignSystem = DesignSystem.Metric;
            m_nRecalculateSimpleMaxTorsor = 0;
            m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;

            // initialize some parameters as one element arrays.
            m_sCaseName = new string[1];
            m_dfV = new double[1];
            m_dfN = new double[1];
            m_dfM = new double[1];
            m_dfV_proj = new double[1];
            m_dfN_proj = new double[1];

            m_dSecBeamHeight = 100;
            m_dSecBeamFlangeThick = 10;
            m_dSecBeamWidth = 100;
            m_dSecBeamWebThick = 10;

            m_nNoTopBolts = 0;
            m_nNoBottomBolts = 0;
            m_dTopSecOff = 0;
            m_dBottomSecOff = 0;
        }

        ~MomentEndPlateDesign()
        {
        }

        //
        // Property: Joint (r/w)
        // 
        public StressModuleJoint Joint
        {
            // The host assigns the joint here before calling the other members. Nothing else in
            // this class writes m_joint.
            get
            {
                return m_joint;
            }
            set
            {
                m_joint = value;
            }
        }

        //
        // Property: ModuleName (r)
        // 
        public string ModuleName
        {
            get
            {
                // Fixed display name of the module, independent of the joint.
                return ("EC3 Design");
            }
        }

        /// <summary>
        /// Reads return a fixed text and writes are ignored, so the host cannot switch the standard
        /// through this property.
        /// </summary>
        public string Standard
        {
            get
            {
                return ("Standard");
            }
            set
            {
                // Do nothing
            }
        }

        //
        // Funtion: DesignEngineAvailable
        // This is called to check whether the calculation DLL is available.
        //
        // Arguments: none
        // Return: true or false
        public bool DesignEngineAvailable()
        {
            // Returns true without any check; nothing is loaded here to test for availability.
            return true;
        }

        //
        // Funtion: ExportJoint 
        // Arguments: none
        // Return: true or false
        public eJointStatus ExportJoint()
        {
            // Export is not offered: GetProcessingModes reports it as unavailable, and this method
            // returns JOINT_DESIGN_NA.
            return eJointStatus.JOINT_DESIGN_NA;
        }

        //
        // Funtion: FreeUserPages
        // This is called when the "More" page is closed.
        //
        // Arguments: none
        // Return: none
        public void FreeUserPages()
        {
            // Each page is disposed and its field set to null, so a second call finds nulls and
            // does nothing. The simple torsors page is not touched here; FreeUserTorsorsPage
            // releases it.
            if (m_pTorsorsPage != null)
            {
                m_pTorsorsPage.Dispose();
                m_pTorsorsPage = null;
            }
            if (m_SettingsPage != null)
            {
                m_SettingsPage.Dispose();
                m_SettingsPage = null;
            }
        }

        //
        // Funtion: FreeUserTorsorsPage
        // This is called when the torsors page is closed.
        //
        // Arguments: none
        // Return: none
        public void FreeUserTorsorsPage()
        {
            // Same null-guarded disposal as FreeUserPages, for the page created by
            // GetUserTorsorsPage.
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }

        //
        // Funtion: GetFeatureName
        // Arguments: FeatureName
        // Return: true or false
        public bool GetFeatureName(ref string FeatureName)
        {
            // Writes the same feature name on every call and reports success.
            FeatureName = "JOINT_DESIGN_EC3";
            return (true);
        }
        /// <summary>
        /// No-op. GetExportName and GetImportName return empty names, which matches the import and
        /// export modes that GetProcessingModes reports as unavailable.
        /// </summary>
        public void InvalidFeature(int reserved)
        {
        }
        public string GetExportName()
        {
            return ("");
        }
        public string GetImportName()
        {
            return ("");
        }

        //
        // Funtion: GetLastReportFilename (the quick report and the detailed report)
        // This is called to get the file names generated by the check joint or before the first "Take Off".
        //
        // Arguments: bQuickReportFilename
        // Return: Report file name (const string)
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            // The quick report name is always the module output name plus .txt. For the detailed
            // report, the ReportFormat module value decides, defaulting to
            // C0_JointDesignReportFormat: 0 gives .rtf and any other value .html. The chosen
            // format is stored in m_DetailedReportFormat, the same choice CheckJoint makes when it
            // writes the files, so the returned name matches the file written.
            if (bQuickReportFilename)
            {
                return (m_joint.GetModuleOutputFileName(this) + ".txt");
            }
            else
            {
                int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
                if (nReportFormat == 0)
                {
                    m_DetailedReportFormat = eDetailedReportFormat.RTF;
                    return (m_joint.GetModuleOutputFileName(this) + ".rtf");
                }
                else
                {
                    m_DetailedReportFormat = eDetailedReportFormat.HTML;
                    return (m_joint.GetModuleOutputFileName(this) + ".html");
                }
            }
        }

        //
        // Funtion: GetProcessingModes
        // Arguments: none
        // Return: none
        public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
        {
            // Only checking and the use of load cases are enabled. Presize, import and export stay
            // off, in line with PresizeJoint, ImportJoint and ExportJoint returning
            // JOINT_DESIGN_NA.
            bCheckAvailable = true;
            bPresizeAvailable = false;
            bImportAvailable = false;
            bExportAvailable = false;
            bUseLoadCasesAvailable = true;
        }

        //
        // Funtion: GetUserPages
        // This is called when the "More" page is clicked for the joint.
        //
        // Arguments: none
        // Return: none
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            // initializations
            bool bShowLoadCaseName;
            // Loads the efforts, materials and secondary beam sizes first, because
            // computeJointSituation below reads m_dfM and the section fields.
            setDefaultValues(true, out bShowLoadCaseName);

            JointFillerData fillerData = new JointFillerData();
            readFillerData(ref fillerData);

            // bolt pattern definition
            RectangularBoltPattern BoltPattern;
            // The pattern is rebuilt from the joint parameters on every call; nothing is cached
            // between host calls.
            getBoltPattern(fillerData, out BoltPattern);

            // check configuration
            int nConnectionCase = 0;
            // nTorsorsIndex, which is 0, is passed as the check-case argument. With 0,
            // computeJointSituation skips the moment-sign test and returns 2 only for a rotated
            // beam, a horizontal main beam, or a pattern with no outer row at either end;
            // otherwise it returns 1. The moment value passed in the two branches below therefore
            // does not change the result.
            int nTorsorsIndex = 0;
            if (!bShowLoadCaseName)
            {// simple torsors -> max moment scenario.
                computeJointSituation(BoltPattern, fillerData, m_dfM[0], nTorsorsIndex, out nConnectionCase);
            }
            else
            {//one or more cases
                computeJointSituation(BoltPattern, fillerData, 0, nTorsorsIndex, out nConnectionCase);
            }

            // create torsors and check show buttons
            m_pTorsorsPage = new TorsorsDlg(nConnectionCase == 1);
            m_pTorsorsPage.setJoint(this);
            RulePage pRulePage = m_joint.CreateRulePage();
            pRulePage.title = 88136;// "Torsors";
            pRulePage.hWnd = (int)m_pTorsorsPage.Handle;
            pagesRet.Add(pRulePage);
            
        }
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            // One settings page; the same prompt id serves as the sheet prompt and the page title.
            pPropSheetData.SheetPrompt = 88140;//"Settings";
            m_SettingsPage = new SettingsDlg();
            m_SettingsPage.setJoint(this);
            RulePage pRulePage = m_joint.CreateRulePage();
            pRulePage.title = 88140;// "Settings";
            pRulePage.hWnd = (int)m_SettingsPage.Handle;
            pagesSettingsRet.Add(pRulePage);
        }

        //
        // Funtion: GetUserTorsorsPage
        // This is called when the torsors page should be replaced with a personal one.
        //
        // Arguments: none
        // Return: none
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            // initializations
            bool bShowLoadCaseName;
            // Runs the same set-up and situation test as GetUserPages, so both dialogs get the
            // same moment flange flag for the same joint parameters.
            setDefaultValues(true, out bShowLoadCaseName);

            JointFillerData fillerData = new JointFillerData();
            readFillerData(ref fillerData);

            // bolt pattern definition
            RectangularBoltPattern BoltPattern;
            getBoltPattern(fillerData, out BoltPattern);

            // check configuration
            int nConnectionCase = 0;
            int nTorsorsIndex = 0;
            if (!bShowLoadCaseName)
            {// simple torsors -> max moment scenario.
                computeJointSituation(BoltPattern, fillerData, m_dfM[0], nTorsorsIndex, out nConnectionCase);
            }
            else
            {//one or more cases
                computeJointSituation(BoltPattern, fillerData, 0, nTorsorsIndex, out nConnectionCase);
            }

            // The host receives only the window handle through pageRet. The dialog object stays in
            // m_SimpleTorsorsPage until FreeUserTorsorsPage disposes it.
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(nConnectionCase == 1);
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
        }

        //
        // Funtion: ImportJoint 
        // Arguments: none
        // Return: true or false
        public eJointStatus ImportJoint()
        {
            // Import is not offered; returns JOINT_DESIGN_NA.
            return eJointStatus.JOINT_DESIGN_NA;
        }

        //
        // Funtion: PresizeJoint 
        // Arguments: none
        // Return: true or false
        public eJointStatus PresizeJoint()
        {
            // Presizing is not offered; returns JOINT_DESIGN_NA.
            return eJointStatus.JOINT_DESIGN_NA;
        }

        //
        // Funtion: CheckJoint 
        // Arguments: none
        // Return: true or false
        public eJointStatus CheckJoint()
        {
            // Starts at JOINT_DESIGN_NA, so a joint without exactly two input objects returns NA
            // before any report object or file is created.
            eJointStatus nDesignStatus = eJointStatus.JOINT_DESIGN_NA;

            // verify the beams configuration
            if (((IAstObjectsArr)m_joint.InputObjects).Count != 2)
            {
                return nDesignStatus;
            }

            // From here on, the result of each check is merged into this status with a bitwise OR.
            nDesignStatus = eJointStatus.JOINT_DESIGN_CONNECTION_OK;

            // initialization: create the report, set values on default if required
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            // The report formats its values in the joint's units.
            Report.Name = Prompts.Instance["MomentEndPlate_ReportTitle"];
            bool bShowLoadCaseName;
            // Order matters here. setDefaultValues loads the materials that setInputBeamData
            // prints, and setInputBeamData creates the formatter behind GenericString that the
            // case chapter titles use.
            setDefaultValues(true, out bShowLoadCaseName);
            setInputBeamData(Report);
            // The sketch comes from the host's bitmap library; without it the report goes on without the sketch.
            try { AddJointPicture(Report); } catch (Exception) { }

            // some data
            JointFillerData fillerData = new JointFillerData();
            readFillerData(ref fillerData);

            // bolt pattern definition
            RectangularBoltPattern BoltPattern;
            getBoltPattern(fillerData, out BoltPattern);

            // For each torsors ... 
            for (int n = 0; n < m_sCaseName.Length; n++)
            {
                // add chapter for the loading case
                if (bShowLoadCaseName)
                {
                    // The loop runs once for each entry of m_sCaseName, which setDefaultValues
                    // filled. A case chapter is added only when bShowLoadCaseName is true, that
                    // is, unless the only case is a SimpleMax torsor.
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[n]));
                }

                // check situation
                int nConnectionCase = 0;
                // Check case 1 makes computeJointSituation test the sign of this case's moment
                // against the outer bolt rows.
                int nCheckCase = 1;
                computeJointSituation(BoltPattern, fillerData, m_dfM[n], nCheckCase, out nConnectionCase);
                // Dispatch rules. Case 1 with a moment larger than 1e-6 in size runs the moment
                // flange checks. Case 2, or case 1 with a moment smaller than 1e-6, runs the
                // beam-to-beam checks. Anything else writes the error paragraph, including case 0
                // (more than one outer row on the tension side) and a moment of exactly 1e-6. For
                // example, M = +80 with one top outer row gives the moment flange checks, and M =
                // 0 gives beam-to-beam.
                if (nConnectionCase == 1 && Math.Abs(m_dfM[n]) > 0.000001)
                {
                    nDesignStatus |= CheckJoint_MomentFlange(Report, fillerData, BoltPattern, n);
                }
                else if (nConnectionCase == 2 || (nConnectionCase == 1 && Math.Abs(m_dfM[n]) < 0.000001))
                {
                    nDesignStatus |= CheckJoint_BeamBeam(Report, fillerData, BoltPattern, n);
                }
                else
                {// wrong
                    Report.AddParagraph("");
                    Report.AddParagraph(Prompts.Instance["JCheck_ErrorMessage"].ToUpper(), ParagraphStatus.NotOK);
                    // This is an assignment, not an OR: an unsupported case replaces the status
                    // gathered so far with NA, and the results of later cases are ORed onto that.
                    nDesignStatus = eJointStatus.JOINT_DESIGN_NA;
                }
                
            }

            // Runs once after all cases, when the report holds every case's results.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);

            // add to reports
            Report.SetSupportMathMl(true);
            Report.SetSupportGreekLetters(true);
            // The short report is always written as .txt. The detailed report is written as .rtf
            // or .html according to m_DetailedReportFormat, which setDefaultValues refreshed at
            // the start. Both names match what GetLastReportFilename returns for the joint.
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName((INodeStressAppModule)this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }

            return nDesignStatus;
        }

        // For Simple Max Torsors
        public int RecalculateSimpleMaxTorsor
        {
            get
            {
                return m_nRecalculateSimpleMaxTorsor;
            }
            set
            {
                m_nRecalculateSimpleMaxTorsor = value;
            }
        }
        /// <summary>
        /// Gives the host a fixed list of joint parameter names, passed back as a System.Array
        /// through the ref argument.
        /// </summary>
        public void GetUsedParameters(ref System.Array pUsedParams)
        {
            string[] arr = new string[]{
            "AllAround4EndPlate",
            "BoltDiameter",
            "BoltsDefinedByMainBeam",
            "BoltsOnGaugeLine",
            "BottomIntermedDist",
            "BottomLines",
            "BottomStartDistance",
            "CenterDistance",
            "CornerFinish",
            "CornerFinishSize",
            "CreateBottomStiffener",
            "CreateTopStiffener",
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
            "HorizontalBottom",
            "HorizontalTop",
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
            "ReinforcingPlates1",
            "ReinforcingPlates2",
            "ReinforcingPlates3",
            "ReinforcingPlates4",
            "RPlateThickness",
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
            "WidthProj2" };

            pUsedParams = arr;
        }

        #endregion

        #region // Calculation

        /// <summary>
        /// Runs the moment flange checks in a fixed order. The stiffener inspector is prepared
        /// first because the bolt, column and stiffener checks and the rotational stiffness all
        /// share it. The bolt check must come before the rotational stiffness, because it produces
        /// the effective widths and lengths, lever values and row resistances that the stiffness
        /// calculation reuses.
        /// </summary>
        private eJointStatus CheckJoint_MomentFlange(JointDesignReport Report, JointFillerData fillerData, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nDesignStatus = eJointStatus.JOINT_DESIGN_CONNECTION_OK;

            // some data about stiffeners
            StiffenersStrengthCheck stiffenerInspector = new StiffenersStrengthCheck();
            // Passed by ref: the callee replaces the object just created with a new, fully
            // configured inspector.
            setValuesForStiffenersStrengthCheck(Report, fillerData, ref stiffenerInspector, nTorsorsIndex);

            // check bolts - no need to do the same calculation more than once
            double[] dBeffTrWc, dLeffMin_col, dLeffMin_plate, dFtrRd;
            double dM_col, dM_plate, dMx_plate;
            // The bolt result is assigned, and the plate, column, weld, stiffener and stiffness
            // results are ORed onto it. fillerData goes in by ref here, unlike in the other
            // checks.
            nDesignStatus = checkBolts_MomentFlange(Report, BoltPattern, ref fillerData, stiffenerInspector,
                out dBeffTrWc, out dLeffMin_col, out dLeffMin_plate,
                out dM_col, out dM_plate, out dMx_plate, out dFtrRd, nTorsorsIndex);

            // check plate
            nDesignStatus |= checkPlate(Report, BoltPattern, fillerData, nTorsorsIndex);

            // check column
            nDesignStatus |= checkColumn_MomentFlange(Report, fillerData, stiffenerInspector, nTorsorsIndex);

            // check weld
            nDesignStatus |= checkWeldOnSecondaryBeam(Report, BoltPattern, fillerData, true, nTorsorsIndex);

            // check stiffeners
            nDesignStatus |= stiffenerInspector.Check() == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;

            // rotational stiffness
            nDesignStatus |= checkRotationalStiffness(Report, BoltPattern, fillerData, stiffenerInspector,
                                                      dBeffTrWc, dLeffMin_col, dLeffMin_plate, dM_col, dM_plate, dMx_plate, dFtrRd, nTorsorsIndex);

            return nDesignStatus;
        }

        /// <summary>
        /// Beam-to-beam chain: bolts, plate, secondary beam web shear and web weld, in that order.
        /// The weld check receives zero as its moment.
        /// </summary>
        private eJointStatus CheckJoint_BeamBeam(JointDesignReport Report, JointFillerData fillerData, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nDesignStatus = eJointStatus.JOINT_DESIGN_CONNECTION_OK;

            // check bolts
            nDesignStatus = checkBolts_BeamBeam(Report, BoltPattern, fillerData, nTorsorsIndex);

            // check plate
            nDesignStatus |= checkPlate(Report, BoltPattern, fillerData, nTorsorsIndex);

            // check beam
            nDesignStatus |= checkBeam(Report, BoltPattern, fillerData, nTorsorsIndex);

            // check weld
            nDesignStatus |= checkWeldOnSecondaryBeam(Report, BoltPattern, fillerData, false, nTorsorsIndex);

            return nDesignStatus;
        }

        /// <summary>
        /// Classifies the joint for one moment value: 1 means moment flange, 2 beam-to-beam, 0 not
        /// supported. The plate-to-secondary-beam offsets are stored on every call, before any
        /// early return. The outer bolt counts are updated only once the rotation and
        /// horizontal-beam tests pass, so on those early returns they keep their earlier values.
        /// </summary>
        private void computeJointSituation(RectangularBoltPattern BoltPattern,
                                           JointFillerData fillerData, double dM_Value, int nCheckCase,
                                           out int nConnectionCase)
        {
            nConnectionCase = 1; //  1: moment flange | 2: beam - beam

            // take some decisions
            bool bMainRotated;
            // Both orders are tested: the helper is called once with the main beam first and once
            // with the secondary beam first. If either reports a rotation, the result is 2.
            Utils.isMainBeamRotated((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0],
                (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1], out bMainRotated);
            bool bSecRotated;
            Utils.isMainBeamRotated((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1],
                (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0], out bSecRotated);

            // Stored before the early returns so that the beam-to-beam checks (checkBeam,
            // getWeldLengths and checkBolts_BeamBeam) also see offsets for the current pattern.
            m_dTopSecOff = getVerticalDistBtwPlateAndSecBeam(fillerData, BoltPattern, true);
            m_dBottomSecOff = getVerticalDistBtwPlateAndSecBeam(fillerData, BoltPattern, false);

            if (bMainRotated || bSecRotated)
            {
                nConnectionCase = 2;
                return;
            }

            // a horizontal main beam gives a beam - beam connection
            DSCGEOMCOMLib.Vector3d vGlob_Z = new DSCGEOMCOMLib.Vector3dClass();
            vGlob_Z.Create(0.0, 0.0, 1.0);
            // Angle between global Z and the main beam's X axis. Within 1e-4 rad of pi/2 or 3pi/2
            // the main beam's axis lies horizontal, and the joint is handled as beam-to-beam
            // instead of as a joint on a column.
            double dMainAngle = vGlob_Z.GetAngle((DSCGEOMCOMLib.Vector3d)((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).PhysicalCSMid.XAxis);
            if (Math.Abs(dMainAngle - Math.PI / 2.0) < 0.0001 || Math.Abs(dMainAngle - 3.0 * Math.PI / 2.0) < 0.0001)
            {
                nConnectionCase = 2;
                return;
            }

            // compute the number of bolts at the flange for the current situation
            getNumberOfOuterBolts(BoltPattern, m_dTopSecOff, m_dBottomSecOff, out m_nNoTopBolts, out m_nNoBottomBolts);

            // verify the scenario
            if (1 == nCheckCase)
            {
                // simple max torsor
                if ((m_nNoTopBolts == 0 && dM_Value > 0.0) || (m_nNoBottomBolts == 0 && dM_Value < 0.0) || (m_nNoTopBolts == 0 && m_nNoBottomBolts == 0))
                {
                    // getNumberOfOuterBolts has just counted the rows outside the secondary beam
                    // at each end. The case 1 rules take a positive moment as tension at the top.
                    // No outer row on the tension side, or none at either end, gives 2. For
                    // example, with one top row and no bottom row, M = +50 stays 1 while M = -50
                    // becomes 2.
                    nConnectionCase = 2;
                    return;
                }
                // More than one outer row on the tension side gives 0, for example two top rows
                // with M = +50. A zero moment passes both tests and stays 1 when outer rows exist
                // at either end; CheckJoint then sends it to the beam-to-beam checks.
                if ((m_nNoTopBolts > 1 && dM_Value > 0.0) || (m_nNoBottomBolts > 1 && dM_Value < 0.0))
                {
                    nConnectionCase = 0;
                    return;
                }
            }
            else
            {
                // Any other check case only rejects a pattern with no outer row at all; the moment
                // value is not read.
                if (m_nNoTopBolts == 0 && m_nNoBottomBolts == 0)
                {
                    nConnectionCase = 2;
                }
            }
        }

        /// <summary>
        /// Prepares the moment bolt inspector. The three-element arrays describe the clamped parts:
        /// [0] the end plate, [1] the part of the main beam the plate bears on, and [2] the
        /// reinforcement plate or 0. Fu comes from the plate, main beam and plate, and Fy from the
        /// plate, main beam and secondary beam. For a negative moment, the rows are mirrored around
        /// the call and the top and bottom inputs are swapped, so the inspector always sees the
        /// tension side as the top.
        /// </summary>
        private eJointStatus checkBolts_MomentFlange(JointDesignReport Report, RectangularBoltPattern BoltPattern, ref JointFillerData fillerData,
                                                     StiffenersStrengthCheck stiffenerInspector,
                                                     out double[] dBeffTrWc, out double[] dLeffMin_col, out double[] dLeffMin_plate,
                                                     out double dM_col, out double dM_plate, out double dMx_plate, out double[] dFtrRd,
                                                     int nTorsorsIndex)
        {
            eJointStatus nRetVal = eJointStatus.JOINT_DESIGN_CONNECTION_OK;

            // some data
            double[] dPlateThickness = new double[3];
            double[] dFu = new double[3];
            double[] dFy = new double[3];

            // Distances from the plate edges to the main beam's top and bottom. They enter the
            // inspector negated, as index [1].
            double dTopBoltOffset = getVerticalDistBtwPlateAndMainBeam(fillerData, BoltPattern, true);
            double dBottomBoltOffset = getVerticalDistBtwPlateAndMainBeam(fillerData, BoltPattern, false);

            double dLeftBoltOffset = 0;
            double dRightBoltOffset = 0;
            // The left and right bolt offsets include the correction for the main beam's extent,
            // because bOnMainBeam is true.
            getHorizontalOffset(fillerData, BoltPattern, out dLeftBoltOffset, out dRightBoltOffset, true);

            // plate
            dPlateThickness[0] = fillerData.dPlateThickness;

            // web
            bool bMainRotated;
            Utils.isMainBeamRotated((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0],
                (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1], out bMainRotated);
            // DATAITEM_3 of the main profile is used when the main beam is rotated against the
            // secondary beam, and DATAITEM_4 otherwise. checkBolts_BeamBeam and
            // checkRotationalStiffness make the same choice, so the three checks agree on the
            // clamped thickness.
            if (bMainRotated)
            {
                dPlateThickness[1] = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
            }
            else
            {
                dPlateThickness[1] = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);
            }

            // doubler
            if (fillerData.bReinfPlates)
            {
                dPlateThickness[2] = fillerData.dReinfThickness;
            }
            else
            {
                dPlateThickness[2] = 0;
            }
            
            // material
            dFu[0] = m_PlateMaterial.Fu;
            dFu[1] = m_MainBeamMaterial.Fu;
            dFu[2] = m_PlateMaterial.Fu;
            dFy[0] = m_PlateMaterial.Fy;
            dFy[1] = m_MainBeamMaterial.Fy;
            dFy[2] = m_SecBeamMaterial.Fy;

            // some other data
            ProfileData profileData = new ProfileData();
            Utils.setProfileData((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0], ref profileData);

            bool bMirror = false;
            // CheckJoint calls this only with a moment larger than 1e-6 in size, so the sign here
            // is never zero. Array.Reverse works in place on the IntermedDistRows array that the
            // caller's pattern also holds, so the order must be restored after Check. Otherwise
            // the plate, weld and stiffness checks that follow would read the rows upside down.
            if (m_dfM[nTorsorsIndex] < 0)//bottom tension row case
            {
                bMirror = true;
                Array.Reverse(BoltPattern.IntermedDistRows);// reverse column distances to easily calculate distances vs. bolt row placement
            }

            // bolts checking
            BoltStrengthCheck_Moment boltsInspector = new BoltStrengthCheck_Moment(
                EC3Joints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                BoltPattern, dPlateThickness, dFu, dFy, profileData);

            // Index [0] refers to the plate (offset 0), [1] to the main beam and [2] to the
            // secondary beam. For a positive moment the top values go into the top slots. For a
            // negative moment the else branch swaps them, to match the reversed row order.
            if (m_dfM[nTorsorsIndex] > 0)
            {
                boltsInspector.BoltVerticalTopOffset[0] = 0;
                boltsInspector.BoltVerticalTopOffset[1] = -dTopBoltOffset;
                boltsInspector.BoltVerticalTopOffset[2] = m_dTopSecOff;

                boltsInspector.BoltVerticalBottomOffset[0] = 0;
                boltsInspector.BoltVerticalBottomOffset[1] = -dBottomBoltOffset;
                boltsInspector.BoltVerticalBottomOffset[2] = m_dBottomSecOff;

                boltsInspector.NumberOfOuterBolts[0] = m_nNoTopBolts;
                boltsInspector.NumberOfOuterBolts[1] = m_nNoBottomBolts;
            }
            else
            {
                boltsInspector.BoltVerticalTopOffset[0] = 0;
                boltsInspector.BoltVerticalTopOffset[1] = -dBottomBoltOffset;
                boltsInspector.BoltVerticalTopOffset[2] = m_dBottomSecOff;

                boltsInspector.BoltVerticalBottomOffset[0] = 0;
                boltsInspector.BoltVerticalBottomOffset[1] = -dTopBoltOffset;
                boltsInspector.BoltVerticalBottomOffset[2] = m_dTopSecOff;

                boltsInspector.NumberOfOuterBolts[0] = m_nNoBottomBolts;
                boltsInspector.NumberOfOuterBolts[1] = m_nNoTopBolts;
            }
            
            // Horizontal offsets: index [0] is the plate edge (0), and index [1] holds the left
            // and right offsets from getHorizontalOffset, which are not swapped by the mirroring.
            boltsInspector.BoltHorizontalLeftOffset[0] = 0;
            boltsInspector.BoltHorizontalLeftOffset[1] = dLeftBoltOffset;
            boltsInspector.BoltHorizontalRightOffset[0] = 0;
            boltsInspector.BoltHorizontalRightOffset[1] = dRightBoltOffset;

            boltsInspector.PlateClearance = fillerData.dPlateClearance;
            boltsInspector.ThreadCondition = m_BoltThreadCondition;
            boltsInspector.BoltStandard = fillerData.sBoltsStandard;
            boltsInspector.BoltMaterial = fillerData.sBoltsMaterial;
            // One connection object is checked; the joint is not multiplied by identical copies.
            boltsInspector.NumberOfIdenticalConnObjs = 1;
            boltsInspector.SlottedHoles = fillerData.nSlottedPart;
            boltsInspector.SlottedDirection = fillerData.nSlotDirection;
            // The web thickness comes from DATAITEM_3 of the nominal secondary profile, while the
            // flange thickness and width are the cut-end values that setDefaultValues measured.
            boltsInspector.BeamWebThickness = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
            boltsInspector.BeamFlangeThickness = m_dSecBeamFlangeThick;
            boltsInspector.BeamWidth = m_dSecBeamWidth;

            // some other data
            boltsInspector.Welds.dWebWeldThickness = fillerData.dWeldThicknessOnWeb;
            // The web weld and the stiffener-to-flange weld thickness go in unchanged; the flange
            // weld thickness below depends on the sign of the moment.
            boltsInspector.Welds.dStiffWeldThickness = fillerData.dWeldThickStiffFlange;
            // The tension side decides both the outer stiffener flag and the flange weld
            // thickness: the top for M > 0 and the bottom otherwise. When the weld runs all
            // around, the web weld thickness is used as the flange weld thickness.
            if (m_dfM[nTorsorsIndex] > 0)
            {// positive moment: tension at top 
                boltsInspector.OutsideTopStiffener =  fillerData.nStiffenerTop_Outer == 1 ;
                if (fillerData.nAllAround4EndPlate == 1)
                {
                    boltsInspector.Welds.dFlangeWeldThickness = fillerData.dWeldThicknessOnWeb;
                }
                else
                {
                    boltsInspector.Welds.dFlangeWeldThickness = fillerData.dWeldThicknessOnFlangeTop;
                }
            }
            else
            {// negative moment: tension at bottom 
                boltsInspector.OutsideTopStiffener = fillerData.nStiffenerBottom_Outer == 1;
                if (fillerData.nAllAround4EndPlate == 1)
                {
                    boltsInspector.Welds.dFlangeWeldThickness = fillerData.dWeldThicknessOnWeb;
                }
                else
                {
                    boltsInspector.Welds.dFlangeWeldThickness = fillerData.dWeldThicknessOnFlangeBottom;
                }
            }
            boltsInspector.StiffenerInspector = stiffenerInspector;

            // The moment is passed as its magnitude because its sign was already applied by the
            // mirroring. N and V are the values projected at the main beam.
            nRetVal = boltsInspector.Check(m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], Math.Abs(m_dfM[nTorsorsIndex])) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;

            // Restores the original row order, so the caller's pattern is unchanged when this
            // method returns.
            if (bMirror)
            {
                Array.Reverse(BoltPattern.IntermedDistRows);//reverse again
            }

            // these results we will need for rot. stiffness calculation
            dBeffTrWc = boltsInspector.BeffTrWc;
            // These inspector results go back to CheckJoint_MomentFlange, which passes them
            // unchanged to checkRotationalStiffness.
            dLeffMin_col = boltsInspector.MinLeff_col;
            dLeffMin_plate = boltsInspector.MinLeff_plate;
            dFtrRd = boltsInspector.FtrRd;
            dM_col = boltsInspector.IndividualBoltRows.m;
            dM_plate = boltsInspector.IndividualBoltRows.m_pl;
            dMx_plate = boltsInspector.IndividualBoltRows.mx_pl;

            return nRetVal;
        }

        /// <summary>
        /// Bolt check for the beam-to-beam path. The two-element arrays hold [0] the plate and [1]
        /// the main beam part, with Fu only. Only the bottom vertical offset list receives the
        /// secondary beam distance at index [2].
        /// </summary>
        private eJointStatus checkBolts_BeamBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus nRetVal = eJointStatus.JOINT_DESIGN_CONNECTION_OK;

            // some data
            double[] dPlateThickness = new double[2];
            double[] dFu = new double[2];

            double dTopBoltOffset = getVerticalDistBtwPlateAndMainBeam(fillerData, BoltPattern, true);
            double dBottomBoltOffset = getVerticalDistBtwPlateAndMainBeam(fillerData, BoltPattern, false);

            double dLeftBoltOffset , dRightBoltOffset;
            getHorizontalOffset(fillerData, BoltPattern, out dLeftBoltOffset, out dRightBoltOffset, true);

            // plate
            dPlateThickness[0] = fillerData.dPlateThickness;

            // web
            bool bMainRotated;
            Utils.isMainBeamRotated((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0],
                (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1], out bMainRotated);
            if (bMainRotated)
            {
                dPlateThickness[1] = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
            }
            else
            {
                dPlateThickness[1] = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);
            }

            
            // material
            dFu[0] = m_PlateMaterial.Fu;
            dFu[1] = m_MainBeamMaterial.Fu;

            // bolts checking
            BoltStrengthCheck boltsInspector = new BoltStrengthCheck(
                EC3Joints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                BoltPattern, dPlateThickness, dFu);
            bool nCase;
            // ColumnSituation is true when the main beam is not rotated against the secondary
            // beam, and false when it is.
            if (bMainRotated)
            {
                nCase = false;
            }
            else
            {
                nCase = true;
            }
            boltsInspector.ColumnSituation = nCase;
            boltsInspector.BoltVerticalTopOffset[0] = 0;
            boltsInspector.BoltVerticalTopOffset[1] = -dTopBoltOffset;
            boltsInspector.BoltVerticalBottomOffset[0] = 0;
            boltsInspector.BoltVerticalBottomOffset[1] = -dBottomBoltOffset;
            boltsInspector.BoltVerticalBottomOffset[2] = m_dBottomSecOff;
            boltsInspector.BoltHorizontalLeftOffset[0] = 0;
            boltsInspector.BoltHorizontalLeftOffset[1] = dLeftBoltOffset;
            boltsInspector.BoltHorizontalRightOffset[0] = 0;
            boltsInspector.BoltHorizontalRightOffset[1] = dRightBoltOffset;
            boltsInspector.ThreadCondition = m_BoltThreadCondition;
            boltsInspector.BoltStandard = fillerData.sBoltsStandard;
            boltsInspector.BoltMaterial = fillerData.sBoltsMaterial;
            boltsInspector.NumberOfIdenticalConnObjs = 1;
            boltsInspector.SlottedHoles = fillerData.nSlottedPart;
            boltsInspector.SlottedDirection = fillerData.nSlotDirection;
            boltsInspector.BoltCheckingOnMain = true;
            boltsInspector.SecBeamFlange = m_dSecBeamFlangeThick;
            boltsInspector.BeamWebThickness = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);

            // The first Check call receives zero as its first argument. The combined shear and
            // tension verification runs only when the projected N is positive, with the same
            // projected V and 0 as its third argument, and its result is ORed onto the first.
            nRetVal = boltsInspector.Check(0.0, m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;
            if (m_dfN_proj[nTorsorsIndex] > 0.0)
            {
                nRetVal|= boltsInspector.BoltShearAndTensionVerification(m_dfN_proj[nTorsorsIndex],m_dfV_proj[nTorsorsIndex],0) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;
            }

            return nRetVal;
        }

        private eJointStatus checkPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus nRetVal;

            // some data
            double dColDistToEdge = 0;
            // The sum covers every row interval, including both edge distances, so it equals the
            // full plate height implied by the pattern: rows [50, 75, 75, 50] give 250.
            for (int n = 0; n < BoltPattern.IntermedDistRows.Length; n++)
            {
                dColDistToEdge += BoltPattern.IntermedDistRows[n];
            }

            // shear verification
            ShearVerification plateInspector = new ShearVerification(EC3Joints.MomentEndPlate, 
                new UnitsManager(m_joint.Units), Report, m_DesignSystem, 
                BoltPattern, dColDistToEdge, fillerData.dPlateThickness, m_PlateMaterial);
            plateInspector.NumberOfIdenticalConnObjs = 1;
            plateInspector.ShearCheckingOnMain = true;

            // Only the magnitude of the projected shear is checked; the plate is treated as one
            // connection object checked on the main beam side.
            nRetVal = plateInspector.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;

            return nRetVal;
        }

        private eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus nRetVal;

            // some data
            double dSecBeamWebThickness = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);

            // shear verification
            BeamStrengthCheck beamInspector = new BeamStrengthCheck(
                EC3Joints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                BoltPattern, m_dSecBeamHeight, dSecBeamWebThickness, m_SecBeamMaterial);
            // TopOffset is the distance from the plate top to the secondary beam top that
            // computeJointSituation stored, so that method must have run for this pattern.
            // LeftOffset is the plate clearance, negated.
            beamInspector.TopOffset = m_dTopSecOff;
            beamInspector.LeftOffset = -fillerData.dPlateClearance;

            nRetVal = beamInspector.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;

            return nRetVal;
        }

        private eJointStatus checkWeldOnSecondaryBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, bool bMomentFlangeCase, int nTorsorsIndex)
        {
            eJointStatus nRetVal = eJointStatus.JOINT_DESIGN_CONNECTION_OK;

            // some data
            double dWeldLengthOnWeb, dWeldLengthOnFlangeTop, dWeldLengthOnFlangeBottom;
            // getWeldLengths returns the web length already doubled for both sides of the web, and
            // each flange length as the run around that flange.
            getWeldLengths(BoltPattern, out dWeldLengthOnWeb, out dWeldLengthOnFlangeTop, out dWeldLengthOnFlangeBottom);
            Material[] PartsMaterial = new Material[2];
            PartsMaterial[0] = m_SecBeamMaterial;
            PartsMaterial[1] = m_PlateMaterial;

            if (bMomentFlangeCase)
            {
                int nNoWeldSeams = 1;
                double dWeldLength = 0;
                double dWeldThickness = fillerData.dWeldThicknessOnWeb;
                // The weld thickness is the web value when the weld runs all around. Otherwise it
                // is the tension flange value: the top for M > 0 and the bottom otherwise.
                if (fillerData.nAllAround4EndPlate == 0)
                {
                    if (m_dfM[nTorsorsIndex] > 0.0)
                    {
                        dWeldThickness = fillerData.dWeldThicknessOnFlangeTop;
                    }
                    else
                    {
                        dWeldThickness = fillerData.dWeldThicknessOnFlangeBottom;
                    }
                }
                // weld
                if (m_dfM[nTorsorsIndex] > 0.0)
                {
                    dWeldLength = dWeldLengthOnFlangeTop;
                }
                else
                {
                    dWeldLength = dWeldLengthOnFlangeBottom;
                }
                WeldStrengthCheck weldInspector = new WeldStrengthCheck(
                    EC3Joints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem, 
                    dWeldThickness, dWeldLength, PartsMaterial);
                weldInspector.MomentFlangeCase = true;
                weldInspector.NumberOfIdenticalConnObjs = 1;
                weldInspector.NumberOfWeldSeams = nNoWeldSeams;
                weldInspector.NumberOfWeldSeamsAdditional = 2;
                weldInspector.WeldThicknessAdditional = fillerData.dWeldThicknessOnWeb;
                // Half of the doubled web length, i.e. one side of the web: a web length of 600
                // from getWeldLengths gives two additional seams of 300 each.
                weldInspector.WeldLengthAdditional =  dWeldLengthOnWeb / 2;

                // section parameters
                weldInspector.BeamData.dHeight = m_dSecBeamHeight;
                // Section data: the cut-end height and flange thickness come from
                // setDefaultValues, and the web and width from DATAITEM_3 and DATAITEM_2 of the
                // nominal secondary profile.
                weldInspector.BeamData.dFlange = m_dSecBeamFlangeThick;
                weldInspector.BeamData.dWeb = ((IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
                weldInspector.BeamData.dWidth = ((IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                // Magnitudes of the unprojected M, N and V are checked, unlike the bolt and plate
                // checks, which use the projected N and V.
                nRetVal |= weldInspector.Check(Math.Abs(m_dfM[nTorsorsIndex]), Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex])) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;
            }
            else
            {
                int nNoWeldSeams = 1;
                  // weld
                WeldStrengthCheck weldInspector = new WeldStrengthCheck(
                    EC3Joints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem, 
                    fillerData.dWeldThicknessOnWeb, dWeldLengthOnWeb, PartsMaterial);
                weldInspector.MomentFlangeCase = false;
                weldInspector.NumberOfIdenticalConnObjs = 1;
                weldInspector.NumberOfWeldSeams = nNoWeldSeams;
                weldInspector.WeldLengthAdditional =  dWeldLengthOnFlangeTop;
                weldInspector.WeldLengthAdditional2 =  dWeldLengthOnFlangeBottom;
                // The additional thicknesses are set only when the weld is not all-around and the
                // flange length is above 1e-6; otherwise this method does not set them.
                if (fillerData.nAllAround4EndPlate == 0)
                {
                    if (dWeldLengthOnFlangeTop > 0.000001)
                    {
                        weldInspector.WeldThicknessAdditional = fillerData.dWeldThicknessOnFlangeTop;
                    }
                    if (dWeldLengthOnFlangeBottom > 0.000001)
                    {
                        weldInspector.WeldThicknessAdditional2 = fillerData.dWeldThicknessOnFlangeBottom;
                    }
                }

                // section parameters
                weldInspector.BeamData.dHeight = m_dSecBeamHeight;
                weldInspector.BeamData.dFlange = m_dSecBeamFlangeThick;
                weldInspector.BeamData.dWeb = ((IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
                weldInspector.BeamData.dWidth = ((IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                // Zero moment: the beam-to-beam weld carries only N and V.
                nRetVal |= weldInspector.Check(0.0, Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex])) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;
            }

            return nRetVal;
        }

        private eJointStatus checkColumn_MomentFlange(JointDesignReport Report, JointFillerData fillerData, StiffenersStrengthCheck stiffenerInspector, int nTorsorsIndex)
        {
            eJointStatus nRetVal;

            // some data
            ProfileData profileData = new ProfileData();
            Utils.setProfileData((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0], ref profileData);
            double dWeldThickness = fillerData.dWeldThicknessOnWeb;
            // Same thickness rule as in the weld check: the web value when all-around, otherwise
            // the top or bottom flange value according to the sign of the moment.
            if (fillerData.nAllAround4EndPlate == 0)
            {
                if (m_dfM[nTorsorsIndex] > 0.0)
                {
                    dWeldThickness = fillerData.dWeldThicknessOnFlangeTop;
                }
                else
                {
                    dWeldThickness = fillerData.dWeldThicknessOnFlangeBottom;
                }
            }
            double dStiffThickness = 0;
            int nNoStiff = 0;
            // The bottom stiffeners here were already mirrored by
            // setValuesForStiffenersStrengthCheck to the side opposite the tension, so they are
            // the compression-side stiffeners. Without them, thickness 0 and count 0 go into the
            // buckling inertia.
            if (stiffenerInspector.Stiffeners.bBottomStiffeners)
            {
                dStiffThickness = stiffenerInspector.Stiffeners.dThicknessBottom;
                nNoStiff = 2;
            }

            // checking
            ColumnStrengthCheck_Moment columnInspector = 
                new ColumnStrengthCheck_Moment(EC3Joints.MomentEndPlate,
                new UnitsManager(m_joint.Units), Report, m_DesignSystem, 
                profileData, m_MainBeamMaterial, m_PlateMaterial);
            columnInspector.BeamFlangeThickness = m_dSecBeamFlangeThick;
            columnInspector.BeamHeight = m_dSecBeamHeight;
            columnInspector.FlangeWeldThickness = dWeldThickness;
            columnInspector.PlateThickness = fillerData.dPlateThickness;
            columnInspector.StiffenerInspector = stiffenerInspector;
            // The buckling inertia uses the main profile's H and tw from ProfileData, DATAITEM_4
            // of the secondary profile, the web plate thickness and count, the stiffener width,
            // the compression stiffener data and the stiffener yield strength.
            columnInspector.BucklingMomentOfInertia = Utils.getInertialMoment4Buckling(profileData.H, profileData.tw,
                                          ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_4),// thickness
                                          stiffenerInspector.Stiffeners.dThicknessWebPl, stiffenerInspector.Stiffeners.nNoWebPl,
                                          stiffenerInspector.Stiffeners.dWidth,
                                          dStiffThickness, nNoStiff, m_StiffenerMaterial.Fy);

            // The moment magnitude and the projected N are checked.
            nRetVal = columnInspector.Check(Math.Abs(m_dfM[nTorsorsIndex]), m_dfN_proj[nTorsorsIndex]) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;

            return nRetVal;
        }

        /// <summary>
        /// Rotational stiffness of the moment flange joint. It reuses the bolt check results passed
        /// in and computes a bolt elongation length. For a negative moment it mirrors the rows the
        /// same way checkBolts_MomentFlange does, restoring them before it returns.
        /// </summary>
        private eJointStatus checkRotationalStiffness(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, 
                                                      StiffenersStrengthCheck stiffenerInspector, 
                                                      double[] dBeffTrWc, double[] dLeffMin_col, double[] dLeffMin_plate, 
                                                      double dM_col, double dM_plate, double dMx_plate, double[] dFtrRd, int nTorsorsIndex)
        {
            eJointStatus nRetVal;

            // some data
            ProfileData profileData = new ProfileData();
            Utils.setProfileData((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0], ref profileData);
            double dWeldThickness = fillerData.dWeldThicknessOnWeb;
            if (fillerData.nAllAround4EndPlate == 0)
            {
                if (m_dfM[nTorsorsIndex] > 0.0)
                {
                    dWeldThickness = fillerData.dWeldThicknessOnFlangeTop;
                }
                else
                {
                    dWeldThickness = fillerData.dWeldThicknessOnFlangeBottom;
                }
            }
            double dBoltHeadThickness, dBoltNutThickness, dBoltWasherExternalThickness;
            Utils.getBoltThicknesses(fillerData.sBoltsStandard, fillerData.sBoltsMaterial, BoltPattern.BoltDiameter,
                                     out dBoltHeadThickness, out dBoltNutThickness, out dBoltWasherExternalThickness);

            double dBeamSidePlateWeb = 0;
            bool nMainRotated;
            Utils.isMainBeamRotated((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0],
                (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1], out nMainRotated);
            if (nMainRotated)
            {
                dBeamSidePlateWeb = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
            }
            else
            {
                dBeamSidePlateWeb = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);
            }
            // The elongation length is plate + main beam part + clearance + head + half nut + half
            // washer, plus the reinforcement plate when present. For example, 20 + 15 + 0 + 13 +
            // 16 / 2 + 3 / 2 = 57.5, or 67.5 with a 10 mm reinforcement plate.
            double dBoltElongation = fillerData.dPlateThickness + dBeamSidePlateWeb + fillerData.dPlateClearance
                                   + dBoltHeadThickness + dBoltNutThickness / 2.0 + dBoltWasherExternalThickness / 2.0;
            if (fillerData.bReinfPlates)
            {
                dBoltElongation += fillerData.dReinfThickness;
            }

            double dBottomBoltOffset = 0;
            bool bMirror = false;
            // With the rows mirrored, the tension side sits at the top. For a negative moment the
            // offset passed as the bottom one is therefore the distance on the original top side;
            // for a positive moment it is the original bottom distance.
            if (m_dfM[nTorsorsIndex] < 0)
            {// tension for bottom bolts
                dBottomBoltOffset = getVerticalDistBtwPlateAndSecBeam(fillerData, BoltPattern, true);
                bMirror = true;

                Array.Reverse(BoltPattern.IntermedDistRows);// reverse column distances to easily calculate distances vs. bolt row placement
            }
            else
            {// tension for top bolts, as in positive moment case
                dBottomBoltOffset = getVerticalDistBtwPlateAndSecBeam(fillerData, BoltPattern, false);
            }

            // rotational stiffness
            RotationalStiffnessCheck rotStiffnessInspector = new RotationalStiffnessCheck(this,
                EC3Joints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                BoltPattern, profileData, m_PlateMaterial, m_SecBeamMaterial);
            rotStiffnessInspector.BoltVerticalBottomOffset = dBottomBoltOffset;
            rotStiffnessInspector.BeamFlangeThickness = m_dSecBeamFlangeThick;
            rotStiffnessInspector.BeamHeight = m_dSecBeamHeight;
            rotStiffnessInspector.FlangeWeldThickness = dWeldThickness;
            rotStiffnessInspector.PlateThickness = fillerData.dPlateThickness;
            rotStiffnessInspector.BeffTrWc = dBeffTrWc;
            rotStiffnessInspector.MinLeff_col = dLeffMin_col;
            rotStiffnessInspector.MinLeff_plate = dLeffMin_plate;
            rotStiffnessInspector.M_col = dM_col;
            rotStiffnessInspector.M_plate = dM_plate;
            rotStiffnessInspector.Mx_plate = dMx_plate;
            rotStiffnessInspector.FtrRd = dFtrRd;
            rotStiffnessInspector.BoltElongation = dBoltElongation;
            rotStiffnessInspector.BoltStandard = fillerData.sBoltsStandard;
            rotStiffnessInspector.BoltMaterial = fillerData.sBoltsMaterial;
            // The outer bolt counts are swapped the same way, so index 0 is always the tension
            // side.
            rotStiffnessInspector.NumberOfOuterBolts[0] = bMirror ? m_nNoBottomBolts : m_nNoTopBolts;
            rotStiffnessInspector.NumberOfOuterBolts[1] = bMirror ? m_nNoTopBolts : m_nNoBottomBolts;
            rotStiffnessInspector.StiffenerInspector = stiffenerInspector;
            rotStiffnessInspector.SecBeamMomentOfInertia = Utils.getMomentOfInertia(((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType());
            rotStiffnessInspector.SecBeamLength = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).SystemlineLength;
            // The diagram goes to the module output name plus .jpg. AddJointPicture appends "1"
            // before its extension, so the two files have different names.
            rotStiffnessInspector.DiagramOutputPath = m_joint.GetModuleOutputFileName((INodeStressAppModule)this) + ".jpg";//fullpath
            nRetVal = rotStiffnessInspector.Check(m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], Math.Abs(m_dfM[nTorsorsIndex])) == eSeverityEC3Annex.eOK ? eJointStatus.JOINT_DESIGN_CONNECTION_OK : eJointStatus.JOINT_DESIGN_CONNECTION_NOT_OK;

            if (bMirror)
            {
                Array.Reverse(BoltPattern.IntermedDistRows);// reverse column distances to easily calculate distances vs. bolt row placement
            }

            return nRetVal;
        }
      

        #endregion // local functions

        #region // local functions

        /// <summary>
        /// Builds the stiffener inspector for one case and hands it back through the ref argument.
        /// The lengths come from getStiffenerData when either the top or the bottom stiffener type
        /// is non-zero; otherwise only the width is computed and the lengths stay 0. Top and bottom
        /// data are swapped when the moment is not positive, so "top" always means the tension
        /// side, as in the bolt and stiffness checks.
        /// </summary>
        private void setValuesForStiffenersStrengthCheck(JointDesignReport Report, JointFillerData fillerData, ref StiffenersStrengthCheck stiffenerInspector, int nTorsorsIndex)
        {
            stiffenerInspector = new StiffenersStrengthCheck(
            EC3Joints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem, m_MainBeamMaterial);

            double dStiffLenTOP = 0;
            double dStiffLenBOTTOM = 0;
            double dStiffWidth = 0;
            bool bFullStiffenerTop = true;
            bool bFullStiffenerBottom = true;

            if (fillerData.nStiffenerTop != 0 || fillerData.nStiffenerBottom != 0)
            {
                getStiffenerData(fillerData, out dStiffLenTOP, out dStiffLenBOTTOM, out dStiffWidth,
                    out bFullStiffenerTop, out bFullStiffenerBottom);
            }
            else
            {
                double proftyp_1 = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_2),
                       tw_1 = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
                // Free flange outstand of the main profile, (DATAITEM_2 - DATAITEM_3) / 2; for
                // example, (300 - 11) / 2 = 144.5.
                dStiffWidth = (proftyp_1 - tw_1) / 2;
            }

            // set values
            if (m_dfM[nTorsorsIndex]  > 0.0) // tension at top
            {
                // M > 0 keeps the sides as they are, while zero or a negative moment swaps them. A
                // stiffener counts as present only when its type code is 1.
                stiffenerInspector.Stiffeners.bTopStiffeners = fillerData.nStiffenerTop == 1;
                stiffenerInspector.Stiffeners.bBottomStiffeners = fillerData.nStiffenerBottom == 1;
                stiffenerInspector.Stiffeners.dThicknessTop = fillerData.dStiffenerTopThickness;
                stiffenerInspector.Stiffeners.dThicknessBottom = fillerData.dStiffenerBottomThickness;
                stiffenerInspector.Stiffeners.dWidth = dStiffWidth;
                stiffenerInspector.Stiffeners.dLengthTop = dStiffLenTOP;
                stiffenerInspector.Stiffeners.dLengthBottom = dStiffLenBOTTOM;
                stiffenerInspector.Stiffeners.bFullTopStiffener= bFullStiffenerTop;
                stiffenerInspector.Stiffeners.bFullBottomStiffener = bFullStiffenerBottom;
            }
            else
            {// tension at bottom
                stiffenerInspector.Stiffeners.bTopStiffeners = fillerData.nStiffenerBottom == 1;
                stiffenerInspector.Stiffeners.bBottomStiffeners = fillerData.nStiffenerTop == 1;
                stiffenerInspector.Stiffeners.dThicknessTop = fillerData.dStiffenerBottomThickness;
                stiffenerInspector.Stiffeners.dThicknessBottom =  fillerData.dStiffenerTopThickness;
                stiffenerInspector.Stiffeners.dWidth = dStiffWidth;
                stiffenerInspector.Stiffeners.dLengthTop = dStiffLenBOTTOM; 
                stiffenerInspector.Stiffeners.dLengthBottom = dStiffLenTOP;
                stiffenerInspector.Stiffeners.bFullTopStiffener = bFullStiffenerBottom;
                stiffenerInspector.Stiffeners.bFullBottomStiffener = bFullStiffenerTop;
            }
            
            // The corner finish uses one size for both the straight and the diagonal stiffeners,
            // and 0 when no finish is chosen.
            if (fillerData.nCornerFinish != 0)
            {
                stiffenerInspector.Stiffeners.dCornerSize      = fillerData.dCornerFinishSize;
                stiffenerInspector.Stiffeners.dCornerSizeDiag  = fillerData.dCornerFinishSize;
            }
            else
            {
                stiffenerInspector.Stiffeners.dCornerSize = 0;
                stiffenerInspector.Stiffeners.dCornerSizeDiag = 0;
            }

            // The thicker of the two stiffener welds is used for both.
            stiffenerInspector.Stiffeners.dWeldThickness = Math.Max(fillerData.dWeldThickStiffFlange, fillerData.dWeldThickStiffWeb);

            stiffenerInspector.Stiffeners.nNoSeams = 1;
            // Two seams when either weld type code exceeds 1000. With readFillerData's default of
            // 1011 for both codes, a joint without those parameters gets two seams.
            if (fillerData.nWeldTypeStiffFlange > 1000 || fillerData.nWeldTypeStiffWeb > 1000)
            {
                stiffenerInspector.Stiffeners.nNoSeams = 2;
            }

            stiffenerInspector.Stiffeners.mMaterial = m_StiffenerMaterial;

            // diagonal stiffeners
            stiffenerInspector.Stiffeners.bDiagStiffeners = (fillerData.nStiffenerSloped != 0);
            // The diagonal data is copied whether or not a diagonal stiffener exists. The diagonal
            // counts as full length when LengthSloped is 0.
            stiffenerInspector.Stiffeners.dWeldThicknessDiag = fillerData.dSlopedStiffenerWeld;
            stiffenerInspector.Stiffeners.dThicknessDiag = fillerData.dThicknessSloped;
            stiffenerInspector.Stiffeners.dLengthDiag = fillerData.dValueSloped;
            stiffenerInspector.Stiffeners.bFullDiagStiffener = (fillerData.nLengthSloped == 0);
            // The diagonal counts as in tension unless type 2 meets a positive moment or type 1 a
            // negative one. For example, type 1 with M = +40 stays in tension, while type 1 with M
            // = -40 does not; at zero moment it stays true.
            stiffenerInspector.Stiffeners.bTensionDiagStiffener = true;
            if (m_dfM[nTorsorsIndex] > 0 && fillerData.nStiffenerSloped == 2)
            {
                stiffenerInspector.Stiffeners.bTensionDiagStiffener = false;
            }
            else if (m_dfM[nTorsorsIndex] < 0 && fillerData.nStiffenerSloped == 1)
            {
                stiffenerInspector.Stiffeners.bTensionDiagStiffener = false;
            }

            // Looks at the created objects in order and stops at the first whose role name is
            // Weld#13 to Weld#18. Any IsCombiWelding result other than -1 gives the diagonal
            // stiffener two seams; with no match it keeps one.
            int ncombi = 1;
            int combiIndex = -1;
            for (int i = 0; i < ((IAstObjectsArr)m_joint.CreatedObjects).Count; i++)
            {
                if (((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#13"
                    || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#14" 
                    || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#15" 
                    || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#16" 
                    || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#17" 
                    || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#18" )
                {
                    combiIndex = ((IWeld)((IAstObjectsArr)m_joint.CreatedObjects)[i]).IsCombiWelding();
                    break;
                }
            }
            if (combiIndex != -1) ncombi = 2;
            stiffenerInspector.Stiffeners.nNoSeamsDiag = ncombi;

            // The angle is computed only when a diagonal stiffener exists; otherwise it is 0.
            if (stiffenerInspector.Stiffeners.bDiagStiffeners)
            {
                double dAlpha;
                getSlopedStiffData(out dAlpha);
                stiffenerInspector.Stiffeners.dAlphaDiag = dAlpha;
            }
            else
            {
                stiffenerInspector.Stiffeners.dAlphaDiag = 0;
            }

            // web plates
            stiffenerInspector.Stiffeners.bWebPlates = fillerData.nWebDoubler != 0;
            // The sizes come from getWebDblData, which reads the joint parameters again instead of
            // using fillerData. The inspector's plate width receives the doubler height.
            if (fillerData.nWebDoubler != 0)
            {
                double dWDHeight, dWDLength, dWDThickness;
                int nNoWebDbl;
                getWebDblData(fillerData, out dWDHeight, out dWDLength, out dWDThickness, out nNoWebDbl);

                stiffenerInspector.Stiffeners.nNoWebPl = nNoWebDbl;
                stiffenerInspector.Stiffeners.dLengthWebPl = dWDLength;
                stiffenerInspector.Stiffeners.dWidthWebPl = dWDHeight;
                stiffenerInspector.Stiffeners.dThicknessWebPl = dWDThickness;
                stiffenerInspector.Stiffeners.dWeldThicknessWebPl = fillerData.dWebDoublerWeldThick;

                // Used when no matching weld object is found. ANG does not count as a butt weld,
                // so bButtWeldWebPl then stays false.
                eWeldType nType = eWeldType.WELD_TYPE_ANG;
                
                ncombi = 1;
                combiIndex = -1;
                // The first created object with a role from Weld#22 to Weld#29 decides two things.
                // Its combi result gives the seam count, and its main seam type decides butt
                // welding; when the main seam type is NONE, the additional seam type decides
                // instead.
                for (int i = 0; i < ((IAstObjectsArr)m_joint.CreatedObjects).Count; i++)
                {
                    if (((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#22"
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#23"
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#24"
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#25"
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#26"
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#27"
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#28"
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[i].RoleObject).Name.ToString() == "Weld#29")
                    {
                        combiIndex = ((IWeld)((IAstObjectsArr)m_joint.CreatedObjects)[i]).IsCombiWelding();

                        nType = ((IWeld)((IAstObjectsArr)m_joint.CreatedObjects)[i]).GetWeldType(eWeldSeam.WELD_SEAM_MAIN);
                        if (nType != eWeldType.WELD_TYPE_NONE)
                        {
                            break;
                        }
                        nType = ((IWeld)((IAstObjectsArr)m_joint.CreatedObjects)[i]).GetWeldType(eWeldSeam.WELD_SEAM_ADDITIONAL);
                        break;
                    }
                }
                if (combiIndex != -1) ncombi = 2;

                stiffenerInspector.Stiffeners.nNoSeamsWebPl = ncombi;
                // The weld counts as a butt weld when its type is neither ANG nor the value 1011.
                stiffenerInspector.Stiffeners.bButtWeldWebPl = (nType != eWeldType.WELD_TYPE_ANG && (int)nType != 1011);
            }

        }

        //
        // Function: getWebDblData
        // This function gets the data from joint fillers (v32) (old stiffeners dialog v31).
        //
        // Arguments: width, length, thickness
        private void getWebDblData(JointFillerData fillerData, out double dHeight, out double dLength, out double dThick, out int nNoWebDbl)
        {
            // Starts with zero size and one plate, so an unrecognised WebDoubler value leaves the
            // thickness at 0.
            dHeight = 0;
            dLength = 0;
            dThick = 0;
            nNoWebDbl = 1;

            IProfType mainProfType = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType();
            double dTW = mainProfType.getGeometricalData(eProfCommonData.DATAITEM_5);//TW
            double dH = mainProfType.getGeometricalData(eProfCommonData.DATAITEM_1);//H
            double dTF = mainProfType.getGeometricalData(eProfCommonData.DATAITEM_4);//TF
            // Length limit from the main profile, using DATAITEM_1, _4 and _5 in the roles of H,
            // TF and TW as labelled: 300 - 2*19 - 2*11 = 240.
            double dLengthMax = dH - 2 * dTF - 2 * dTW;

            double dSecBeamTW = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);

            // WebDoubler is read from the joint here, not taken from fillerData; both read the
            // same parameter.
            int nWebDoubler = (int)Utils.getJointParameter(m_joint, "WebDoubler", 0);// Radio button of the Web Doubler
            // length
            int nLengthType = (int)Utils.getJointParameter(m_joint, "WDLength", 0);// Check button -- Not Specified base
            double dLengthOffset1 = (double)Utils.getJointParameter(m_joint, "WDLengthOffset1", 0.0);
            double dLengthOffset2 = (double)Utils.getJointParameter(m_joint, "WDLengthOffset2", 0.0);
            double dLengthFull = (double)Utils.getJointParameter(m_joint, "WDLengthValue", dLengthMax);
            // height
            double dHeightMax = m_dSecBeamHeight - fillerData.dThicknessBottom - fillerData.dThicknessTop;
            // The height limit is the cut-end secondary beam height minus the bottom and top
            // stiffener thicknesses taken from fillerData.
            int nHeightType = (int)Utils.getJointParameter(m_joint, "WDHeight", 0);// Check button -- Not Specified base
            double dHeightOffset1 = (double)Utils.getJointParameter(m_joint, "WDHeightOffset1", 0.0);
            double dHeightOffset2 = (double)Utils.getJointParameter(m_joint, "WDHeightOffset2", 0.0);
            double dHeightFull = (double)Utils.getJointParameter(m_joint, "WDHeightValue", dHeightMax);
            double dThick1 = (double)Utils.getJointParameter(m_joint, "WDThickness1", 8.0);
            double dThick2 = (double)Utils.getJointParameter(m_joint, "WDThickness2", 8.0);

            // Mode 0 uses the limit, and 1 uses the limit minus both offsets, for example 370 - 20
            // - 30 = 320. Any other value uses the explicit value, whose default is the limit. The
            // length follows the same three modes.
            if (nHeightType == 0)
            {
                dHeight = dHeightMax;
            }
            else if (nHeightType == 1)
            {
                dHeight = dHeightMax - dHeightOffset1 - dHeightOffset2;
            }
            else
            {
                dHeight = dHeightFull;
            }

            if (nLengthType == 0)
            {
                dLength = dLengthMax;
            }
            else if (nLengthType == 1)
            {
                dLength = dLengthMax - dLengthOffset1 - dLengthOffset2;
            }
            else
            {
                dLength = dLengthFull;
            }

            int nWebDbl = nWebDoubler;
            // 1 and 2 take that doubler's thickness. 3 means both plates: the count becomes two
            // and the thinner thickness is used for the check.
            switch (nWebDbl)
            {
                case 1:
                    dThick = dThick1;
                    break;
                case 2:
                    dThick = dThick2;
                    break;
                case 3:
                    dThick = Math.Min(dThick1, dThick2);   // weakest part
                    nNoWebDbl = 2;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Angle of the diagonal stiffener against the Z axis of the cut at the main beam, folded
        /// into 0..pi/2. It finds the secondary beam's top and bottom on the cut plane, moves each
        /// inward by half a stiffener thickness and extends each across the main beam's clear
        /// depth. The angle is then measured on the diagonal between a top point and a bottom
        /// point. With fewer than two section points the angle stays 0.
        /// </summary>
        private void getSlopedStiffData(out double dAngle)
        {
            dAngle = 0;

            IBeam mainBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0];
            IBeam secBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1];

            ICS3d csMainStart = null, csMainEnd = null;
            eBeamEnd nMainBeamAtStart = default(eBeamEnd), nMainBeamAtEnd = default(eBeamEnd);
            // Secondary beam direction, reversed when getCutOuterCS reports the main beam at the
            // secondary beam's start.
            IVector3d vMovementDir = secBeam.PhysicalCSMid.XAxis;
            secBeam.getCutOuterCS(true, mainBeam, ref csMainStart, ref csMainEnd,
                                  ref nMainBeamAtStart, ref nMainBeamAtEnd);
            if (nMainBeamAtStart == eBeamEnd.radioButtonAt1_1_1)
            {
                vMovementDir.Multiply(-1);
            }

            // get plate directions
            IVector3d vPlTopDir, vPlNorm, vPlSideDir;
            getPlateDirections(mainBeam, secBeam,
                out vPlTopDir, out vPlNorm, out vPlSideDir);

            // Plane of the cut at the main beam, through the cut origin with the cut Z axis as its
            // normal; the section points are projected onto it.
            IPlane plateTopPointPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
            plateTopPointPlane.CreateFromPointAndNormal(csMainStart.Origin, csMainStart.ZAxis);

            // local variable
            IPoint3dArray pPoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            // First tries to intersect the secondary beam's outer body with a line along its Z
            // axis through its mid origin. If the modeler throws, the catch block builds the two
            // points at plus and minus half of DATAITEM_1 along that axis instead.
            try
            {
                // inspect the left plate point
                ILine3d pProjLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                pProjLine.CreateFromVectorAndPoint(secBeam.PhysicalCSMid.Origin, secBeam.PhysicalCSMid.ZAxis);// ok for rectangle, circle, I,U,T(web),channel(web) section

                IAstModeler pMainModeler = secBeam.getAstModeler(eBodyContext.Outer);
                pPoints = pMainModeler.intersectWithLine(pProjLine);
            }
            catch (Exception)
            {
                // get the projection point direct. Projection direct/sect line. Return 2 pts.
                pPoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                double dProfileHeight = secBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_1);
                IPoint3d pCenter = secBeam.PhysicalCSMid.Origin;
                IVector3d vRotDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                vRotDir = secBeam.PhysicalCSMid.ZAxis;
                vRotDir.Normalize();
                vRotDir.Multiply(+dProfileHeight / 2.0);
                pCenter.Add(vRotDir);
                pPoints.Add(pCenter);

                pCenter = secBeam.PhysicalCSMid.Origin;
                vRotDir.Normalize();
                vRotDir.Multiply(-dProfileHeight / 2.0);
                pCenter.Add(vRotDir);
                pPoints.Add(pCenter);
            }

            if (pPoints.Count > 1)
            {
                // Points are sorted along the plate top direction. The first and last are taken as
                // the top and bottom and then projected onto the cut plane along the secondary
                // beam axis.
                Utils.SortPoints(ref pPoints, vPlTopDir);
                IPoint3d pTopPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass(),
                         pBottomPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                pTopPt.setFrom(pPoints[0]);
                pBottomPt.setFrom(pPoints[(pPoints.Count - 1)]);

                pTopPt.Project(plateTopPointPlane, secBeam.PhysicalCSMid.XAxis);
                pBottomPt.Project(plateTopPointPlane, secBeam.PhysicalCSMid.XAxis);

                // flange thickness of the secondary beam
                double dTF = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);//TF

                // stiffeners thickness
                double dStiffThickTop = (double)Utils.getJointParameter(m_joint, "ThicknessTop", dTF);
                // When the parameters are absent, the stiffener thicknesses default to DATAITEM_4
                // of the secondary profile.
                double dStiffThickBottom = (double)Utils.getJointParameter(m_joint, "ThicknessBottom", dTF);

                int nHorOffsetTop = (int)Utils.getJointParameter(m_joint, "HorizontalTop", 0);
                int nHorOffsetBottom = (int)Utils.getJointParameter(m_joint, "HorizontalBottom", 0);

                // Compute the offset the for stiffener
                double dAngle2 = Math.Sin(vPlTopDir.GetAngle(vMovementDir));
                // Sine of the angle between the plate top direction and the beam direction. Below
                // 1e-6 it is replaced by 1, so the later division stays finite. For example, 60
                // degrees gives 0.866, and a clear depth of 262 becomes 262 / 0.866 ≈ 302.5.
                if (Math.Abs(dAngle2) < 0.000001)
                {
                    dAngle2 = 1;
                }
                // Top
                vPlTopDir.Normalize();
                // The bottom point moves up by half the bottom stiffener thickness and the top
                // point down by half the top thickness. The final multiply reverses the vector
                // again, but it is not used after that.
                vPlTopDir.Multiply(dStiffThickBottom / 2.0);
                pBottomPt.Add(vPlTopDir);

                vPlTopDir.Normalize();
                vPlTopDir.Multiply(-dStiffThickTop / 2.0);
                pTopPt.Add(vPlTopDir);
                vPlTopDir.Multiply(-1);
                
                // modify this points from outer face to web and flange web
                IPoint3d pWebTopPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                IPoint3d pWebBottomPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                pWebTopPt.setFrom(pTopPt);
                pWebBottomPt.setFrom(pBottomPt);

                double dBeamH = mainBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_1);
                double dBeamTf = mainBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);
                // Clear depth of the main beam between its flanges, DATAITEM_1 - 2 * DATAITEM_4.
                double dMaximalLength = dBeamH - 2 * dBeamTf;
                double dMaximalLength2 = dMaximalLength;
                IVector3d vAux;

                // A horizontal flag of 0 moves the point against the beam direction by the clear
                // depth divided by the sine above. Any other value moves it along the cut Z axis
                // by the unscaled clear depth.
                if (nHorOffsetTop == 0)
                {
                    vAux = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                    vAux.setFrom(vMovementDir);
                    dMaximalLength *= 1 / dAngle2;
                    vAux.Normalize();
                    vAux.Multiply(-dMaximalLength);
                    pWebTopPt.Add(vAux);
                }
                else
                {
                    IVector3d vVertOffsetTop = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                    vVertOffsetTop.setFrom(csMainStart.ZAxis);
                    vVertOffsetTop.Normalize();
                    vVertOffsetTop.Multiply(dMaximalLength);
                    pWebTopPt.Add(vVertOffsetTop);
                }

                if (nHorOffsetBottom == 0)
                {
                    vAux = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                    vAux.setFrom(vMovementDir);
                    dMaximalLength2 *= 1 / dAngle2;
                    vAux.Normalize();
                    vAux.Multiply(-dMaximalLength2);
                    pWebBottomPt.Add(vAux);
                }
                else
                {
                    IVector3d vVertOffsetBottom = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                    vVertOffsetBottom.setFrom(csMainStart.ZAxis);
                    vVertOffsetBottom.Normalize();
                    vVertOffsetBottom.Multiply(dMaximalLength2);
                    pWebBottomPt.Add(vVertOffsetBottom);
                }

                pTopPt.Subtract(pWebTopPt);

                IVector3d vAB = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                // StiffenerSloped 1 measures from the bottom web point to the top point; any other
                // value measures from the bottom point to the top web point.
                int ndiag = (int)Utils.getJointParameter(m_joint, "StiffenerSloped", 0);// None, Left, or Right
                if (ndiag == 1)
                    vAB = pTopPt.Subtract(pWebBottomPt);
                else
                    vAB = pWebTopPt.Subtract(pBottomPt);

                // Angle to the cut Z axis, folded so that 2.4 rad becomes pi - 2.4 ≈ 0.74 rad.
                dAngle = vAB.GetAngle(csMainStart.ZAxis);

                if (dAngle > Math.PI / 2.0)
                {
                    dAngle = Math.PI - dAngle;
                }
            }
        }

        /// <summary>
        /// Lengths and width of the stiffeners on the main beam. The lengths start as the given
        /// ValueTop and ValueBottom. A side's length is derived from the clear depth of the main
        /// profile only when its value is below 1e-5 and its type is not 4. The full-length flags
        /// end false for half and three-quarter types and true for any other type.
        /// </summary>
        private void getStiffenerData(JointFillerData fillerData, out double dStiffLenTOP, out double dStiffLenBOTTOM, out double dStiffWidth
                , out bool bFullLengthTOP, out bool bFullLengthBOTTOM)
        {
                                            
                bFullLengthTOP = true;
                bFullLengthBOTTOM = true;

                dStiffLenTOP = fillerData.dValueTop;
                dStiffLenBOTTOM = fillerData.dValueBottom;
                dStiffWidth = 0;

                IBeam pColBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0];
                IBeam pOtherBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1];

                double dProfTyp2 = pColBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                double dProfTyp3 = pColBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
                
                // Outstand width of the main profile, (DATAITEM_2 - DATAITEM_3) / 2.
                dStiffWidth = (dProfTyp2 - dProfTyp3) / 2.0;

                // geometrical stiffener data
                double dStiffGap = Utils.getDefaultDBL("C0_StiffenerFlangeGap");// from defaults table!

                IBeam pOtherProject = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0];

                // The stiffener gap comes from the defaults table and is removed once for each
                // flange the stiffener reaches. Depth and flange thickness here come from input
                // object 0, the same beam as pColBeam.
                double dProfTyp = pOtherProject.getProfType().getGeometricalData(eProfCommonData.DATAITEM_1);
                double dProfTF = pOtherProject.getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);
                double dProfTyp2_2 = dProfTyp;
                double dProfTF2_2 = dProfTF;

                // Save the old profile data
                double angleOldDir = pColBeam.PhysicalCSMid.XAxis.GetAngle(pOtherBeam.PhysicalCSMid.XAxis);
                double angleXZ = pColBeam.PhysicalCSMid.YAxis.GetAngle(pOtherBeam.PhysicalCSMid.YAxis);// aux variable to know if xz has not been rotated
                // When the two beams' Y axes are parallel (angle 0 or 2pi within 1e-4), the depth
                // and flange thickness are divided by the sine of the angle between the beam axes,
                // folded to at most pi/2; a sine under 1e-6 counts as 1. dProfTyp2_2 and
                // dProfTF2_2 keep the unscaled values.
                if (Math.Abs(angleXZ) < 0.0001 || Math.Abs(2 * Math.PI - angleXZ) < 0.0001)
                {
                    angleOldDir = Math.Min(Math.Abs(angleOldDir), Math.Abs(Math.PI - angleOldDir));
                    double dSin = Math.Sin(angleOldDir);
                    if (Math.Abs(dSin) < 0.000001)
                    {
                        dSin = 1;
                    }
                    dProfTyp *= (1 / dSin);
                    dProfTF *= (1 / dSin);
                }

                // Reference lengths of a full stiffener with a gap at both flanges, scaled and
                // unscaled; for example, 300 - 2*15 - 2*5 = 260.
                double dLim = dProfTyp - 2 * dProfTF - 2 * dStiffGap;// for non-rotated beam
                double dLim2 = dProfTyp2_2 - 2 * dProfTF2_2 - 2 * dStiffGap;

                // Derivation runs only when at least one given length is missing (below 1e-5) and
                // the two types are not both 4.
                if (fillerData.dValueTop < 0.00001 || fillerData.dValueBottom < 0.00001)
                {// custom stiffener length
                    if (fillerData.nStiffenerTop != 4 || fillerData.nStiffenerBottom != 4)
                    {// not outer op-bottom
                        if (fillerData.dValueTop < 0.00001 && fillerData.nStiffenerTop != 4)
                        {// available length for the case
                            // A horizontal flag of 0 uses the scaled depth, and any other value
                            // the unscaled one. Types 1, 2 and 3 take all, half and three quarters
                            // of the clear depth.
                            if (fillerData.nHorizontalTop == 0)
                            {
                                switch (fillerData.nStiffenerTop)
                                {
                                    case 1://full top stiffener
                                        dStiffLenTOP = dProfTyp - 2 * dProfTF;
                                        break;
                                    case 2://half  top stiffener
                                        dStiffLenTOP = (dProfTyp - 2 * dProfTF) / 2.0;
                                        break;
                                    case 3://3/4th top stiffener
                                        dStiffLenTOP = (dProfTyp - 2 * dProfTF) * 3.0 / 4.0;
                                        break;
                                    default:
                                        break;
                                }
                            }
                            else
                            {
                                switch (fillerData.nStiffenerTop)
                                {
                                    case 1://full top stiffener
                                        dStiffLenTOP = dProfTyp2_2 - 2 * dProfTF2_2;
                                        break;
                                    case 2://half  top stiffener
                                        dStiffLenTOP = (dProfTyp2_2 - 2 * dProfTF2_2) / 2.0;
                                        break;
                                    case 3://3/4th top stiffener
                                        dStiffLenTOP = (dProfTyp2_2 - 2 * dProfTF2_2) * 3.0 / 4.0;
                                        break;
                                    default:
                                        break;
                                }
                            }

                            // Type 1 reaches both flanges and loses two gaps, and other types
                            // except 4 lose one. For example, with a clear depth of 270 and a gap
                            // of 5, type 1 gives 260, which equals dLim, and type 2 gives 135 - 5
                            // = 130.
                            if (fillerData.nStiffenerTop == 1)
                            {// the case of outer stiffener
                                dStiffLenTOP = dStiffLenTOP - 2 * dStiffGap;
                            }
                            else
                            {
                                if (fillerData.nStiffenerTop != 4)
                                {// not outer stiffener: just remove gap from column flange
                                    dStiffLenTOP = dStiffLenTOP - dStiffGap;
                                }
                            }
                        }

                        // Same rules for the bottom stiffener, using nHorizontalBottom and
                        // nStiffenerBottom.
                        if (fillerData.dValueBottom < 0.00001 && fillerData.nStiffenerBottom != 4)
                        {// available length for the case
                            if (fillerData.nHorizontalBottom == 0)
                            {
                                switch (fillerData.nStiffenerBottom)
                                {
                                    case 1://full bottom stiffener
                                        dStiffLenBOTTOM = dProfTyp - 2 * dProfTF;
                                        break;
                                    case 2://half  bottom stiffener
                                        dStiffLenBOTTOM = (dProfTyp - 2 * dProfTF) / 2.0;
                                        break;
                                    case 3://3/4th bottom stiffener
                                        dStiffLenBOTTOM = (dProfTyp - 2 * dProfTF) * 3.0 / 4.0;
                                        break;
                                    default:
                                        break;
                                }
                            }
                            else
                            {
                                switch (fillerData.nStiffenerBottom)
                                {
                                    case 1://full bottom stiffener
                                        dStiffLenBOTTOM = dProfTyp2_2 - 2 * dProfTF2_2;
                                        break;
                                    case 2://half  bottom stiffener
                                        dStiffLenBOTTOM = (dProfTyp2_2 - 2 * dProfTF2_2) / 2.0;
                                        break;
                                    case 3://3/4th bottom stiffener
                                        dStiffLenBOTTOM = (dProfTyp2_2 - 2 * dProfTF2_2) * 3.0 / 4.0;
                                        break;
                                    default:
                                        break;
                                }
                            }

                            if (fillerData.nStiffenerBottom == 1)
                            {// the case of outer stiffener
                                dStiffLenBOTTOM = dStiffLenBOTTOM - 2 * dStiffGap;
                            }
                            else
                            {
                                if (fillerData.nStiffenerBottom != 4)
                                {// not outer stiffener: just remove gap from column flange
                                    dStiffLenBOTTOM = dStiffLenBOTTOM - dStiffGap;
                                }
                            }
                        }
                    }
                }

                // now know if are full stiffener on top/bottom
                if (fillerData.nStiffenerTop == 2 || fillerData.nStiffenerTop == 3)
                {
                    // Half and three-quarter stiffeners are never full; any other type keeps the
                    // initial true.
                    bFullLengthTOP = false;
                }
                else
                {
                    if (Math.Abs(dStiffLenTOP - dLim) < 1 || Math.Abs(dStiffLenTOP - dLim2) < 1)
                    {
                        bFullLengthTOP = true;
                    }
                }

                if (fillerData.nStiffenerBottom == 2 || fillerData.nStiffenerBottom == 3)
                {
                    bFullLengthBOTTOM = false;
                }
                else
                {
                    if (Math.Abs(dStiffLenBOTTOM - dLim) < 1 || Math.Abs(dStiffLenBOTTOM - dLim2) < 1)
                    {
                        bFullLengthBOTTOM = true;
                    }
                }

        }

        //
        // Function: getBoltPattern
        // This function gets the values of the bolts pattern.
        //
        // Arguments: BoltPattern RectangularBoltPattern class, defines the geometry of the joint
        private void getBoltPattern(JointFillerData fillerData, out RectangularBoltPattern BoltPattern)
        {
            // Get bolt disposition
            int nNoRows = fillerData.nGr1Lines + fillerData.nGr2Lines;
            // Builds the RectangularBoltPattern from the layout parameters. IntermedDistRows holds
            // the top edge distance, then each gap between consecutive rows, then the bottom edge
            // distance, so it has one entry more than there are rows. The row count is the group
            // rows, plus the top rows when OutsideBolts is 1 or 3, plus the bottom rows when it is
            // 2 or 3. For example, 2 + 2 group rows with one top row gives 5.
            if (fillerData.nOutsideBolts == 1 || fillerData.nOutsideBolts == 3)
            {
                nNoRows += fillerData.nTopLines;
            }
            if (fillerData.nOutsideBolts == 2 || fillerData.nOutsideBolts == 3)
            {
                nNoRows += fillerData.nBottomLines;
            }

            // Sized to the row count, but in a non-empty pattern only count - 1 gaps are filled.
            // The last slot stays 0, and the loops below stop before it.
            double[] distBtwnRows = new double[nNoRows];

            // compute aux variable
            int nextElem = 0;
            // Span covered by the group rows. With 2 + 2 rows at 75 and a second-group start of
            // 75, it is 75 + 75 + 75 = 225.
            double dLenBothColumns = 0;
            if (fillerData.nGr1Lines != 0)
            {
                dLenBothColumns += (fillerData.nGr1Lines - 1) * fillerData.dGr1IntermedDist + fillerData.dGr2StartDistance;
            }
            dLenBothColumns += (fillerData.nGr2Lines - 1) * fillerData.dGr2IntermedDist;

            // Gap from the last top row to the first group row. It is the top start distance alone
            // when measured from the last bolt. Otherwise it is that distance plus the first
            // group's start (layout 0), or plus the centred margin, for example (400 - 225) / 2 +
            // 75 = 162.5.
            if (fillerData.nOutsideBolts == 1 || fillerData.nOutsideBolts == 3)
            {
                if (fillerData.nTopLines > 0)
                {
                    for (int i = 1; i < fillerData.nTopLines; i++)
                    {
                        distBtwnRows[nextElem++] = fillerData.dTopIntermedDist;
                    }
                    if ((fillerData.nGr1Lines + fillerData.nGr2Lines) > 0)
                    {
                        if (fillerData.nFromLastBoltTop == 1)
                        {
                            distBtwnRows[nextElem++] = fillerData.dTopStartDistance;
                        }
                        else
                        {
                            if (fillerData.nMainBoltLayout == 0)
                            {
                                if (fillerData.nGr1Lines > 0)
                                {
                                    distBtwnRows[nextElem++] = fillerData.dTopStartDistance + fillerData.dGr1StartDistance;
                                }
                                else if (fillerData.nGr2Lines > 0)
                                {
                                    distBtwnRows[nextElem++] = fillerData.dTopStartDistance + fillerData.dGr2StartDistance;
                                }
                            }
                            else
                            {
                                distBtwnRows[nextElem++] = (m_dSecBeamHeight - dLenBothColumns) / 2.0 + fillerData.dTopStartDistance;
                            }
                        }
                    }
                }
            }

            // Gaps inside group 1, then group 2's start distance as the link between the groups,
            // then the gaps inside group 2.
            if (fillerData.nGr1Lines + fillerData.nGr2Lines > 0)
            {
                for (int i = 1; i < fillerData.nGr1Lines; i++)
                {
                    distBtwnRows[nextElem++] = fillerData.dGr1IntermedDist;
                }
                if (fillerData.nGr1Lines > 0 && fillerData.nGr2Lines > 0)
                {
                    distBtwnRows[nextElem++] = fillerData.dGr2StartDistance;
                }
                for (int i = 1; i < fillerData.nGr2Lines; i++)
                {
                    distBtwnRows[nextElem++] = fillerData.dGr2IntermedDist;
                }
            }

            // Gap to the first bottom row. It is the bottom start distance alone when measured
            // from the last bolt. Otherwise it is that plus headDist, the space left below the
            // groups: height - (span + start) for layout 0, or the centred margin for any other
            // layout.
            if (fillerData.nOutsideBolts == 2 || fillerData.nOutsideBolts == 3)
            {
                if (fillerData.nBottomLines > 0)
                {
                    double headDist = 0;
                    if (fillerData.nMainBoltLayout == 0)
                    {
                        if (fillerData.nGr1Lines > 0)
                        {
                            headDist = m_dSecBeamHeight - (dLenBothColumns + fillerData.dGr1StartDistance);
                        }
                        else
                        {
                            headDist = m_dSecBeamHeight - (dLenBothColumns + fillerData.dGr2StartDistance);
                        }
                    }
                    else
                    {
                        headDist = (m_dSecBeamHeight - dLenBothColumns) / 2.0;
                    }

                    if (fillerData.nFromLastBoltBottom == 1)
                    {
                        distBtwnRows[nextElem++] = fillerData.dBottomStartDistance;
                    }
                    else
                    {
                        distBtwnRows[nextElem++] = headDist + fillerData.dBottomStartDistance;
                    }

                    for (int i = 1; i < fillerData.nBottomLines; i++)
                    {
                        distBtwnRows[nextElem++] = fillerData.dBottomIntermedDist;
                    }
                }
            }

            // Height Option
            double distBtwTopAndTopRow = 0;
            // Plate edge distances. distBtwRowFirstAndLastRow sums the filled gaps. The bottom
            // edge is mostly what remains of the plate height; for example, 400 - 225 - 75 = 100.
            double distBtwBottomAndBottomRow = 0;
            double distBtwRowFirstAndLastRow = 0;

            for (int i = 0; i < distBtwnRows.Length - 1; i++)
                distBtwRowFirstAndLastRow += distBtwnRows[i];

            // Variable height. With nTotalStartDistance 1, the layout distance is the top edge
            // distance directly. Otherwise the layout distance is converted: the first group's
            // start or the centred margin is added, or the extent of the top rows is subtracted
            // when top outside rows exist.
            if (fillerData.nPlateHeightLayout == 0)
            {// variable height
                if (fillerData.nTotalStartDistance == 1)
                {// extreme upper-lower distances
                    distBtwTopAndTopRow = fillerData.dLayoutDistance;
                    distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - fillerData.dLayoutDistance;
                }
                else
                {
                    if (fillerData.nMainBoltLayout == 0)
                    {// add internal distance
                        if (fillerData.nOutsideBolts == 0 || fillerData.nOutsideBolts == 2)
                        {
                            distBtwTopAndTopRow = fillerData.dLayoutDistance;
                            if (fillerData.nGr1Lines > 0)
                            {
                                distBtwTopAndTopRow += fillerData.dGr1StartDistance;
                            }
                            else if (fillerData.nGr2Lines > 0)
                            {
                                distBtwTopAndTopRow += fillerData.dGr2StartDistance;
                            }
                            distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                        }
                        else
                        {
                            if (fillerData.nFromLastBoltTop == 0)
                            {// add upper plate distance
                                distBtwTopAndTopRow = fillerData.dLayoutDistance;
                                if (fillerData.nTopLines > 0)
                                {
                                    distBtwTopAndTopRow -= (fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                                }
                                distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                            }
                            else
                            {// add distance from last bolt
                                distBtwTopAndTopRow = fillerData.dLayoutDistance;
                                if (fillerData.nTopLines > 0)
                                {
                                    if (fillerData.nGr1Lines > 0)
                                    {
                                        distBtwTopAndTopRow -= (fillerData.dTopStartDistance - fillerData.dGr1StartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                                    }
                                    else if (fillerData.nGr2Lines > 0)
                                    {
                                        distBtwTopAndTopRow -= (fillerData.dTopStartDistance - fillerData.dGr2StartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                                    }
                                }
                                distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                            }
                        }
                    }
                    else
                    {
                        double intOffset = 0;
                        if (fillerData.nGr1Lines > 0)
                        {
                            intOffset += ((fillerData.nGr1Lines - 1) * fillerData.dGr1IntermedDist);
                        }
                        if (fillerData.nGr1Lines > 0 && fillerData.nGr2Lines > 0)
                        {
                            intOffset += fillerData.dGr2StartDistance;
                        }
                        if (fillerData.nGr2Lines > 0)
                        {
                            intOffset += ((fillerData.nGr2Lines - 1) * fillerData.dGr2IntermedDist);
                        }
                        double dAux = (m_dSecBeamHeight - intOffset) / 2.0;

                        if (fillerData.nOutsideBolts == 0 || fillerData.nOutsideBolts == 2)
                        {
                            distBtwTopAndTopRow = fillerData.dLayoutDistance + dAux;
                            distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                        }
                        else
                        {
                            if (fillerData.nFromLastBoltTop == 0)
                            {// add upper plate distance
                                distBtwTopAndTopRow = fillerData.dLayoutDistance;
                                if (fillerData.nTopLines > 0)
                                {
                                    distBtwTopAndTopRow -= (fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                                }
                                distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                            }
                            else
                            {// add distance from last bolt
                                distBtwTopAndTopRow = fillerData.dLayoutDistance + dAux;
                                if (fillerData.nTopLines > 0)
                                {
                                    distBtwTopAndTopRow -= (fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                                }
                                distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                            }
                        }
                    }
                }
            }
            else if (fillerData.nPlateHeightLayout == 1)
            {// offsets
                // Offset layout: the two height projections are used directly as the edge
                // distances.
                distBtwTopAndTopRow = fillerData.dHeightProj1;
                distBtwBottomAndBottomRow = fillerData.dHeightProj2;
            }
            else
            {// total height & main offset
                // The plate height is rebuilt as secondary height + both projections; this change
                // stays in the method's copy of the struct. The top edge then follows from the
                // first projection by the same rules as the variable case.
                fillerData.dPlateHeight = m_dSecBeamHeight + fillerData.dHeightProj1 + fillerData.dHeightProj2;

                if (fillerData.nMainBoltLayout == 0)
                {
                    if (fillerData.nOutsideBolts == 0 || fillerData.nOutsideBolts == 2)
                    {
                        distBtwTopAndTopRow = fillerData.dHeightProj1;
                        if (fillerData.nGr1Lines > 0)
                        {
                            distBtwTopAndTopRow += fillerData.dGr1StartDistance;
                        }
                        else if (fillerData.nGr2Lines > 0)
                        {
                            distBtwTopAndTopRow += fillerData.dGr2StartDistance;
                        }
                        distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                    }
                    else
                    {
                        if (fillerData.nFromLastBoltTop == 0)
                        {// add upper plate distance
                            distBtwTopAndTopRow = fillerData.dHeightProj1;
                            if (fillerData.nTopLines > 0)
                            {
                                distBtwTopAndTopRow -= (fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                            }
                            distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                        }
                        else
                        {// add distance from last bolt
                            distBtwTopAndTopRow = fillerData.dHeightProj1;
                            if (fillerData.nTopLines > 0)
                            {
                                if (fillerData.nGr1Lines > 0)
                                {
                                    distBtwTopAndTopRow -= (fillerData.dTopStartDistance - fillerData.dGr1StartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                                }
                                else if (fillerData.nGr2Lines > 0)
                                {
                                    distBtwTopAndTopRow -= (fillerData.dTopStartDistance - fillerData.dGr2StartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                                }
                            }
                            distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                        }
                    }
                }
                else
                {
                    double intOffset = 0;
                    if (fillerData.nGr1Lines > 0)
                    {
                        intOffset += ((fillerData.nGr1Lines - 1) * fillerData.dGr1IntermedDist);
                    }
                    if (fillerData.nGr1Lines > 0 && fillerData.nGr2Lines > 0)
                    {
                        intOffset += fillerData.dGr2StartDistance;
                    }
                    if (fillerData.nGr2Lines > 0)
                    {
                        intOffset += ((fillerData.nGr2Lines - 1) * fillerData.dGr2IntermedDist);
                    }
                    double dAux = (m_dSecBeamHeight - intOffset) / 2.0;

                    if (fillerData.nOutsideBolts == 0 || fillerData.nOutsideBolts == 2)
                    {
                        distBtwTopAndTopRow = fillerData.dHeightProj1 + dAux;
                        distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                    }
                    else
                    {
                        if (fillerData.nFromLastBoltTop == 0)
                        {// add upper plate distance
                            distBtwTopAndTopRow = fillerData.dHeightProj1;
                            if (fillerData.nTopLines > 0)
                            {
                                distBtwTopAndTopRow -= (fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                            }
                            distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                        }
                        else
                        {// add distance from last bolt
                            distBtwTopAndTopRow = fillerData.dHeightProj1 + dAux;
                            if (fillerData.nTopLines > 0)
                            {
                                distBtwTopAndTopRow -= (fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist);
                            }
                            distBtwBottomAndBottomRow = fillerData.dPlateHeight - distBtwRowFirstAndLastRow - distBtwTopAndTopRow;
                        }
                    }
                }
            }

            // define the RectangularBoltPattern  class
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNoRows, 2 * fillerData.nNumberOfBoltsPerSide, fillerData.dBoltsDiameter, 2);
            // The row count passed to the constructor is distBtwnRows.Length, and the bottom edge
            // goes into the entry with that index, which is the last one. The column count is
            // twice the bolts per side. The Hole arrays are filled below for indexes 0 and 1.
            BoltPattern.IntermedDistRows[0] = distBtwTopAndTopRow;

            for (int i = 0; i < distBtwnRows.Length - 1; i++)
            {
                BoltPattern.IntermedDistRows[i + 1] = distBtwnRows[i];
            }
            BoltPattern.IntermedDistRows[distBtwnRows.Length] = distBtwBottomAndBottomRow;

            // check the alignment to gauge line
            double distToFirstCol = 0;
            // With neither beam rotated and the bolts on the gauge line, the centre distance comes
            // from the main beam's gauge lines, and the secondary width is not added to it below.
            // The out argument writes into this method's copy of fillerData.
            double distToLastCol = 0;
            bool bIsMainRotated, bIsSecRotated;
            bool bAddSecBeamWidth = true;
            Utils.isMainBeamRotated((IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[0], 
                (IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1], out bIsMainRotated);
            Utils.isMainBeamRotated((IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1],
                (IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[0], out bIsSecRotated);
            if ((false== bIsMainRotated) && (false== bIsSecRotated)
                && (1 == fillerData.nBoltsOnGaugeLine))
            {
                Utils.GetGaugeLinesDist((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0],
                    out fillerData.dCenterDistance, false);
                bAddSecBeamWidth = false;
            }

            // Layout 0 centres the group on the plate width and shifts it by the offset. For
            // example, (200 - 100) / 2 = 50 at each side with one bolt per side, and an offset of
            // 10 gives 40 on the left and 60 on the right.
            if (fillerData.nPlateWidthLayout == 0)
            {
                distToFirstCol = (fillerData.dPlateWidth - (fillerData.dCenterDistance + (fillerData.nNumberOfBoltsPerSide - 1) * fillerData.dIntermediateDistance)) / 2.0 - fillerData.dOffsetFromCenter;
                distToLastCol = (fillerData.dPlateWidth - (fillerData.dCenterDistance + (fillerData.nNumberOfBoltsPerSide - 1) * fillerData.dIntermediateDistance)) / 2.0 + fillerData.dOffsetFromCenter;
            }
            else if (fillerData.nPlateWidthLayout == 1)
            {// offsets
                // Offsets from the secondary width: width / 2 + projection - half the centre
                // distance - the outer bolt spacing, then the centre offset is subtracted on the
                // left and added on the right. For example, 150 / 2 + 50 - 100 / 2 = 75 with one
                // bolt per side. When the main beam defines the bolts, the secondary width is
                // first added to the centre distance.
                double width = ((IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                if (fillerData.nBoltsDefinedByMainBeam == 1 && bAddSecBeamWidth)
                {// add width from connected beam
                    fillerData.dCenterDistance += width;
                }
                distToFirstCol = width / 2.0 + fillerData.dWidthProj1 - fillerData.dCenterDistance / 2.0 - (fillerData.nNumberOfBoltsPerSide - 1) * fillerData.dIntermediateDistance - fillerData.dOffsetFromCenter;
                distToLastCol = width / 2.0 + fillerData.dWidthProj2 - fillerData.dCenterDistance / 2.0 - (fillerData.nNumberOfBoltsPerSide - 1) * fillerData.dIntermediateDistance + fillerData.dOffsetFromCenter;
            }
            else
            {// total width & main offset
                // The projections become the edge distances directly; the centre distance may
                // still grow by the secondary width, as in the offset layout.
                double width = ((IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                if (fillerData.nBoltsDefinedByMainBeam == 1 && bAddSecBeamWidth)
                {// add width from connected beam
                    fillerData.dCenterDistance += width;
                }
                distToFirstCol = fillerData.dWidthProj1;
                distToLastCol = fillerData.dWidthProj2;
            }

            // Column entries: left edge, n - 1 spacings, centre distance, n - 1 spacings, right
            // edge, i.e. 2n + 1 entries for n bolts per side.
            nextElem = 0;
            BoltPattern.IntermedDistCols[nextElem++] = distToFirstCol;
            for (int i = 0; i < fillerData.nNumberOfBoltsPerSide - 1; i++)// after bolts on the left side with the col dist
            {
                BoltPattern.IntermedDistCols[nextElem++] = fillerData.dIntermediateDistance;
            }
            BoltPattern.IntermedDistCols[nextElem++] = fillerData.dCenterDistance;
            for (int i = 0; i < fillerData.nNumberOfBoltsPerSide - 1; i++)// after bolts on the right side with the col dist
            {
                BoltPattern.IntermedDistCols[nextElem++] = fillerData.dIntermediateDistance;
            }
            BoltPattern.IntermedDistCols[nextElem++] = distToLastCol;

            // Holes
            for (int i = 0; i < 2; i++)
            {
                // Index 0 uses slots for SlottedPart 1 or 3, and index 1 for 2 or 3. A slot takes
                // the given length in its direction and diameter + tolerance across it. Round
                // holes take diameter + tolerance both ways, for example 20 + 2 = 22.
                if ((0 == i && (fillerData.nSlottedPart == 1 || fillerData.nSlottedPart == 3))
                    || (1 == i && (fillerData.nSlottedPart == 2 || fillerData.nSlottedPart == 3)))
                {
                    if (0 == fillerData.nSlotDirection)
                    {// horizontal
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLength;// enter length
                        BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + fillerData.dHoleTolerance;

                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffset; // send offset for vertical slotting
                        BoltPattern.Hole.VertOffset[i] = 0.0; // send offset for horizontal slotting
                    }
                    else
                    {// vertical
                        BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + fillerData.dHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSlotLength;// enter length

                        BoltPattern.Hole.HorizOffset[i] = 0.0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffset;
                    }
                }
                else
                {
                    // round holes
                    BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + fillerData.dHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + fillerData.dHoleTolerance;

                    BoltPattern.Hole.HorizOffset[i] = 0.0;
                    BoltPattern.Hole.VertOffset[i] = 0.0;
                }
            }
        }

        //
        // Function: getNumberOfOuterBolts
        // This function gets the bolt rows on column flange in an easier way.
        //
        // Arguments:
        private void getNumberOfOuterBolts(RectangularBoltPattern BoltPattern, double dTopOffset, double dBottomOffset,
            out int nNoTopBolts, out int nNoBottomBolts)
        {
            // Walking down from the top, the running distance starts with the top edge gap, and a
            // row counts while that distance does not exceed the top offset. For example, rows
            // [50, 100, 75, 75, 50] with an offset of 120: 50 counts, 150 stops, so there is one
            // top row. The bottom count walks up from the bottom edge the same way.
            nNoTopBolts = 0;
            nNoBottomBolts = 0;
            
            double dDistToVertPos = BoltPattern.IntermedDistRows[0];
            for (int i = 1; i < BoltPattern.IntermedDistRows.Length - 1; i++)// ignore first and last
            {
                if (dDistToVertPos > dTopOffset)
                {
                    break;
                }

                nNoTopBolts++;
                dDistToVertPos += BoltPattern.IntermedDistRows[i];
            }

            dDistToVertPos = BoltPattern.IntermedDistRows[BoltPattern.IntermedDistRows.Length - 1];
            for (int i = BoltPattern.IntermedDistRows.Length - 2; i > 0; i--)// ignore first and last
            {
                if (dDistToVertPos > dBottomOffset)
                {
                    break;
                }

                nNoBottomBolts++;
                dDistToVertPos += BoltPattern.IntermedDistRows[i];
            }
        }
            
        //
        // Function: getVerticalDistBtwPlateAndMainBeam
        // This function gets the distance fom the plate to the main beam's top or end.
        //
        // Arguments: bTopDist
        private double getVerticalDistBtwPlateAndMainBeam(JointFillerData fillerData, RectangularBoltPattern BoltPattern, bool bTopDist)
        {
            // Distance from a plate edge to the main beam's top or bottom. It is the
            // plate-to-secondary-beam distance minus vertOffset, the signed gap along the plate
            // top direction between the main beam's extreme point and the secondary beam's extreme
            // point. When no main beam point is found, vertOffset stays 0 and the secondary
            // distance is returned unchanged.
            double dDistBetween = getVerticalDistBtwPlateAndSecBeam(fillerData, BoltPattern, bTopDist);

            IBeam mainBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0];
            IBeam secBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1];
            IVector3d vPlTopDir, vPlNorm, vPlSideDir;
            getPlateDirections(mainBeam, secBeam,
                out vPlTopDir, out vPlNorm, out vPlSideDir);
            // For the bottom edge the top direction is reversed, so "highest" then means lowest.
            if (!bTopDist)
            {
                vPlTopDir.Multiply(-1);
            }

            // determine secondary beam line
            double vertOffset = 0.0;
            ILine3d pProjLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            IPoint3dArray arrPoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            #region get highest point
            // Extreme points of the main beam: its inner body is intersected along the top
            // direction through its mid origin. If that throws and the secondary beam is rotated
            // against the main beam, section edges at plus or minus half of DATAITEM_1 along Z or
            // DATAITEM_2 along Y are used instead, chosen by the main beam's own rotation.
            // Otherwise the beam's start and end points are used.
            try
            {
                pProjLine.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin, vPlTopDir);
                IAstModeler pMainModeler = mainBeam.getAstModeler(eBodyContext.Inner);
                arrPoints = pMainModeler.intersectWithLine(pProjLine);
            }
            catch (System.Exception)
            {
                // Ret. 3 pt. To get the highest point
                arrPoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                bool bWeak;
                bool bNArs;
                Utils.isMainBeamRotated(
                    (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0], (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1],
                    out bWeak);
                Utils.isMainBeamRotated(
                    (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1], (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0],
                    out bNArs);

                if (bNArs)
                {// the section is rotated and non-projected: two different cases depending if xx or xy is parallel to vertpos
                    double dDist = 0;
                    IVector3d vCenterDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                    if (bWeak)
                    {
                        dDist = mainBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_1);
                        vCenterDir = mainBeam.PhysicalCSMid.ZAxis;
                    }
                    else
                    {
                        dDist = mainBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                        vCenterDir = mainBeam.PhysicalCSMid.YAxis;
                    }

                    IPoint3d pPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    pPt = mainBeam.PhysicalCSMid.Origin;
                    vCenterDir.Normalize();
                    vCenterDir.Multiply(dDist / 2.0);
                    pPt.Add(vCenterDir);
                    arrPoints.Add(pPt);

                    pPt = mainBeam.PhysicalCSMid.Origin;
                    vCenterDir.Normalize();
                    vCenterDir.Multiply(-dDist / 2.0);
                    pPt.Add(vCenterDir);
                    arrPoints.Add(pPt);
                }
                else
                {// default: begin and end as prev.
                    arrPoints.Add(mainBeam.StartPoint);
                    arrPoints.Add(mainBeam.EndPoint);
                }
            }
            #endregion
            if (arrPoints.Count > 0)
            {
                // Obtain the highest value of the section at the line towards the normal
                Utils.SortPoints(ref arrPoints, vPlTopDir);
                // After sorting along the top direction, index 0 is the highest main beam point.
                IPoint3d pProjPoint = arrPoints[0];

                #region correct the highest point vs. the secondary beam' outer face through the spaces
                // get outer face of the secondary beam
                IPoint3d pSecBeamPoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                // Point on the secondary beam: its start origin when the cut is at its start,
                // otherwise its end origin. It is projected along the secondary axis onto the main
                // body, or onto the cut plane if that throws.
                ICS3d csMainStart = null, csMainEnd = null;
                eBeamEnd nMainBeamAtStart = default(eBeamEnd), nMainBeamAtEnd = default(eBeamEnd);
                secBeam.getCutOuterCS(true, mainBeam, ref csMainStart, ref csMainEnd,
                                                    ref nMainBeamAtStart, ref nMainBeamAtEnd);
                if (nMainBeamAtStart == eBeamEnd.radioButtonAt1_1_1)
                {
                    pSecBeamPoint = secBeam.PhysicalCSStart.Origin;
                }
                else
                {
                    pSecBeamPoint = secBeam.PhysicalCSEnd.Origin;
                }

                // project those points vs. the main beam
                pProjLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                try
                {
                    pProjLine.CreateFromVectorAndPoint(pSecBeamPoint, secBeam.PhysicalCSMid.XAxis);// ok for a rectangle
                    IAstModeler pMainModeler = mainBeam.getAstModeler(eBodyContext.Normal);
                    arrPoints = pMainModeler.intersectWithLine(pProjLine);
                }
                catch (Exception)
                {
                    // Project the calculated normalized point at csMainStart.Point
                    arrPoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                    IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
                    plane.CreateFromPointAndNormal(csMainStart.Origin, csMainStart.ZAxis);
                    pSecBeamPoint.Project(plane, secBeam.PhysicalCSMid.XAxis);
                    arrPoints.Add(pSecBeamPoint);
                }

                // Obtain the highest value of the section at the line towards the normal
                Utils.SortPoints(ref arrPoints, vPlNorm);
                // The highest point along the plate normal is moved along the normal by plate
                // thickness + clearance, for example 20 + 2 = 22.
                pSecBeamPoint = arrPoints[0];

                // move by plate thickness and clearance
                IVector3d vMove = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                vMove.setFrom(vPlNorm);
                vMove.Normalize();
                vMove.Multiply(fillerData.dPlateThickness + fillerData.dPlateClearance);
                pSecBeamPoint.Add(vMove);
                #endregion
                #region correct the highest point vs. the other plate points direction

                // project other pt's direction to the other plate
                try
                {
                    // From that point the secondary web and flanges are intersected along the top
                    // direction. If that throws, the two section edges along Z (DATAITEM_1) or Y
                    // (DATAITEM_2) are used instead, taking whichever axis, once projected into
                    // the cut plane, makes the smaller angle with the top direction.
                    pProjLine.CreateFromVectorAndPoint(pSecBeamPoint, vPlTopDir);
                    IAstModeler pMainModeler = secBeam.getAstModeler(eBodyContext.WebAndFlanges);
                    arrPoints = pMainModeler.intersectWithLine(pProjLine);
                }
                catch (Exception)
                {
                    // get the projection point direct. Projection direct/sect XZ plane. Ret. 2 pt.
                    arrPoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                    IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
                    plane.CreateFromPointAndNormal(pSecBeamPoint, csMainStart.ZAxis);

                    IVector3d vProj1_Z = secBeam.PhysicalCSMid.ZAxis;
                    IVector3d vProj2_Y = secBeam.PhysicalCSMid.YAxis;
                    vProj1_Z.Project(plane);
                    vProj2_Y.Project(plane);

                    double dMainZAngle = vProj1_Z.GetAngle(vPlTopDir);
                    double dMainYAngle = vProj2_Y.GetAngle(vPlTopDir);

                    // correction for opposite direction
                    if (Math.Abs(Math.PI - dMainZAngle) < 0.0001)
                    {
                        dMainZAngle = dMainZAngle - Math.PI;
                    }
                    if (Math.Abs(Math.PI - dMainYAngle) < 0.0001)
                    {
                        dMainYAngle = dMainYAngle - Math.PI;
                    }

                    IPoint3d[] pPtPoints = new IPoint3d[2];
                    IVector3d vDir;
                    double dDist = 0;
                    if (dMainZAngle < dMainYAngle)
                    {
                        vDir = secBeam.PhysicalCSMid.ZAxis;
                        dDist = secBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_1);
                    }
                    else
                    {
                        vDir = secBeam.PhysicalCSMid.YAxis;
                        dDist = secBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                    }

                    pPtPoints[0] = secBeam.PhysicalCSMid.Origin;
                    pPtPoints[1] = secBeam.PhysicalCSMid.Origin;
                    vDir.Normalize();
                    vDir.Multiply(dDist / 2.0);
                    pPtPoints[0].Add(vDir);
                    pPtPoints[0].Project(plane, secBeam.PhysicalCSMid.XAxis);

                    vDir.Normalize();
                    vDir.Multiply(-dDist / 2.0);
                    pPtPoints[1].Add(vDir);
                    pPtPoints[1].Project(plane, secBeam.PhysicalCSMid.XAxis);

                    arrPoints.Add(pPtPoints[0]);
                    arrPoints.Add(pPtPoints[1]);
                }

                // Obtain the highest value of the section at the line towards the normal
                if (arrPoints.Count > 0)
                {
                    Utils.SortPoints(ref arrPoints, vPlTopDir);
                    IPoint3d pHighestPoint = arrPoints[0];

                    // now we need to project the point over the plane which is normal to this point
                    // we are just measuring distInF_Y, so this is a better way to measure the height in the main beam
                    IPlane pPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                    // The secondary point is projected along the side direction and along the
                    // normal onto planes through the main point, so the distance measures only the
                    // offset along the top direction.
                    pPlane.CreateFromPointAndNormal(pProjPoint, vPlSideDir);
                    pHighestPoint.Project(pPlane, vPlSideDir);
                    pPlane.CreateFromPointAndNormal(pProjPoint, vPlNorm);
                    pHighestPoint.Project(pPlane, vPlNorm);

                    // The distance is made negative when getHighestPt returns the secondary point
                    // as the higher one; the caller's distance then grows by that amount.
                    vertOffset = pProjPoint.DistanceTo(pHighestPoint); // get the real offset
                    IPoint3d pop;
                    Utils.getHighestPt(pProjPoint, pHighestPoint, vPlTopDir, out pop);
                    if (Utils.Equals(pop.x, pHighestPoint.x) && Utils.Equals(pop.y, pHighestPoint.y) && Utils.Equals(pop.z, pHighestPoint.z))
                    {
                        vertOffset = vertOffset * (-1);
                    }
                }
                #endregion
            }
            // For example, a secondary distance of 60 with the main point 15 higher than the
            // secondary point gives 60 - 15 = 45.
            dDistBetween -= vertOffset;

            return dDistBetween;
        }

        //
        // Function: getPlateDirections
        // This function gets the plate's cross section axis.
        //
        // Arguments: mainBeam, secBeam, vPlTopDir, vPlSideDir, vPlNorm
        private void getPlateDirections(IBeam mainBeam, IBeam secBeam,
                                        out IVector3d vPlTopDir, out IVector3d vPlNorm, out IVector3d vPlSideDir)
        {
            // Plate axes: X, returned as the top direction, runs up or along the main beam. Z, the
            // normal, is the reversed Z axis of the secondary beam's cut at the main beam, and Y,
            // the side direction, is Z × X. All three are new vectors copied from a temporary CS,
            // so callers may scale or flip them freely.
            vPlTopDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vPlNorm = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vPlSideDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();

            // global Z direction
            DSCGEOMCOMLib.Vector3d vGlob_Z = new DSCGEOMCOMLib.Vector3dClass();
            vGlob_Z.Create(0.0, 0.0, 1.0);

            ICS3d csMainPlate = (ICS3d)new DSCGEOMCOMLib.CS3dClass();

            IVector3d vMainBeamDir;
            IVector3d vG_Y = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d vG_Z = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();

            // main beam direction
            // vertical or horizontal physical section: it is rotated or we may obtain the yz and zy axes
            IPoint3d ptMainSD = mainBeam.StartPoint;
            IPoint3d ptMainED = mainBeam.EndPoint;
            ICS3d csCutStart = null, csCutEnd = null;
            eBeamEnd nCutAtStart = default(eBeamEnd), nCutAtEnd = default(eBeamEnd);
            // When the main beam's ends differ in height, the top direction runs from the lower
            // end to the higher one, found with getHighestPt along global Z and its reverse; the
            // sign of global Z is restored after the second lookup.
            if (!Utils.Equals(ptMainSD.z, ptMainED.z))
            {
                IPoint3d ptUp, ptDo;
                Utils.getHighestPt(ptMainSD, ptMainED, (IVector3d)vGlob_Z, out ptUp);

                // here we would take the max value for the Z of the beam
                vGlob_Z.Multiply(-1);
                Utils.getHighestPt(ptMainSD, ptMainED, (IVector3d)vGlob_Z, out ptDo);
                vGlob_Z.Multiply(-1);

                vMainBeamDir = ptUp.Subtract(ptDo);
                secBeam.getCutOuterCS(true, mainBeam, ref csCutStart, ref csCutEnd,
                                                     ref nCutAtStart, ref nCutAtEnd);
                vG_Z = csCutStart.ZAxis;
                vG_Z.Multiply(-1);
            }
            else
            {
                // Level main beam: unless global Z and the plate normal are parallel, the
                // direction is replaced by global Z × normal; the result is then negated.
                vMainBeamDir = ptMainED.Subtract(ptMainSD);
                bool bRotMain;
                Utils.isMainBeamRotated(mainBeam, secBeam, out bRotMain);
                if (bRotMain)
                {
                    vG_Z = mainBeam.PhysicalCSStart.YAxis;
                }
                else
                {
                    vG_Z = mainBeam.PhysicalCSStart.ZAxis;
                }

                // analyze the beams at each end, if the section is symetric no problem ...
                secBeam.getCutOuterCS(true, mainBeam, ref csCutStart, ref csCutEnd,
                                    ref nCutAtStart, ref nCutAtEnd);
                vG_Z = csCutStart.ZAxis;
                vG_Z.Multiply(-1);

                // Necesary for the case OUTER1/2: The plate has to be perpendicular to pBeam->vPhysical csMid<-XAxis
                bool bisParallel = ((IVector3d)vGlob_Z).IsParallelWith(vG_Z);

                if (!bisParallel)
                {
                    vMainBeamDir = ((IVector3d)vGlob_Z).CrossProduct(vG_Z);
                }

                // Now vMainBeam is a parallel direction to the secB
                vMainBeamDir.Multiply(-1);
            }

            // compute the direction ( perpendicular and uses the mBeam Start Point)
            vG_Y = vG_Z.CrossProduct(vMainBeamDir);

            csMainPlate.Origin = csCutStart.Origin;
            csMainPlate.XAxis = vMainBeamDir;
            csMainPlate.YAxis = vG_Y;
            csMainPlate.ZAxis = vG_Z;

            // rotate around z-axis -90 degrees if the inner section is rotated in relation to the outer one ...
            bool bSecRotated = false;
            // If the secondary beam is rotated against the main beam, the axes are turned by -90
            // degrees about the normal before they are copied out.
            Utils.isMainBeamRotated(secBeam, mainBeam, out bSecRotated);
            if (bSecRotated)
            {
                csMainPlate.RotateCSAroundZ(-Math.PI / 2.0);
            }

            vPlTopDir.setFrom(csMainPlate.XAxis);
            vPlNorm.setFrom(csMainPlate.ZAxis);
            vPlSideDir.setFrom(csMainPlate.YAxis);
        }

        //
        // Function: getVerticalDistBtwPlateAndSecBeam
        // This function gets the distance fom the plate to the secondary beam's top or end.
        //
        // Arguments: nAtWhere
        private double getVerticalDistBtwPlateAndSecBeam(JointFillerData fillerData, RectangularBoltPattern BoltPattern, bool bTopDist)
        {
            // Distance from the plate top edge to the secondary beam's top, derived from the
            // height layout parameters. The total plate height is the sum of all IntermedDistRows
            // entries, and the bottom value is total height - secondary height - top distance, for
            // example 500 - 400 - 60 = 40.
            double dDistBetween = 0;

            double distBtwBoltRows = 0;
            for (int i = 1; i < BoltPattern.IntermedDistRows.Length - 1; i++)
            {
                distBtwBoltRows += BoltPattern.IntermedDistRows[i];
            }

            double totalLengthFirstLastRows = distBtwBoltRows + BoltPattern.IntermedDistRows[0] + BoltPattern.IntermedDistRows[BoltPattern.IntermedDistRows.Length - 1];

            // Variable height with nTotalStartDistance 0 uses the layout distance as it is.
            // Otherwise, for layout 0, the first group's start is subtracted (100 - 75 = 25), or
            // the extent of the top rows is added when top outside rows exist.
            if (fillerData.nPlateHeightLayout == 0)
            {// Variable
                if (fillerData.nTotalStartDistance == 0)
                {
                    dDistBetween = fillerData.dLayoutDistance;
                }
                else
                {
                    if (fillerData.nMainBoltLayout == 0)
                    {
                        if (fillerData.nOutsideBolts == 0 || fillerData.nOutsideBolts == 2 || fillerData.nTopLines == 0)
                        {
                            dDistBetween = fillerData.dLayoutDistance;
                            if (fillerData.nGr1Lines > 0)
                            {
                                dDistBetween -= fillerData.dGr1StartDistance;
                            }
                            else if (fillerData.nGr2Lines > 0)
                            {
                                dDistBetween -= fillerData.dGr2StartDistance;
                            }
                        }
                        else
                        {
                            if (fillerData.nFromLastBoltTop == 0)
                            {
                                dDistBetween = fillerData.dLayoutDistance + fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist;
                            }
                            else
                            {
                                dDistBetween = fillerData.dLayoutDistance + fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist;
                                if (fillerData.nGr1Lines > 0)
                                {
                                    dDistBetween -= fillerData.dGr1StartDistance;
                                }
                                else if (fillerData.nGr2Lines > 0)
                                {
                                    dDistBetween -= fillerData.dGr2StartDistance;
                                }
                            }
                        }
                    }
                    else
                    {
                        // Centred layout without top rows: half the inner row span plus the layout
                        // distance minus the secondary height.
                        if (fillerData.nOutsideBolts == 0 || fillerData.nOutsideBolts == 2 || fillerData.nTopLines == 0)
                        {
                            dDistBetween = distBtwBoltRows / 2.0 + fillerData.dLayoutDistance - m_dSecBeamHeight;
                        }
                        else
                        {
                            if (fillerData.nFromLastBoltTop == 0)
                            {
                                dDistBetween = fillerData.dLayoutDistance + fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist;
                            }
                            else
                            {
                                // check gauge lines and the offset added ...
                                double intOffset = 0;
                                if (fillerData.nGr1Lines > 0)
                                {
                                    intOffset += ((fillerData.nGr1Lines - 1) * fillerData.dGr1IntermedDist);
                                }
                                if (fillerData.nGr1Lines > 0 && fillerData.nGr2Lines > 0)
                                {
                                    intOffset += fillerData.dGr2StartDistance;
                                }
                                if (fillerData.nGr2Lines > 0)
                                {
                                    intOffset += ((fillerData.nGr2Lines - 1) * fillerData.dGr2IntermedDist);
                                }
                                dDistBetween = intOffset / 2.0 + fillerData.dLayoutDistance + fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist - m_dSecBeamHeight / 2.0;
                            }
                        }
                    }
                }
            }
            else if (fillerData.nPlateHeightLayout == 1)
            {// Offsets
                // Offset layout: the same rules, with the first height projection in place of the
                // layout distance.
                if (fillerData.nTotalStartDistance == 0)
                {
                    dDistBetween = fillerData.dHeightProj1;
                }
                else
                {
                    if (fillerData.nMainBoltLayout == 0)
                    {
                        if (fillerData.nOutsideBolts == 0 || fillerData.nOutsideBolts == 2 || fillerData.nTopLines == 0)
                        {
                            dDistBetween = fillerData.dHeightProj1;
                            if (fillerData.nGr1Lines > 0)
                            {
                                dDistBetween -= fillerData.dGr1StartDistance;
                            }
                            else if (fillerData.nGr2Lines > 0)
                            {
                                dDistBetween -= fillerData.dGr2StartDistance;
                            }
                        }
                        else
                        {
                            if (fillerData.nFromLastBoltTop == 0)
                            {
                                dDistBetween = fillerData.dHeightProj1 + fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist;
                            }
                            else
                            {
                                dDistBetween = fillerData.dHeightProj1 + fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist;
                                if (fillerData.nGr1Lines > 0)
                                {
                                    dDistBetween -= fillerData.dGr1StartDistance;
                                }
                                else if (fillerData.nGr2Lines > 0)
                                {
                                    dDistBetween -= fillerData.dGr2StartDistance;
                                }
                            }
                        }
                    }
                    else
                    {
                        if (fillerData.nOutsideBolts == 0 || fillerData.nOutsideBolts == 2 || fillerData.nTopLines == 0)
                        {
                            dDistBetween = distBtwBoltRows / 2.0 + fillerData.dHeightProj1 - m_dSecBeamHeight;
                        }
                        else
                        {
                            if (fillerData.nFromLastBoltTop == 0)
                            {
                                dDistBetween = fillerData.dHeightProj1 + fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist;
                            }
                            else
                            {
                                // check gauge lines and the offset added ...
                                double intOffset = 0;
                                if (fillerData.nGr1Lines > 0)
                                {
                                    intOffset += ((fillerData.nGr1Lines - 1) * fillerData.dGr1IntermedDist);
                                }
                                if (fillerData.nGr1Lines > 0 && fillerData.nGr2Lines > 0)
                                {
                                    intOffset += fillerData.dGr2StartDistance;
                                }
                                if (fillerData.nGr2Lines > 0)
                                {
                                    intOffset += ((fillerData.nGr2Lines - 1) * fillerData.dGr2IntermedDist);
                                }
                                dDistBetween = intOffset / 2.0 + fillerData.dHeightProj1 + fillerData.dTopStartDistance + (fillerData.nTopLines - 1) * fillerData.dTopIntermedDist - m_dSecBeamHeight / 2.0;
                            }
                        }
                    }
                }
            }
            else
            {// Total height & Main offset
                // Total height layout: the first projection is the top distance directly.
                dDistBetween = fillerData.dHeightProj1;
            }

            if (!bTopDist)/*bottom bolts*/
            {
                // Conversion of the top distance into the bottom distance, using the total plate
                // height the pattern implies.
                dDistBetween = totalLengthFirstLastRows - m_dSecBeamHeight - dDistBetween;
            }

            return dDistBetween;
        }

        //
        // Function: getHorizontalOffset
        // This function gets the distance fom the plate to the secondary beam's left or right side.
        //
        // Arguments: hOffsetRet, bOnMainBeam
        private void getHorizontalOffset(JointFillerData fillerData, RectangularBoltPattern BoltPattern, out double dLeftOffset, out double dRightOffset, bool bOnMainBeam)
        {
            // Left and right offsets between the secondary beam's sides and the outer bolt
            // columns. The base value is half the secondary width minus (edge distance + half the
            // bolt span). For example, width 200 with columns [50, 100, 50] gives a span of 100
            // and 100 - (50 + 50) = 0. The centre offset is then subtracted on the left and added
            // on the right.
            dLeftOffset = 0;
            dRightOffset = 0;

            double dLenOverCol = 0;
            double dLenOverBoltCols = 0;
            for (int n = 0; n < BoltPattern.IntermedDistCols.Length; n++)
            {
                dLenOverCol += BoltPattern.IntermedDistCols[n];
            }
            dLenOverBoltCols = dLenOverCol - BoltPattern.IntermedDistCols[0] - BoltPattern.IntermedDistCols[BoltPattern.IntermedDistCols.Length - 1];

            dLeftOffset = m_dSecBeamWidth / 2.0 - (BoltPattern.IntermedDistCols[0] + dLenOverBoltCols / 2.0);
            dRightOffset = m_dSecBeamWidth / 2.0 - (BoltPattern.IntermedDistCols[BoltPattern.IntermedDistCols.Length - 1] + dLenOverBoltCols / 2.0);
            dLeftOffset -= (fillerData.dOffsetFromCenter);
            dRightOffset += (fillerData.dOffsetFromCenter);

            // aditional
            if (bOnMainBeam)
            {// distance of the plate over the beam at the horizontal direction
                // get the information of total Length and total width
                IBeam mainBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0];
                // With bOnMainBeam, the offsets are also corrected for the main beam. lOffset is
                // the signed side distance between the main beam's and the secondary beam's
                // extreme points. The right side gains main extent - secondary width - lOffset,
                // for example 300 - 200 - 40 = 60.
                IBeam secBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1];
                IVector3d vPlTopDir, vPlNorm, vPlSideDir;
                getPlateDirections(mainBeam, secBeam,
                    out vPlTopDir, out vPlNorm, out vPlSideDir);

                // get highest point using the length of the plate
                IPoint3dArray pCloseToPt = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();

                // check projection intersection or projection line
                ILine3d pProjLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                IPoint3dArray arrPoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                #region get highest point
                // Main beam points along the side direction. The modeler intersection is tried
                // first. If it throws, section edges are used along whichever main axis, projected
                // into the plate plane, makes the smallest angle with the side direction; if that
                // axis is X, the beam's start and end points are used.
                try
                {
                    pProjLine.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin, vPlSideDir);
                    IAstModeler pMainModeler = mainBeam.getAstModeler(eBodyContext.Inner);
                    pCloseToPt = pMainModeler.intersectWithLine(pProjLine);
                }
                catch (Exception)
                {
                    pCloseToPt = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();

                    // Project the main beam axes to the plate plane
                    IVector3d vMainX = mainBeam.PhysicalCSMid.XAxis;
                    IVector3d vMainY = mainBeam.PhysicalCSMid.YAxis;
                    IVector3d vMainZ = mainBeam.PhysicalCSMid.ZAxis;
                    IPlane plPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                    plPlane.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, vPlNorm);
                    vMainX.Project(plPlane);
                    vMainY.Project(plPlane);
                    vMainZ.Project(plPlane);

                    // Obtain the angle with respect to vPlSideDir
                    double dMainXAngle = vMainX.GetAngle(vPlSideDir);
                    double dMainYAngle = vMainY.GetAngle(vPlSideDir);
                    double dMainZAngle = vMainZ.GetAngle(vPlSideDir);

                    // correction necessary for the opposite direction for the projections
                    if (Math.Abs(dMainXAngle - Math.PI) < 0.0001)
                    {
                        dMainXAngle = dMainXAngle - Math.PI;
                    }
                    if (Math.Abs(dMainYAngle - Math.PI) < 0.0001)
                    {
                        dMainYAngle = dMainYAngle - Math.PI;
                    }
                    if (Math.Abs(dMainZAngle - Math.PI) < 0.0001)
                    {
                        dMainZAngle = dMainZAngle - Math.PI;
                    }

                    // our real angle will be the minimum angle
                    double dMainAngle = Math.Min(dMainXAngle, Math.Min(dMainYAngle, dMainZAngle));
                    IVector3d vColDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                    double dDist = 0;

                    // our direction will be the directoin of such angle
                    bool bCase7 = true;
                    if ((Math.Abs(dMainAngle - dMainXAngle) < 0.000001) && vMainX.Length > 0.000001)
                    { // should be impossible
                        pCloseToPt.Add(mainBeam.StartPoint);
                        pCloseToPt.Add(mainBeam.EndPoint);
                        bCase7 = false;
                    }
                    else if ((Math.Abs(dMainAngle - dMainZAngle) < 0.000001) && vMainZ.Length > 0.000001)
                    {
                        vColDir = mainBeam.PhysicalCSMid.ZAxis;
                        dDist = mainBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_1);
                    }
                    else
                    {
                        vColDir = mainBeam.PhysicalCSMid.YAxis;
                        dDist = mainBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                    }

                    if (bCase7)
                    {
                        IPoint3d ptCP1 = mainBeam.PhysicalCSMid.Origin;
                        IPoint3d ptCP2 = mainBeam.PhysicalCSMid.Origin;
                        vColDir.Normalize();
                        vColDir.Multiply(dDist / 2.0);
                        ptCP1.Add(vColDir);
                        vColDir.Normalize();
                        vColDir.Multiply(-dDist / 2.0);
                        ptCP2.Add(vColDir);

                        pCloseToPt.Add(ptCP1);
                        pCloseToPt.Add(ptCP2);
                    }
                }

                double lOffset = 0;
                double dMainBeamExtent = 0;
                #endregion
                #region get lowest point
                if (pCloseToPt.Count > 0)
                {
                    // Obtain the highest value of the section at the line towards the side direction
                    Utils.SortPoints(ref pCloseToPt, vPlSideDir);
                    // After sorting, index 0 is the extreme point, and the distance from it to the
                    // last point is saved as the main beam's extent across the plate.
                    IPoint3d pProjPoint = pCloseToPt[0];

                    // Save this value in order to correct the left and right offset with
                    // the main beam' thickness at either side
                    dMainBeamExtent = pProjPoint.DistanceTo(pCloseToPt[pCloseToPt.Count - 1]);

                    // ... to get the exact x, the left and right distances we need to project
                    // that point over the plane that passes perpendicular at that point ...
                    #region project pProjPoint to main beam x cs or csends
                    try
                    {
                        // Secondary beam side point: the intersection along the side direction, or
                        // plus or minus half of DATAITEM_2 along its Y axis if that throws.
                        pProjLine.CreateFromVectorAndPoint(secBeam.PhysicalCSMid.Origin, vPlSideDir);
                        IAstModeler pMainModeler = secBeam.getAstModeler(eBodyContext.Inner);
                        arrPoints = pMainModeler.intersectWithLine(pProjLine);
                    }
                    catch (System.Exception)
                    {
                        arrPoints.Clear();

                        IVector3d dSec = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                        double dHCol = 0;
                        dSec = secBeam.PhysicalCSMid.YAxis;
                        dHCol = secBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                        IPoint3d pPt1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        IPoint3d pPt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        pPt1 = secBeam.PhysicalCSMid.Origin;
                        pPt2 = secBeam.PhysicalCSMid.Origin;

                        dSec.Normalize();
                        dSec.Multiply(dHCol / 2.0);
                        pPt1.Add(dSec);

                        dSec.Normalize();
                        dSec.Multiply(-dHCol / 2.0);
                        pPt2.Add(dSec);

                        arrPoints.Add(pPt1);
                        arrPoints.Add(pPt2);
                    }

                    if (arrPoints.Count > 0)
                    {
                        // Obtain the highest value of the section at the line towards the side direction
                        Utils.SortPoints(ref arrPoints, vPlSideDir);
                        IPoint3d pHighestPoint = arrPoints[0];

                        // now we need to project the point over the plane which is normal to this point
                        // we are just measuring distInF_Y, so this is a better way to measure the height in the main beam
                        IPlane plPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                        // The point is projected along the secondary axis onto the plane through
                        // the main point normal to the plate, then along the top direction, so
                        // only the side offset remains.
                        plPlane.CreateFromPointAndNormal(pProjPoint, vPlNorm);
                        pHighestPoint.Project(plPlane, secBeam.PhysicalCSMid.XAxis);
                        plPlane.CreateFromPointAndNormal(pProjPoint, vPlTopDir);
                        pHighestPoint.Project(plPlane, vPlTopDir);
                        lOffset = pProjPoint.DistanceTo(pHighestPoint); // get the real offset
                        IPoint3d pop;
                        Utils.getHighestPt(pProjPoint, pHighestPoint, vPlSideDir, out pop);
                        // Negative when getHighestPt returns the secondary point as lying further
                        // along the side direction.
                        if (Utils.Equals(pop.x, pHighestPoint.x) && Utils.Equals(pop.y, pHighestPoint.y) && Utils.Equals(pop.z, pHighestPoint.z))
                        {
                            lOffset = lOffset * (-1);
                        }
                    }
                    #endregion
                }
                // Both corrections are added to the base offsets; if no main beam point was found,
                // lOffset and the extent are 0.
                dLeftOffset += lOffset;// Add the offset left of the main beam
                double RightOffset = dMainBeamExtent - m_dSecBeamWidth - lOffset; // obtain the right offset of the main beam
                dRightOffset += RightOffset;
                #endregion
            }
        }

        //
        // Function: getWeldLengths
        // This function gets the values of the weld lengths.
        //
        // Arguments: BoltPattern RectangularBoltPattern class, weldLengthOnWeb, weldLengthOnFlangeTop, weldLengthOnFlangeBottom
        private void getWeldLengths(RectangularBoltPattern BoltPattern, out double dWeldLengthOnWeb, out double dWeldLengthOnFlangeTop, out double dWeldLengthOnFlangeBottom)
        {
            // Weld lengths on the secondary beam. For I, U, T, C and W sections they come from the
            // plate height and the top offset. Any other section gets a single perimeter length on
            // the web and nothing on the flanges. All lengths start at 0.
            IBeam mainBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[0];
            IBeam secBeam = (IBeam)((IAstObjectsArr)m_joint.InputObjects)[1];

            // Here the sum includes both edge distances, so it is the plate height.
            double distBtwBoltRows = 0;
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
            {
                distBtwBoltRows += BoltPattern.IntermedDistRows[i];
            }

            // Get W, T and L points ...
            ICS3d csMainStart = null, csMainEnd = null;
            eBeamEnd nMainBeamAtStart = default(eBeamEnd), nMainBeamAtEnd = default(eBeamEnd);

            dWeldLengthOnWeb = 0;
            dWeldLengthOnFlangeTop = 0;
            dWeldLengthOnFlangeBottom = 0;

            string beamType = Utils.getBeamType(secBeam);
            if (beamType == "I" || beamType == "U" || beamType == "T" || beamType == "C" || beamType == "W")
            {
                double dWebThickness = (double)secBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);
                double dFlangeThickness = (double)secBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);
                double dSecBeamHeight = (double)secBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_1);
                double dSecFlangeLength = (double)secBeam.getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);
                // The flange thickness is scaled by the ratio of cut-end height to nominal height,
                // for example 15 * 500 / 400 = 18.75.
                dFlangeThickness *= m_dSecBeamHeight / dSecBeamHeight;
                dSecBeamHeight = m_dSecBeamHeight;

                IVector3d vPlTopDir, vPlNormDir, vPlSideDir;
                getPlateDirections(mainBeam, secBeam, out vPlTopDir, out vPlNormDir, out vPlSideDir);

                secBeam.getCutOuterCS(false, mainBeam, ref csMainStart, ref csMainEnd, ref nMainBeamAtStart, ref nMainBeamAtEnd);
                IPlane pMainPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                pMainPlane.CreateFromPointAndNormal(csMainStart.Origin, csMainStart.ZAxis);// the plate will be projected

                IVector3d vPlPosDir = secBeam.PhysicalCSMid.ZAxis;
                vPlPosDir.Project(pMainPlane);
                // True when the plate top direction runs along the secondary beam's Z axis
                // projected into the cut plane. For T and W sections, true allows a top flange
                // weld and rules out a bottom one.
                bool bCase3 = vPlTopDir.IsCodirectionalWithTol(vPlPosDir, 0.01);

                // A top flange weld exists when the plate extends above the secondary beam's top
                // or the top lies within one flange thickness of it. Its length runs around the
                // flange, 2b + 2tf - tw, for example 2*200 + 2*15 - 10 = 420.
                if (m_dTopSecOff > 0.0 || Math.Abs(m_dTopSecOff) < dFlangeThickness)
                {
                    if (beamType == "T" || beamType == "W")
                    {
                        if (false == bCase3)
                        {
                            dWeldLengthOnFlangeTop = 0;
                        }
                        else
                        {
                            dWeldLengthOnFlangeTop = 2.0 * dSecFlangeLength + 2.0 * dFlangeThickness - dWebThickness;
                        }
                    }
                    else
                    {
                        dWeldLengthOnFlangeTop = 2.0 * dSecFlangeLength + 2.0 * dFlangeThickness - dWebThickness;
                    }
                }

                if (dWeldLengthOnFlangeTop > 0.0) /*Full length case :T with axis parallel to the plate*/
                {
                    double lW = 0.0;
                    if (m_dTopSecOff > 0.0)
                    {
                        lW = distBtwBoltRows - m_dTopSecOff - dFlangeThickness;
                    }
                    else
                    {
                        lW = distBtwBoltRows - (dFlangeThickness - Math.Abs(m_dTopSecOff));
                    }

                    if (lW > dSecBeamHeight - dFlangeThickness)
                    {
                        if (beamType == "T" || beamType == "W")
                        {//it has no web on 1 side
                            dWeldLengthOnWeb = dSecBeamHeight - dFlangeThickness;
                        }
                        else
                        {
                            dWeldLengthOnWeb = dSecBeamHeight - 2.0 * dFlangeThickness;
                        }
                    }
                    else
                    {
                        dWeldLengthOnWeb = lW;
                    }
                }
                else
                {
                    // Without a top flange weld, the web length is the smaller of the depth below
                    // the offset and flange and the plate height.
                    double LW2 = 0.0;
                    LW2 = dSecBeamHeight - Math.Abs(m_dTopSecOff) - dFlangeThickness;
                    if (LW2 > distBtwBoltRows || Math.Abs(LW2 - distBtwBoltRows) < 0.000001)
                    {
                        dWeldLengthOnWeb = distBtwBoltRows;
                    }
                    else
                    {
                        dWeldLengthOnWeb = LW2;
                    }
                }

                // A bottom flange weld exists when the plate reaches below the secondary beam's
                // bottom or within one flange thickness of it; for T and W sections only when
                // bCase3 is false.
                if (beamType == "T" || beamType == "W")
                {
                    if (true == bCase3)
                    {
                        dWeldLengthOnFlangeBottom = 0;
                    }
                    else
                    {
                        double lW = distBtwBoltRows - m_dTopSecOff - dSecBeamHeight;
                        if (lW > 0.0 || Math.Abs(lW) < dFlangeThickness)
                        {
                            dWeldLengthOnFlangeBottom = 2.0 * dSecFlangeLength + 2.0 * dFlangeThickness - dWebThickness;
                        }
                    }
                }
                else
                {
                    double lW = distBtwBoltRows - m_dTopSecOff - dSecBeamHeight;
                    if (lW > 0.0 || Math.Abs(lW) < dFlangeThickness)
                    {
                        dWeldLengthOnFlangeBottom = 2.0 * dSecFlangeLength + 2.0 * dFlangeThickness - dWebThickness;
                    }
                }

                dWeldLengthOnWeb *= 2.0;// we have a weld in both sides of the web
            }
            else
            {
                // Any other section: the outer profile polygon is moved into the beam's physical
                // position, projected onto the cut plane along the beam axis, and its perimeter is
                // taken as the web weld length.
                ICS3d csPhys;
                IProfType pmProf = secBeam.getProfType();
                IAugPolygon3d aug = pmProf.getOuterAugPolygon(false, 0.0001, false, false);

                IMatrix3d matSys2Phy = secBeam.getMatSysAsXY2Sys();

                csPhys = secBeam.get_PhysicalCSAt(eBeamEnd.radioButtonAt1_1_1);
                IMatrix3d matPhy = csPhys.Matrix3d;

                aug.TransformBy(matSys2Phy);
                aug.TransformBy(matPhy);

                secBeam.getCutOuterCS(false, mainBeam, ref csMainStart, ref csMainEnd,
                                                    ref nMainBeamAtStart, ref nMainBeamAtEnd);
                IPlane pMainPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                pMainPlane.CreateFromPointAndNormal(csMainStart.Origin, csMainStart.ZAxis);

                aug.Project(pMainPlane, secBeam.PhysicalCSMid.XAxis);

                dWeldLengthOnWeb = aug.Perimeter;
            }
        }

        #endregion

        #region // Default values

        /// <summary>
        /// Loads everything the checks read from the joint: design system, thread condition, report
        /// format, efforts per load case, projected forces, materials and cut-end secondary sizes.
        /// bShowLoadCaseName comes back false only for a single case whose name starts with
        /// SimpleMax. bUsedForChecking selects the plate and stiffener materials from the created
        /// parts instead of the defaults.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            // Joint parameters
            bShowLoadCaseName = true;
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            // NA module values
            int nBoltThread = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
            if (nBoltThread == 0)
            {
                m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            }
            else
            {
                m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;
            }

            int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nReportFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
            }

            // some variables
            Utils.computeTheEfforts(m_joint, (IJointLoadingCases)m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors,
                out m_dfM, out m_dfN, out m_dfV, out m_sCaseName, 1);
            // Utils.computeTheEfforts has just replaced the effort and case-name arrays. The
            // projected arrays are sized to the case count, so every effort array can be indexed
            // by case.
            m_dfN_proj = new double[m_sCaseName.Length];
            m_dfV_proj = new double[m_sCaseName.Length];

            if ((1 == m_sCaseName.Length) && (m_sCaseName[0].StartsWith("SimpleMax")))
            {// simple torsors -> max moment scenario.
                bShowLoadCaseName = false;
            }

            double dSh_, dDes_, dIng_;
            // N and V of each case are projected at the main beam; the other outputs of the call
            // are discarded.
            for (int n = 0; n < m_sCaseName.Length; n++)
            {
                // some forces and torsors
                Utils.getCombinedForcesDataAtMain(((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]), ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]), null,
                    m_dfN[n], m_dfV[n], 0.0, 0.0, out m_dfN_proj[n], out m_dfV_proj[n], out dSh_, out dDes_, out dIng_, out dSh_);
            }
            
            // materials
            string materialRunName = Utils.getDefaultSTR("C300_Material");
            // The main and secondary materials are taken from the input beams by their material
            // names.
            m_MainBeamMaterial = new Material(((IEqualPartObject)((IAstObjectsArr)m_joint.InputObjects)[0]).Material.ToString());
            m_SecBeamMaterial = new Material(((IEqualPartObject)((IAstObjectsArr)m_joint.InputObjects)[1]).Material.ToString());

            // Scans every created part. The part with role Endplate sets the plate material, and
            // the last part whose role starts with Stiffener or is WebDoubler#1 or #2 sets the
            // stiffener material. Without such parts, both keep C300_Material.
            if (bUsedForChecking)
            {// materials of the created parts
                string plateMaterialRunName = materialRunName;// defaults
                string stiffenerMaterialRunName = materialRunName;// defaults
                for (int n = 0; n < ((IAstObjectsArr)m_joint.CreatedObjects).Count; n++)
                {
                    if (((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[n].RoleObject).Name.ToString() == "Endplate")
                    {
                        plateMaterialRunName = ((IEqualPartObject)((IAstObjectsArr)m_joint.CreatedObjects)[n]).Material.ToString();
                    }

                    // any of the existing plates
                    if (((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[n].RoleObject).Name.ToString().StartsWith("Stiffener")
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[n].RoleObject).Name.ToString() == "WebDoubler#1"
                        || ((IRole)((IAstObjectsArr)m_joint.CreatedObjects)[n].RoleObject).Name.ToString() == "WebDoubler#2")
                    {
                        stiffenerMaterialRunName = ((IEqualPartObject)((IAstObjectsArr)m_joint.CreatedObjects)[n]).Material.ToString();
                    }
                }
                m_PlateMaterial = new Material(plateMaterialRunName);
                m_StiffenerMaterial = new Material(stiffenerMaterialRunName);
            }
            else
            {
                m_PlateMaterial = new Material(materialRunName);
                m_StiffenerMaterial = m_PlateMaterial;
            }

            // some sections data
            m_dSecBeamHeight = getSecBeamHeightAtShortening();
            // Both measurement helpers also overwrite m_dSecBeamFlangeThick and
            // m_dSecBeamWebThick, so those two values always come from the latest call here.
            m_dSecBeamWidth = getSecBeamWidthAtShortening();
        }

        //
        // Function: readFillerData
        // This function reads the values from the joint parameters.
        //
        // Arguments: fillerData
        private void readFillerData(ref JointFillerData fillerData)
        {
            // Reads each joint parameter with a default for when it is absent; no range is checked
            // here.
            string defaultBoltStandard = Utils.getDefaultSTR("C401_Material");
            fillerData.dBoltsDiameter = (double)Utils.getJointParameter(m_joint, "BoltDiameter", 16.0);
            fillerData.dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");
            fillerData.sBoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltType", "6914"); // see database querys !!
            fillerData.sBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BoltGrade", defaultBoltStandard);

            fillerData.nPlateHeightLayout = (int)Utils.getJointParameter(m_joint, "PlateHeightLayout", 1);// 0: Variable 1: Offsets 2: Total height & main offset
            fillerData.nTotalStartDistance = (int)Utils.getJointParameter(m_joint, "TotalStartDistance", 1);
            fillerData.dLayoutDistance = (double)Utils.getJointParameter(m_joint, "LayoutDistance", 75.0);
            fillerData.dHeightProj1 = (double)Utils.getJointParameter(m_joint, "HeightProj1", 50.0);
            fillerData.dHeightProj2 = (double)Utils.getJointParameter(m_joint, "HeightProj2", 50.0);
            fillerData.dPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight", 10.0);
            fillerData.dPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness"));  // thick
            fillerData.dPlateClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance", 0.0);
            // Reinforcement exists when the four ReinforcingPlates flags do not add up to zero.
            if ((int)Utils.getJointParameter(m_joint, "ReinforcingPlates1", 0) +
               (int)Utils.getJointParameter(m_joint, "ReinforcingPlates2", 0) +
               (int)Utils.getJointParameter(m_joint, "ReinforcingPlates3", 0) +
               (int)Utils.getJointParameter(m_joint, "ReinforcingPlates4", 0) != 0)
            {
                fillerData.bReinfPlates = true;
            }
            else
            {
                fillerData.bReinfPlates = false;
            }
            fillerData.dReinfThickness = (double)Utils.getJointParameter(m_joint, "RPlateThickness", 10.0);

            fillerData.nPlateWidthLayout = (int)Utils.getJointParameter(m_joint, "PlateWidthLayout", 2);// 0: Variable 1: Offsets 2: Total height & main offset
            fillerData.nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", 1);
            fillerData.nBoltsDefinedByMainBeam = (int)Utils.getJointParameter(m_joint, "BoltsDefinedByMainBeam", 0);
            fillerData.nNumberOfBoltsPerSide = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsPerSide", 1);
            fillerData.dCenterDistance = (double)Utils.getJointParameter(m_joint, "CenterDistance", 75.0);
            fillerData.dPlateWidth = (double)Utils.getJointParameter(m_joint, "Width", 10.0);
            fillerData.dIntermediateDistance = (double)Utils.getJointParameter(m_joint, "IntermediateDistance", 75.0);
            fillerData.dWidthProj1 = (double)Utils.getJointParameter(m_joint, "WidthProj1", 50.0);
            fillerData.dWidthProj2 = (double)Utils.getJointParameter(m_joint, "WidthProj2", 50.0);
            fillerData.dOffsetFromCenter = (double)Utils.getJointParameter(m_joint, "OffsetFromCenter", 0.0);

            fillerData.nMainBoltLayout = (int)Utils.getJointParameter(m_joint, "MainBoltLayout", 0);
            fillerData.nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines", 1);
            fillerData.nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines", 1);
            fillerData.nOutsideBolts = (int)Utils.getJointParameter(m_joint, "OutsideBolts", 0);
            fillerData.nFromLastBoltTop = (int)Utils.getJointParameter(m_joint, "FromLastBoltTop", 0);
            fillerData.nFromLastBoltBottom = (int)Utils.getJointParameter(m_joint, "FromLastBoltBottom", 0);
            fillerData.nTopLines = (int)Utils.getJointParameter(m_joint, "TopLines", 1);
            fillerData.nBottomLines = (int)Utils.getJointParameter(m_joint, "BottomLines", 1);
            fillerData.dGr1StartDistance = (double)Utils.getJointParameter(m_joint, "Gr1StartDistance", 75.0);
            fillerData.dGr2StartDistance = (double)Utils.getJointParameter(m_joint, "Gr2StartDistance", 75.0);
            fillerData.dGr1IntermedDist = (double)Utils.getJointParameter(m_joint, "Gr1IntermedDist", 75.0);
            fillerData.dGr2IntermedDist = (double)Utils.getJointParameter(m_joint, "Gr2IntermedDist", 75.0);
            fillerData.dTopStartDistance = (double)Utils.getJointParameter(m_joint, "TopStartDistance", 75.0);
            fillerData.dBottomStartDistance = (double)Utils.getJointParameter(m_joint, "BottomStartDistance", 75.0);
            fillerData.dTopIntermedDist = (double)Utils.getJointParameter(m_joint, "TopIntermedDist", 75.0);
            fillerData.dBottomIntermedDist = (double)Utils.getJointParameter(m_joint, "BottomIntermedDist", 75.0);

            fillerData.nSlottedPart = (int)Utils.getJointParameter(m_joint, "SlottedPart", 0);
            fillerData.nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", 0);
            fillerData.dSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", 0.0);
            // The default slot length is twice the bolt diameter, for example 32 for a diameter of
            // 16.
            fillerData.dSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", 2 * (double)fillerData.dBoltsDiameter);

            double defaultWeldThick = Utils.getDefaultDBL("C800_Thickness");
            fillerData.dWeldThicknessOnWeb = (double)Utils.getJointParameter(m_joint, "EndPlateAtWeb", defaultWeldThick);
            fillerData.dWeldThicknessOnFlangeTop = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeTop", defaultWeldThick);
            fillerData.dWeldThicknessOnFlangeBottom = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeBottom", defaultWeldThick);
            fillerData.nAllAround4EndPlate = (int)Utils.getJointParameter(m_joint, "AllAround4EndPlate", 0);

            fillerData.dWeldThickStiffFlange = (double)Utils.getJointParameter(m_joint, "StiffenerAtFlange", defaultWeldThick);
            // Default weld type code 1011 for both stiffener welds;
            // setValuesForStiffenersStrengthCheck compares these codes against 1000.
            fillerData.nWeldTypeStiffFlange = (int)Utils.getJointParameter(m_joint, "StiffenerAtFlangeType", 1011);// DB_TYPE_CUTAWAY info
            fillerData.dWeldThickStiffWeb = (double)Utils.getJointParameter(m_joint, "StiffenerAtWeb", defaultWeldThick);
            fillerData.nWeldTypeStiffWeb = (int)Utils.getJointParameter(m_joint, "StiffenerAtWebType", 1011);// DB_TYPE_CUTAWAY info

            fillerData.dSlopedStiffenerWeld = (double)Utils.getJointParameter(m_joint, "SlopedStiffenerWeld", defaultWeldThick);// defaults
            fillerData.nStiffenerTop = (int)Utils.getJointParameter(m_joint, "StiffenerTop", 0);
            fillerData.nStiffenerBottom = (int)Utils.getJointParameter(m_joint, "StiffenerBottom", 0);
            fillerData.nStiffenerTop_Outer = (int)Utils.getJointParameter(m_joint, "CreateTopStiffener", 0);
            fillerData.nStiffenerBottom_Outer = (int)Utils.getJointParameter(m_joint, "CreateBottomStiffener", 0);

            // ThicknessTop and ThicknessBottom are also read further down with a different
            // default. The two fields differ only when the parameter is absent: 8.0 here,
            // DATAITEM_4 of the secondary profile there.
            fillerData.dStiffenerTopThickness = (double)Utils.getJointParameter(m_joint, "ThicknessTop", 8.0);
            fillerData.dStiffenerBottomThickness = (double)Utils.getJointParameter(m_joint, "ThicknessBottom", 8.0);

            // DATAITEM_4 of the secondary profile is the default for the top, bottom and sloped
            // stiffener thicknesses.
            double tw_2 = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);
            fillerData.dThicknessTop = (double)Utils.getJointParameter(m_joint, "ThicknessTop", tw_2);
            fillerData.dThicknessBottom = (double)Utils.getJointParameter(m_joint, "ThicknessBottom", tw_2);
            fillerData.dValueTop = (double)Utils.getJointParameter(m_joint, "ValueTop", 0.0);
            fillerData.dValueBottom = (double)Utils.getJointParameter(m_joint, "ValueBottom", 0.0);
            fillerData.nHorizontalTop = (int)Utils.getJointParameter(m_joint, "HorizontalTop", 0);
            fillerData.nHorizontalBottom = (int)Utils.getJointParameter(m_joint, "HorizontalBottom", 0);

            fillerData.nCornerFinish = (int)Utils.getJointParameter(m_joint, "CornerFinish", 0);
            fillerData.dCornerFinishSize = (double)Utils.getJointParameter(m_joint, "CornerFinishSize", 20.0);

            fillerData.dThicknessSloped = (double)Utils.getJointParameter(m_joint, "ThicknessSloped", tw_2);
            fillerData.dValueSloped = (double)Utils.getJointParameter(m_joint, "ValueSloped", 0.0);
            fillerData.nStiffenerSloped = (int)Utils.getJointParameter(m_joint, "StiffenerSloped", 0); // 0: NONE 1: LEFT 2: RIGHT
            fillerData.nLengthSloped = (int)Utils.getJointParameter(m_joint, "LengthSloped", 0); // 0: Fill to flanges 1: Custom

            fillerData.nWebDoubler = (int)Utils.getJointParameter(m_joint, "WebDoubler", 0); // 0: None   1: Doubler 1    2: Doubler 2   3: Both
            fillerData.dWebDoublerWeldThick = (double)Utils.getJointParameter(m_joint, "WebDoublerWeld", defaultWeldThick);// defaults
        }

        //
        // Function: getSecBeamHeightAtShortening
        // This function gets the secondary beam height outer end shortening.
        //
        // Arguments: none
        private double getSecBeamHeightAtShortening()
        {
            // shortening at the end and offset among the sections
            IStraightBeam pOuter = (IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[0];
            // Secondary beam height at its cut end against the main beam. The outer body is
            // intersected along the Z axis through the mid origin. The extreme points, projected
            // along the beam axis onto the cut plane, give the height. With more than two points,
            // the smaller of the distances from the outer points to their neighbours gives the
            // flange thickness, using only the top side when exactly three points exist.
            IStraightBeam pInner = (IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1];
            double secBeamHeight = pInner.getProfType().getGeometricalData(eProfCommonData.DATAITEM_1);//H
            m_dSecBeamFlangeThick = pInner.getProfType().getGeometricalData(eProfCommonData.DATAITEM_4);//TF

            ICS3d csOuter2Inner_Start = null, csOuter2Inner_End = null;
            eBeamEnd nOuter2inner_atStart = default(eBeamEnd), nOuter2inner_atEnd = default(eBeamEnd);

            pInner.getCutOuterCS(false, (IBeam)pOuter, ref csOuter2Inner_Start, ref csOuter2Inner_End,
                                ref nOuter2inner_atStart, ref nOuter2inner_atEnd);
            try
            {
                // get outer face of the secondary beam
                IAstModeler mainModeler = pInner.getAstModeler(eBodyContext.Outer);
                IPlane pOuterPlate = (IPlane)new DSCGEOMCOMLib.planeClass();
                pOuterPlate.CreateFromPointAndNormal(csOuter2Inner_Start.Origin, csOuter2Inner_Start.ZAxis);

                // determine line
                ILine3d pLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                pLine.CreateFromVectorAndPoint(pInner.PhysicalCSMid.Origin, pInner.PhysicalCSMid.ZAxis);// ok for rectangle, circle, T,I,U, channel websection
                // Intersect outer surface
                IPoint3dArray pPoints = mainModeler.intersectWithLine(pLine);
                if (pPoints.Count > 1)
                {
                    // here we would take the max value for the plate length
                    Utils.SortPoints(ref pPoints, pInner.PhysicalCSMid.ZAxis);
                    IPoint3d pTopPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IPoint3d pBottomPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    pTopPt.setFrom(pPoints[0]);
                    pBottomPt.setFrom(pPoints[(pPoints.Count - 1)]);

                    pTopPt.Project(pOuterPlate, pInner.PhysicalCSMid.XAxis);
                    pBottomPt.Project(pOuterPlate, pInner.PhysicalCSMid.XAxis);

                    // compute secondary height length 
                    secBeamHeight = pTopPt.DistanceTo(pBottomPt);

                    if (pPoints.Count > 2)
                    {
                        IPoint3d pA = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        IPoint3d pB = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        double tf1 = double.MaxValue, tf2 = double.MaxValue;

                        pA.setFrom(pPoints[1]);
                        pA.Project(pOuterPlate, pInner.PhysicalCSMid.XAxis);
                        tf1 = pTopPt.DistanceTo(pA);

                        if (pPoints.Count > 3)
                        {
                            pB.setFrom(pPoints[2]);
                            pB.Project(pOuterPlate, pInner.PhysicalCSMid.XAxis);
                            tf2 = pB.DistanceTo(pBottomPt);
                        }

                        // channel/u-sections
                        m_dSecBeamFlangeThick = Math.Min(tf1, tf2);
                    }
                }
            }
            catch (Exception)
            {
                // If the modeler throws, the nominal height and flange thickness are divided by
                // the sine of an angle taken from the beam's X axis projected onto the cut plane,
                // for example 400 / 0.8 = 500. A sine of 1e-6 or less keeps the nominal values.
                IPlane pOuterPlate = (IPlane)new DSCGEOMCOMLib.planeClass();
                pOuterPlate.CreateFromPointAndNormal(csOuter2Inner_Start.Origin, csOuter2Inner_Start.ZAxis);// the plate will be projected

                IVector3d pPt = pInner.PhysicalCSMid.XAxis; // the point that will be projected
                pPt.Project(pOuterPlate);

                double dAngle = Math.Sin(pPt.GetAngle(pInner.PhysicalCSMid.XAxis));

                if (dAngle > 0.000001)
                {
                    secBeamHeight /= dAngle;
                    m_dSecBeamFlangeThick /= dAngle;
                }
            }
            return secBeamHeight;
        }

        //
        // Function: getSecBeamWidthAtShortening
        // This function gets the secondary beam width outer end shortening.
        //
        // Arguments: none
        private double getSecBeamWidthAtShortening()
        {
            // shortening at the end and offset among the sections
            IStraightBeam pOuter = (IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[0];
            // Width counterpart of the height measurement: it works along the Y axis on the web
            // and flanges body, and sets m_dSecBeamWebThick from the neighbouring points in the
            // same way as the flange thickness.
            IStraightBeam pInner = (IStraightBeam)((IAstObjectsArr)m_joint.InputObjects)[1];

            double dBeamHCol = pInner.getProfType().getGeometricalData(eProfCommonData.DATAITEM_2);//HCol
            m_dSecBeamWebThick = pInner.getProfType().getGeometricalData(eProfCommonData.DATAITEM_3);//TW

            ICS3d csOuter2Inner_Start = null, csOuter2Inner_End = null;
            eBeamEnd nOuter2inner_atStart = default(eBeamEnd), nOuter2inner_atEnd = default(eBeamEnd);

            pInner.getCutOuterCS(false, (IBeam)pOuter, ref csOuter2Inner_Start, ref csOuter2Inner_End,
                                ref nOuter2inner_atStart, ref nOuter2inner_atEnd);
            try
            {
                // get outer face of the secondary beam
                IPlane pOuterPlate = (IPlane)new DSCGEOMCOMLib.planeClass();
                pOuterPlate.CreateFromPointAndNormal(csOuter2Inner_Start.Origin, csOuter2Inner_Start.ZAxis);

                // determine line
                ILine3d pLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                pLine.CreateFromVectorAndPoint(pInner.PhysicalCSMid.Origin, pInner.PhysicalCSMid.YAxis);// ok for rectangular profile and I-U-T-C web section
                // Intersect outer surface
                IAstModeler mainModeler = pInner.getAstModeler(eBodyContext.WebAndFlanges);
                IPoint3dArray pPoints = mainModeler.intersectWithLine(pLine);
                if (pPoints.Count > 1)
                {
                    // here we would take the max value for the plate length
                    Utils.SortPoints(ref pPoints, pInner.PhysicalCSMid.YAxis);
                    IPoint3d pTopPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IPoint3d pBottomPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    pTopPt.setFrom(pPoints[0]);
                    pBottomPt.setFrom(pPoints[(pPoints.Count - 1)]);
                    pTopPt.Project(pOuterPlate, pInner.PhysicalCSMid.XAxis);
                    pBottomPt.Project(pOuterPlate, pInner.PhysicalCSMid.XAxis);

                    // compute secondary width length 
                    dBeamHCol = pTopPt.DistanceTo(pBottomPt);

                    if (pPoints.Count > 2)
                    {
                        IPoint3d pA = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        IPoint3d pB = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        double tf1 = double.MaxValue, tf2 = double.MaxValue;

                        pA.setFrom(pPoints[1]);
                        pA.Project(pOuterPlate, pInner.PhysicalCSMid.XAxis);
                        tf1 = pTopPt.DistanceTo(pA);

                        if (pPoints.Count > 3)
                        {
                            pB.setFrom(pPoints[2]);
                            pB.Project(pOuterPlate, pInner.PhysicalCSMid.XAxis);
                            tf2 = pB.DistanceTo(pBottomPt);
                        }

                        // channel/u-sections
                        m_dSecBeamWebThick = Math.Min(tf1, tf2);
                    }
                }
            }
            catch (Exception)
            {
                IPlane pOuterPlate = (IPlane)new DSCGEOMCOMLib.planeClass();
                pOuterPlate.CreateFromPointAndNormal(csOuter2Inner_Start.Origin, csOuter2Inner_Start.ZAxis);// the plate will be projected

                IVector3d pPt = pInner.PhysicalCSMid.YAxis; // the point that will be projected
                pPt.Project(pOuterPlate);

                double dAngle = Math.Sin(pPt.GetAngle(pInner.PhysicalCSMid.XAxis));
                
                if (dAngle > 0.000001)
                {
                    dBeamHCol /= dAngle;
                    m_dSecBeamWebThick /= dAngle;
                }
            }
            return dBeamHCol;
        }

        #endregion

        #region // Report reports

        //
        // Function: setInputBeamData
        // This function prints in the check the input of the two beams.
        //
        // Arguments: pReport
        private void setInputBeamData(JointDesignReport Report)
        {
            // Creates the formatter first, because GenericString and CheckJoint's chapter titles
            // depend on it. The main and secondary beam lines show the profile name, host ID and
            // material name, so the materials must already be loaded.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            Report.AddChapter(Prompts.Instance["Standard"]);

            string porfName = "", nameID = "";
            nameID = Utils.GetAstID(m_joint, ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]));
            porfName = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[0]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], porfName, nameID, m_MainBeamMaterial.MaterialRunName));

            nameID = Utils.GetAstID(m_joint, ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]));
            porfName = ((IBeam)((IAstObjectsArr)m_joint.InputObjects)[1]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], porfName, nameID, m_SecBeamMaterial.MaterialRunName));
        }
        /// <summary>
        /// Returns the formatter created in setInputBeamData; it is null until that method has run.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        //
        // Function: AddJointPicture (NOT SUITABLE TO ALL!!!)
        // This function prints in the check the joint view.
        //
        // Arguments: pReport
        private void AddJointPicture(JointDesignReport Report)
        {
            // Opens the bitmap DLL as data and reads the MOMENTENDPLATE resource from it.
            IntPtr hLib = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            System.Drawing.Bitmap Bitmap = System.Drawing.Bitmap.FromResource(hLib, "MOMENTENDPLATE");

            // The image is saved next to the output files with "1" appended to the name: .jpg for
            // an RTF report, .bmp otherwise.
            string rssFile = m_joint.GetModuleOutputFileName(this) + "1";
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                rssFile += ".jpg";
                Bitmap.Save(rssFile, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
            else
            {
                rssFile += ".bmp";
                Bitmap.Save(rssFile, System.Drawing.Imaging.ImageFormat.Bmp);
            }

            string filename = "";
            // The report receives only the part after the last backslash, so the picture is
            // referenced by its name relative to the report's folder.
            string[] ff = rssFile.Split('\\');
            if (ff.Length - 1 > -1)
            {
                filename = ff[ff.Length - 1];
            }

            if (null != filename)
            {
                Report.AddPicture(filename);
            }
            // The library handle is released only after the bitmap has been saved.
            FreeLibrary(hLib);
        }
        #endregion
    }
}
