/*
 * Designs and checks a clip-angle connection between two beams as a COM-visible stress module.
 * CheckJoint verifies the current joint parameters, and PresizeJoint first picks gauges and then
 * raises bolt diameters and weld sizes. Both paths load settings, load cases and materials into
 * shared fields through setDefaultValues, derive cope data and angle length, and build one
 * RectangularBoltPattern per beam. They then run bolt, angle, beam, coped-web, weld and axial
 * checks for each load case. Input object 0 is handled as the main beam and object 1 as the
 * secondary, and results go to a .txt short report and an .rtf or .html detailed report.
 */
using System;
using AstSTEELAUTOMATIONLib;
using AstDocReport;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;


namespace CyvaBex
{
    /// <summary>
    /// The fixed GUID and the ComVisible attribute expose the class to COM under a stable identity,
    /// so the host can create it through the three module interfaces it implements. Changing the
    /// GUID makes it a different COM class for any registration that refers to it.
    /// </summary>
    [Guid("8DFBB489-C50E-4eba-95B7-525DD14248A4")]
    [ComVisible(true)]
    public class ClipAngleDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Kernel32 imports are used only by AddJointPicture to map a resource DLL and release it
        /// again. LOAD_LIBRARY_AS_DATAFILE (2) maps the DLL as data, so its bitmap resources can be
        /// read without running any of its code.
        /// </summary>
        [DllImport ("kernel32.dll")]
        static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
        [DllImport ("kernel32.dll")]
        static extern bool FreeLibrary(IntPtr hModule);
        private const int LOAD_LIBRARY_AS_DATAFILE = 2;

        //Module constructor
        public ClipAngleDesign()
        {
            //Module related parameters
            m_DesignSystem = DesignSystem.Metric;
            // Each field gets a starting value here. setDefaultValues replaces the standard,
            // design system, report format, thread condition, bolt data, cut back, weld value and
            // all load arrays before any check reads them. The one-element arrays keep m_dfV,
            // m_dfP and their projections non-null, so code that indexes them before a run finds
            // element 0 at zero. Cope fields, the net height and the angle length are replaced
            // later by the cope computations and computeAngleLength.
            m_NAStandard = NAStandard.LRFD;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_dfFEXX = 413.685;
            m_dfTRPlastic = 50.0;
            m_dfTRElastic = 50.0;
            m_dfVR = 50.0;
            m_dfV = new double[1];
            m_dfP = new double[1];
            m_dfP_proj = new double[1];
            m_dfV_proj = new double[1];
            m_sCaseName = new string[1];
            m_nRecalculateSimpleMaxTorsor = 0;
            m_nDefaultUniformLoad = 0;
            m_dfTopCopeLength = 0.0;
            m_dfTopCopeDepth = 0.0;
            m_dfBottomCopeLength = 0.0;
            m_dfBottomCopeDepth = 0.0;
            m_dfSecBeamMinHeight = 200.0;
            m_dfAngleLength = 200.0;
            m_BoltThreadCondition = eBoltThreadCondition.N;
            m_dfHoleTolerance = 0.0;
            m_dfBoltDiameter = 16.0;
            m_nBoltStagger = 0;
            m_dfCutBack = 10.0;
            m_nBoltCheckMethod = 0;
        }
        //Module destructor
        ~ClipAngleDesign()
        { 
        }
        /// <summary>
        /// The host sets Joint before calling any processing method. Every method reads input
        /// objects, parameters and output file names from this joint, so a null joint ends those
        /// methods with a null reference exception.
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
        /// Always reports the literal "Standard", and the setter discards its value. The standard
        /// actually used comes from the DefaultNAStandard module data read in setDefaultValues: 0
        /// gives LRFD and any other value gives ASD.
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

        //INodeStressAppModule interface functions
        public bool DesignEngineAvailable()
        {
            // No runtime condition is tested, so the module reports its engine as available in
            // every state, including before Joint is set.
            return true;
        }

        public eJointStatus ExportJoint()	
        {
            // Export is not supported. GetProcessingModes reports export as unavailable, and this
            // method returns not checked without touching the joint. ImportJoint mirrors this for
            // import.
            return eJointStatus.eJointNotChecked; 
        }

        public void FreeUserPages()
        {
            // Disposes the settings and loads dialogs created by GetUserSettingsPages and
            // GetUserPages and clears the fields. A repeated call, or a call before the pages
            // exist, therefore does nothing. The window handles handed to the host in RulePage
            // objects refer to these dialogs and must not be used after this call.
            if (m_pSettingsPage != null)
            {
                // Free the page dialog
                m_pSettingsPage.Dispose();
                m_pSettingsPage = null;
            }
            if (m_pTorsorsPage != null)
            {
                // Free the page dialog
                m_pTorsorsPage.Dispose();
                m_pTorsorsPage = null;
            }
        }

        public void FreeUserTorsorsPage()	
        {
            // Free the page dialog
            if (m_SimpleTorsorsPage != null)
            {
                // Pairs with GetUserTorsorsPage. The dialog whose handle was given to the host is
                // disposed and the field is cleared, so a second call is harmless.
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }

        public bool GetFeatureName(ref string FeatureName)	
        {
            // The feature name is a fixed key. The method ignores the incoming value and returns
            // true in every case.
            FeatureName = "JOINT_DESIGN_NA"; 
            return true;
        }

        public void InvalidFeature(int reserved)	
        {
            return;
        }

        public string GetExportName()	
        {  
            // The empty export and import names match the import and export modes that
            // GetProcessingModes reports as unavailable.
            return ""; 
        }

        public string GetImportName()	
        { 
            return ""; 
        }

        public string GetLastReportFilename(bool bQuickReportFilename)	
        { 
            if (bQuickReportFilename)
            {
                // Both branches build on the same GetModuleOutputFileName base that CheckJoint and
                // doJointPresize write to, so the names returned here are the files those runs
                // produce.
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            }
            else
            {
                // ReportFormat is read from the module data, with the configured
                // C0_JointDesignReportFormat as fallback. A value of 0 selects RTF and any other
                // value selects HTML. The choice is also stored in m_DetailedReportFormat, and
                // setDefaultValues sets that field again from the same setting at the start of
                // every run.
                int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
                if (nReportFormat == 0)
                {
                    m_DetailedReportFormat = eDetailedReportFormat.RTF;
                    return m_joint.GetModuleOutputFileName(this) + ".rtf";
                }
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
                return m_joint.GetModuleOutputFileName(this) + ".html";
            }
        }

        public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable) 
        {
            // Check and presize are offered, while import and export are not. Load cases are
            // offered only when the AutomaticValues module data is 0. setDefaultValues reads the
            // same key, and a value of 1 makes it replace all load cases with one computed
            // uniform-load case.
            bCheckAvailable		= true;
            bPresizeAvailable	= true;
            bImportAvailable	= false;
            bExportAvailable	= false;
            bUseLoadCasesAvailable = ( 0 == (int)(Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues")) );
        }
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            // A new TorsorsDlg is created on each call and kept in m_pTorsorsPage so FreeUserPages
            // can dispose it. The host receives only the dialog's window handle, cast to int,
            // inside the RulePage.
            m_pTorsorsPage = new TorsorsDlg(false);
            m_pTorsorsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();
            page.title = 88136;  // Loads
            page.hWnd = (int)m_pTorsorsPage.Handle;   // the handle to your page

            pagesRet.Add(page);
        }

        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            // Follows the same pattern as GetUserPages, but for the settings dialog. One prompt id
            // serves as both the property sheet prompt and the page title.
            pPropSheetData.SheetPrompt = 88140; // Settings

            m_pSettingsPage = new NAStandardDlg(false);
            m_pSettingsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();
            page.title = 88140;  // Settings
            page.hWnd = (int)m_pSettingsPage.Handle;   // the handle to your page

            pagesSettingsRet.Add(page);
        }

        public void GetUserTorsorsPage(RulePage pageRet)	
        {
            // The host supplies the RulePage, so only its handle is filled in. The dialog stays
            // alive in m_SimpleTorsorsPage until FreeUserTorsorsPage disposes it.
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
        }

        public eJointStatus ImportJoint()	
        {
            return eJointStatus.eJointNotChecked;
        }

        public eJointStatus CheckJoint()
        {
            // The status starts as not checked and is returned unchanged unless the joint has
            // exactly two input objects. With two inputs it becomes OK and afterwards can only
            // move to not OK, because no later step sets it back. For example, a passing bolt
            // check that follows a failing angle check still leaves not OK.
            eJointStatus Status = eJointStatus.eJointNotChecked;
            if ((int)m_joint.InputObjects.Count != 2)
            {
                return Status;
            }
            Status = eJointStatus.eJointOK;

            bool bShowLoadCaseName;
            // This call must run before everything below, because it fills the load arrays,
            // materials, angle data, bolt diameter and cut back that the patterns and checks read.
            // Passing true takes the angle material from a created cleat. bShowLoadCaseName comes
            // back false for the single automatic case or for a lone case whose name starts with
            // SimpleMax.
            setDefaultValues(true, out bShowLoadCaseName);

            // Prepare the report
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            // setInputBeamData, which runs next, must come before any use of GenericString,
            // because it creates the formatter that GenericString returns. It also adds the
            // standard chapter that setConnectionCappacity later addresses as chapter 0.
            Report.Name = Prompts.Instance["ClipAngle_ReportTitle"];

            // Set input beams data
            setInputBeamData(Report);
            // Joint picture
            try
            {
                // The picture is optional. Any exception from mapping the resource DLL, reading
                // the bitmap or saving the image file is swallowed, so the checks and reports
                // still run without a picture.
                AddJointPicture(Report);
            }
            catch (Exception) { }

            // Check the profile strength
            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
            // The profile check runs once for the joint, not once per load case, and its outcome
            // does not affect the returned status.
            checkSecondaryBeamProfile(Report);
            // Cope dimensions are measured from the modelled geometry first. If that throws,
            // computeCopeData4Presize derives them from parameters and profile data instead. Both
            // write the shared cope fields and the net height that checkBeam,
            // checkCopedBeamWebStrength and the secondary bolt offsets read.
            try
            {
                // Compute the coping depth and length if applicable
                computeCopeData();
            }
            catch (Exception) { computeCopeData4Presize(); }
            // This must follow setDefaultValues, because it reads m_nBoltStagger. It must also
            // come before the angle and weld checks, which use m_dfAngleLength.
            computeAngleLength();

            // WeldedAt decides between bolts and welds on each side. 0 bolts both sides; 1 welds
            // the main side and bolts the secondary; 2 bolts the main side and welds the
            // secondary; 3 welds both sides. The pattern builders use the same mapping to zero
            // their counts on a welded side.
            int nWeldedAt = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);

            RectangularBoltPattern BoltPatternOnMain, BoltPatternOnSec;
            // The patterns are built once and shared by every load case, because they depend only
            // on joint parameters and on values set by setDefaultValues.
            getBoltPatternOnMainBeam(out BoltPatternOnMain);
            getBoltPatternOnSecBeam(out BoltPatternOnSec);
            // Each index selects one entry of the parallel load arrays. Four checks run for every
            // case: angle on main, angle on secondary, beam, and coped web. The bolt, weld and
            // axial checks depend on WeldedAt and the load. A multi-case report therefore repeats
            // this chapter sequence for each case.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                if (bShowLoadCaseName)
                {
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
                }

                if (nWeldedAt == 0 || nWeldedAt == 2)
                {
                    // Bolt verifications on main beam
                    if (checkBoltsOnMain(Report, BoltPatternOnMain, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }
                if (nWeldedAt == 0 || nWeldedAt == 1)
                {
                    // Bolt verifications on secondary beam
                    if (checkBoltsOnSec(Report, BoltPatternOnSec, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }

                // Angle strength verifications on main beam
                if (checkAngleOnMain(Report, BoltPatternOnMain, i) == eJointStatus.eJointNotOK)
                {
                    Status = eJointStatus.eJointNotOK;
                }
                // Angle strength verifications on secondary beam
                if (checkAngleOnSec(Report, BoltPatternOnSec, i) == eJointStatus.eJointNotOK)
                {
                    Status = eJointStatus.eJointNotOK;
                }
                // Beam strength checking
                if (checkBeam(Report, BoltPatternOnSec, i) == eJointStatus.eJointNotOK)
                {
                    Status = eJointStatus.eJointNotOK;
                }
                // Web strength of coped beam checking
                if (checkCopedBeamWebStrength(Report, i) == eJointStatus.eJointNotOK)
                {
                    Status = eJointStatus.eJointNotOK;
                }
                if (nWeldedAt == 1 || nWeldedAt == 3)
                {
                    // Weld checking on main beam
                    if (checkWeldOnMain(Report, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }
                if (nWeldedAt == 2 || nWeldedAt == 3)
                {
                    // Weld checking on secondary
                    if (checkWeldOnSec(Report, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }
                // On a side welded to the main beam, the axial check skips prying. On a welded
                // secondary side it skips the angle strength under axial load. With WeldedAt 3
                // both are switched off.
                bool bPryingChck = true, bAngleStrengthOnAxialLoad = true;
                if (nWeldedAt == 1 || nWeldedAt == 3)
                {
                    bPryingChck = false;
                }
                if (nWeldedAt == 2 || nWeldedAt == 3)
                {
                    bAngleStrengthOnAxialLoad = false;
                }
                // The axial check runs only when the projected value is above zero and
                // Utils.Equals does not treat it as zero. Cases with zero or negative m_dfP_proj
                // skip it.
                if (m_dfP_proj[i] > 0.0 && !Utils.Equals(m_dfP_proj[i], 0.0))
                {
                    if (checkAxialLoad(Report, BoltPatternOnMain, BoltPatternOnSec, bPryingChck, bAngleStrengthOnAxialLoad, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }
            }

            // Output the joint Calculation
            setConnectionCappacity(Report);
            // setConnectionCappacity, just above, and this call both read
            // Report.ConnectionCapacity, which the checks fill. Both must therefore come after the
            // case loop. Here the capacity goes into joint parameters; above, it goes into the
            // report summary.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            Report.SetSupportMathMl(true);
            // The short report always goes to .txt. The detailed format follows
            // m_DetailedReportFormat as set from ReportFormat, which matches the names
            // GetLastReportFilename returns.
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }

            return Status;
        }

        public eJointStatus PresizeJoint()
        {
            // A joint without exactly two inputs returns not checked straight away. Otherwise the
            // initial OK is overwritten, and the result comes only from doJointPresize.
            eJointStatus Status = eJointStatus.eJointOK;
            if ((int)m_joint.InputObjects.Count != 2)
            {
                return eJointStatus.eJointNotChecked;
            }

            bool bColumnBeamSitation = false;
            DSCGEOMCOMLib.Vector3d vZ = new DSCGEOMCOMLib.Vector3dClass();
            vZ.Create(0.0, 0.0, 1.0);
            // The main beam counts as a column when its mid X axis is parallel to global Z within
            // the 0.1 tolerance passed to IsParallelTo. The flag selects the first gauge type and
            // enables the flange width test in verifySituation4Presize.
            bColumnBeamSitation = vZ.IsParallelTo((DSCGEOMCOMLib.Vector3d)(object)((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.XAxis, 0.1);

            int nGaugeType;
            // Gauge types are tried from the one Utils returns up to type 2. Each pass writes that
            // gauge's angle, weld and bolt-line parameters into the joint, then tests the leg edge
            // distance and the column flange. The loop stops at the first passing type or after
            // type 2. The last written values stay in the joint even if no type passed, and
            // doJointPresize runs on them; for example, a start at 0 that fails every time ends
            // with type 2's values.
            nGaugeType = Utils.GetGaugeType4ClipAngles(bColumnBeamSitation);
            bool bProceed = true;
            do
            {
                setGaugeValues(nGaugeType, bColumnBeamSitation);
                bProceed = verifySituation4Presize(bColumnBeamSitation);
                nGaugeType++;
            }while(!bProceed && nGaugeType <= 2);

            Status = doJointPresize();
            return Status;
        }

        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            // Shows the parameter dialog modally. bReadOnly is passed through, so the dialog
            // itself decides whether edits are allowed.
            ClipAngleParametersDlg AutoConnSituationPage = new ClipAngleParametersDlg();
            AutoConnSituationPage.setJoint(this, bReadOnly);
            AutoConnSituationPage.ShowDialog();
        }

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

        public void GetUsedParameters(ref Array pUsedParams)
        {
            // Returns the joint parameter names this module declares to the host. The array is
            // rebuilt on every call and replaces whatever pUsedParams held before.
            string[] UsedParams = { "AlignToSlope", "AngleLength", "AngleSize", "BoltsDiameter", "BoltsStagger",
                                  "BottomCope", "BottomCopeDepth", "BottomCopeLength", "BottomCopeSetting4Depth", 
                                  "BottomCopeSetting4Length", "CutBack", "HorizSetOutMain", "HorizSetOutSec",
                                  "LongLegSide", "MainHorizBackMark", "MainHorizSpacing", "MainSlotDirection",
                                  "MainSlotLength", "MainSlotOffset", "MainSlottedParts", "NoAngles", "NoBoltsMainHoriz", 
                                  "NoBoltsSecHoriz", "SecClearance", "SecHorizBackMark", "SecHorizSpacing", "SecSlotDirection",
                                  "SecSlotLength", "SecSlotOffset", "SecSlottedParts", "TopCope", "TopCopeDepth", "TopCopeLength", 
                                  "TopCopeSetting4Depth", "TopCopeSetting4Length", "VertDistToFirstGr", "VertEdgeDist", "VertEndDist", 
                                  "VertNoBoltsGr1", "VertNoBoltsGr2", "VertSetOut", "VertSetOutDist", 
                                  "VertSpacingGr1", "VertSpacingGr2", "WeldedAt", "WeldSizeMain", "WeldSizeSec" };
            pUsedParams = UsedParams;
        }

        /*************************Private methods***********************/
        private UnitFormattableString GenericString 
        { 
            // Returns the formatter created in setInputBeamData. It is null until that method has
            // run on this instance, so GenericString.Format calls must come after it in each run.
            get 
                {
                    return m_UnitFormattableString;
                }
        }
         
        private eJointStatus checkBoltsOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Index 0 of the two arrays describes the angle and index 1 the main beam, the two
            // plies the bolts connect. The main beam ply is its web thickness when
            // isMainBeamRotated reports a rotation, and its flange thickness otherwise.
            eJointStatus Status;
            double[] dfSteelFu = new double[2];
            double[] dfSteelThicknesses = new double[2];
            dfSteelThicknesses[0] = m_dfAngleThickness;
            bool bRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotated, true);
            if (bRotated)
            {
                dfSteelThicknesses[1] = (double)((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            }
            else
            {
                dfSteelThicknesses[1] = (double)((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfFlangeThickness);
            }
            dfSteelFu[0] = m_AngleMaterial.Fu;
            dfSteelFu[1] = m_MainBeamMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnMain"]);
            BoltStrengthCheck oBoltCheck = new BoltStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard,
                                                                  m_DesignSystem, BoltPattern, dfSteelFu, dfSteelThicknesses, true, 0.0);
            // NoAngles 0 means two identical angles share the load, and any other value means one
            // angle. The same mapping is used in every check and in presizing.
            oBoltCheck.NumberOfIdenticalConnObjs = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            oBoltCheck.BoltVerticalTopOffset[0] = 0.0;
            oBoltCheck.BoltVerticalTopOffset[1] = 0.0;
            oBoltCheck.BoltHorizontalLeftOffset[0] = 0.0;
            oBoltCheck.BoltHorizontalLeftOffset[1] = 0.0;
            oBoltCheck.ThreadCondition = m_BoltThreadCondition;
            oBoltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            // We do on purpose, because maybe we need it for the second check
            oBoltCheck.VerfiyConditions = false;
            // The conditions are verified first, with all offsets at zero. Only afterwards is the
            // second ply's top offset set from getBoltRowsStartDistOffsetToBeam, so the conditions
            // and the strength check see different vertical offsets.
            Status = (oBoltCheck.VerifyConditions() == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);
            oBoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, true);
            // A projected value at or below zero (or equal to zero per Utils.Equals) marks the
            // case as shear only for this bolt check.
            if (m_dfP_proj[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
            {
                oBoltCheck.OnlyShearForceExists = true;
            }

            // Check always runs, so its chapter always reaches the report. When the conditions
            // failed, its result is ignored and the status stays not OK. The combined-forces step
            // below follows the same rule.
            if (Status == eJointStatus.eJointOK)
            {
                Status = (oBoltCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == 0 ? eJointStatus.eJointOK : eJointStatus.eJointNotOK);
            }
            else {
                oBoltCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);
            }
            // The combined-forces verification is added only for a projected value above zero,
            // using the projected pair of the case.
            if (m_dfP_proj[nTorsorsIndex] > 0.0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
            {
                if (Status == eJointStatus.eJointOK)
                {
                    Status = (oBoltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.eJointOK : eJointStatus.eJointNotOK);
                }
                else
                {
                    oBoltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                }
            }

            return Status;
        }

        private eJointStatus checkBoltsOnSec(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus Status;
            double[] dfSteelFu = new double[2];
            double[] dfSteelThicknesses = new double[2];
            dfSteelThicknesses[0] = m_dfAngleThickness;
            // On the secondary side, the beam ply is the secondary web whatever the beam's
            // rotation, and its material supplies the second entry.
            dfSteelThicknesses[1] = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            dfSteelFu[0] = m_AngleMaterial.Fu;
            dfSteelFu[1] = m_SecBeamMaterial.Fu;
            double dfCombAngle = 0.0;
            // AlignToSlope 0 passes false and any other value passes true to
            // getCombinedForcesAngleAtSecondary. The resulting angle goes to BoltStrengthCheck
            // together with the unprojected m_dfP and m_dfV of the case.
            int nAlignToSlope = (int)Utils.getJointParameter(m_joint, "AlignToSlope", 0);
            if (nAlignToSlope == 0)
            {
                Utils.getCombinedForcesAngleAtSecondary((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], false, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dfCombAngle);
            }
            else
            {
                Utils.getCombinedForcesAngleAtSecondary((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], true, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dfCombAngle);
            }

            Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnSecondary"]);
            BoltStrengthCheck oBoltCheck = new BoltStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard,
                                                                  m_DesignSystem, BoltPattern, dfSteelFu, dfSteelThicknesses, false, dfCombAngle);
            oBoltCheck.NumberOfIdenticalConnObjs = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            oBoltCheck.BoltVerticalTopOffset[0] = 0.0;
            // The beam ply is offset vertically by the row start distance, which on this side
            // subtracts the top cope depth. It is offset horizontally by minus the cut back; for a
            // cut back of 10 the horizontal offset is −10. The angle ply keeps both offsets at
            // zero.
            oBoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, false);
            oBoltCheck.BoltHorizontalLeftOffset[0] = 0.0;
            oBoltCheck.BoltHorizontalLeftOffset[1] = -m_dfCutBack;
            oBoltCheck.ThreadCondition = m_BoltThreadCondition;
            oBoltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            oBoltCheck.UseElasticMethod = m_nBoltCheckMethod;
            // The shear-only flag here tests the unprojected m_dfP, whereas the main side tests
            // m_dfP_proj.
            if (m_dfP[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP[nTorsorsIndex], 0.0))
            {
                oBoltCheck.OnlyShearForceExists = true;
            }
            // The first argument is the resultant √(V² + P²) of the case; for example, m_dfV 30
            // and m_dfP 40 give 50. The projected pair and the raw m_dfV follow. This side makes
            // no separate conditions pass and no combined-forces pass.
            Status = (oBoltCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex]), m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex])== 0? eJointStatus.eJointOK:eJointStatus.eJointNotOK);
            return Status;
        }

        private eJointStatus checkAngleOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus Status = eJointStatus.eJointNotChecked;
            double dfFu = 0.0, dfFy = 0.0;
            dfFu = m_AngleMaterial.Fu;
            dfFy = m_AngleMaterial.Fy;
            double dfBeamFlangeThickness = (double)((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfFlangeThickness);
            
            // bWeldStrenthException stays true when the main side is bolted, and becomes false for
            // WeldedAt 1 or 3, the values for which CheckJoint runs the main-side weld check. The
            // main beam's flange thickness is passed as the second thickness.
            bool bWeldStrenthException = true;
            int nWeldedAt = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            if (nWeldedAt == 1 || nWeldedAt == 3)
            {
                bWeldStrenthException = false;
            }

            Report.AddChapter(Prompts.Instance["JCheck_AngleCheckingOnMainBeam"]);
            AngleStrengthCheck oAngCheck = new AngleStrengthCheck(new UnitsManager(m_joint.Units),Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfAngleThickness, dfBeamFlangeThickness, bWeldStrenthException, m_dfAngleLength, dfFu, dfFy, true);
            oAngCheck.NumberOfIdenticalConnObjs = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            // Only the projected m_dfV_proj of the case is checked. The last constructor argument
            // is true here and false in checkAngleOnSec; it is the only difference in how the two
            // sides construct the check.
            Status = (oAngCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);

            return Status;
        }

        private eJointStatus checkAngleOnSec(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus Status = eJointStatus.eJointNotChecked;
            double dfFu = 0.0, dfFy = 0.0;
            dfFu = m_AngleMaterial.Fu;
            dfFy = m_AngleMaterial.Fy;
            IProfType pProfType = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfBeamFlangeThickness = (double)pProfType.getGeometricalData(eProfCommonData.eProfFlangeThickness);

            // Mirrors checkAngleOnMain for the secondary side. The flange thickness comes from the
            // secondary profile, and the flag turns false for WeldedAt 2 or 3, the values that run
            // the secondary weld check.
            bool bWeldStrenthException = true;
            int nWeldedAt = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            if (nWeldedAt == 2 || nWeldedAt == 3)
            {
                bWeldStrenthException = false;
            }

            Report.AddChapter(Prompts.Instance["JCheck_AngleCheckingOnSecBeam"]);
            AngleStrengthCheck oAngCheck = new AngleStrengthCheck(new UnitsManager(m_joint.Units),Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfAngleThickness, dfBeamFlangeThickness, bWeldStrenthException, m_dfAngleLength, dfFu, dfFy, false);
            oAngCheck.NumberOfIdenticalConnObjs = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            Status = (oAngCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);

            return Status;
        }

        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            string sWeldElectrode;
            int nDefaultNAStandard, nUFLType, nMomentType;
            Utils.getConfigurationData(out sWeldElectrode, out nDefaultNAStandard, out m_nDefaultUniformLoad, out nUFLType, 
                                            out nMomentType, out m_nBoltCheckMethod);

            // Values come in two layers. getConfigurationData supplies defaults, and each default
            // is then overridden by module data stored on the joint, if present.
            // BoltThreadCondition and ReportFormat skip the first layer, falling back to 0 and to
            // the configured report format.
            nDefaultNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nDefaultNAStandard);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
            nUFLType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nUFLType);
            sWeldElectrode = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sWeldElectrode);
            int nBTCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
            nMomentType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", nMomentType);
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
            int nRFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            // 0 selects thread condition N and any other value selects X. Likewise,
            // DefaultNAStandard 0 gives LRFD and ReportFormat 0 gives RTF, with every other value
            // giving the alternative.
            if (nBTCondition == 0)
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
            if (nRFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
            }

            // The field is reset to Metric before getDesignSystem receives it by reference, so
            // every run starts from Metric rather than from the previous run's value.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            // This replaces the constructor value. Both weld checks and the minimum-size formula
            // in presizeWeld use it.
            m_dfFEXX = Utils.getFEXXValue(sWeldElectrode);

            // AutomaticValues defaults to 0 when the joint uses detailed torsors and to 1
            // otherwise, and module data can then override it. The uniform-load efforts are
            // computed in both branches, although only the automatic branch reads m_dfVR,
            // m_dfTRPlastic or m_dfTRElastic.
            int nRTORValue = 1;
            if (m_joint.UseDetailedTorsors)
            {
                nRTORValue = 0;
            }
            nRTORValue = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nRTORValue);
            double dfExtraEffort1, dfExtraEffort2;
            Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], m_NAStandard, 
                                            out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out dfExtraEffort1, out dfExtraEffort2);
            // One case is built. DefaultUniformLoad 0 takes m_dfVR; otherwise UFLType 0 takes
            // m_dfTRPlastic and any other value takes m_dfTRElastic. m_dfP is 0, so the axial and
            // combined-force steps are skipped for this case. m_sCaseName[0] stays null, which is
            // never formatted because bShowLoadCaseName is false.
            if (nRTORValue == 1)
            {
                bShowLoadCaseName = false;
                m_dfV = new double[1];
                m_dfP = new double[1];
                m_dfP_proj = new double[1];
                m_dfV_proj = new double[1];
                m_sCaseName = new string[1];
                if (m_nDefaultUniformLoad == 0)
                {
                    m_dfV[0] = m_dfVR;
                }
                else
                {
                    if (nUFLType == 0)
                    {
                        m_dfV[0] = m_dfTRPlastic;
                    }
                    else
                    {
                        m_dfV[0] = m_dfTRElastic;
                    }
                }
                m_dfP[0] = 0.0;

            }
            else
            {
                bShowLoadCaseName = true;
                double[] MArray;
                // computeTheEfforts replaces m_dfP, m_dfV and m_sCaseName. The projected arrays
                // are sized from the case names, so the loops here and in both case loops assume
                // that all five arrays share that length. A single case whose name starts with
                // SimpleMax is reported without a case heading.
                Utils.computeTheEfforts(m_joint, (IJointLoadingCases)m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out MArray, out m_dfP, out m_dfV, out m_sCaseName, 1);
                m_dfP_proj = new double[m_sCaseName.Length];
                m_dfV_proj = new double[m_sCaseName.Length];
                if (m_sCaseName.Length == 1)
                {
                    if (m_sCaseName[0].StartsWith("SimpleMax"))
                    {
                        bShowLoadCaseName = false;
                    }
                }
            }
            // For each case, getCombinedForcesDataAtMain turns the raw pair into m_dfP_proj and
            // m_dfV_proj, with zero extra inputs; its remaining outputs are discarded. Main-side
            // bolts and the angle, beam, coped-web and axial checks use the projected values. The
            // welds use the raw resultant, and secondary bolts use both.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                double dfM2, dfM3;
                double dfN;
                Utils.getCombinedForcesDataAtMain((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], null, 
                                                    m_dfP[i], m_dfV[i], 0.0, 0.0, out m_dfP_proj[i], out m_dfV_proj[i], 
                                                    out dfN, out dfM3, out dfM2, out dfN);
            }
            // set the angle data
            getAngleData();
            // Set the materials data
            m_MainBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            // Beam materials are built from the material names of the two input objects, so both
            // inputs must cast to IEqualPartObject. These Material objects feed every bolt, angle,
            // beam and weld check.
            m_SecBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());
            // The joints do not allow us to define the angle material, so if we are doing the check, 
            //   we take it from the created angle, else we take the default material
            if (bUsedForChecking)
            {
                // For a check, the material comes from the first created object whose role name is
                // Angle_Cleat#1 or Angle_Cleat#2, falling back to ASTMA36 when no such object
                // exists. Presizing takes the configured C200_Material instead.
                string strAngleMaterial = "ASTMA36";
                for (int i = 0; i < (int)m_joint.CreatedObjects.Count; i++)
                {
                    if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Angle_Cleat#1" || m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Angle_Cleat#2")
                    {
                        strAngleMaterial = ((IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        break;
                    }
                }
                m_AngleMaterial =  new Material(strAngleMaterial);
            }
            else
            {
                m_AngleMaterial = new Material(Utils.getDefaultSTR("C200_Material"));
            }
            // And the default values
            m_dfHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            m_nBoltStagger = (int)Utils.getJointParameter(m_joint, "BoltsStagger", 0);
            m_dfCutBack = (double)Utils.getJointParameter(m_joint, "CutBack", Utils.getUnitDependentValue(m_joint, 10.0, 12.7));
        }

        private void checkSecondaryBeamProfile(JointDesignReport Report)
        {
            // get the secondary beam profile
            double dfWebLength = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfMinFlange);
            // The values passed as web length and web thickness are the secondary profile's
            // MinFlange and FlangeThickness data. The check writes only into the report, and its
            // outcome is not returned.
            double dfWebThickness = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfFlangeThickness);
            ProfileStrengthCheck oProfileStrengthCheck = new ProfileStrengthCheck(new UnitsManager(m_joint.Units),Report, dfWebLength, dfWebThickness);
            oProfileStrengthCheck.Check();
        }

        private void getBoltPatternOnMainBeam(out RectangularBoltPattern BoltPattern)
        {
            // Horizontal Direction
            double dfBoltDiameter = m_dfBoltDiameter;
            // With HorizSetOutMain other than 0, the first line distance becomes
            // (MainHorizBackMark − secondary web) / 2; for example, 100 and a web of 8 give 46.
            // With set-out 2, the clearance comes from computeDistCleat2Sec instead of
            // SecClearance. Both clearances are clamped to at least 0.
            double dfFirstBoltLineDist = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100, 101.6));
            int nHorizSetOut = (int)Utils.getJointParameter(m_joint, "HorizSetOutMain", 1);
            double dfClearance = Math.Max((double)Utils.getJointParameter(m_joint, "SecClearance", 0.0), 0.0);
            if (2 == nHorizSetOut)
            {
                dfClearance = Math.Max(computeDistCleat2Sec(), 0.0);
            }
            if (nHorizSetOut != 0)
            {
                dfFirstBoltLineDist = (dfFirstBoltLineDist - (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb))*0.5;
            }
            int nNoBoltHoriz = (int)Utils.getJointParameter(m_joint, "NoBoltsMainHoriz", 1);
            double dfBoltLineSpacing = (double)Utils.getJointParameter(m_joint, "MainHorizSpacing", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            double dfDistLastToBack = m_dfLegLengthOnMain + dfClearance - dfFirstBoltLineDist - dfBoltLineSpacing*(nNoBoltHoriz-1);

            // Vertical direction
            double dfRowsEdgeDist = (double)Utils.getJointParameter(m_joint, "VertEdgeDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            double dfFirstBoltRowDist = (double)Utils.getJointParameter(m_joint, "VertDistToFirstGr", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
            int nNoRowsGr1 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
            // Stagger value 3 removes one row from the first group on the main side only; value 4
            // does the same on the secondary side. The pattern then has one row fewer than
            // VertNoBoltsGr1, while computeAngleLength still uses the full count.
            if (m_nBoltStagger == 3)
            {
                nNoRowsGr1--;
            }

            double dfRowsSpacingInGr1 = (double)Utils.getJointParameter(m_joint, "VertSpacingGr1", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
            int nNoRowsGr2 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0);
            double dfRowsSpacingInGr2 = (double)Utils.getJointParameter(m_joint, "VertSpacingGr2", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
            double dfRowsEndDist = (double)Utils.getJointParameter(m_joint, "VertEndDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));

            // Slotting the holes
            int nSlottedParts = (int)Utils.getJointParameter(m_joint, "MainSlottedParts", 0);
            int nSlotDirection = (int)Utils.getJointParameter(m_joint, "MainSlotDirection", 0); 
            double dfOffset = (double)Utils.getJointParameter(m_joint, "MainSlotOffset", 0.0);
            double dfLength = (double)Utils.getJointParameter(m_joint, "MainSlotLength", Utils.getUnitDependentValue(m_joint, 50, 50.8));

            // Rows are both groups together, and columns are the horizontal bolt lines. For 3 rows
            // in group 1 and 2 in group 2, indices 1 and 2 get the group 1 spacing, index 3 the
            // VertDistToFirstGr gap, index 4 the group 2 spacing and index 5 the end distance. evT
            // takes VertEdgeDist. With an empty group 1, index 0 receives the gap.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNoRowsGr1 + nNoRowsGr2, nNoBoltHoriz, dfBoltDiameter, 2);
            BoltPattern.evT = dfRowsEdgeDist;
            // If the number of rows in the first group is greater than 0
            for (int i = 1; i < nNoRowsGr1; i++)
            {
                BoltPattern.IntermedDistRows[i] = dfRowsSpacingInGr1;
            }
            // If the number of rows of the second group is greater than 0
            if (nNoRowsGr2 > 0)
            {
                BoltPattern.IntermedDistRows[nNoRowsGr1] = dfFirstBoltRowDist;
                for (int i = 1; i < nNoRowsGr2; i++)
                {
                    BoltPattern.IntermedDistRows[nNoRowsGr1 + i] = dfRowsSpacingInGr2;
                }
            }
            BoltPattern.IntermedDistRows[nNoRowsGr1 + nNoRowsGr2] = dfRowsEndDist;
            BoltPattern.ehL = dfFirstBoltLineDist;
            // Columns use the same indexing. ehL holds the first line distance, indices 1 to n − 1
            // hold the spacing, and index n holds the remaining distance computed above.
            for (int i = 1; i < nNoBoltHoriz; i++)
            {
                BoltPattern.IntermedDistCols[i] = dfBoltLineSpacing;
            }
            // The first and the last bolt lines are considered as Hor and Hl. And we already have them here.
            BoltPattern.IntermedDistCols[nNoBoltHoriz] = dfDistLastToBack;

            // Hole defifinition
            for (int i = 0; i < 2; i++)
            {
                // Indices 0 and 1 are the two plies. MainSlottedParts 2 or 3 slots ply 0, and 1 or
                // 3 slots ply 1, so 3 slots both and 0 slots neither. A slotted ply gets the slot
                // length and offset along the chosen direction (0 horizontal, otherwise vertical).
                // Every other extent is diameter plus hole tolerance, for example 16 + 2 = 18.
                if ((i == 0 && (nSlottedParts == 2 || nSlottedParts == 3))||(i == 1 && (nSlottedParts == 1 || nSlottedParts == 3)))
                {
                    if (nSlotDirection == 0)
                    {
                        // Horizontal
                        BoltPattern.Hole.HorizLength[i] = dfLength;
                        BoltPattern.Hole.VertLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = dfOffset;
                        BoltPattern.Hole.VertOffset[i] = 0.0;
                    }
                    else
                    {
                        // Vertical
                        BoltPattern.Hole.HorizLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = dfLength;
                        BoltPattern.Hole.HorizOffset[i] = 0.0;
                        BoltPattern.Hole.VertOffset[i] = dfOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0.0;
                    BoltPattern.Hole.VertOffset[i] = 0.0;
                }
            }
            // For WeldedAt 1 or 3 the two count members of the pattern are set to 0. The pattern
            // object is still passed on to the angle and axial checks.
            int nWeldedAt = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            if (nWeldedAt == 1 || nWeldedAt == 3)
            {
                BoltPattern.nv = 0;
                BoltPattern.nh = 0;
            }
        }

        private void getBoltPatternOnSecBeam(out RectangularBoltPattern BoltPattern)
        {
            // Horizontal Direction
            double dfBoltDiameter = m_dfBoltDiameter;
            // The secondary layout mirrors the main one, using its own parameters. HorizSetOutSec
            // 1 adds the cut back to the first line distance (for example 65 + 10 = 75). There is
            // no clearance term and no halving by the web.
            double dfFirstBoltLineDist = (double)Utils.getJointParameter(m_joint, "SecHorizBackMark", Utils.getUnitDependentValue(m_joint, 65, 63.5));
            int nHorizSetOut = (int)Utils.getJointParameter(m_joint, "HorizSetOutSec", 0);
            if (1 == nHorizSetOut)
            {
                dfFirstBoltLineDist = dfFirstBoltLineDist + m_dfCutBack;
            }
            int nNoBoltHoriz = (int)Utils.getJointParameter(m_joint, "NoBoltsSecHoriz", 1);
            double dfBoltLineSpacing = (double)Utils.getJointParameter(m_joint, "SecHorizSpacing", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
            double dfDistLastToBack = m_dfLegLengthOnSec - dfFirstBoltLineDist - dfBoltLineSpacing*(nNoBoltHoriz-1);

            // Vertical direction
            double dfRowsEdgeDist = (double)Utils.getJointParameter(m_joint, "VertEdgeDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            // The VertDistToFirstGr default candidates here (50 and 50.8) differ from the main
            // side's (75 and 76.2). With the parameter unset, the two patterns therefore place
            // group 2 differently.
            double dfFirstBoltRowDist = (double)Utils.getJointParameter(m_joint, "VertDistToFirstGr", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            int nNoRowsGr1 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
            // Stagger value 4 drops one first-group row on this side only, matching value 3 on the
            // main side.
            if (m_nBoltStagger == 4)
            {
                nNoRowsGr1--;
            }
            double dfRowsSpacingInGr1 = (double)Utils.getJointParameter(m_joint, "VertSpacingGr1", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
            int nNoRowsGr2 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0);
            double dfRowsSpacingInGr2 = (double)Utils.getJointParameter(m_joint, "VertSpacingGr2", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
            double dfRowsEndDist = (double)Utils.getJointParameter(m_joint, "VertEndDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));

            // Slotting the holes
            int nSlottedParts = (int)Utils.getJointParameter(m_joint, "SecSlottedParts", 0);
            int nSlotDirection = (int)Utils.getJointParameter(m_joint, "SecSlotDirection", 0); 
            double dfOffset = (double)Utils.getJointParameter(m_joint, "SecSlotOffset", 0.0);
            double dfLength = (double)Utils.getJointParameter(m_joint, "SecSlotLength", Utils.getUnitDependentValue(m_joint, 50, 50.8));

            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNoRowsGr1 + nNoRowsGr2, nNoBoltHoriz, dfBoltDiameter, 2);
            BoltPattern.evT = dfRowsEdgeDist;
            // If the number of rows in the first group is greater than 0
            for (int i = 1; i < nNoRowsGr1; i++)
            {
                BoltPattern.IntermedDistRows[i] = dfRowsSpacingInGr1;
            }
            // If the number of rows of the second group is greater than 0
            if (nNoRowsGr2 > 0)
            {
                BoltPattern.IntermedDistRows[nNoRowsGr1] = dfFirstBoltRowDist;
                for (int i = 1; i < nNoRowsGr2; i++)
                {
                    BoltPattern.IntermedDistRows[nNoRowsGr1 + i] = dfRowsSpacingInGr2;
                }
            }
            BoltPattern.IntermedDistRows[nNoRowsGr1 + nNoRowsGr2] = dfRowsEndDist;
            BoltPattern.ehL = dfFirstBoltLineDist;
            for (int i = 1; i < nNoBoltHoriz; i++)
            {
                BoltPattern.IntermedDistCols[i] = dfBoltLineSpacing;
            }
            // The first and the last bolt lines are considered as Hor and Hl. And we already have them here.
            BoltPattern.IntermedDistCols[nNoBoltHoriz] = dfDistLastToBack;

            // Hole defifinition
            for (int i = 0; i < 2; i++)
            {
                if ((i == 0 && (nSlottedParts == 2 || nSlottedParts == 3))||(i == 1 && (nSlottedParts == 1 || nSlottedParts == 3)))
                {
                    if (nSlotDirection == 0)
                    {
                        // Horizontal
                        BoltPattern.Hole.HorizLength[i] = dfLength;
                        BoltPattern.Hole.VertLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = dfOffset;
                        BoltPattern.Hole.VertOffset[i] = 0.0;
                    }
                    else
                    {
                        // Vertical
                        BoltPattern.Hole.HorizLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = dfLength;
                        BoltPattern.Hole.HorizOffset[i] = 0.0;
                        BoltPattern.Hole.VertOffset[i] = dfOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0.0;
                    BoltPattern.Hole.VertOffset[i] = 0.0;
                }
            }
            int nWeldedAt = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            // For WeldedAt 2 or 3 the secondary side is welded, and the two pattern counts are
            // zeroed in the same way as on the main side.
            if (nWeldedAt == 2 || nWeldedAt == 3)
            {
                BoltPattern.nv = 0;
                BoltPattern.nh = 0;
            }
        }

        private void getAngleData()
        {
            string sAngleType, sAngleSize;
            // The configured hyper-section name is split into a type and a size, which serve only
            // as fallbacks for AngleType and AngleSize. The profile built from them supplies the
            // angle thickness through its flange thickness data.
            string sAngleTypeName = Utils.getDefaultSTR("C0_HyperSectionW");
            // Getting the class and size of the hyperbeam to define the angle
            Utils.splitBeamsInternalName(sAngleTypeName, out sAngleType, out sAngleSize);

            sAngleType = (string)Utils.getJointParameter(m_joint, "AngleType", sAngleType);
            sAngleSize = (string)Utils.getJointParameter(m_joint, "AngleSize", sAngleSize);
            DSCPROFILESACCESSCOMLib.ProfType pAngleProfType = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
            pAngleProfType.createProfType(sAngleType, sAngleSize);
            m_dfAngleThickness = (double)pAngleProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProfFlangeThickness);           

            // LongLegSide 1 puts the MaxFlange leg against the main beam and the MinFlange leg on
            // the secondary, and any other value swaps them. These leg lengths drive the remaining
            // distances in both patterns, the weld lengths and the presize edge test.
            if ((int)Utils.getJointParameter(m_joint, "LongLegSide", 0) == 1)
            {
                m_dfLegLengthOnMain = (double)pAngleProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProfMaxFlange);
                m_dfLegLengthOnSec = (double)pAngleProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProfMinFlange);
            }
            else
            {
                m_dfLegLengthOnSec = (double)pAngleProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProfMaxFlange);
                m_dfLegLengthOnMain = (double)pAngleProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProfMinFlange);
            }
        }

        private eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus Status = eJointStatus.eJointNotChecked;
            // Uses the secondary web thickness, the angle thickness, the net height from the cope
            // computation and the secondary material. The weld flag is false when WeldedAt is 2 or
            // 3.
            double dfSecBeamWeb = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            bool bWeldStrenthException = true;
            int nWeldedAt = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            if (nWeldedAt == 2 || nWeldedAt == 3)
            {
                bWeldStrenthException = false;
            }

            Report.AddChapter(Prompts.Instance["JCheck_BeamChecking"]);
            BeamStrengthCheck oBeamCheck = new BeamStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, dfSecBeamWeb, m_dfAngleThickness, 
                                                                    m_dfSecBeamMinHeight, m_SecBeamMaterial, bWeldStrenthException);
            // The offsets match checkBoltsOnSec, so the beam check sees the same bolt position
            // relative to the secondary beam.
            oBeamCheck.BoltVerticalTopOffset = getBoltRowsStartDistOffsetToBeam(BoltPattern, false);
            oBeamCheck.BoltHorizontalLeftOffset = -m_dfCutBack;
            Status = (oBeamCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);

            return Status;
        }

        private eJointStatus checkCopedBeamWebStrength(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus Status = eJointStatus.eJointNotChecked;
            string sSecBeamMaterial = m_SecBeamMaterial.MaterialName;
            // The value passed as the web here is the secondary MaxFlange data, and the net
            // minimum depth is its Web data. Both go to CopedBeamWebStrengthCheck as given.
            double dfSecBeamWeb = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfMaxFlange);
            double dfSecBeamNetMinDepth = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            int nTopCope = (int)Utils.getJointParameter(m_joint, "TopCope", 0);
            int nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope", 0);
            // TopCope or BottomCope values above 1 zero the shared cope fields. This also changes
            // what later load cases and getBoltRowsStartDistOffsetToBeam see during the rest of
            // the run.
            if (nTopCope > 1)
            {
                m_dfTopCopeDepth = 0.0;
                m_dfTopCopeLength = 0.0;
            }
            if (nBottomCope > 1)
            {
                m_dfBottomCopeDepth = 0.0;
                m_dfBottomCopeLength = 0.0;
            }
            // The check is skipped, with an OK result and no chapter, when neither cope has both a
            // positive depth and a positive length. For example, a top depth of 25 with a top
            // length of 0 and no bottom cope skips it.
            if (nTopCope > 1 || m_dfTopCopeDepth < 0.0 || Utils.Equals(m_dfTopCopeDepth, 0.0) || m_dfTopCopeLength < 0.0 || Utils.Equals(m_dfTopCopeLength, 0.0))
            {
                if (nBottomCope > 1 || m_dfBottomCopeDepth < 0.0 || Utils.Equals(m_dfBottomCopeDepth, 0.0) || m_dfBottomCopeLength < 0.0 || Utils.Equals(m_dfBottomCopeLength, 0.0))
                {
                    return eJointStatus.eJointOK;
                }
            }

            Report.AddChapter(Prompts.Instance["JCheck_CopedBeamWebStrengthChecking"]);
            CopedBeamWebStrengthCheck oCopedBeamCheck = new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, sSecBeamMaterial, m_dfCutBack, m_dfTopCopeLength, m_dfBottomCopeLength, 
                                                                                        m_dfTopCopeDepth, m_dfBottomCopeDepth, dfSecBeamWeb, dfSecBeamNetMinDepth);
            // Snet is computed from the secondary beam and both cope depths, and must be set
            // before Check reads it.
            oCopedBeamCheck.Snet = Utils.getSectionModulus((IBeam)m_joint.InputObjects[1], m_dfTopCopeDepth, m_dfBottomCopeDepth);
            Status = (oCopedBeamCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);

            return Status;
        }

        private eJointStatus checkWeldOnMain(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus Status = eJointStatus.eJointNotChecked;
            // The weld length is the angle length plus both main-side legs; an angle of 250 with
            // leg 90 gives 250 + 180 = 430. The size comes from WeldSizeMain, with C800_Thickness
            // as fallback. The second ply is the main beam web, whatever its rotation.
            double dfWeldSize = (double)Utils.getJointParameter(m_joint, "WeldSizeMain", Utils.getDefaultDBL("C800_Thickness"));
            double dfWeldLength = m_dfAngleLength + 2.0*m_dfLegLengthOnMain;
            int nWeldsCount = 1;
            double[] dfSteelThicknes = new double[2];
            double[] dfSteelFu = new double[2];
            dfSteelThicknes[0] = m_dfAngleThickness;
            dfSteelThicknes[1] = (double)((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            dfSteelFu[0] = m_AngleMaterial.Fu;
            dfSteelFu[1] = m_MainBeamMaterial.Fu;            
            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
            WeldStrengthCheck oWeldCheck = new WeldStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dfWeldLength, dfWeldSize,
                                                                   m_dfFEXX, nWeldsCount, dfSteelThicknes, dfSteelFu, false);
             oWeldCheck.NumberOfIdenticalConnObjs = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            // The weld is checked against the raw resultant √(V² + P²) of the case, not against
            // the projected values.
            Status = (oWeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex])) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);

            return Status;
        }

        private eJointStatus checkWeldOnSec(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus Status = eJointStatus.eJointNotChecked;
            double dfWeldSize = (double)Utils.getJointParameter(m_joint, "WeldSizeSec", Utils.getDefaultDBL("C800_Thickness"));
            // On the secondary side the cut back is removed from each leg: 250 + 2 × (90 − 10) =
            // 410.
            double dfWeldLength = m_dfAngleLength + 2.0 * (m_dfLegLengthOnSec - m_dfCutBack);
            int nWeldsCount = 1;
            double[] dfSteelThicknes = new double[2];
            double[] dfSteelFu = new double[2];
            dfSteelThicknes[0] = m_dfAngleThickness;
            dfSteelThicknes[1] = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            dfSteelFu[0] = m_AngleMaterial.Fu;
            dfSteelFu[1] = m_SecBeamMaterial.Fu;

            // With two angles, bNoBoltAngle is true and goes to WeldStrengthCheck. The main-side
            // weld check passes false in every case.
            int nNoAngles = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            bool bNoBoltAngle = false;
            if (nNoAngles == 2)
            {
                bNoBoltAngle = true;
            }
            
            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
            WeldStrengthCheck oWeldCheck = new WeldStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dfWeldLength, dfWeldSize,
                                                                   m_dfFEXX, nWeldsCount, dfSteelThicknes, dfSteelFu, bNoBoltAngle);
            oWeldCheck.NumberOfIdenticalConnObjs = nNoAngles;
            Status = (oWeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex])) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);

            return Status;
        }

        private eJointStatus checkAxialLoad(JointDesignReport Report, RectangularBoltPattern BoltPatternOnMain, RectangularBoltPattern BoltPatternOnSec, 
                                                bool bPryingChck, bool bAngleStrengthOnAxialLoad, int nTorsorsIndex)
        {
            eJointStatus Status = eJointStatus.eJointNotChecked;
            // Both patterns, the angle thickness and material, the bolt standard and the secondary
            // web go to AxialLoadCheck. Only m_dfP_proj is checked, and both callers invoke this
            // method only when that value is positive.
            double dfSecBeamWeb = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));

            AxialLoadCheck oAxLoadCheck = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPatternOnMain, BoltPatternOnSec, m_DesignSystem, 
                                                                m_dfAngleThickness, m_AngleMaterial, sBoltStandard, dfSecBeamWeb);
            oAxLoadCheck.PryingCheck = bPryingChck;
            oAxLoadCheck.ObjectStrengthOnAxialLoad = bAngleStrengthOnAxialLoad;
            oAxLoadCheck.NumberOfIdenticalConnObjs = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            Status = (oAxLoadCheck.Check(m_dfP_proj[nTorsorsIndex]) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);

            return Status;
        }

        private void computeCopeData()
        {
            IBeam pMainBeam, pSecBeam;
            pMainBeam = (IBeam)m_joint.InputObjects[0];
            pSecBeam = (IBeam)m_joint.InputObjects[1];

            IAstModeler pSecBeamPhysicalModeler;
            IAstModeler pSecBeamStructureModeler;
            // Two views of the secondary beam are probed. The physical modeler is intersected with
            // the line through the mid origin, and the structure modeler with the line through the
            // top-flange reference point. Differences between the two point sets give the cope
            // depths and lengths.
            pSecBeamPhysicalModeler = pSecBeam.getAstModeler(eBodyContext.ePhysicalContext);
            pSecBeamStructureModeler = pSecBeam.getAstModeler(eBodyContext.eStructureContext);

            ICS3d pBeamCapCS = null, pBeamCopeCS = null, pCS;
            eBeamEnd eBeamCapCSEnd = default(eBeamEnd), eBeamCopeCSEnd = default(eBeamEnd);
            DSCGEOMCOMLib.plane pBeamPhyTop = new DSCGEOMCOMLib.planeClass(), pBeamStrTop = new DSCGEOMCOMLib.planeClass(), pBeamStrLow = new DSCGEOMCOMLib.planeClass();
            IVector3d v3Normal2CopeCSToCopePln, v3CopeLowToCopeTop, v3MainBeamOutCSToCopePln, v3Proj, v3CopeOffset;

            v3CopeOffset = pSecBeam.PhysicalCSStart.XAxis;
            v3MainBeamOutCSToCopePln = pSecBeam.PhysicalCSStart.XAxis;
            v3Normal2CopeCSToCopePln = pSecBeam.PhysicalCSStart.XAxis;
            pCS = pSecBeam.PhysicalCSStart;
            // getCutOuterCS reports, in eBeamCapCSEnd, which end of the secondary beam meets the
            // main beam. Both end values start at the enumeration's default.
            pSecBeam.getCutOuterCS(true, pMainBeam, ref pBeamCapCS, ref pBeamCopeCS, ref eBeamCapCSEnd, ref eBeamCopeCSEnd, true);

            // When a beam-shortening feature sits on that end, its normal and CS replace the beam
            // X axis and start CS as the plane normal and origin. The loop does not stop at a
            // match, so with several such features the last one wins.
            for (int i = 0; i < (int)pSecBeam.getFeatures().Count; i++)
            {
                if (pSecBeam.getFeatures()[i].Type == eFeatureType.FeatureType_BeamShortening)
                {
                    eBeamEnd eEnd = ((IBeamShortening)pSecBeam.getFeatures()[i]).BeamEnd;
                    if (eEnd == eBeamCapCSEnd)
                    {
                        v3Normal2CopeCSToCopePln = ((IBeamShortening)pSecBeam.getFeatures()[i]).Normal;
                        pCS = ((IBeamShortening)pSecBeam.getFeatures()[i]).cs;
                    }
                }
            }
            // At the far end, the out direction and the offset are reversed. The offset is then
            // scaled by −0.001, so the plane origin moves 0.001 along −X at the start end and +X
            // at the far end.
            if (eBeamCapCSEnd == eBeamEnd.eBeamEnd)
            {
                v3MainBeamOutCSToCopePln.Multiply(-1.0);
                v3CopeOffset.Multiply(-1.0);
            }
            IPoint3d pBeamCopeCSOrigin = pCS.Origin;
            v3CopeOffset.Multiply(-0.001);
            pBeamCopeCSOrigin.Add(v3CopeOffset);
            // pBeamPhyTop passes through the shifted origin with the chosen normal. pBeamStrTop is
            // normal to the mid X axis and pBeamStrLow normal to the mid Z axis, both through the
            // mid origin. The last two serve only as targets when projecting the difference
            // vectors.
            pBeamPhyTop.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)(object)pBeamCopeCSOrigin, (DSCGEOMCOMLib.Vector3d)(object)v3Normal2CopeCSToCopePln);
            pBeamStrTop.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)(object)pSecBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)(object)pSecBeam.PhysicalCSMid.XAxis);
            pBeamStrLow.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)(object)pSecBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)(object)pSecBeam.PhysicalCSMid.ZAxis);
            
            IPoint3d pPtProj = pSecBeam.PhysicalCSMid.Origin;
            string sType = Utils.getBeamType(pSecBeam);
            IVector3d refDir = null;
            // For W, C and U profiles the probe point is moved to the top flange reference axis.
            // Other profiles keep the mid origin.
            if (sType == "W" || sType == "C" || sType == "U")
            {
                pSecBeam.getRefAxisWCS(eProfRefAxis.eProfRefAxisTopFlange, ref pPtProj, ref refDir);
            }
            pPtProj.Project((IPlane)(object)pBeamPhyTop, v3MainBeamOutCSToCopePln);

            DSCGEOMCOMLib.Line3d pProjLineWithStrOT = new DSCGEOMCOMLib.Line3dClass(), pProjLineWithStrLow = new DSCGEOMCOMLib.Line3dClass();
            
            // The mid Z axis, projected into the cut plane, gives the direction of both probing
            // lines and the sort order of their hits.
            v3Proj = pSecBeam.PhysicalCSMid.ZAxis;
            v3Proj.Project((IPlane)(object)pBeamPhyTop);            

            pProjLineWithStrOT.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)(object)pPtProj, (DSCGEOMCOMLib.Vector3d)(object)v3Proj);
            pProjLineWithStrLow.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)(object)pSecBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)(object)v3Proj);

            IPoint3dArray pIntersPtsWithOT = pSecBeamPhysicalModeler.intersectWithLine((ILine3d)(object)pProjLineWithStrLow);
            IPoint3dArray pIntersPtsWithOL = pSecBeamStructureModeler.intersectWithLine((ILine3d)(object)pProjLineWithStrOT);

            for (int i = 0; i < (int)pIntersPtsWithOT.Count; i++)
            {
                pIntersPtsWithOT[i].Project((IPlane)(object)pBeamPhyTop, v3MainBeamOutCSToCopePln);
            }

            // This step needs hits from both modelers. The net height is the distance between the
            // first and last structure hits as returned, before sorting. After sorting along
            // v3Proj, the first hits give the top depth and the last hits the bottom depth, each
            // as the length of the difference after projection onto pBeamStrTop.
            if ((int)pIntersPtsWithOL.Count > 0 && (int)pIntersPtsWithOT.Count > 0)
            {
                // We compute the depth of each cope, we can do it in the structure contex, so 
                //   we do it projecting first in the minor axis direction
                m_dfSecBeamMinHeight = pIntersPtsWithOL[0].DistanceTo(pIntersPtsWithOL[(int)pIntersPtsWithOL.Count - 1]);
                Utils.SortPoints(ref pIntersPtsWithOL, v3Proj);
                Utils.SortPoints(ref pIntersPtsWithOT, v3Proj);
                
                v3Proj = pIntersPtsWithOT[0].Subtract(pIntersPtsWithOL[0]);
                v3Proj.Project((IPlane)(object)pBeamStrTop);
                m_dfTopCopeDepth = v3Proj.Length; 
                v3Proj = pIntersPtsWithOT[(int)pIntersPtsWithOT.Count-1].Subtract(pIntersPtsWithOL[(int)pIntersPtsWithOL.Count-1]);
                v3Proj.Project((IPlane)(object)pBeamStrTop);
                m_dfBottomCopeDepth = v3Proj.Length; 
            }
            // From the first and last physical hits, a line along the out direction is intersected
            // with the structure modeler. The first sorted hit minus the start point, projected
            // onto pBeamStrLow, gives the cope length. Without hits, a field keeps whatever value
            // it held before this call.
            if ((int)pIntersPtsWithOT.Count > 0)
            {
                pProjLineWithStrOT.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)(object)pIntersPtsWithOT[0], (DSCGEOMCOMLib.Vector3d)(object)v3MainBeamOutCSToCopePln);
                IPoint3dArray pIntersPtsWithOT0 = pSecBeamStructureModeler.intersectWithLine((ILine3d)(object)pProjLineWithStrOT);
                if ((int)pIntersPtsWithOT0.Count > 0)
                {
                    Utils.SortPoints(ref pIntersPtsWithOT0, v3MainBeamOutCSToCopePln);
                    v3CopeLowToCopeTop = pIntersPtsWithOT0[0].Subtract(pIntersPtsWithOT[0]);
                    v3CopeLowToCopeTop.Project((IPlane)(object)pBeamStrLow);
                    m_dfTopCopeLength = v3CopeLowToCopeTop.Length;
                }
                pProjLineWithStrOT.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)(object)pIntersPtsWithOT[(int)pIntersPtsWithOT.Count-1], (DSCGEOMCOMLib.Vector3d)(object)v3MainBeamOutCSToCopePln);
                IPoint3dArray pIntersPtsWithOT1 = pSecBeamStructureModeler.intersectWithLine((ILine3d)(object)pProjLineWithStrOT);
                if ((int)pIntersPtsWithOT1.Count > 0)
                {
                    Utils.SortPoints(ref pIntersPtsWithOT1, v3MainBeamOutCSToCopePln);
                    v3CopeLowToCopeTop = pIntersPtsWithOT1[0].Subtract(pIntersPtsWithOT[(int)pIntersPtsWithOT.Count-1]);
                    v3CopeLowToCopeTop.Project((IPlane)(object)pBeamStrLow);
                    m_dfBottomCopeLength = v3CopeLowToCopeTop.Length;
                }
            }
            // TopDir4CopeIsSameAsZAxisBeam 0 swaps the top and bottom values, both lengths and
            // depths, after they are measured. With the default of 1 they stay as measured.
            if ((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam", 1) == 0)
            {
                double dfTemp = m_dfBottomCopeLength;
                m_dfBottomCopeLength = m_dfTopCopeLength;
                m_dfTopCopeLength = dfTemp;
                dfTemp = m_dfBottomCopeDepth;
                m_dfBottomCopeDepth = m_dfTopCopeDepth;
                m_dfTopCopeDepth = dfTemp;
            }
        }
        
        private double getBoltRowsStartDistOffsetToBeam(RectangularBoltPattern BoltPattern, bool bMainBeam)
        {
            // VertSetOut selects how VertSetOutDist is used: 0 takes it directly, 1 subtracts evT,
            // 2 centres the first group on the secondary profile's MaxFlange, and any other value
            // leaves 0. The main side then adds the offset between the two beam tops, while the
            // secondary side subtracts the top cope depth. For example, on the secondary side with
            // set-out 1, 75 − 50 − 25 = 0.
            double dfBoltRowsStartDistOffset = 0.0;
            int nNoBoltsInFirstRow = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
            int nSetOut = (int)Utils.getJointParameter(m_joint, "VertSetOut", 0);
            double dfOut = (double)Utils.getJointParameter(m_joint, "VertSetOutDist", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
            if (bMainBeam)
            {
                switch (nSetOut)
                {
                    case 0:
                    {
                        dfBoltRowsStartDistOffset = dfOut;
                        break;
                    }
                    case 1:
                    {
                        dfBoltRowsStartDistOffset = dfOut - BoltPattern.evT;
                        break; 
                    }
                    case 2:
                    {
                        // The depth here is read from input object 1, the secondary beam. For
                        // three first-group rows the factor (3 − 1) / 2 is 1, so a depth of 400
                        // gives 200 minus one pattern term minus evT.
                        double dfMainBeam = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfMaxFlange);
                        dfBoltRowsStartDistOffset = dfMainBeam/2.0 - BoltPattern.sv*(nNoBoltsInFirstRow-1)/2.0 - BoltPattern.evT;
                        break;
                    }
                }
                dfBoltRowsStartDistOffset +=  Utils.getOffsetDistBtwSecBeamTopAndMainBeamTop((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], m_dfCutBack);
            }
            else
            {
                switch (nSetOut)
                {
                    case 0:
                    {
                        dfBoltRowsStartDistOffset = dfOut - m_dfTopCopeDepth;
                        break;
                    }
                    case 1:
                    {
                        dfBoltRowsStartDistOffset = dfOut - BoltPattern.evT - m_dfTopCopeDepth;
                        break; 
                    }
                    case 2:
                    {
                        double dfMainBeam = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfMaxFlange);
                        dfBoltRowsStartDistOffset = dfMainBeam/2.0 - BoltPattern.sv*(nNoBoltsInFirstRow-1)/2.0 - BoltPattern.evT - m_dfTopCopeDepth ;
                        break;
                    }
                }

            }
            return dfBoltRowsStartDistOffset;
        }

        private void SetPresizeValues(out RectangularBoltPattern BoltPatternOnMain, out RectangularBoltPattern BoltPatternOnSec)
        {
            double dfBoltDiameter = 0.0;
            // Presize table values, keyed by the secondary beam's mapped nominal depth, replace
            // BoltsDiameter, the first group row count (total minus group 2, for example 4 − 1 =
            // 3), VertSetOut (set to 1) and VertSetOutDist. When the lookup returns false, these
            // parameters stay as they were.
            double dfDepthMain = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfMaxFlange);
            double dfCopeDepth;
            int nNoBolts;
            double dfMappedNominalDepth = Utils.getMappedNominalDepth((IBeam)m_joint.InputObjects[1], m_DesignSystem);
            if (DbUtils.getGeneralPresizeValues(dfMappedNominalDepth, out dfBoltDiameter, out nNoBolts, out dfCopeDepth))
            {
                m_joint.SetJointParam(dfBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dfBoltDiameter;

                int nNoBoltGr2 = ((int)Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0));
                m_joint.SetJointParam((nNoBolts - nNoBoltGr2), "VertNoBoltsGr1");
                m_joint.SetJointParam(1, "VertSetOut");
                m_joint.SetJointParam(dfCopeDepth, "VertSetOutDist");
            }

            // The diameter is read again after setSituationPresizeValues, which receives
            // BoltsDiameter among its names, so m_dfBoltDiameter matches the joint value at this
            // point.
            setSituationPresizeValues();
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", m_dfBoltDiameter);
            computeCopeData4Presize();

            m_dfSecBeamMinHeight = dfDepthMain - m_dfTopCopeDepth - m_dfBottomCopeDepth;

            //Compute the bolt patter
            getBoltPatternOnMainBeam(out BoltPatternOnMain);
            // The patterns are built last, so they use the updated diameter, row count, cope and
            // cut back values.
            getBoltPatternOnSecBeam(out BoltPatternOnSec);
        }

        private eJointStatus presizeBolts(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, bool bBoltsOnMain, int nTorsorsIndex)
        {
            // The status starts as not OK, so the loop runs at least once. Each pass rebuilds the
            // pattern from the current m_dfBoltDiameter and checks it in an internal report. On
            // failure it moves to the next diameter from Utils.getNextAvailableBoltDiameter, until
            // one passes or no bigger one is reported.
            eJointStatus Status = eJointStatus.eJointNotOK;
            double[] dfSteelFu = new double[2];
            double[] dfSteelThicknesses = new double[2];
            string sCheckName = "JCheck_BoltCheckingOnMain";
            if (!bBoltsOnMain)
            {
                sCheckName = "JCheck_BoltCheckingOnSecondary";
            }
            // The starting row count and diameter are kept so that a failed search can restore
            // them in the joint.
            int nOriginalNoBolt = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
            double dfOriginalBoltDiameter = m_dfBoltDiameter;
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            string sBoltSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            string sBoltMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            int nAlignToSlope = (int)Utils.getJointParameter(m_joint, "AlignToSlope", 0);

            dfSteelThicknesses[0] = m_dfAngleThickness;
            // The second ply is the secondary web for both sides here, whereas checkBoltsOnMain
            // uses the main beam's web or flange thickness.
            dfSteelThicknesses[1] = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            dfSteelFu[0] = m_AngleMaterial.Fu;
            if (bBoltsOnMain)
            {
                dfSteelFu[1] = m_MainBeamMaterial.Fu;
            }
            else
            {
                dfSteelFu[1] = m_SecBeamMaterial.Fu;
            }
            bool bNewBigerDiameter = true;
            double dfCombAngle = 0.0;
            if (!bBoltsOnMain)
            {
                if (nAlignToSlope == 0)
                {
                    Utils.getCombinedForcesAngleAtSecondary((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], false, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dfCombAngle);
                }
                else
                {
                    Utils.getCombinedForcesAngleAtSecondary((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], true, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dfCombAngle);
                }
            }
            // All attempts write into one internal report. Resetting its capacity on each attempt
            // leaves only the final attempt's values, and at the end only its last chapter is
            // copied into Report.
            JointDesignReport oInternalReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            oInternalReport.Name = Prompts.Instance["CurrentReport"];
            while (Status != eJointStatus.eJointOK && bNewBigerDiameter != false)
            {
                if (bBoltsOnMain)
                {
                    getBoltPatternOnMainBeam(out BoltPattern);
                }
                else
                {
                    getBoltPatternOnSecBeam(out BoltPattern);
                }

                oInternalReport.AddChapter(Prompts.Instance[sCheckName]);
                // This is to reset the connection capacity, because the internal report is the same always
                //    and we accumulate everything. We need to reset because we can take as the capacity 
                //    some values obtained in a process that finally was retried.
                oInternalReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck oBoltCheck = new BoltStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), oInternalReport, m_NAStandard, 
                                                                      m_DesignSystem, BoltPattern, dfSteelFu, dfSteelThicknesses, bBoltsOnMain, dfCombAngle);
                
                // UsedForChecking false marks these as presize runs. The settings that follow
                // mirror checkBoltsOnMain and checkBoltsOnSec, side by side.
                oBoltCheck.UsedForChecking = false;
                oBoltCheck.NumberOfIdenticalConnObjs = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
                oBoltCheck.BoltVerticalTopOffset[0] = 0.0;
                // On the main side the top offset stays 0 until VerifyConditions has run, just as
                // in checkBoltsOnMain.
                if (!bBoltsOnMain)
                {
                    oBoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, bBoltsOnMain);
                }
                else
                {
                    oBoltCheck.BoltVerticalTopOffset[1] = 0.0;
                }
                oBoltCheck.BoltHorizontalLeftOffset[0] = 0.0;
                if (bBoltsOnMain)
                {
                    oBoltCheck.BoltHorizontalLeftOffset[1] = 0.0;
                }
                else
                {
                    oBoltCheck.BoltHorizontalLeftOffset[1] = -m_dfCutBack;
                    oBoltCheck.UseElasticMethod = m_nBoltCheckMethod;
                }
                oBoltCheck.ThreadCondition = m_BoltThreadCondition;
                oBoltCheck.BoltStandard = sBoltStandard;
                if (!bBoltsOnMain)
                {
                    if (m_dfP[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP[nTorsorsIndex], 0.0))
                    {
                        oBoltCheck.OnlyShearForceExists = true;
                    }
                }
                else if (m_dfP_proj[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                {
                    oBoltCheck.OnlyShearForceExists = true;
                }

                if (bBoltsOnMain)
                {
                    // We do on purpose, because maybe we need it for the second check
                    oBoltCheck.VerfiyConditions = false;
                    Status = (oBoltCheck.VerifyConditions() == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);
                    oBoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, bBoltsOnMain);

                    if (Status == eJointStatus.eJointOK)
                    {
                        Status = (oBoltCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == 0? eJointStatus.eJointOK:eJointStatus.eJointNotOK);
                    }
                    else {
                        oBoltCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);
                    }
                    if (m_dfP_proj[nTorsorsIndex] > 0.0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                    {
                        if (Status == eJointStatus.eJointOK)
                        {
                            Status = (oBoltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0? eJointStatus.eJointOK:eJointStatus.eJointNotOK);
                        }
                        else
                        {
                            oBoltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                        }
                    }
                }
                else
                {
                    Status = (oBoltCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex]), m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex])== 0? eJointStatus.eJointOK:eJointStatus.eJointNotOK);
                }

                // The next diameter goes into the pattern, the joint parameter and the field; the
                // pattern is rebuilt from the field at the top of the next pass. When no bigger
                // diameter exists, the loop ends with the status still not OK.
                if (Status != eJointStatus.eJointOK)
                {
                    double dfLastValue = m_dfBoltDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, dfLastValue, out bNewBigerDiameter);
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }
            
            // On failure, the original diameter and VertNoBoltsGr1 are restored, and the check is
            // rerun once on the rebuilt pattern so the report shows the original design. The
            // rerun's status is returned.
            if (Status != eJointStatus.eJointOK)
            {
                m_joint.SetJointParam(dfOriginalBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dfOriginalBoltDiameter;
                m_joint.SetJointParam(nOriginalNoBolt, "VertNoBoltsGr1");
                BoltPattern.BoltDiameter = dfOriginalBoltDiameter;

                if (bBoltsOnMain)
                {
                    getBoltPatternOnMainBeam(out BoltPattern);
                }
                else
                {
                    getBoltPatternOnSecBeam(out BoltPattern);
                }
                oInternalReport.AddChapter(Prompts.Instance[sCheckName]);
                
                // This is to reset the connection capacity, because the internal report is the same always
                //    and we accumulate everything. We need to reset because we can take as the capacity 
                //    some values obtained in a process that finally was retried.
                oInternalReport.ConnectionCapacity.resetValues();
            
                BoltStrengthCheck oForceBoltCheck = new BoltStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), oInternalReport, m_NAStandard, 
                                                                          m_DesignSystem, BoltPattern, dfSteelFu, dfSteelThicknesses, bBoltsOnMain, dfCombAngle);
                oForceBoltCheck.UsedForChecking = false;
                oForceBoltCheck.NumberOfIdenticalConnObjs = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
                oForceBoltCheck.BoltVerticalTopOffset[0] = 0.0;
                if (!bBoltsOnMain)
                {
                    oForceBoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, bBoltsOnMain);
                }
                else
                {
                    oForceBoltCheck.BoltVerticalTopOffset[1] = 0.0;
                }
                oForceBoltCheck.BoltHorizontalLeftOffset[0] = 0.0;
                if (bBoltsOnMain)
                {
                    oForceBoltCheck.BoltHorizontalLeftOffset[1] = 0.0;
                }
                else
                {
                    oForceBoltCheck.BoltHorizontalLeftOffset[1] = -m_dfCutBack;
                    oForceBoltCheck.UseElasticMethod = m_nBoltCheckMethod;
                }
                oForceBoltCheck.ThreadCondition = m_BoltThreadCondition;
                oForceBoltCheck.BoltStandard = sBoltStandard;
                if (!bBoltsOnMain)
                {
                    if (m_dfP[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP[nTorsorsIndex], 0.0))
                    {
                        oForceBoltCheck.OnlyShearForceExists = true;
                    }
                }
                else if (m_dfP_proj[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                {
                    oForceBoltCheck.OnlyShearForceExists = true;
                }

                if (bBoltsOnMain)
                {
                    // We do on purpose, because maybe we need it for the second check
                    oForceBoltCheck.VerfiyConditions = false;
                    Status = (oForceBoltCheck.VerifyConditions() == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);
                    oForceBoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, bBoltsOnMain);

                    if (Status == eJointStatus.eJointOK)
                    {
                        Status = (oForceBoltCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == 0? eJointStatus.eJointOK:eJointStatus.eJointNotOK);
                    }
                    else {
                        oForceBoltCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);
                    }
                    if (m_dfP_proj[nTorsorsIndex] > 0.0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                    {
                        if (Status == eJointStatus.eJointOK)
                        {
                            Status = (oForceBoltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0? eJointStatus.eJointOK:eJointStatus.eJointNotOK);
                        }
                        else
                        {
                            oForceBoltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                        }
                    }
                }
                else
                {
                    Status = (oForceBoltCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex]), m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex])== 0? eJointStatus.eJointOK:eJointStatus.eJointNotOK);
                }
            }
            else
            {
                // On success, the passing diameter is stored in both the field and the joint, so
                // later presize steps and the generated model use it.
                m_dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(m_dfBoltDiameter, "BoltsDiameter");
            }
            // We just add this section to add the connection capacity 
            Report.ConnectionCapacity.setNecessaryValuesFrom(oInternalReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance[sCheckName]);
            Report.Chapter[Report.Chapter.Length - 1] = oInternalReport.Chapter[oInternalReport.Chapter.Length - 1];
            return Status;
        }

        private eJointStatus presizeWeld(JointDesignReport Report, bool bWeldOnMain, int nTorsorsIndex)
        {
            eJointStatus Status = eJointStatus.eJointNotChecked;
            // The start size is the joint's WeldSizeMain or WeldSizeSec, with C800_Thickness as
            // fallback. The weld length uses the same formulas as checkWeldOnMain and
            // checkWeldOnSec.
            double dfWeldSize = Utils.getDefaultDBL("C800_Thickness");
            double dfWeldLength;
            if (bWeldOnMain)
            {
                dfWeldLength = m_dfAngleLength + 2.0*m_dfLegLengthOnMain;
            }
            else
            {
                dfWeldLength = m_dfAngleLength + 2.0* (m_dfLegLengthOnSec - m_dfCutBack);
            }
            
            int nWeldsCount = 1;
            double[] dfSteelThicknes = new double[2];
            double[] dfSteelFu = new double[2];
            bool bNoBoltAngle = false;
            int nNoAngles = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            string sCheckName;
            if (bWeldOnMain)
            {
                dfSteelThicknes[0] = m_dfAngleThickness;
                dfSteelThicknes[1] = (double)((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
                dfSteelFu[0] = m_AngleMaterial.Fu;
                dfSteelFu[1] = m_MainBeamMaterial.Fu;
                sCheckName = "JCheck_WeldCheckingOnMain";
                dfWeldSize = (double)Utils.getJointParameter(m_joint, "WeldSizeMain", dfWeldSize);
            }
            else
            {
                dfSteelThicknes[0] = m_dfAngleThickness;
                dfSteelThicknes[1] = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
                dfSteelFu[0] = m_AngleMaterial.Fu;
                dfSteelFu[1] = m_SecBeamMaterial.Fu;
                sCheckName = "JCheck_WeldCheckingOnSecondary";
                dfWeldSize = (double)Utils.getJointParameter(m_joint, "WeldSizeSec", dfWeldSize);

                if (nNoAngles == 2)
                {
                    bNoBoltAngle = true;
                }
            }
            // We need to save it here, because it doesn't mind if it is possible or not. Also when the angle is 
            //   welded on the main beam, we need to save there the new value
            double dfOriginalWeldSize = dfWeldSize;

            // Compute the minimum weld size
            double dfppW = 0.0;
            // The minimum size divides the raw resultant by the capacity per unit size. LRFD uses
            // 0.75 × 0.60 × m_dfFEXX × cos(Utils.PI/4) × length, and ASD uses 0.60 × m_dfFEXX ×
            // cos(Utils.PI/4) × length / 2. For a resultant of 100000, 413.685 and length 430,
            // this gives about 1.77 under LRFD and 2.65 under ASD (with 0.7071 for the cosine).
            if (m_NAStandard == NAStandard.LRFD)
            {
                // Fillet welds transmitting shear stress, in the driection longitudinal to the welds.  
                //       From Specification terminology this coefficient is phi*exx*Fw*thet/phi
                //       Notice that this value allready includes the coefficient 0.707
                double df = 0.75;
                dfppW = Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex]) / (df * nWeldsCount * 0.60 * m_dfFEXX * Math.Cos(Utils.PI/4) * dfWeldLength);
            }
            else
            {
                // Allowable stress design. Fillet welds in shear loaded in the longitudinal direction.  
                //       From Specification terminology this coefficient is exx * 0.707 * Fw/thet/Omega
                double dfOm = 2.0;
                dfppW = Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex]) / (nWeldsCount*0.60*m_dfFEXX*Math.Cos(Utils.PI/4)*dfWeldLength/dfOm);
            }

            // The joint size is raised to the computed minimum when it is smaller. A larger joint
            // size is kept as it is.
            if (dfWeldSize < dfppW)
            {
                 dfWeldSize = dfppW;
            }
            int nCounter = 0;

            JointDesignReport oInternalReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            oInternalReport.Name = Prompts.Instance["CurrentReport"];
            // Up to ten attempts are made. Each failure adds 1.0 in the Metric system and 1/16 ×
            // 25.4 = 1.5875 otherwise. For example, starting at 6 in Metric, the tenth attempt
            // checks 15.
            while (Status != eJointStatus.eJointOK && nCounter < 10)
            {
                oInternalReport.AddChapter(Prompts.Instance[sCheckName]);
                // This is to reset the connection capacity, because the internal report is the same always
                //    and we accumulate everything. We need to reset because we can take as the capacity 
                //    some values obtained in a process that finally was retried.
                oInternalReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck oWeldCheck = new WeldStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), oInternalReport, m_NAStandard, m_DesignSystem, 
                                                                        dfWeldLength, dfWeldSize, m_dfFEXX, nWeldsCount, dfSteelThicknes, dfSteelFu, bNoBoltAngle);
                oWeldCheck.NumberOfIdenticalConnObjs = nNoAngles;
                Status = (oWeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex])) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);
            
                if (Status != eJointStatus.eJointOK)
                {
                    // Sizes can be fractions if we are using US standard
                    if (m_DesignSystem == DesignSystem.Metric)
                    {
                        dfWeldSize = dfWeldSize + 1.0;
                    }
                    else
                    {
                        dfWeldSize = dfWeldSize + 1.0/16.0*25.4;
                    }
                }
                nCounter++;
            }
            
            // After ten failures, the original joint size, not the raised minimum, is rechecked
            // for the report and written back. On success, the passing size is written to
            // WeldSizeMain or WeldSizeSec.
            if (Status != eJointStatus.eJointOK)
            {
                oInternalReport.AddChapter(Prompts.Instance[sCheckName]);
                // This is to reset the connection capacity, because the internal report is the same always
                //    and we accumulate everything. We need to reset because we can take as the capacity 
                //    some values obtained in a process that finally was retried.
                oInternalReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck oForceWeldCheck = new WeldStrengthCheck(NAJoints.ClipAngle, new UnitsManager(m_joint.Units), oInternalReport, m_NAStandard, m_DesignSystem, 
                                                                            dfWeldLength, dfOriginalWeldSize, m_dfFEXX, nWeldsCount, dfSteelThicknes, dfSteelFu, bNoBoltAngle);
                oForceWeldCheck.NumberOfIdenticalConnObjs = nNoAngles;
                Status = (oForceWeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex]*m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex]*m_dfP[nTorsorsIndex])) == 0? eJointStatus.eJointOK : eJointStatus.eJointNotOK);
                if (bWeldOnMain)
                {
                    m_joint.SetJointParam(dfOriginalWeldSize, "WeldSizeMain");
                }
                else
                {
                    m_joint.SetJointParam(dfOriginalWeldSize, "WeldSizeSec");
                }
            }
            else
            {
                if (bWeldOnMain)
                {
                    m_joint.SetJointParam(dfWeldSize, "WeldSizeMain");
                }
                else
                {
                    m_joint.SetJointParam(dfWeldSize, "WeldSizeSec");
                }
            }
            // We just add this section to add the connection capacity 
            Report.ConnectionCapacity.setNecessaryValuesFrom(oInternalReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance[sCheckName]);
            Report.Chapter[Report.Chapter.Length - 1] = oInternalReport.Chapter[oInternalReport.Chapter.Length - 1];

            return Status;
        }

        private void computeCopeData4Presize()
        {
            // Builds cope data from parameters and profile data alone. It runs when
            // computeCopeData throws, and during presizing through SetPresizeValues. Missing
            // parameters default to 5 for lengths and 10 for depths.
            int nTopCope = (int)Utils.getJointParameter(m_joint, "TopCope" , 0);
            int nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope" , 0);
            IBeam pMainBeam, pSecBeam;
            pMainBeam = (IBeam)m_joint.InputObjects[0];
            pSecBeam = (IBeam)m_joint.InputObjects[1];
            double dfBaseLineMainBeam = (double)pMainBeam.getProfType().getGeometricalData(eProfCommonData.eProfMaxFlange);
            double dfWidthMainBeam = (double)pMainBeam.getProfType().getGeometricalData(eProfCommonData.eProfMinFlange);
            double dfWebMainBeam = (double)pMainBeam.getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            double dfFlangMainBeam = (double)pMainBeam.getProfType().getGeometricalData(eProfCommonData.eProfFlangeThickness);
            double dfBaseLineSecBeam = (double)pSecBeam.getProfType().getGeometricalData(eProfCommonData.eProfMaxFlange);
            double dfFlangSecBeam = (double)pSecBeam.getProfType().getGeometricalData(eProfCommonData.eProfFlangeThickness);
            double dfRadiusSecBeam = (double)pSecBeam.getProfType().getGeometricalData(eProfCommonData.eProfRadius);

            m_dfTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength", 5d);
            m_dfTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth", 10d);
            m_dfBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength", 5d);
            m_dfBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth", 10d);
            int nTopCopeSetting4Lenght = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Length" , 1);
            int nTopCopeSetting4Depth = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Depth" , 1);
            int nBottomCopeSetting4Lenght = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Length" , 1);
            int nBottomCopeSetting4Depth = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Depth" , 1);

            bool bColumnBeamSitation = false;
            Utils.isMainBeamRotated(pMainBeam, pSecBeam, out bColumnBeamSitation, true);

            bool bIsSecondaryRotated = false;
            Utils.isMainBeamRotated(pSecBeam, pMainBeam, out bIsSecondaryRotated, true);
            // Setting 1 adds the main beam's (MinFlange − Web) / 2 and subtracts the cut back.
            // Setting 2 subtracts half the main web and the cut back. Other settings keep the raw
            // value. For example, length 5, MinFlange 200, web 10 and cut back 10 give 90 with
            // setting 1 and −10 with setting 2, which is later clamped to 0.
            switch (nTopCopeSetting4Lenght)
            {
                case 1:
                    m_dfTopCopeLength = m_dfTopCopeLength + (dfWidthMainBeam - dfWebMainBeam)*0.5 - m_dfCutBack;
                    break;
                case 2:
                    m_dfTopCopeLength = m_dfTopCopeLength - dfWebMainBeam*0.5 - m_dfCutBack;
                    break;
            }
            switch (nBottomCopeSetting4Lenght)
            {
                case 1:
                    m_dfBottomCopeLength = m_dfBottomCopeLength + (dfWidthMainBeam - dfWebMainBeam)*0.5 - m_dfCutBack;
                    break;
                case 2:
                    m_dfBottomCopeLength = m_dfBottomCopeLength - dfWebMainBeam*0.5 - m_dfCutBack;
                    break; 
            }

            IVector3d v3PerpToAngleTopDir, v3AngleNormal, v3AngleSide;
            // Only the top direction is used below, to get the vertical offset between the two
            // beam axes for the depth formulas.
            getAngleDirections(pMainBeam, pSecBeam, out v3PerpToAngleTopDir, out v3AngleNormal, out v3AngleSide);
            // We compute the vertical offset of the axis of the coped beam related to the following:
            //   If the beams have the same axis or one of their axis is in the upper or lower flange
            double dfHalfHeight = Utils.getVerticalMiddleOffset(pMainBeam, pSecBeam, v3PerpToAngleTopDir);
            // Inside this branch the inner tests reduce to bIsSecondaryRotated, so the depth
            // formulas apply only to a column main beam with a rotated secondary. Setting 0
            // subtracts half the MaxFlange difference, setting 1 also adds the main flange
            // thickness, and setting 3 uses secondary flange thickness plus radius. The top
            // formulas subtract dfHalfHeight and the bottom ones add it; for example, 10 − (300 −
            // 200) / 2 − 0 = −40, which is clamped to 0.
            if (bColumnBeamSitation)
            {
                // We compute the coping depth
                if (!bColumnBeamSitation || bIsSecondaryRotated)
                {
                    switch (nTopCopeSetting4Depth)
                    {
                        case 0:
                            m_dfTopCopeDepth = m_dfTopCopeDepth - (dfBaseLineMainBeam - dfBaseLineSecBeam)*0.5 - dfHalfHeight;
                            break;
                        case 1:
                            m_dfTopCopeDepth = m_dfTopCopeDepth - (dfBaseLineMainBeam - dfBaseLineSecBeam)*0.5 + dfFlangMainBeam - dfHalfHeight;
                            break;
                        case 3:
                            m_dfTopCopeDepth = dfFlangSecBeam + dfRadiusSecBeam;
                            break;
                    }
                }
                if (!bColumnBeamSitation || bIsSecondaryRotated)
                {
                    switch (nBottomCopeSetting4Depth)
                    {
                        case 0:
                            m_dfBottomCopeDepth = m_dfBottomCopeDepth - (dfBaseLineMainBeam - dfBaseLineSecBeam)*0.5 + dfHalfHeight;
                            break;
                        case 1:
                            m_dfBottomCopeDepth = m_dfBottomCopeDepth - (dfBaseLineMainBeam - dfBaseLineSecBeam)*0.5 + dfFlangMainBeam + dfHalfHeight;
                            break;
                       case 3:
                            m_dfBottomCopeDepth = dfFlangSecBeam + dfRadiusSecBeam;
                           break;
                    }            
                }
            }
            // Outside that case, a cope flag of 0 clears the cope. Flags other than 0 and 1 clear
            // it in every case, and negative results are clamped to 0. In the column case with a
            // rotated secondary, a flag of 0 therefore keeps the computed cope.
            if (!bColumnBeamSitation || (bColumnBeamSitation && !bIsSecondaryRotated)) 
            {
                if (nTopCope == 0)
                {
                    m_dfTopCopeLength = 0.0;
                    m_dfTopCopeDepth = 0.0;
                }
                if (nBottomCope == 0)
                {
                    m_dfBottomCopeLength = 0.0;
                    m_dfBottomCopeDepth = 0.0;
                }
            }
            if (nTopCope != 0 && nTopCope != 1)
            {
                m_dfTopCopeLength = 0.0;
                m_dfTopCopeDepth = 0.0;
            }
            if (nBottomCope != 0 && nBottomCope != 1)
            {
                m_dfBottomCopeLength = 0.0;
                m_dfBottomCopeDepth = 0.0;
            }
            if (m_dfTopCopeLength < 0.0)
            {
                m_dfTopCopeLength = 0.0;
            }
            if (m_dfTopCopeDepth < 0.0)
            {
                m_dfTopCopeDepth = 0.0;
            }
            if (m_dfBottomCopeLength < 0.0)
            {
                m_dfBottomCopeLength = 0.0;
            }
            if (m_dfBottomCopeDepth < 0.0)
            {
                m_dfBottomCopeDepth = 0.0;
            }
            // The net height is the secondary MaxFlange minus both depths; for example, 400 with
            // copes of 25 and 0 gives 375.
            m_dfSecBeamMinHeight = dfBaseLineSecBeam - m_dfTopCopeDepth - m_dfBottomCopeDepth;
        }
        
        private void setSituationPresizeValues()
        {
            // These names are handed one by one to Utils.useSituationParameter. SetPresizeValues
            // calls this after writing its table values and before reading the diameter again.
            Utils.useSituationParameter(m_joint, "BoltsStandard");
            Utils.useSituationParameter(m_joint, "BoltsMaterial");
            Utils.useSituationParameter(m_joint, "BoltsSet");
            Utils.useSituationParameter(m_joint, "BoltsDiameter");
            Utils.useSituationParameter(m_joint, "NoAngles");
            Utils.useSituationParameter(m_joint, "LongLegSide");
            Utils.useSituationParameter(m_joint, "WeldedAt");
            Utils.useSituationParameter(m_joint, "BoltsStagger");
            Utils.useSituationParameter(m_joint, "CutBack");
        }

        private void getAngleDirections(IBeam mainBeam, IBeam secBeam, out IVector3d vAngleTopDir, out IVector3d vAngleNorm, out IVector3d vAngleSideDir)
        {
            // Builds a coordinate system at the origin of the secondary's cut CS toward the main
            // beam, and returns its X, Z and Y axes through setFrom in that order of out
            // parameters.
            vAngleTopDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vAngleNorm = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vAngleSideDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();

            DSCGEOMCOMLib.Vector3d vGlobalUp = new DSCGEOMCOMLib.Vector3dClass();
            vGlobalUp.Create(0, 0, 1);

            ICS3d pAngleCS = (ICS3d)new DSCGEOMCOMLib.CS3dClass();
            IVector3d depths;
            IVector3d v3Normal = (IVector3d) new DSCGEOMCOMLib.Vector3dClass();
            IVector3d v3Local1 = (IVector3d) new DSCGEOMCOMLib.Vector3dClass();
            IPoint3d bmStart = mainBeam.StartPoint;
            IPoint3d bmEnd = mainBeam.EndPoint;
            // We need the CS's in the Physical context
            ICS3d co = null, ce = null;
            eBeamEnd eO = default(eBeamEnd), eE = default(eBeamEnd);
            // When the main beam's ends differ in z, X runs from the lowest to the highest end
            // point, as found by getHighestPt along ±Z, and the normal is the negated Z axis of
            // the cut CS. The up vector is flipped and flipped back, so it is global +Z again
            // afterwards.
            if (!Utils.Equals((double)bmStart.z, (double)bmEnd.z))
            {
                IPoint3d pHighestPt, pLowestPt;
                Utils.getHighestPt(bmStart, bmEnd, (IVector3d)vGlobalUp, out pHighestPt);
                vGlobalUp.Multiply(-1.0);
                Utils.getHighestPt(bmStart, bmEnd, (IVector3d)vGlobalUp, out pLowestPt);
                vGlobalUp.Multiply(-1.0);
                depths = (IVector3d)pHighestPt.Subtract(pLowestPt);
                secBeam.getCutOuterCS(true, mainBeam, ref co, ref ce, ref eO, ref eE, true);
                v3Normal = co.ZAxis;// From CS we take the normal diretion
                v3Normal.Multiply(-1.0);
            }
            else 
            {
                // For a level main beam, X starts along the beam. The normal is again the negated
                // cut-CS Z axis. Unless that normal is parallel to global Z, X becomes up ×
                // normal, and X is then negated in both cases.
                depths = (IVector3d)bmEnd.Subtract(bmStart);
                bool bRotatedInZ;
                Utils.isMainBeamRotated(mainBeam, secBeam, out bRotatedInZ, true);
                if (bRotatedInZ)
                {
                    v3Normal = mainBeam.PhysicalCSStart.YAxis;
                }
                else
                {
                    v3Normal = mainBeam.PhysicalCSStart.ZAxis;
                }
                secBeam.getCutOuterCS(true, mainBeam, ref co, ref ce, ref eO, ref eE, true);
                v3Normal = co.ZAxis;// From CS we take the normal diretion
                v3Normal.Multiply(-1.0);
                bool isParallel2Perp = ((IVector3d)vGlobalUp).IsParallelWith(v3Normal);
                if (!isParallel2Perp)
                {
                    depths = ((IVector3d)vGlobalUp).CrossProduct(v3Normal);
                }
                depths.Multiply(-1);
            }
            // Y completes the system as normal × X. When isMainBeamRotated, called with the
            // secondary first, reports a rotation, the whole system is turned by −Utils.PI/2 about
            // its Z axis.
            v3Local1 = v3Normal.CrossProduct(depths);
            
            pAngleCS.Origin = co.Origin;
            pAngleCS.XAxis = depths;
            pAngleCS.YAxis = v3Local1;
            pAngleCS.ZAxis = v3Normal;

            bool bMainBeamRotated = false;                
            Utils.isMainBeamRotated(secBeam, mainBeam, out bMainBeamRotated, true);
            if (bMainBeamRotated)
            {
                pAngleCS.RotateCSAroundZ(-Utils.PI/2.0);
            }
            
            vAngleTopDir.setFrom(pAngleCS.XAxis);
            vAngleNorm.setFrom(pAngleCS.ZAxis);
            vAngleSideDir.setFrom(pAngleCS.YAxis);
        }

        private void computeAngleLength()
        {
            // The joint's AngleLength is kept only when it is at least 0.000001 and WeldedAt is 3.
            // Otherwise the length is rebuilt from the vertical bolt layout: end distance, then
            // (rows − 1) × spacing + edge distance for group 1, and (rows − 1) × spacing + gap for
            // group 2.
            m_dfAngleLength = (double)Utils.getJointParameter(m_joint, "AngleLength", 0.0);
            int nWeldedAt = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            if (m_dfAngleLength < 0.000001 || nWeldedAt != 3)
            {
                double dfRowsEdgeDist = (double)Utils.getJointParameter(m_joint, "VertEdgeDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));
                double dfFirstBoltRowDist = (double)Utils.getJointParameter(m_joint, "VertDistToFirstGr", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
                int nNoRowsGr1 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
                double dfRowsSpacingInGr1 = (double)Utils.getJointParameter(m_joint, "VertSpacingGr1", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
                int nNoRowsGr2 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0);
                double dfRowsSpacingInGr2 = (double)Utils.getJointParameter(m_joint, "VertSpacingGr2", Utils.getUnitDependentValue(m_joint, 75, 76.19999999999999));
                double dfRowsEndDist = (double)Utils.getJointParameter(m_joint, "VertEndDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));

                // For example, end 50 with three rows at 75 and edge 50, and no group 2, gives 50
                // + 150 + 50 = 250. Stagger 1 or 2 adds half a spacing for each non-empty group,
                // giving 287.5.
                m_dfAngleLength = dfRowsEndDist;
                if (nNoRowsGr1 > 0)
                {
                    m_dfAngleLength = m_dfAngleLength + (nNoRowsGr1 - 1)*dfRowsSpacingInGr1 + dfRowsEdgeDist;
                }
                if (nNoRowsGr2 > 0)
                {
                    m_dfAngleLength = m_dfAngleLength + (nNoRowsGr2 - 1)*dfRowsSpacingInGr2 + dfFirstBoltRowDist;
                }
                if (m_nBoltStagger == 1 || m_nBoltStagger == 2)
                {
                    if (nNoRowsGr1 > 0)
                    {
                        m_dfAngleLength = m_dfAngleLength + dfRowsSpacingInGr1/2.0;
                    }
                    if (nNoRowsGr2 > 0)
                    {
                        m_dfAngleLength = m_dfAngleLength + dfRowsSpacingInGr2/2.0;
                    }
                }
            }
        }

        private double computeDistCleat2Sec()
        {
            // Used as the clearance when HorizSetOutMain is 2: (MainHorizBackMark − 2 × s − main
            // web) / 2, where s is one DSTV value of the angle profile. For example, 140 − 2 × 50
            // − 10 gives 15. It returns 0 when the profile has no DSTV values.
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];

            DSCPROFILESACCESSCOMLib.ProfType pAngleProfType = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
            string sAngleType, sAngleSize;
            string sAngleTypeName = Utils.getDefaultSTR("C0_HyperSectionW");
            // Getting the class and size of the hyperbeam to define the angle
            Utils.splitBeamsInternalName(sAngleTypeName, out sAngleType, out sAngleSize);

            sAngleType = (string)Utils.getJointParameter(m_joint, "AngleType", sAngleType);
            sAngleSize = (string)Utils.getJointParameter(m_joint, "AngleSize", sAngleSize);
            pAngleProfType.createProfType(sAngleType, sAngleSize);
            double dfLLeg = (double)pAngleProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProfMaxFlange);
            double dfSLeg = (double)pAngleProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProfMinFlange);

            DSCPROFILESACCESSCOMLib.IProfTypeDSTVValues pProfTypeDSTVValues = pAngleProfType.getDSTVValues();
            double dfS = 0.0;
            if (pProfTypeDSTVValues == null) 
            {
                return 0.0;
            }
            // One DSTV value is used when LongLegSide is 0 and the legs differ by more than 10;
            // the other is used in every other case.
            if ((int)Utils.getJointParameter(m_joint, "LongLegSide", 0) == 0 && Math.Abs(dfLLeg - dfSLeg) > 10.0)
            {
                dfS = pProfTypeDSTVValues.W3;
            }
            else
            {
                dfS = pProfTypeDSTVValues.W1;
            }

            double dfmainBeamWeb = (double)mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            double dfFirstBoltLineDist = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100, 101.6));
            double dfDist = (dfFirstBoltLineDist - 2.0*dfS - dfmainBeamWeb)*0.5;

            return dfDist;
        }

        private void setGaugeValues(int nGaugeType, bool bColumnBeamSitation)
        {
            string sAngleType, sAngleSize;
            int nLongLegDir, nWeldedAt, nGaugeOnMain, nNoBoltsMain, nNoBoltsSec;
            double dfMainHorDist, dfSecHorDist, dfMainHorSpacing, dfSecHorSpacing;

            // The gauge table entry for nGaugeType supplies the angle profile, long leg side and
            // WeldedAt, which are written at once. The horizontal distances, bolt counts and
            // spacings are written after the adjustments below.
            Utils.GetGaugeValues4ClipAngles(nGaugeType, out sAngleType, out sAngleSize, out nLongLegDir, out nWeldedAt, out nGaugeOnMain, 
                                                out dfMainHorDist, out dfSecHorDist, out nNoBoltsMain, out nNoBoltsSec,
                                                out dfMainHorSpacing, out dfSecHorSpacing);
            m_joint.SetJointParam(sAngleType, "AngleType");
            m_joint.SetJointParam(sAngleSize, "AngleSize");
            m_joint.SetJointParam(nLongLegDir, "LongLegSide");
            m_joint.SetJointParam(nWeldedAt, "WeldedAt");

            bool bIsSecondaryRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsSecondaryRotated, true);
            if (nGaugeOnMain == 1)
            {
                // For a column main beam with gauge on main and no rotation reported, a positive
                // gauge line distance replaces the table distance. The bolt line count is capped
                // at the number of gauge lines, or at 1 when none are reported.
                if (bColumnBeamSitation && !bIsSecondaryRotated)
                {
                    double dfWeb;
                    Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dfWeb, false);
                    if (dfWeb > 0.0 && !Utils.Equals(dfWeb, 0.0))
                    {
                        dfMainHorDist = dfWeb;         
                    }
                    int nNumOfGlines = Utils.getNumberOfGaugeLines((IBeam)m_joint.InputObjects[0]);
                    if (nNoBoltsMain > nNumOfGlines)
                    {
                        if (nNumOfGlines > 0)
                        {
                            nNoBoltsMain = nNumOfGlines;
                        }
                        else
                        {
                            nNoBoltsMain = 1;
                        }
                    }
                }

            }

            // Two angles store the full main distance with HorizSetOutMain 1. One angle stores
            // half of it with set-out 0, so 140 becomes 70. getBoltPatternOnMainBeam halves (mark
            // − web) only in the set-out case.
            int nNumOfAngles = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == 0? 2:1);
            if (nNumOfAngles == 2)
            {
                m_joint.SetJointParam(dfMainHorDist, "MainHorizBackMark");
                m_joint.SetJointParam(1, "HorizSetOutMain");
            }
            else
            {
                dfMainHorDist = dfMainHorDist*0.5;
                m_joint.SetJointParam(dfMainHorDist, "MainHorizBackMark");
                m_joint.SetJointParam(0, "HorizSetOutMain");
            }
            m_joint.SetJointParam(dfSecHorDist, "SecHorizBackMark");
            // The secondary side always uses set-out 0, so SecHorizBackMark is taken as the first
            // line distance without adding the cut back.
            m_joint.SetJointParam(0, "HorizSetOutSec");

            m_joint.SetJointParam(nNoBoltsMain, "NoBoltsMainHoriz");
            m_joint.SetJointParam(nNoBoltsSec, "NoBoltsSecHoriz");
            m_joint.SetJointParam(dfMainHorSpacing, "MainHorizSpacing");
            m_joint.SetJointParam(dfSecHorSpacing, "SecHorizSpacing");
        }

        private eJointStatus doJointPresize()
        {
            // Presize result
            eJointStatus Status = eJointStatus.eJointOK;

            bool bShowLoadCaseName;
            // This mirrors CheckJoint, except that false selects the configured angle material and
            // the cope data always come from computeCopeData4Presize through SetPresizeValues.
            // Bolts and welds also go through presizeBolts and presizeWeld, which write diameters
            // and weld sizes back to the joint.
            setDefaultValues(false, out bShowLoadCaseName);
            RectangularBoltPattern BoltPatternOnMain, BoltPatternOnSec;
            SetPresizeValues(out BoltPatternOnMain, out BoltPatternOnSec);
            // The angle length is computed after SetPresizeValues, because the presize table may
            // have changed the first group row count.
            computeAngleLength();
            // Prepare the report
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["ClipAngle_ReportTitle"];

            // Set input beams data
            setInputBeamData(Report);
            // Joint picture
            try
            {
                AddJointPicture(Report);
            }
            catch (Exception) { }

            // Check the profile strength
            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
            checkSecondaryBeamProfile(Report);

            int nWeldedAt = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                if (bShowLoadCaseName)
                {
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
                }

                // presizeBolts takes the pattern by ref and leaves the final one in it, so the
                // angle, beam and axial checks below use the presized bolts.
                if (nWeldedAt == 0 || nWeldedAt == 2)
                {
                    // Bolt verifications on main beam
                    if (presizeBolts(Report, ref BoltPatternOnMain, true, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }
                if (nWeldedAt == 0 || nWeldedAt == 1)
                {
                    // Bolt verifications on secondary beam
                    if (presizeBolts(Report, ref BoltPatternOnSec, false, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }

                // Angle strength verifications on main beam
                if (checkAngleOnMain(Report, BoltPatternOnMain, i) == eJointStatus.eJointNotOK)
                {
                    Status = eJointStatus.eJointNotOK;
                }
                // Angle strength verifications on secondary beam
                if (checkAngleOnSec(Report, BoltPatternOnSec, i) == eJointStatus.eJointNotOK)
                {
                    Status = eJointStatus.eJointNotOK;
                }
                // Beam strength checking
                if (checkBeam(Report, BoltPatternOnSec, i) == eJointStatus.eJointNotOK)
                {
                    Status = eJointStatus.eJointNotOK;
                }
                // Web strength of coped beam checking
                if (checkCopedBeamWebStrength(Report, i) == eJointStatus.eJointNotOK)
                {
                    Status = eJointStatus.eJointNotOK;
                }
                if (nWeldedAt == 1 || nWeldedAt == 3)
                {
                    // Weld checking on main beam
                    if (presizeWeld(Report, true, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }
                if (nWeldedAt == 2 || nWeldedAt == 3)
                {
                    // Weld checking on secondary
                    if (presizeWeld(Report, false, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }
                bool bPryingChck = true, bAngleStrengthOnAxialLoad = true;
                if (nWeldedAt == 1 || nWeldedAt == 3)
                {
                    bPryingChck = false;
                }
                if (nWeldedAt == 2 || nWeldedAt == 3)
                {
                    bAngleStrengthOnAxialLoad = false;
                }
                if (m_dfP_proj[i] > 0.0 && !Utils.Equals(m_dfP_proj[i], 0.0))
                {
                    if (checkAxialLoad(Report, BoltPatternOnMain, BoltPatternOnSec, bPryingChck, bAngleStrengthOnAxialLoad, i) == eJointStatus.eJointNotOK)
                    {
                        Status = eJointStatus.eJointNotOK;
                    }
                }
            }
            // Here the joint parameters receive the capacity before the summary section is added,
            // the reverse of CheckJoint's order; both read the same Report.ConnectionCapacity.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            // Output the joint Calculation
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
            
            return Status;
        }

        private void setInputBeamData(JointDesignReport Report)
        {
            // The formatter is created first, so every later GenericString use works. The standard
            // chapter added next is the report's first chapter, which setConnectionCappacity
            // addresses as index 0.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            if (NAStandard.LRFD == m_NAStandard)
            {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }

            string strName = "";
            string strID = "";

            // Far, Main beam 
            strID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
            strName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();

            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], strName, strID, m_MainBeamMaterial.MaterialRunName));
            // Near, Sec. beam;
            strID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
            strName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();

            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], strName, strID, m_SecBeamMaterial.MaterialRunName));
        }

        private bool verifySituation4Presize(bool bMainBeamIsColumn)
        {
            bool bProceed = true;
            getAngleData();
            // Angle data and diameter are read again from the joint, because setGaugeValues has
            // just rewritten the angle parameters.
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));

            double dfBaseOfSecBeam = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfWeb);
            double dfFirstLineDist = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100, 101.6));
            // 1 Is set out, so the first bolt is positionated in dfFirstLineDist
            if ((int)Utils.getJointParameter(m_joint, "HorizSetOutMain", 1) != 0)
            {
                dfFirstLineDist = (dfFirstLineDist - dfBaseOfSecBeam)*0.5;
            }
            int nNoBolts = (int)Utils.getJointParameter(m_joint, "NoBoltsMainHoriz", 1);
            double dfLineSpace = (double)Utils.getJointParameter(m_joint, "MainHorizSpacing", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            double dfDistLastLine2Edge = m_dfLegLengthOnMain - dfFirstLineDist - (dfLineSpace*(nNoBolts - 1));
            double dfMinLastLine2Edge;
            if (m_DesignSystem == DesignSystem.Metric)
            {
                dfMinLastLine2Edge = Utils.roundValueUp(1.75*m_dfBoltDiameter, 5);
            }
            else
            {
                dfMinLastLine2Edge = Utils.roundValueUp(1.75*m_dfBoltDiameter, 3.175);
            }
            if (dfMinLastLine2Edge > dfDistLastLine2Edge && !Utils.Equals(dfDistLastLine2Edge, dfMinLastLine2Edge))
            {
                bProceed = false;
            }

            //If the situation is a column beam situation, we have to verify than the fl is enough to hold the angles
            if (bMainBeamIsColumn)
            {
                double dfMainBeamFlangeLength;
                bool bRotated;
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotated, true);
                ProfileData oMainProfData = new ProfileData();
                Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref oMainProfData);
                if (bRotated) 
                {
                    dfMainBeamFlangeLength = oMainProfData.H - 2.0*oMainProfData.tf;
                }
                else
                {
                    dfMainBeamFlangeLength = oMainProfData.W;
                }
                if (dfMainBeamFlangeLength < 2.0*m_dfLegLengthOnMain + dfBaseOfSecBeam && !Utils.Equals(dfMainBeamFlangeLength, 2.0*m_dfLegLengthOnMain + dfBaseOfSecBeam))
                {
                    bProceed = false;
                }
            }

            return bProceed;
        }

        private void setConnectionCappacity(JointDesignReport Report)
        {
            // We don't need the chapter number, or at least it is not important
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
            // Adds a capacity section to the first chapter. The MaxP and MaxV lines, each with the
            // chapter name it came from, are added only when positive and not zero per
            // Utils.Equals. With neither, the section stays empty.
            if (Report.ConnectionCapacity.MaxP > 0.0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0.0))
            {
                string sMaxPText = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sMaxPText, ParagraphStatus.eTextParagraph);

            }
            if (Report.ConnectionCapacity.MaxV > 0.0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0.0))
            {
                string sMaxVText = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sMaxVText, ParagraphStatus.eTextParagraph);
            }
        }

        private void AddJointPicture(JointDesignReport Report)
        {
            // The bitmap named CLIPANGLE is read from the DLL mapped as data and saved beside the
            // report outputs, as .jpg for RTF reports or .bmp otherwise. Only the part after the
            // last backslash is registered with the report.
            IntPtr MyLib = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            Bitmap bmp = global::System.Drawing.Bitmap.FromResource(MyLib, "CLIPANGLE");

            string strPath = m_joint.GetModuleOutputFileName(this);
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                strPath = strPath + ".jpg";
                bmp.Save(strPath, ImageFormat.Jpeg);
            }
            else
            {
                strPath = strPath + ".bmp";
                bmp.Save(strPath, ImageFormat.Bmp);
            }
            string fileName = "";
            // This parse is posible, because we change a real file name
            string[] strPathParts = strPath.Split('\\');
            if ((strPathParts.Length - 1) > -1)
                fileName = strPathParts[strPathParts.Length - 1];
            if (fileName != null)
                Report.AddPicture(fileName);
            
            FreeLibrary(MyLib);
        }
        #region (m_) private variables


        // Design system
        private UnitFormattableString m_UnitFormattableString;

        // Joint
        private StressModuleJoint m_joint;

        // Module related members
        private NAStandardDlg m_pSettingsPage;
		/// <summary>
		/// Owned by this module from GetUserPages until FreeUserPages disposes it; the host holds
		/// only its window handle.
		/// </summary>
		private TorsorsDlg m_pTorsorsPage;
        private SimpleTorsorsDlg m_SimpleTorsorsPage;
        /// <summary>
        /// LRFD or ASD, set in setDefaultValues. It selects the weld minimum formula in presizeWeld
        /// and the standard chapter in setInputBeamData.
        /// </summary>
        private NAStandard m_NAStandard;
        private DesignSystem m_DesignSystem;
        private eBoltThreadCondition m_BoltThreadCondition;
        private eDetailedReportFormat m_DetailedReportFormat;

        /// <summary>
        /// Passed as UseElasticMethod only to secondary-side bolt checks; the main side never sets
        /// it.
        /// </summary>
        private int m_nBoltCheckMethod;

        /// <summary>
        /// Filled by getBeamUniformLoadEffort in every setDefaultValues run, but read only when the
        /// automatic single case is built.
        /// </summary>
        private double m_dfTRPlastic;
        private double m_dfTRElastic;
        private double m_dfVR;
        /// <summary>
        /// Parallel per-case arrays: index i of the case names matches index i of m_dfV and m_dfP.
        /// The automatic case has length 1.
        /// </summary>
        private string[] m_sCaseName;
        private double[] m_dfV;
        private double[] m_dfP;
        /// <summary>
        /// Projected per-case values from getCombinedForcesDataAtMain, sized like the case names
        /// and filled in setDefaultValues.
        /// </summary>
        private double[] m_dfP_proj;
        private double[] m_dfV_proj;
        /// <summary>
        /// Derived from the weld electrode name in setDefaultValues and used by both weld checks
        /// and by the presize minimum.
        /// </summary>
        private double m_dfFEXX;
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// 0 makes the automatic case take m_dfVR; any other value lets UFLType choose between the
        /// TR values.
        /// </summary>
        private int m_nDefaultUniformLoad;
        
        // Specific stuff
        private double m_dfAngleThickness;
        /// <summary>
        /// Set by computeAngleLength and read by the angle checks and weld length formulas.
        /// </summary>
        private double m_dfAngleLength;
        /// <summary>
        /// Set by getAngleData according to LongLegSide and read by both pattern builders, the weld
        /// lengths and verifySituation4Presize.
        /// </summary>
        private double m_dfLegLengthOnMain;
        private double m_dfLegLengthOnSec;
        /// <summary>
        /// The four cope fields are shared between the cope computations,
        /// checkCopedBeamWebStrength, which may zero them, and the secondary row offset. They keep
        /// values across runs unless recomputed.
        /// </summary>
        private double m_dfTopCopeLength;
        private double m_dfTopCopeDepth;
        private double m_dfBottomCopeLength;
        private double m_dfBottomCopeDepth;
        /// <summary>
        /// Written by both cope computations and by SetPresizeValues, and read only by checkBeam.
        /// </summary>
        private double m_dfSecBeamMinHeight;
        private Material m_MainBeamMaterial;
        private Material m_SecBeamMaterial;
        /// <summary>
        /// Set in setDefaultValues either from a created cleat or from configuration, and used as
        /// the first ply material in every check.
        /// </summary>
        private Material m_AngleMaterial;
        private double m_dfHoleTolerance;
        /// <summary>
        /// Read from the joint in setDefaultValues; presizeBolts changes it together with the
        /// BoltsDiameter parameter, and the pattern builders read it.
        /// </summary>
        private double m_dfBoltDiameter;
        /// <summary>
        /// Stagger 1 and 2 lengthen the angle in computeAngleLength, while 3 and 4 drop a
        /// first-group row on the main or secondary side.
        /// </summary>
        private int m_nBoltStagger;
        /// <summary>
        /// Subtracted from secondary weld lengths and cope lengths, and used as the horizontal
        /// offset of secondary bolts.
        /// </summary>
        private double m_dfCutBack;
        #endregion
    }
}
