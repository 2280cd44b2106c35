namespace CyvaBex
{
    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using AstSTEELAUTOMATIONLib;
    using DSCGEOMCOMLib;
    using eConstraintType = CyvaBex.CheckState;

    /// <summary>
    /// The fixed Guid and ComVisible attributes expose this class to COM under a stable class
    /// identifier. Its public members implement the host-facing module interfaces, and everything
    /// under the private region serves CheckJoint and PresizeJoint.
    /// </summary>
    [Guid("2DA8FBB2-1C5D-4289-9137-C021D26B0C1B"),ComVisible(true)]
    public class SpliceJointDesign :  INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        /// The joint this module works on. Every check, presize, report and dialog method
        /// dereferences it, so the host must assign it through the Joint property before calling
        /// any of them.
        /// </summary>
        private StressModuleJoint m_joint = null;
        /// <summary>
        /// Backing field of GenericString. It stays null until setInputBeamData creates it from the
        /// joint's units, so any report text formatted through GenericString is only possible after
        /// that call.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;

        /// <summary>
        /// Dialogs created by GetUserSettingsPages, GetUserPages and GetUserTorsorsPage. This
        /// object holds them until FreeUserPages (settings and torsors page) or FreeUserTorsorsPage
        /// (simple torsors page) disposes them and sets the field back to null.
        /// </summary>
        private NAStandardDlg   m_pSettingsPage   = null;
        private TorsorsDlg      m_pTorsorsPage = null;
        private SimpleTorsorsDlg m_SimpleTorsorsPage = null;

        /// <summary>
        /// Standard, unit system, bolt thread condition and detailed report format.
        /// setDefaultValues recomputes all four from configuration and per-joint data at the start
        /// of every check or presize, so the constructor values only matter before the first run;
        /// GetLastReportFilename may also rewrite the report format.
        /// </summary>
        private NAStandard m_NAStandard;
        private DesignSystem m_DesignSystem;
        private eBoltThreadCondition m_BoltThreadCondition;
        private eDetailedReportFormat m_DetailedReportFormat;

        /// <summary>
        /// Bolt check method taken from configuration and then the joint's BoltCheckMethod data.
        /// Only checkBoltsOnWeb uses it, forwarding it to BoltStrengthCheck.UseElasticMethod; the
        /// flange bolt check does not set it.
        /// </summary>
        private int m_nBoltCheckMethod;

        /// <summary>
        /// Four parallel per-load-case arrays filled by setDefaultValues: slot i holds the name,
        /// required strength, axial load and moment of case i. Every check helper reads them
        /// through its nTorsorsIndex, and the case loops run over m_sCaseName.Length, so the four
        /// arrays must have the same length.
        /// </summary>
        private string[]    m_sCaseName;
        private double[]    m_dfRequiredStrength;
        private double[]    m_dfRequiredAxialLoad;
        private double[]    m_dfRequiredMoment;

        /// <summary>
        /// Efforts returned by Utils.getBeamUniformLoadEffort. After setDefaultValues they hold the
        /// result of its second call, which passes the second input beam first; the first call's
        /// values live only in locals there. The constructor's values stand until that happens.
        /// </summary>
        private double m_dfMPlastic, m_dfMElastic, m_dfTRPlastic, m_dfTRElastic, m_dfVR;
        /// <summary>
        /// Weld electrode strength passed to every WeldStrengthCheck. The constructor value is
        /// replaced in setDefaultValues by Utils.getFEXXValue for the configured or per-joint
        /// electrode name.
        /// </summary>
        private double m_dfFEXX;

        /// <summary>
        /// Materials of the first beam, second beam and splice plates, built in setDefaultValues.
        /// Their Fu values fill the thickness/strength tables of the bolt and weld checks, and the
        /// beam run names appear in the report header.
        /// </summary>
        private Material m_MainBeamMaterial;
        private Material m_SecBeamMaterial;
        Material m_PlateMaterial;

		/// <summary>
		/// Backing field of the RecalculateSimpleMaxTorsor property.
		/// </summary>
		private int m_nRecalculateSimpleMaxTorsor = 0;
        /// <summary>
        /// Choice of effort for the single automatic load case: zero makes VR the required
        /// strength, any other value uses TRPlastic or TRElastic depending on the UFL type. Read
        /// from configuration, then the joint's DefaultUniformLoad data.
        /// </summary>
        int m_nDefaultUniformLoad = 0;

        /// <summary>
        /// Controls the outer loop of PresizeJoint: a whole presize pass, report included, is
        /// repeated while this is true after the pass. PresizeJoint clears it at the start of every
        /// pass.
        /// </summary>
        private bool m_bRedoAllChecking;

        /// <summary>
        /// Section data of the first and second input beam; the members read here are H, W, tw and
        /// tf. setDefaultValues fills them through Utils.setProfileData, and most default plate and
        /// weld dimensions below derive from the first beam's values.
        /// </summary>
        private ProfileData m_MainBeamProfileData = new ProfileData();
        private ProfileData m_SecBeamProfileData = new ProfileData();

        /// <summary>
        /// Fallback sizes for joint parameters that are missing. setDefaultValues replaces every
        /// one of them with the C300, C800 and C401 configuration entries, so these initialisers
        /// only hold before the first run. The hole tolerance is added to each bolt diameter to
        /// give the hole lengths of a bolt pattern.
        /// </summary>
        private double m_dfDefaultPlateThickness = 10;
        private double m_dfDefaultWeldThickness = 4;
        private string m_sDefaultBoltStandard;
        private string m_sDefaultBoltSet;
        private string m_sDefaultBoltMaterial;
        private double m_dfDefaultBoltDiameter = 16;
        private double m_dfHoleTolerance = 0;

		public SpliceJointDesign()
		{
            // Constructor defaults: LRFD, RTF detailed report, thread condition N and zero bolt
            // check method. Nearly all of these are overwritten by setDefaultValues before any
            // check reads them.
            m_dfFEXX = 413.685;
            m_DesignSystem = DesignSystem.Metric;// always Metric
            m_NAStandard = NAStandard.LRFD;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_nRecalculateSimpleMaxTorsor = 0;
            // One-element case arrays keep index 0 valid before setDefaultValues allocates the
            // real arrays.
            m_sCaseName = new string[1];
            m_dfRequiredStrength = new double[1];
            m_dfRequiredAxialLoad = new double[1];
            m_dfRequiredMoment = new double[1];
            m_nDefaultUniformLoad = 0;
            m_BoltThreadCondition = eBoltThreadCondition.N;
            m_bRedoAllChecking = false;

            m_dfDefaultPlateThickness = 10;
            m_MainBeamProfileData = new ProfileData();
            m_SecBeamProfileData = new ProfileData();
            m_dfDefaultWeldThickness = 4;
            m_dfDefaultBoltDiameter = 16;
            m_dfHoleTolerance = 0;

            m_dfMPlastic = 0;
            m_dfMElastic = 0;
            // Placeholder efforts until Utils.getBeamUniformLoadEffort supplies the real ones in
            // setDefaultValues.
            m_dfTRPlastic = 50;
            m_dfTRElastic = 50;
            m_dfVR = 50;

            m_nBoltCheckMethod = 0;
		}

        /// <summary>
        /// Empty finalizer; it releases nothing, and the dialogs are disposed only through
        /// FreeUserPages and FreeUserTorsorsPage.
        /// </summary>
        ~SpliceJointDesign()
        {
        }

        public StressModuleJoint Joint
        {
            // Stores the reference as given, without validation; a null joint makes later calls
            // fail when they dereference it.
            set 
            { 
                m_joint = value; 
            }
            get
            {
                return m_joint;
            }
        }
        /// <summary>
        /// Fixed name of the module as shown to the host.
        /// </summary>
        public string ModuleName
        {
            get { return "NA Design"; }
        }
        /// <summary>
        /// Always reads "Standard" and discards assigned values; the LRFD or ASD choice used by the
        /// checks comes from setDefaultValues instead.
        /// </summary>
        public string Standard
        {
            get { return "Standard"; }
            set { }
        }

        /// <summary>
        /// The design engine is reported as always available.
        /// </summary>
        public bool DesignEngineAvailable()
        {
            return true;
        }

        /// <summary>
        /// Export is reported as unavailable by GetProcessingModes, so this does nothing and
        /// returns NOT_CHECKED.
        /// </summary>
        public eJointStatus ExportJoint()
        {
            return eJointStatus.NOT_CHECKED;
        }

        /// <summary>
        /// Disposes and clears the settings page and the torsors page. The null checks make a
        /// repeated call harmless. The simple torsors page is not touched here; FreeUserTorsorsPage
        /// releases it.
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

        /// <summary>
        /// Disposes and clears the page created by GetUserTorsorsPage; does nothing when no such
        /// page exists.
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
        /// Gives the host a fixed feature name and always reports success.
        /// </summary>
        public bool GetFeatureName(ref string FeatureName)
        {
            FeatureName = "JOINT_DESIGN_NA";            
            return true;
        }

        /// <summary>
        /// Does nothing with the reserved argument.
        /// </summary>
        public void InvalidFeature(int reserved)
        {
        }

        /// <summary>
        /// Import and export are disabled, so both names are empty.
        /// </summary>
        public string GetExportName()
        {
            return "";
        }

        public string GetImportName()
        {
            return "";
        }

        /// <summary>
        /// Builds the report file name from the joint's module output name. The quick report is
        /// always ".txt". Otherwise the ReportFormat module data, defaulting to the
        /// C0_JointDesignReportFormat configuration value, gives ".rtf" for 0 and ".html" for any
        /// other value; the chosen format is also stored in m_DetailedReportFormat as a side
        /// effect, the same rule setDefaultValues applies.
        /// </summary>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            if (bQuickReportFilename)
            {
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            }
            else
            {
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
        }

        /// <summary>
        /// Check and presize are always offered, import and export never. Load cases are offered
        /// only when the joint's AutomaticValues module data is 0, the same value that makes
        /// setDefaultValues use computed load cases instead of the single automatic case.
        /// </summary>
        public void GetProcessingModes(out bool bCheckAvailable, 
                                       out bool bPresizeAvailable, 
                                       out bool bImportAvailable, 
                                       out bool bExportAvailable, 
                                       out bool bUseLoadCasesAvailable)
        {
            bImportAvailable = false;
			bCheckAvailable = true;
			bPresizeAvailable = true;
			bExportAvailable = false;
            bUseLoadCasesAvailable = (0 == (int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues"));
        }

        /// <summary>
        /// Creates the torsors dialog and hands its window to the host as one rule page. The dialog
        /// flag is true for splice types 1 and 3, the two types for which CheckJoint checks both
        /// top and bottom flanges.
        /// </summary>
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            int nTypeOfSplice = (int)Utils.getJointParameter(m_joint, "TypeOfSplice", (int)1);
            if (nTypeOfSplice == 1 || nTypeOfSplice == 3)
            {
                m_pTorsorsPage = new TorsorsDlg(true);
            }
            else
            {
                m_pTorsorsPage = new TorsorsDlg(false);
            }
            // The dialog receives this module so it can read and write the same joint data the
            // checks use.
            m_pTorsorsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();
            page.title = 88136;
            // The host gets the dialog's window handle as an int; the dialog object itself stays
            // in m_pTorsorsPage until FreeUserPages disposes it.
            page.hWnd = m_pTorsorsPage.Handle.ToInt32();
            pagesRet.Add(page);
        }

        /// <summary>
        /// Creates the settings dialog and adds it as one page; the sheet prompt and the page title
        /// receive the same numeric id.
        /// </summary>
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            pPropSheetData.SheetPrompt = 88140;

            m_pSettingsPage = new NAStandardDlg(true);
            m_pSettingsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();
            page.title = 88140;
            page.hWnd = m_pSettingsPage.Handle.ToInt32();
            pagesSettingsRet.Add(page);
        }

        /// <summary>
        /// Same construction as GetUserPages but with a SimpleTorsorsDlg written into the caller's
        /// page. The flag again follows splice types 1 and 3, and the dialog lives in
        /// m_SimpleTorsorsPage until FreeUserTorsorsPage.
        /// </summary>
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            int nTypeOfSplice = (int)Utils.getJointParameter(m_joint, "TypeOfSplice", (int)1);
            if (nTypeOfSplice == 1 || nTypeOfSplice == 3)
            {
                m_SimpleTorsorsPage = new SimpleTorsorsDlg(true);
            }
            else
            {
                m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            }
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
        }
        /// <summary>
        /// Import is disabled, so nothing is read.
        /// </summary>
        public eJointStatus ImportJoint()
        {
            return eJointStatus.NOT_CHECKED;
        }
        /// <summary>
        /// Checks the existing joint against every load case and writes the reports. A joint
        /// without exactly two input objects returns GOOD at once, before any report is written.
        /// The result starts GOOD and only a BAD from a sub-check changes it; NOT_CHECKED results
        /// from sub-checks leave it GOOD.
        /// </summary>
        public eJointStatus CheckJoint()
        {
            eJointStatus resultat = eJointStatus.GOOD;

            if (m_joint.InputObjects.Count != 2)
            {
                return resultat;
            }

            bool bShowLoadCaseName;
            // Must run before everything below: it fills the load case arrays, materials and
            // profile data. Passing true makes it take the plate material from an existing
            // "Endplate" object rather than from configuration.
            setDefaultValues(true, out bShowLoadCaseName);

            // Missing TypeOfSplice is treated as 1, which checks both flanges and both webs.
            int nTypeOfSplice = (Int32)Utils.getJointParameter(m_joint, "TypeOfSplice", (int)1);

            // Report quantities are formatted with the joint's own units.
            JointDesignReport curJointDesignReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            curJointDesignReport.Name = Prompts.Instance["SpliceJoint_ReportTitle"];

            // Adds the LRFD/ASD chapter, which becomes Chapter[0] where setConnectionCappacity
            // later adds its section, and creates the formatter behind GenericString that the load
            // case loop uses. It must therefore come before the loop and after setDefaultValues,
            // whose materials it prints.
            setInputBeamData(curJointDesignReport);
            
            try
            {
                // The picture is optional: any exception while loading or saving the bitmap is
                // swallowed and the report is produced without it.
                AddJointPicture(curJointDesignReport);
            }
            catch (Exception)
            {
                //something wron happened, we assume that there are no pictures, so just don't add the pictures
                //do nothing
            }

            // One pass per load case. With automatic values there is exactly one case and no case
            // headings; with computed cases each gets a chapter before its checks.
            for (int index = 0; index < m_sCaseName.Length; index ++)
            {
                if (bShowLoadCaseName)
                {
                    curJointDesignReport.AddChapter(
                        GenericString.Format(Prompts.Instance["LoadingCaseName"],(object) m_sCaseName[index]));
                }
            
                // TypeOfSplice chooses the parts: 1 and 3 check both flanges, 4 only the top
                // flanges, 5 only the bottom flanges, and every type except 3 checks both webs, so
                // type 2 checks webs only. For each flange the first beam side is checked before
                // the second beam side.
                if (nTypeOfSplice == 1 || nTypeOfSplice == 3 || nTypeOfSplice == 4) 
                {
                    if (checkJoint_MainFlTop(curJointDesignReport, index) == eJointStatus.BAD)
                    {
                        resultat = eJointStatus.BAD;
                    }
                }
                if (nTypeOfSplice == 1 || nTypeOfSplice == 3 || nTypeOfSplice == 5)
                {
                    if (checkJoint_MainFlBottom(curJointDesignReport, index) == eJointStatus.BAD)
                    {
                        resultat = eJointStatus.BAD;
                    }
                }
                if (nTypeOfSplice == 1 || nTypeOfSplice == 3 || nTypeOfSplice == 4)
                {
                    if (checkJoint_SecFlTop(curJointDesignReport, index) == eJointStatus.BAD)
                    {
                        resultat = eJointStatus.BAD;
                    }
                }
                if (nTypeOfSplice == 1 || nTypeOfSplice == 3 || nTypeOfSplice == 5)
                {
                    if (checkJoint_SecFlBottom(curJointDesignReport, index) == eJointStatus.BAD)
                    {
                        resultat = eJointStatus.BAD;
                    }
                }
                // Type 3 is the only type whose webs are not checked.
                if (nTypeOfSplice != 3)
                {
                    if (checkJoint_MainWeb(curJointDesignReport, index) == eJointStatus.BAD)
                    {
                        resultat = eJointStatus.BAD;
                    }
                    if (checkJoint_SecWeb(curJointDesignReport, index) == eJointStatus.BAD)
                    {
                        resultat = eJointStatus.BAD;
                    }
                }
            }

            // Capacity is summarised once after all cases, so it reflects every chapter written.
            // The whole report goes to Utils.SetParametersConnectionCapacity, and
            // setConnectionCappacity then writes the text into the first chapter.
            Utils.SetParametersConnectionCapacity(m_joint, this, curJointDesignReport);
            setConnectionCappacity(curJointDesignReport);

            curJointDesignReport.SetSupportMathMl(true);
            // The short report is always text. The detailed report is RTF or HTML according to
            // m_DetailedReportFormat, which setDefaultValues has just refreshed; AddJointPicture
            // used the same choice to save a jpg or bmp picture beside it.
            curJointDesignReport.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                curJointDesignReport.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                curJointDesignReport.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }

            return resultat;
        }

        /// <summary>
        /// Sizes bolts, plates and welds for each load case, stores the chosen sizes in the joint
        /// parameters and writes the same reports as CheckJoint. Unlike CheckJoint, a joint without
        /// exactly two input objects returns NOT_CHECKED.
        /// </summary>
        public eJointStatus PresizeJoint()
        {
            eJointStatus resultat = eJointStatus.GOOD;

            if (m_joint.InputObjects.Count != 2)
            {
                return eJointStatus.NOT_CHECKED;
            }

            bool bShowLoadCaseName;
            // false makes setDefaultValues take the plate material from the C300_Material
            // configuration entry, not from created plates.
            setDefaultValues(false, out bShowLoadCaseName);

            // Seeds bolt diameters, web bolt rows and web plate placement from the nominal-depth
            // table and marks the situation parameters, before any presize loop reads those
            // parameters.
            SetPresizeValues();
            int nTypeOfSplice = (Int32)Utils.getJointParameter(m_joint, "TypeOfSplice", (int)1);

            // Each pass builds a fresh report and resets resultat, so a repeated pass does not
            // append to an earlier report and only the last pass's status is returned.
            do 
            {
                m_bRedoAllChecking = false;

                resultat = eJointStatus.GOOD;
                
                JointDesignReport curJointDesignReport = new JointDesignReport(new UnitsManager(m_joint.Units));
                curJointDesignReport.Name = Prompts.Instance["SpliceJoint_ReportTitle"];
                setInputBeamData(curJointDesignReport);

                try
                {
                    AddJointPicture(curJointDesignReport);
                }
                catch (Exception)
                {
                    //something wron happened, we assume that there are no pictures, so just don't add the pictures
                    //do nothing
                }

                for (int index = 0; index < m_sCaseName.Length; index++)
                {
                    if (bShowLoadCaseName)
                    {
                        curJointDesignReport.AddChapter(
                            GenericString.Format(Prompts.Instance["LoadingCaseName"], (object)m_sCaseName[index]));
                    }

                    // Same part selection as CheckJoint. The order matters here because sizes are
                    // shared: the first-beam top flange routine stores FlangePlateThicknessTop and
                    // FlangeBoltsDiameterTop, and the second-beam top routine then starts from
                    // those stored values; the web routines share WebBoltsDiameter and
                    // ThicknessWebPlate the same way.
                    if (nTypeOfSplice == 1 || nTypeOfSplice == 3 || nTypeOfSplice == 4)
                    {
                        if (presizeJoint_MainFlTop(curJointDesignReport, index) == eJointStatus.BAD)
                        {
                            resultat = eJointStatus.BAD;
                        }
                    }
                    if (nTypeOfSplice == 1 || nTypeOfSplice == 3 || nTypeOfSplice == 5)
                    {
                        if (presizeJoint_MainFlBottom(curJointDesignReport, index) == eJointStatus.BAD)
                        {
                            resultat = eJointStatus.BAD;
                        }
                    }
                    if (nTypeOfSplice == 1 || nTypeOfSplice == 3 || nTypeOfSplice == 4)
                    {
                        if (presizeJoint_SecFlTop(curJointDesignReport, index) == eJointStatus.BAD)
                        {
                            resultat = eJointStatus.BAD;
                        }
                    }
                    if (nTypeOfSplice == 1 || nTypeOfSplice == 3 || nTypeOfSplice == 5)
                    {
                        if (presizeJoint_SecFlBottom(curJointDesignReport, index) == eJointStatus.BAD)
                        {
                            resultat = eJointStatus.BAD;
                        }
                    }
                    if (nTypeOfSplice != 3)
                    {
                        if (presizeJoint_MainWeb(curJointDesignReport, index) == eJointStatus.BAD)
                        {
                            resultat = eJointStatus.BAD;
                        }
                        if (presizeJoint_SecWeb(curJointDesignReport, index) == eJointStatus.BAD)
                        {
                            resultat = eJointStatus.BAD;
                        }
                    }
                }

                // Capacity and report output are produced once per pass, after all cases.
                Utils.SetParametersConnectionCapacity(m_joint, this, curJointDesignReport);
                setConnectionCappacity(curJointDesignReport);
                
                curJointDesignReport.SetSupportMathMl(true);
                curJointDesignReport.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
                if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                {
                    curJointDesignReport.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
                }
                else
                {
                    curJointDesignReport.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
                }

            }
            while (m_bRedoAllChecking);

            return resultat;
        }

        /// <summary>
        /// Shows the splice parameter dialog modally for this module, forwarding the read-only
        /// flag.
        /// </summary>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            SpliceJointParametersDlg dlg = new SpliceJointParametersDlg();
            dlg.setJoint(this, bReadOnly);
            dlg.ShowDialog();
        }

		/// <summary>
		/// Stores and returns the value as given; no other logic is attached to it here.
		/// </summary>
		public int RecalculateSimpleMaxTorsor
        {
            get { return m_nRecalculateSimpleMaxTorsor; }
            set { m_nRecalculateSimpleMaxTorsor = value; }
        }
        /// <summary>
        /// Hands the host the 81 parameter names listed below, replacing whatever array pUsedParams
        /// referenced.
        /// </summary>
        public void GetUsedParameters(ref System.Array pUsedParams)
        {
            string[] sParams = {
                /*1*/ "BoltsFlangeSetting",
                /*2*/ "CreateInnerPlates",
                /*3*/ "DistanceRelation",
                /*4*/ "DistBoltsFlangeSetting",
                /*5*/ "DistWebPlateFromTop",
                /*6*/ "FlangeBoltsDiameterBottom",
                /*7*/ "FlangeBoltsDiameterTop",
                /*8*/ "FlangeBoltsEdgeDist1stBeamBottom",
                /*9*/ "FlangeBoltsEdgeDist1stBeamTop",
                /*10*/"FlangeBoltsEdgeDist2ndBeamBottom",
                /*11*/"FlangeBoltsEdgeDist2ndBeamTop",
                /*12*/"FlangeBoltsEndgeDistFromEdgesBottom",
                /*13*/"FlangeBoltsEndgeDistFromEdgesTop",
                /*14*/"FlangeBoltsGaugeDistBottom",
                /*15*/"FlangeBoltsGaugeDistTop",
                /*16*/"FlangeBoltsIntermDist1stBeamBottom",
                /*17*/"FlangeBoltsIntermDist1stBeamTop",
                /*18*/"FlangeBoltsIntermDist2ndBeamBottom",
                /*19*/"FlangeBoltsIntermDist2ndBeamTop",
                /*20*/"FlangeBoltsIntermDistBottom",
                /*21*/"FlangeBoltsIntermDistTop",
                /*22*/"FlangeBoltsNoCols1stBeamBottom",
                /*23*/"FlangeBoltsNoCols1stBeamTop",
                /*24*/"FlangeBoltsNoCols2ndBeamBottom",
                /*25*/"FlangeBoltsNoCols2ndBeamTop",
                /*26*/"FlangeBoltsNoRowsBottom",
                /*27*/"FlangeBoltsNoRowsTop",
                /*28*/"FlangeBoltsPlaneDist1stBeamBottom",
                /*29*/"FlangeBoltsPlaneDist1stBeamTop",
                /*30*/"FlangeBoltsPlaneDist2ndBeamBottom",
                /*31*/"FlangeBoltsPlaneDist2ndBeamTop",
                /*32*/"FlangePlateConnectionTypeBottom",
                /*33*/"FlangePlateConnectionTypeTop",
                /*34*/"FlangePlateLength1stBeamBottom",
                /*35*/"FlangePlateLength1stBeamTop",
                /*36*/"FlangePlateLength2ndBeamBottom",
                /*37*/"FlangePlateLength2ndBeamTop",
                /*38*/"FlangePlateThicknessBottom",
                /*39*/"FlangePlateThicknessTop",
                /*40*/"FlangePlateWidthBottom",
                /*41*/"FlangePlateWidthTop",
                /*42*/"FlangeSetting",
                /*43*/"FlangeSetting4InnerPlates",
                /*44*/"GapTo1stBeam",
                /*45*/"GapTo2ndBeam",
                /*46*/"InnerPlatesDistFromEdge1stBeamBottom",
                /*47*/"InnerPlatesDistFromEdge1stBeamTop",
                /*48*/"InnerPlatesDistFromEdge2ndBeamBottom",
                /*49*/"InnerPlatesDistFromEdge2ndBeamTop",
                /*50*/"InnerPlatesDistFromEdgeBottom",
                /*51*/"InnerPlatesDistFromEdgeTop",
                /*52*/"InnerPlatesThicknessBottom",
                /*53*/"InnerPlatesThicknessTop",
                /*54*/"InnerPlatesWidthBottom",
                /*55*/"InnerPlatesWidthTop",
                /*56*/"LengthWebPlate1stBeam",
                /*57*/"LengthWebPlate2ndBeam",
                /*58*/"ThicknessWebPlate",
                /*59*/"TypeOfSplice",
                /*60*/"WebBoltsDiameter",
                /*61*/"WebBoltsEdgeDist1stBeam",
                /*62*/"WebBoltsEdgeDist2ndBeam",
                /*63*/"WebBoltsEdgeDistFromEdges",
                /*64*/"WebBoltsIntermDist",
                /*65*/"WebBoltsIntermDist1stBeam",
                /*66*/"WebBoltsIntermDist2ndBeam",
                /*67*/"WebBoltsNoCols1stBeam",
                /*68*/"WebBoltsNoCols2ndBeam",
                /*69*/"WebBoltsNoRows",
                /*70*/"WebBoltsPlaneDist1stBeam",
                /*71*/"WebBoltsPlaneDist2ndBeam",
                /*72*/"WebPlateAlignment",
                /*73*/"WebPlateConnectionType",
                /*74*/"WebPlateSide",
                /*75*/"WeldsBottomFlangePlate1stBeam",
                /*76*/"WeldsBottomFlangePlate2ndBeam",
                /*77*/"WeldsTopFlangePlate1stBeam",
                /*78*/"WeldsTopFlangePlate2ndBeam",
                /*79*/"WeldsWebPlate1stBeam",
                /*80*/"WeldsWebPlate2ndBeam",
                /*81*/"WidthWebPlate"
                };
            
            pUsedParams = sParams;

        }
        #region Private routines

        /// <summary>
        /// Formatter used for all formatted report strings; it is null until setInputBeamData has
        /// run.
        /// </summary>
        UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// Loads all per-run state in a fixed order: configuration defaults, per-joint overrides,
        /// enums, design system, weld strength, efforts and load cases, materials, profiles and
        /// default sizes. Every check and presize helper reads what this leaves in the fields, so
        /// it must run first. bUsedForChecking selects where the plate material comes from;
        /// bShowLoadCaseName tells the caller whether to head each load case with its own chapter.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            string sDefaultWeldElectrode;
            int nDefaultNAStandard, nDefaultUFLType;
            int nDefaultMomentType;

            // Configuration supplies the defaults; each may then be overridden by the joint's
            // module-specific data on the following lines, with the configuration value as
            // fallback.
            Utils.getConfigurationData(out sDefaultWeldElectrode,
                                       out nDefaultNAStandard,
                                       out m_nDefaultUniformLoad,
                                       out nDefaultUFLType,
                                       out nDefaultMomentType,
                                       out m_nBoltCheckMethod);
            
            // set default values
            nDefaultNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nDefaultNAStandard);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
            nDefaultUFLType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nDefaultUFLType);
            sDefaultWeldElectrode = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sDefaultWeldElectrode);
            // Thread condition has no configuration default: missing data means 0, which selects
            // N.
            int nBoltThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
            nDefaultMomentType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", nDefaultMomentType);
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
            // Report format falls back to the C0_JointDesignReportFormat configuration value.
            int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

            // In each of the three selections below, 0 picks the first option and any other value
            // the second: thread N or X, LRFD or ASD, RTF or HTML.
            if (nBoltThreadCondition == 0)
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
            if (nReportFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
            }

            // Reset to Metric before Utils.getDesignSystem so Metric remains in effect if that
            // call leaves its ref argument unchanged.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            // Weld strength for all weld checks comes from the electrode name resolved above.
            m_dfFEXX = Utils.getFEXXValue(sDefaultWeldElectrode);

            // Calculate max dfVR and dfTRPlastic for given date...
            int nAnalysisMode = 1;
            // Mode 1, a single automatic case, is the default; detailed torsors switch to mode 0,
            // computed load cases. The AutomaticValues module data, when present, overrides both.
            if (m_joint.UseDetailedTorsors)
            {
                // recalculate with original forces
                nAnalysisMode = 0;
            }

            nAnalysisMode = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nAnalysisMode);
            
            // The efforts are computed twice with the beam order swapped. The first call's results
            // are copied to the *1 locals before the second call overwrites the fields, so the
            // smaller of the two can govern below.
            Utils.getBeamUniformLoadEffort(
                (IStraightBeam)m_joint.InputObjects[0],
                (IStraightBeam)m_joint.InputObjects[1],
                m_NAStandard,
                out m_dfTRPlastic,
                out m_dfTRElastic,
                out m_dfVR,
                out m_dfMPlastic,
                out m_dfMElastic);
            double dfVR1 = m_dfVR;
            double dfTRPlastic1 = m_dfTRPlastic;
            double dfTRElastic1 = m_dfTRElastic;
            double dfMPlastic1 = m_dfMPlastic;
            double dfMElastic1 = m_dfMElastic;
            Utils.getBeamUniformLoadEffort(
                (IStraightBeam)m_joint.InputObjects[1],
                (IStraightBeam)m_joint.InputObjects[0],
                m_NAStandard,
                out m_dfTRPlastic,
                out m_dfTRElastic,
                out m_dfVR,
                out m_dfMPlastic,
                out m_dfMElastic);

            bool bForcesFromUserValues = false;
            // Build load case data array
            if (1 == nAnalysisMode)
            {
                // Automatic mode: one case, no heading, and zero axial load. The required strength
                // is the smaller of the two calls' values, and bForcesFromUserValues records
                // whether the first call gave it so the moment can come from the same call.
                bShowLoadCaseName = false;

                m_sCaseName = new string[1];
                m_dfRequiredStrength = new double[1];
                m_dfRequiredMoment = new double[1];
                m_dfRequiredAxialLoad = new double[1];
                
                // Example: with DefaultUniformLoad 0, dfVR1 = 120 and m_dfVR = 150 give a required
                // strength of 120 and set the flag, so the moment comes from dfMPlastic1 or
                // dfMElastic1. Equal values leave the flag false and take the second call's
                // moment. A nonzero DefaultUniformLoad compares TRPlastic for UFLType 0 and
                // TRElastic for any other type.
                if (m_nDefaultUniformLoad == 0)
                {
                    m_dfRequiredStrength[0] = System.Math.Min(m_dfVR, dfVR1);
                    bForcesFromUserValues = (dfVR1 < m_dfVR);
                }
                else
                {
                    if (nDefaultUFLType == 0)
                    {
                        m_dfRequiredStrength[0] = System.Math.Min(m_dfTRPlastic, dfTRPlastic1);
                        bForcesFromUserValues = (dfTRPlastic1 < m_dfTRPlastic);
                    }
                    else
                    {
                        m_dfRequiredStrength[0] = System.Math.Min(m_dfTRElastic, dfTRElastic1);
                        bForcesFromUserValues = (dfTRElastic1 < m_dfTRElastic);
                    }
                }
                // MomentType 0 takes the plastic moment, any other value the elastic moment, each
                // from the call chosen above.
                if (nDefaultMomentType == 0)
                {
                    // MPlastic
                    if (bForcesFromUserValues)
                    {
                        m_dfRequiredMoment[0] = dfMPlastic1;
                    }
                    else
                    {
                        m_dfRequiredMoment[0] = m_dfMPlastic;
                    }
                }
                else
                {
                    // MElastic
                    if (bForcesFromUserValues)
                    {
                        m_dfRequiredMoment[0] = dfMElastic1;
                    }
                    else
                    {
                        m_dfRequiredMoment[0] = m_dfMElastic;
                    }
                }
                // The automatic case carries no axial load.
                m_dfRequiredAxialLoad[0] = 0;
            }
            else
            {
                // Computed mode: Utils.computeTheEfforts allocates and fills all four case arrays
                // from the module's loading cases, and their length sets the number of passes in
                // CheckJoint and PresizeJoint.
                bShowLoadCaseName = true;

                Utils.computeTheEfforts(
                    m_joint, 
                    m_joint.GetJointNSAModuleLoadingCases(this),
                    m_joint.UseDetailedTorsors,
                    out m_dfRequiredMoment,
                    out m_dfRequiredAxialLoad,
                    out m_dfRequiredStrength,
                    out m_sCaseName,
                    1);

                // A single case whose name starts with "SimpleMax" is printed without a case
                // heading, like the automatic case.
                if (m_sCaseName.Length == 1)
                {
                    if (m_sCaseName[0].StartsWith("SimpleMax"))
                    {
                        bShowLoadCaseName = false;
                    }
                }
            }


            // setting the materials
            m_MainBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            // Beam materials are rebuilt from the input objects' material names on every run.
            m_SecBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());

            // Checking mode takes the plate material of the first created object whose role is
            // named "Endplate", with "ASTMA36" as the name used when none is found. Presize mode
            // uses the C300_Material configuration entry instead.
            if (bUsedForChecking == true)
            {
                // get the plate material from existing created objects
                string materialName = "ASTMA36";
                for (int index = 0; index < m_joint.CreatedObjects.Count; index++)
                {
                    if (m_joint.CreatedObjects[index].RoleObject.Name.ToString() == "Endplate")
                    {
                        materialName = ((IEqualPartObject)m_joint.CreatedObjects[index]).Material.ToString();
                        break;
                    }
                }
                m_PlateMaterial = new Material(materialName);
            }
            else
            {
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
            }
            // Profile data for both beams; all geometric defaults and checks below read these.
            Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref m_MainBeamProfileData);
            Utils.setProfileData((IBeam)m_joint.InputObjects[1], ref m_SecBeamProfileData);

            // default values from config
            m_dfDefaultPlateThickness = Utils.getDefaultDBL("C300_Thickness");
            // Configuration defaults replace the field initialisers and become the fallback for
            // every missing plate, weld and bolt parameter. They are read after the efforts, so
            // they do not influence the load cases built above.
            m_dfDefaultWeldThickness = Utils.getDefaultDBL("C800_Thickness");
            m_sDefaultBoltStandard = Utils.getDefaultSTR("C401_Norm");
            m_sDefaultBoltSet = Utils.getDefaultSTR("C401_Garnitur");
            m_sDefaultBoltMaterial = Utils.getDefaultSTR("C401_Material");
            m_dfDefaultBoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            m_dfHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
        }
        /// <summary>
        /// Checks the web bolts on one beam side for one load case. The thickness and Fu tables
        /// hold the web plate at index 0 and the chosen beam's web at index 1. The result is GOOD
        /// only when BoltStrengthCheck.Check returns COMPRESSION; every other state is BAD.
        /// </summary>
        private eJointStatus checkBoltsOnWeb(JointDesignReport Report,
                                             RectangularBoltPattern BoltPattern,
                                             bool bMainBeam,
                                             string sChapterName,
                                             string sBoltStandard,
                                             double dfPlateThickness,
                                             int nTorsorsIndex)
        {
            eJointStatus resultat;

            double[] d_TAB_Fu = new double[2];
            double[] d_TAB_Thickness = new double[2];
            d_TAB_Thickness[0] = dfPlateThickness;
            d_TAB_Fu[0] = m_PlateMaterial.Fu;
            if (bMainBeam)
            {
                d_TAB_Thickness[1] = m_MainBeamProfileData.tw;
                d_TAB_Fu[1] = m_MainBeamMaterial.Fu;
            }
            else
            {
                d_TAB_Thickness[1] = m_SecBeamProfileData.tw;
                d_TAB_Fu[1] = m_SecBeamMaterial.Fu;
            }

            // number of identical Connecting objects
            int NumberOfIdenticalConnObjs;
            // WebPlateSide 0 means two identical web plates, any other value one; checkPlateOnWeb
            // and checkWeldOnWeb apply the same rule.
            NumberOfIdenticalConnObjs = 2;
            int nWebPlateSide = (int)Utils.getJointParameter(m_joint, "WebPlateSide", 0);
            if (nWebPlateSide == 0)
            {
                NumberOfIdenticalConnObjs = 2;
            }
            else
            {
                NumberOfIdenticalConnObjs = 1;
            }

            // The chapter heading is added before the check object is built with this report, so
            // it precedes anything the check adds.
            Report.AddChapter(Prompts.Instance[sChapterName]);
            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(
                NAJoints.SpliceJoint,
                new UnitsManager(m_joint.Units),
                Report,
                m_NAStandard,
                m_DesignSystem,
                BoltPattern, 
                d_TAB_Fu, 
                d_TAB_Thickness,
                false,
                0);

            // Thread condition and bolt standard come from setDefaultValues and the caller; the
            // bolt check method is applied only here, not in the flange bolt check.
            BoltCheck.ThreadCondition = m_BoltThreadCondition;
            BoltCheck.BoltStandard = sBoltStandard;
            BoltCheck.NumberOfIdenticalConnObjs = NumberOfIdenticalConnObjs;

            // offsets ----------------------------------------------------
            BoltCheck.BoltVerticalTopOffset[1] = getVerticalTopOffset(bMainBeam);
            //----------------------------------------------------

            BoltCheck.UseElasticMethod = this.m_nBoltCheckMethod;

            // Slot 1 of BoltVerticalTopOffset, the index of the beam web in the tables above,
            // carries the plate position from getVerticalTopOffset. Check receives the case's
            // required strength as first, third and fourth argument and its axial load as second.
            if (BoltCheck.Check(m_dfRequiredStrength[nTorsorsIndex], m_dfRequiredAxialLoad[nTorsorsIndex], m_dfRequiredStrength[nTorsorsIndex], m_dfRequiredStrength[nTorsorsIndex]) != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }
            else
            {
                resultat = eJointStatus.GOOD;
            }

            return resultat;
        }
        /// <summary>
        /// Checks the web plate against the case's required strength. Callers pass the web plate
        /// width as dfPlateHeight; the beam's web thickness tw is added here. The result is GOOD
        /// only for COMPRESSION.
        /// </summary>
        private eJointStatus checkPlateOnWeb(JointDesignReport Report,
                                             RectangularBoltPattern BoltPattern,
                                             bool bMainBeam,
                                             string sChapterName,
                                             double dfPlateThickness,
                                             double dfPlateHeight,
                                             int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            double dfBeamWebThickness;
            if (bMainBeam)
            {
                dfBeamWebThickness = m_MainBeamProfileData.tw;
            }
            else
            {
                dfBeamWebThickness = m_SecBeamProfileData.tw;
            }
            // ----------------------------
            Report.AddChapter(Prompts.Instance[sChapterName]);
            PlateStrengthCheck plateCheck = new PlateStrengthCheck(
                new UnitsManager(m_joint.Units),
                Report, 
                m_NAStandard,
                BoltPattern, 
                m_DesignSystem, 
                dfPlateThickness, 
                dfBeamWebThickness, 
                dfPlateHeight, 
                m_PlateMaterial);

            // number of identical Connecting objects
            plateCheck.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "WebPlateSide", 0) == 0 ? 2 : 1;

            if (plateCheck.Check(m_dfRequiredStrength[nTorsorsIndex]) != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }
            else
            {
                resultat = eJointStatus.GOOD;
            }
            return resultat;
        }
        /// <summary>
        /// Checks the beam web for one side. The plate thickness is read from the ThicknessWebPlate
        /// parameter, not passed in, so in presize it sees the thickness the web routine has just
        /// stored with SetJointParam. The beam depth H is the dimension used. Callers pass false
        /// for bCheckBlockShearRuptureStrength when the web is welded, together with a zeroed bolt
        /// pattern.
        /// </summary>
        private eJointStatus checkBeamOnWeb(JointDesignReport Report,
                                            RectangularBoltPattern BoltPattern,
                                            bool bMainBeam,
                                            string sChapterName,
                                            bool bCheckBlockShearRuptureStrength,
                                            int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            double dfDimension, dfWebThickness;
            
            double dfPlateThickness = (Double)Utils.getJointParameter(m_joint, "ThicknessWebPlate", m_dfDefaultPlateThickness);
            
            if (bMainBeam)
            {
                dfWebThickness = m_MainBeamProfileData.tw;
                dfDimension = m_MainBeamProfileData.H;
            }
            else
            {
                dfWebThickness = m_SecBeamProfileData.tw;
                dfDimension = m_SecBeamProfileData.H;
            }
            
            Report.AddChapter(Prompts.Instance[sChapterName]);
            BeamStrengthCheck beamCheck;
            // The two branches differ only in the beam material.
            if (bMainBeam)
            {
                beamCheck = new BeamStrengthCheck(
                                NAJoints.SpliceJoint,
                                new UnitsManager(m_joint.Units),
                                Report, 
                                m_NAStandard,
                                BoltPattern, 
                                m_DesignSystem, 
                                dfWebThickness, 
                                dfPlateThickness, 
                                dfDimension, 
                                m_MainBeamMaterial,
                                bCheckBlockShearRuptureStrength);
            }
            else
            {
                beamCheck = new BeamStrengthCheck(
                                NAJoints.SpliceJoint,
                                new UnitsManager(m_joint.Units),
                                Report, 
                                m_NAStandard,
                                BoltPattern, 
                                m_DesignSystem, 
                                dfWebThickness, 
                                dfPlateThickness, 
                                dfDimension, 
                                m_SecBeamMaterial,
                                bCheckBlockShearRuptureStrength);
            }

            // The beam check uses the same plate position as the bolt check.
            beamCheck.BoltVerticalTopOffset = getVerticalTopOffset(bMainBeam);

            if (beamCheck.Check(m_dfRequiredStrength[nTorsorsIndex]) != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }
            else
            {
                resultat = eJointStatus.GOOD;
            }

            return resultat;
        }
        /// <summary>
        /// Checks the web plate welds for one side: minimum size, maximum size and elastic-method
        /// strength against the case's axial load and required strength. All three always run, so
        /// all appear in the report; any failure makes the result BAD. Callers pass the plate width
        /// as dfPlateLength and the plate length minus the gap as dfPlateWidth, and these feed
        /// computeData4WebWeldCheck.
        /// </summary>
        private eJointStatus checkWeldOnWeb(JointDesignReport Report,
                                            bool bUsedForChecking,
                                            bool bMainBeam,
                                            string sChapterName,
                                            double dfWeldThick, 
                                            double dfPlateThick, 
                                            double dfPlateLength,
                                            double dfPlateWidth,
                                            int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            double[] d_TAB_Fu = new double[2];
            double[] d_TAB_t = new double[2];
            double dfWebPlateWidth;

            // The weld length given to WeldStrengthCheck is the WidthWebPlate parameter, with a
            // default derived from 0.7 × H of the first beam.
            dfWebPlateWidth = (Double)Utils.getJointParameter(m_joint, "WidthWebPlate", Utils.roundValueUp(m_joint, (0.7) * m_MainBeamProfileData.H, 5, 0));

            int nNumberOfIdenticalConnObjs;
            nNumberOfIdenticalConnObjs = 1;
            int nWebPlateSide = (int)Utils.getJointParameter(m_joint, "WebPlateSide", 0);
            if (nWebPlateSide == 0)
            {
                nNumberOfIdenticalConnObjs = 2;
            }
            else
            {
                nNumberOfIdenticalConnObjs = 1;
            }

            double dfPolarMoment = 0;
            double dfEccentricity = 0;
            double dfRadialDistanceOnX = 0;
            double dfRadialDistanceOnY = 0;

            // Polar moment, eccentricity and radial distances of the weld group, assigned to the
            // weld check below.
            computeData4WebWeldCheck(dfPlateLength, dfPlateWidth, ref dfPolarMoment, ref dfEccentricity, ref dfRadialDistanceOnX, ref dfRadialDistanceOnY);
            
            int nSetWeldLength;
            // The weld line count follows the same WebPlateSide value: 2 lines when plates sit on
            // both sides (0), otherwise 1.
            nSetWeldLength = (Int32)Utils.getJointParameter(m_joint, "WebPlateSide", 0);
            int nNumberOfweldlines;
            nNumberOfweldlines = 1;
            if (nSetWeldLength == 0)
            {
                nNumberOfweldlines = 2;
            }
            else
            {
                nNumberOfweldlines = 1;
            }

            bool bPlatesOnBothSides = false;
            if (nNumberOfIdenticalConnObjs == 2)
            {
                bPlatesOnBothSides = true;
            }
            
            // Same table layout as the bolt check: plate at index 0, beam web at index 1.
            d_TAB_t[0] = dfPlateThick;
            d_TAB_Fu[0] = m_PlateMaterial.Fu;

            if (bMainBeam)
            {
                d_TAB_t[1] = m_MainBeamProfileData.tw;
                d_TAB_Fu[1] = m_MainBeamMaterial.Fu;
            }
            else
            {
                d_TAB_t[1] = m_SecBeamProfileData.tw;
                d_TAB_Fu[1] = m_SecBeamMaterial.Fu;
            }

            Report.AddChapter(Prompts.Instance[sChapterName]);
            
            WeldStrengthCheck weldCheck = new WeldStrengthCheck(
                NAJoints.SpliceJoint,
                new UnitsManager(m_joint.Units),
                Report,
                m_NAStandard,
                m_DesignSystem, 
                dfWebPlateWidth,
                dfWeldThick,
                m_dfFEXX,
                nNumberOfweldlines,
                d_TAB_t,
                d_TAB_Fu,
                bPlatesOnBothSides);

            weldCheck.Ip = dfPolarMoment;
            weldCheck.e = dfEccentricity;
            weldCheck.cx = dfRadialDistanceOnX;
            weldCheck.cy = dfRadialDistanceOnY;
            weldCheck.NumberOfIdenticalConnObjs = nNumberOfIdenticalConnObjs;

            // The minimum-size check sets the starting status; the maximum-size and strength
            // checks can only turn it to BAD.
            if (weldCheck.CheckMinWeldSize() != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }
            else
            {
                resultat = eJointStatus.GOOD;
            }
            if (weldCheck.CheckMaxWeldSize() != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }

            if (weldCheck.CheckWeldStrength_ElasticMethod(m_dfRequiredAxialLoad[nTorsorsIndex], m_dfRequiredStrength[nTorsorsIndex]) != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }

            return resultat;

        }
        /// <summary>
        /// Checks the top flange splice on the first beam side for one load case. Connection type 0
        /// or 1 bolts this side: bolts, plate and beam block tension are checked. Type 2 or 3 welds
        /// it: plate and weld are checked. The plate check always runs. The result starts
        /// NOT_CHECKED and is set by the bolt check; later checks only downgrade it to BAD, so a
        /// welded side that passes returns NOT_CHECKED, which CheckJoint does not count as BAD.
        /// </summary>
        private eJointStatus checkJoint_MainFlTop(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            double[] HorizOffset;
            double[] VertOffset;
            RectangularBoltPattern BoltPattern;
            getBoltPattern_MainFlangeTop(out BoltPattern, out HorizOffset, out VertOffset);

            // Any nonzero CreateInnerPlates means inner plates exist.
            bool bCreateInnerPlates = (int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0 ? false : true;
            
            double dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessTop", m_dfDefaultPlateThickness);
            double dfMainWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsTopFlangePlate1stBeam", m_dfDefaultWeldThickness);
            double dfAddPlateThick_Ck = (Double)Utils.getJointParameter(m_joint,"InnerPlatesThicknessTop", m_dfDefaultPlateThickness);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardTop", m_sDefaultBoltStandard);
            // Missing connection type defaults to 3, which welds both beam sides.
            int nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeTop", (int)3);

            //Additional needed values
            double dfAddInnerPlateWidth = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthTop", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));
            double dfDistFromPlatesToBolts = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
            
            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthTop", Utils.roundValueUp(m_joint,0.7 * m_MainBeamProfileData.W, 5, 0));
            double dfMainPlateHight1stBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength1stBeamTop", Utils.roundValueUp(m_joint,1.5 * m_MainBeamProfileData.W, 5, 0));
            double dfAddPlateHight1stBeam = dfMainPlateHight1stBeam + (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge1stBeamTop", 0.0);
            double dfGapTo1stBeam = (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            // Weld related data
            double dfMainPlateThickToCheck, dfPlateHeigh2Check, dfAddWeldLength;
            dfMainPlateThickToCheck = dfMainPlateThick;
            // Example: plate length 300, gap 5 and width 140 give a main weld length of 2 × 295 +
            // 140 = 730. With inner plates of the same length and width 80, the additional weld
            // length is 2 × (2 × 295 + 80) = 1340.
            dfPlateHeigh2Check = 2 * (dfMainPlateHight1stBeam - dfGapTo1stBeam) + dfMainPlateWidth;
            dfAddWeldLength = 2 * (2 * (dfAddPlateHight1stBeam - dfGapTo1stBeam) + dfAddInnerPlateWidth);

            // set the correct values for the checking procedure
            if (!bCreateInnerPlates)
            {
                // Without inner plates, the additional thickness, width and weld length are
                // zeroed, and so is dfMainPlateThickToCheck, which checkWeldOnFlange receives as
                // the additional weld thickness; the checks then ignore inner plates entirely.
                dfAddPlateThick_Ck = 0;
                dfAddInnerPlateWidth = 0;
                dfAddWeldLength = 0;
                dfMainPlateThickToCheck = 0;
            }

            bool bApplyToBeam = true;
            
            if (nConnectionType == 0 || nConnectionType == 1)
            {
                // Top and first-beam flags select the main beam's flange thickness and its Fu.
                resultat = checkBoltsOnFlange(Report,
                                              BoltPattern,
                                              true,
                                              true,
                                              "JCheck_BoltCheckingOnMainFlangeTop",
                                              bCreateInnerPlates,
                                              dfMainPlateThick,
                                              dfAddPlateThick_Ck,
                                              sBoltStandard,
                                              HorizOffset,
                                              VertOffset,
                                              nTorsorsIndex);
            }
            else
            {
                // Welded side: the pattern is emptied so the plate check sees no bolt holes, and
                // the beam check is flagged off.
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                // don't apply check on beam
                bApplyToBeam = false;
            }

            // The plate check always runs, with the zeroed pattern when this side is welded.
            if (checkPlateOnFlange(Report,
                                   BoltPattern,
                                   true,
                                   "JCheck_PlateCheckingOnMainFlangeTop",
                                   dfMainPlateThick,
                                   dfMainPlateWidth, 
                                   dfAddPlateThick_Ck,
                                   dfAddInnerPlateWidth,
                                   dfDistFromPlatesToBolts,
                                   nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            if (nConnectionType == 0 || nConnectionType == 1)
            {
                // Beam block tension is checked only on a bolted side.
                if (checkBeamOnFlange(Report,
                    BoltPattern,
                    true,
                    "JCheck_MainBeamCheckingOnFlangeTop",
                    dfMainPlateThick,
                    bApplyToBeam,
                    nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            if (nConnectionType == 2 || nConnectionType == 3)
            {
                if (checkWeldOnFlange(Report,
                                      true,
                                      true,
                                      true,
                                      "JCheck_WeldCheckingOnMainFlangeTop",
                                      dfMainPlateThick,
                                      dfMainWeldThick,
                                      dfPlateHeigh2Check,
                                      dfMainPlateThickToCheck, 
                                      dfAddWeldLength,
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            return resultat;
        }
        /// <summary>
        /// Bottom flange check on the first beam side; same flow as checkJoint_MainFlTop. The
        /// bottom flange can reuse top values: FlangeSetting 1 takes plate thickness, connection
        /// type, gauge, width and length from the Top parameters; FlangeSetting4InnerPlates 1 takes
        /// inner plate thickness, width and edge distance from Top; BoltsFlangeSetting 1 takes the
        /// bolt standard from Top. Any other value reads the Bottom parameters.
        /// </summary>
        private eJointStatus checkJoint_MainFlBottom(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            double[] HorizOffset;
            double[] VertOffset;
            RectangularBoltPattern BoltPattern;
            getBoltPattern_MainFlangeBottom(out BoltPattern, out HorizOffset, out VertOffset);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;

            double dfMainPlateThick,dfAddPlateThick_Ck,dfMainWeldThick,dfDistFromPlatesToBolts,dfMainPlateWidth;
            double dfDistFromPlatesToBoltsTop, dfDistFromPlatesToBoltsBottom;
            double dfAddPlateThickTop, dfAddPlateThickBottom;
            double dfAddPlateWidthTop, dfAddPlateWidthBottom, dfAddPlateWidth;
            string sBoltStandard;
            int nConnectionType;
            
            int nFlangeSetting = (int)Utils.getJointParameter(m_joint, "FlangeSetting", (int)1);
            int nFlangeSetting4InnerPlates = (int)Utils.getJointParameter(m_joint, "FlangeSetting4InnerPlates", (int)1);
            int nBolt = (Int32)Utils.getJointParameter(m_joint, "BoltsFlangeSetting", (int)1);
            dfMainWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsBottomFlangePlate1stBeam", m_dfDefaultWeldThickness);
            double dfMainPlateHight1stBeam;
            double dfAddPlateHight1stBeam;
            // additional needed values
            double dfAddInnerPlateLength = (Double)Utils.getJointParameter(m_joint,"InnerPlatesDistFromEdge1stBeamTop", 0.0);

            // Weld related data
            double dfMainPlateThickToCheck, dfPlateHeigh2Check, dfAddWeldLength;

			// Both gauge distances and both inner plate sizes are read first; the settings below
			// pick one of each.
			dfDistFromPlatesToBoltsBottom = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistBottom", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
			dfDistFromPlatesToBoltsTop = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
			dfAddPlateThickTop = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessTop", m_dfDefaultPlateThickness);
			dfAddPlateThickBottom = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessBottom", m_dfDefaultPlateThickness);
			dfAddPlateWidthTop = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthTop", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));
			dfAddPlateWidthBottom = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthBottom", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));

            // FlangeSetting 1 reuses the top flange plate's thickness, connection type and gauge.
            if (nFlangeSetting == 1)
            {
                dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessTop", m_dfDefaultPlateThickness);
                nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeTop", (int)3);
                dfDistFromPlatesToBolts = dfDistFromPlatesToBoltsTop;
            }
            else
            {
                dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessBottom", m_dfDefaultPlateThickness);
                nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeBottom", (int)3);
                dfDistFromPlatesToBolts = dfDistFromPlatesToBoltsBottom;
            }

            // FlangeSetting4InnerPlates 1 reuses the top inner plate thickness and width.
            if (nFlangeSetting4InnerPlates == 1)
			{
				dfAddPlateThick_Ck = dfAddPlateThickTop;
				dfAddPlateWidth = dfAddPlateWidthTop;
			}
			else
			{
				dfAddPlateThick_Ck = dfAddPlateThickBottom;
				dfAddPlateWidth = dfAddPlateWidthBottom;
			}

            // BoltsFlangeSetting 1 reuses the top bolt standard.
            if (nBolt == 1)
            {
                sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardTop", m_sDefaultBoltStandard);
            }
            else
            {
                sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardBottom", m_sDefaultBoltStandard);
            }

            if (nFlangeSetting == 1)
            {
                dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthTop", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
                dfMainPlateHight1stBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength1stBeamTop", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            }
            else
            {
                dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthBottom", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
                dfMainPlateHight1stBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength1stBeamBottom", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            }

            // Inner plate length is the main plate length plus the top or bottom inner plate edge
            // distance, following the same setting.
            if (nFlangeSetting4InnerPlates == 1)
			{
				dfAddPlateHight1stBeam = dfMainPlateHight1stBeam + dfAddInnerPlateLength;
			}
			else
			{
				dfAddPlateHight1stBeam = dfMainPlateHight1stBeam + (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge1stBeamBottom", 0.0);
			}

            double dfGapTo1stBeam = (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            dfMainPlateThickToCheck = dfMainPlateThick;
            // Same weld length formulas as the top flange, fed with whichever values the settings
            // selected.
            dfPlateHeigh2Check = 2 * (dfMainPlateHight1stBeam - dfGapTo1stBeam) + dfMainPlateWidth;
            dfAddWeldLength = 2 * (2 * (dfAddPlateHight1stBeam - dfGapTo1stBeam) + dfAddPlateWidth);

            // set the correct values for the checking procedure
            if (!bCreateInnerPlates)
            {
                dfAddPlateThick_Ck = 0;
                dfAddPlateWidth = 0;
                dfAddWeldLength = 0;
                dfMainPlateThickToCheck = 0;
            }

            bool bApplyToBeam = true;

            if (nConnectionType == 0 || nConnectionType == 1)
            {
                resultat = checkBoltsOnFlange(Report,
                                              BoltPattern,
                                              true,
                                              true,
                                              "JCheck_BoltCheckingOnMainFlangeBottom",
                                              bCreateInnerPlates,
                                              dfMainPlateThick,
                                              dfAddPlateThick_Ck,
                                              sBoltStandard,
                                              HorizOffset,
                                              VertOffset,
                                              nTorsorsIndex);
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                // don't apply check on beam
                bApplyToBeam = false;
            }

            if (checkPlateOnFlange(Report,
                                   BoltPattern,
                                   true,
                                   "JCheck_PlateCheckingOnMainFlangeBottom",
                                   dfMainPlateThick,
                                   dfMainPlateWidth,
                                   dfAddPlateThick_Ck,
                                   dfAddPlateWidth,
                                   dfDistFromPlatesToBolts,
                                   nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            if (nConnectionType == 0 || nConnectionType == 1)
            {
                if (checkBeamOnFlange(Report,
                                      BoltPattern,
                                      true,
                                      "JCheck_MainBeamCheckingOnFlangeBottom",
                                      dfMainPlateThick,
                                      bApplyToBeam,
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            if (nConnectionType == 2 || nConnectionType == 3)
            {
                // bConnectionOnTop false makes checkWeldOnFlange look for the bottom weld role
                // when scanning created objects.
                if (checkWeldOnFlange(Report,
                    true,
                    false,
                    true,
                    "JCheck_WeldCheckingOnMainFlangeBottom",
                                      dfMainPlateThick,
                                      dfMainWeldThick,
                                      dfPlateHeigh2Check,
                                      dfMainPlateThickToCheck, 
                                      dfAddWeldLength, 
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            return resultat;
        }
        /// <summary>
        /// Top flange check on the second beam side. Here connection type 0 or 2 bolts this side
        /// and 1 or 3 welds it, so type 1 bolts the first beam and welds the second, and type 2
        /// does the reverse. Default plate sizes still derive from the first beam's flange width.
        /// </summary>
        private eJointStatus checkJoint_SecFlTop(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            double[] HorizOffset;
            double[] VertOffset;
            RectangularBoltPattern BoltPattern;
            getBoltPattern_SecFlangeTop(out BoltPattern, out HorizOffset, out VertOffset);

            bool bCreateInnerPlates = (int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0 ? false : true;
            
            double dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessTop", m_dfDefaultPlateThickness);
            double dfSecWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsTopFlangePlate2ndBeam", m_dfDefaultWeldThickness);
            double dfAddPlateThick_Ck = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessTop", m_dfDefaultPlateThickness);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardTop", m_sDefaultBoltStandard);
            int nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeTop", (int)3);

            //Additional needed values
            double dfAddInnerPlateWidth = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthTop", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));
            double dfDistFromPlatesToBolts = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));

            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthTop", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
            double dfMainPlateHight2ndBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength2ndBeamTop", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            double dfAddPlateHight2ndBeam = dfMainPlateHight2ndBeam + (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamTop", 0.0);
            double dfGapTo2ndBeam = (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            // Weld related data
            double dfMainPlateThickToCheck, dfPlateHeigh2Check, dfAddWeldLength;
            dfMainPlateThickToCheck = dfMainPlateThick;
            dfPlateHeigh2Check = 2 * (dfMainPlateHight2ndBeam - dfGapTo2ndBeam) + dfMainPlateWidth;
            dfAddWeldLength = 2 * (2 * (dfAddPlateHight2ndBeam - dfGapTo2ndBeam) + dfAddInnerPlateWidth);

            // set the correct values for the checking procedure
            if (!bCreateInnerPlates)
            {
                dfAddPlateThick_Ck = 0;
                dfAddInnerPlateWidth = 0;
                dfAddWeldLength = 0;
                dfMainPlateThickToCheck = 0;
            }
            bool bApplyToBeam = true;
            
            // Bolted second side; first-beam flag false selects the second beam's flange thickness
            // and Fu in the tables.
            if (nConnectionType == 0 || nConnectionType == 2)
            {
                resultat = checkBoltsOnFlange(Report,
                                              BoltPattern,
                                              false,
                                              true,
                                              "JCheck_BoltCheckingOnSecFlangeTop",
                                              bCreateInnerPlates,
                                              dfMainPlateThick,
                                              dfAddPlateThick_Ck,
                                              sBoltStandard,
                                              HorizOffset,
                                              VertOffset,
                                              nTorsorsIndex);
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                // don't apply check on beam
                bApplyToBeam = false;
            }

            if (checkPlateOnFlange(Report,
                                   BoltPattern,
                                   false,
                                   "JCheck_PlateCheckingOnSecFlangeTop",
                                   dfMainPlateThick,
                                   dfMainPlateWidth,
                                   dfAddPlateThick_Ck,
                                   dfAddInnerPlateWidth,
                                   dfDistFromPlatesToBolts,
                                   nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            if (nConnectionType == 0 || nConnectionType == 2)
            {
                if (checkBeamOnFlange(Report,
                                      BoltPattern,
                                      false,
                                      "JCheck_SecBeamCheckingOnFlangeTop",
                                      dfMainPlateThick,
                                      bApplyToBeam, 
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            // Welded second side: the weld check compares against the second beam's web and, in
            // checking mode, scans for the second-beam weld role.
            if (nConnectionType == 1 || nConnectionType == 3)
            {
                if (checkWeldOnFlange(Report,
                                      true,
                                      true,
                                      false,
                                      "JCheck_WeldCheckingOnSecFlangeTop",
                                      dfMainPlateThick,
                                      dfSecWeldThick,
                                      dfPlateHeigh2Check,
                                      dfMainPlateThickToCheck, 
                                      dfAddWeldLength,
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }
            return resultat;
        }
        /// <summary>
        /// Bottom flange check on the second beam side, with the same top/bottom reuse rules as
        /// checkJoint_MainFlBottom and the second-side connection type mapping (0 or 2 bolted, 1 or
        /// 3 welded).
        /// </summary>
        private eJointStatus checkJoint_SecFlBottom(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            double[] HorizOffset;
            double[] VertOffset;
            RectangularBoltPattern BoltPattern;
            getBoltPattern_SecFlangeBottom(out BoltPattern, out HorizOffset, out VertOffset);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;

            double dfMainPlateThick, dfAddPlateThick_Ck, dfSecWeldThick, dfDistFromPlatesToBolts, dfMainPlateWidth;
            double dfDistFromPlatesToBoltsTop, dfDistFromPlatesToBoltsBottom;
            double dfAddPlateThickTop, dfAddPlateThickBottom;
            double dfAddPlateWidthTop, dfAddPlateWidthBottom, dfAddPlateWidth;
            string sBoltStandard;
            int nConnectionType;

            int nFlangeSetting = (int)Utils.getJointParameter(m_joint, "FlangeSetting", (int)1);
            int nFlangeSetting4InnerPlates = (int)Utils.getJointParameter(m_joint, "FlangeSetting4InnerPlates", (int)1);
            int nBolt = (Int32)Utils.getJointParameter(m_joint, "BoltsFlangeSetting", (int)1);
            dfSecWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsBottomFlangePlate2ndBeam", m_dfDefaultWeldThickness);
            double dfMainPlateHight2ndBeam;
            double dfAddPlateHight2ndBeam;
            // additional needed values
            double dfAddInnerPlateLength = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamTop", 0.0);

            // Weld related data
            double dfMainPlateThickToCheck, dfPlateHeigh2Check, dfAddWeldLength;

			dfDistFromPlatesToBoltsBottom = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistBottom", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
			dfDistFromPlatesToBoltsTop = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
			dfAddPlateThickTop = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessTop", m_dfDefaultPlateThickness);
			dfAddPlateThickBottom = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessBottom", m_dfDefaultPlateThickness);
			dfAddPlateWidthTop = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthTop", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));
			dfAddPlateWidthBottom = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthBottom", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));

            if (nFlangeSetting == 1)
            {
                dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessTop", m_dfDefaultPlateThickness);
                nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeTop", (int)3);
                dfDistFromPlatesToBolts = dfDistFromPlatesToBoltsTop;
            }
            else
            {
                dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessBottom", m_dfDefaultPlateThickness);
                nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeBottom", (int)3);
                dfDistFromPlatesToBolts = dfDistFromPlatesToBoltsBottom;
            }

            if (nFlangeSetting4InnerPlates == 1)
			{
				dfAddPlateThick_Ck = dfAddPlateThickTop;
				dfAddPlateWidth = dfAddPlateWidthTop;
			}
			else
			{
				dfAddPlateThick_Ck = dfAddPlateThickBottom;
				dfAddPlateWidth = dfAddPlateWidthBottom;
			}

            if (nBolt == 1)
            {
                sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardTop", m_sDefaultBoltStandard);
            }
            else
            {
                sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardBottom", m_sDefaultBoltStandard);
            }

            if (nFlangeSetting == 1)
            {
                dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthTop", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
                dfMainPlateHight2ndBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength2ndBeamTop", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            }
            else
            {
                dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthBottom", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
                dfMainPlateHight2ndBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength2ndBeamBottom", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            }

            if (nFlangeSetting4InnerPlates == 1)
			{
				dfAddPlateHight2ndBeam = dfMainPlateHight2ndBeam + dfAddInnerPlateLength;
			}
			else
			{
                dfAddPlateHight2ndBeam = dfMainPlateHight2ndBeam + (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamBottom", 0.0);
			}

            double dfGapTo2ndBeam = (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            dfMainPlateThickToCheck = dfMainPlateThick;
            dfPlateHeigh2Check = 2 * (dfMainPlateHight2ndBeam - dfGapTo2ndBeam) + dfMainPlateWidth;
            dfAddWeldLength = 2 * (2 * (dfAddPlateHight2ndBeam - dfGapTo2ndBeam) + dfAddPlateWidth);

            // set the correct values for the checking procedure
            if (!bCreateInnerPlates)
            {
                dfAddPlateThick_Ck = 0;
                dfAddPlateWidth = 0;
                dfAddWeldLength = 0;
                dfMainPlateThickToCheck = 0;
            }

            bool bApplyToBeam = true;

            if (nConnectionType == 0 || nConnectionType == 2)
            {
                resultat = checkBoltsOnFlange(Report,
                                              BoltPattern,
                                              false,
                                              true,
                                              "JCheck_BoltCheckingOnSecFlangeBottom",
                                              bCreateInnerPlates,
                                              dfMainPlateThick,
                                              dfAddPlateThick_Ck,
                                              sBoltStandard,
                                              HorizOffset,
                                              VertOffset,
                                              nTorsorsIndex);
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                // don't apply check on beam
                bApplyToBeam = false;
            }

            if (checkPlateOnFlange(Report,
                                   BoltPattern,
                                   false,
                                   "JCheck_PlateCheckingOnSecFlangeBottom",
                                   dfMainPlateThick,
                                   dfMainPlateWidth,
                                   dfAddPlateThick_Ck,
                                   dfAddPlateWidth,
                                   dfDistFromPlatesToBolts,
                                   nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            if (nConnectionType == 0 || nConnectionType == 2)
            {
                if (checkBeamOnFlange(Report,
                                      BoltPattern,
                                      false,
                                      "JCheck_SecBeamCheckingOnFlangeBottom",
                                      dfMainPlateThick,
                                      bApplyToBeam, 
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            if (nConnectionType == 1 || nConnectionType == 3)
            {
                if (checkWeldOnFlange(Report,
                                      true,
                                      false,
                                      false,
                                      "JCheck_WeldCheckingOnSecFlangeBottom",
                                      dfMainPlateThick,
                                      dfSecWeldThick,
                                      dfPlateHeigh2Check,
                                      dfMainPlateThickToCheck, 
                                      dfAddWeldLength,
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            return resultat;
        }
        /// <summary>
        /// Web check on the first beam side. WebPlateConnectionType 0 or 1 (default 0) bolts this
        /// side; 2 or 3 welds it. The plate and beam web checks always run, the beam's block shear
        /// only when bolted. Unlike the flange routines, the result starts GOOD.
        /// </summary>
        private eJointStatus checkJoint_MainWeb(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.GOOD;
            RectangularBoltPattern BoltPattern;
            getBoltPattern_MainWeb(out BoltPattern);

            int nConnectionType = (int)Utils.getJointParameter(m_joint, "WebPlateConnectionType", (int)0);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "WebBoltsStandard", m_sDefaultBoltStandard);
            double dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "ThicknessWebPlate", m_dfDefaultPlateThickness);
            double dfMainWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsWebPlate1stBeam", m_dfDefaultWeldThickness);
            // Default web plate sizes use the clear web depth of the first beam, H − 2 × tf: 0.7
            // of it for width, 1.5 of it for length.
            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "WidthWebPlate", Utils.roundValueUp(m_joint,0.7 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf), 5, 0));
            double dfMainPlateHight1stBeam = (Double)Utils.getJointParameter(m_joint, "LengthWebPlate1stBeam", Utils.roundValueUp(m_joint, 1.5 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf), 5, 0));
            // The gap is removed from the plate length before the weld geometry uses it; a length
            // of 300 with the default gap of 5 gives 295.
            dfMainPlateHight1stBeam -= (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            bool bApply2Beam = true;
            if (nConnectionType == 0 || nConnectionType == 1)
            {
                resultat = checkBoltsOnWeb(Report, BoltPattern, true, "JCheck_BoltCheckingOnMainWeb", sBoltStandard, dfMainPlateThick, nTorsorsIndex);
            }
            else
            {
                // Welded web: the pattern is emptied and the block shear check turned off.
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                bApply2Beam = false;
            }

            if (checkPlateOnWeb(Report,
                                BoltPattern,
                                true,
                                "JCheck_PlateCheckingOnMainWeb",
                                dfMainPlateThick,
                                dfMainPlateWidth, 
                                nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            if (checkBeamOnWeb(Report,
                               BoltPattern,
                               true,
                               "JCheck_MainBeamCheckingOnWeb", bApply2Beam, nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            if (nConnectionType == 2 || nConnectionType == 3)
            {
                if (checkWeldOnWeb(Report,
                                   true,
                                   true,
                                   "JCheck_WeldCheckingOnMainWeb",
                                   dfMainWeldThick,
                                   dfMainPlateThick,
                                   dfMainPlateWidth,
                                   dfMainPlateHight1stBeam, 
                                   nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }
            return resultat;
        }
        /// <summary>
        /// Web check on the second beam side; same flow as checkJoint_MainWeb with the second-beam
        /// bolt pattern and weld thickness, bolted for types 0 or 2 and welded for 1 or 3.
        /// </summary>
        private eJointStatus checkJoint_SecWeb(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.GOOD;
            RectangularBoltPattern BoltPattern;
            getBoltPattern_SecWeb(out BoltPattern);

            int nConnectionType = (int)Utils.getJointParameter(m_joint, "WebPlateConnectionType", (int)0);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "WebBoltsStandard", m_sDefaultBoltStandard);
            double dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "ThicknessWebPlate", m_dfDefaultPlateThickness);
            double dfMainWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsWebPlate2ndBeam", m_dfDefaultWeldThickness);
            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "WidthWebPlate", Utils.roundValueUp(m_joint,0.7 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf), 5, 0));
            double dfMainPlateHight2ndBeam = (Double)Utils.getJointParameter(m_joint, "LengthWebPlate2ndBeam", Utils.roundValueUp(m_joint, 1.5 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf), 5, 0));
            dfMainPlateHight2ndBeam -= (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            bool bApply2Beam = true;
            if (nConnectionType == 0 || nConnectionType == 2)
            {
                resultat = checkBoltsOnWeb(Report, BoltPattern, false, "JCheck_BoltCheckingOnSecWeb", sBoltStandard, dfMainPlateThick, nTorsorsIndex);
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                bApply2Beam = false;
            }

            if (checkPlateOnWeb(Report,
                                BoltPattern,
                                false,
                                "JCheck_PlateCheckingOnSecWeb",
                                dfMainPlateThick,
                                dfMainPlateWidth, 
                                nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            if (checkBeamOnWeb(Report,
                               BoltPattern,
                               false,
                               "JCheck_SecBeamCheckingOnWeb",bApply2Beam, nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            if (nConnectionType == 1 || nConnectionType == 3)
            {
                if (checkWeldOnWeb(Report,
                                   true,
                                   false,
                                   "JCheck_WeldCheckingOnSecWeb",
                                   dfMainWeldThick,
                                   dfMainPlateThick,
                                   dfMainPlateWidth,
                                   dfMainPlateHight2ndBeam, 
                                   nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }

            }
            return resultat;
        }

        /// <summary>
        /// Builds the first-beam web bolt pattern from joint parameters, with rounded multiples of
        /// the bolt diameter as defaults: 2 × d for edge distances, 3 × d for spacings. The pattern
        /// is sized for two checkings; the callers' bolt, plate and beam checks all use it.
        /// </summary>
        private void getBoltPattern_MainWeb(out RectangularBoltPattern BoltPattern)
        {
            // Get Bolts Parameters
            double dfAllBoltsParam = (Double)Utils.getJointParameter(m_joint, "WebBoltsDiameter", m_dfDefaultBoltDiameter);

            double dfTransversalDist = (Double)Utils.getJointParameter(m_joint, "WebBoltsPlaneDist1stBeam", Utils.roundValueUp(m_joint, 2 * dfAllBoltsParam, 5, 0));
            double dfLongitudinalDistInt = (Double)Utils.getJointParameter(m_joint, "WebBoltsIntermDist1stBeam", Utils.roundValueUp(m_joint, 3 * dfAllBoltsParam, 5, 0));
            double dfLongitudinalDistExt = (Double)Utils.getJointParameter(m_joint, "WebBoltsEdgeDist1stBeam", Utils.roundValueUp(m_joint, 2 * dfAllBoltsParam, 5, 0));
            int nNoOfColumns = (int)Utils.getJointParameter(m_joint, "WebBoltsNoCols1stBeam", (int)2);
            // The plane distance includes the gap to the beam, which is subtracted; a plane
            // distance of 40 and a gap of 5 give ehL = 35.
            dfTransversalDist -= (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            double dfLongitudinalEdgeDist = (Double)Utils.getJointParameter(m_joint, "WebBoltsEdgeDistFromEdges", Utils.roundValueUp(m_joint, 2 * dfAllBoltsParam, 5, 0));
            double dfVerticalDistInt = (Double)Utils.getJointParameter(m_joint, "WebBoltsIntermDist", Utils.roundValueUp(m_joint, 3 * dfAllBoltsParam, 5, 0));
            double dfVerticalDistExt = (Double)Utils.getJointParameter(m_joint, "WebBoltsEdgeDistFromEdges", Utils.roundValueUp(m_joint, 2 * dfAllBoltsParam, 5, 0));
            int nNoOfRows = (int)Utils.getJointParameter(m_joint, "WebBoltsNoRows", (int)2);
            
            BoltPattern = new RectangularBoltPattern(this.m_DesignSystem, nNoOfRows, nNoOfColumns, dfAllBoltsParam, 2);
            BoltPattern.evT = dfLongitudinalEdgeDist;
            // Row slots 1 to n − 1 take the inner spacing and slot n the end distance; columns
            // follow the same rule. Example: 3 rows give slots 1 and 2 the inner spacing and slot
            // 3 the edge distance.
            for(int i = 1; i < nNoOfRows; i++)
            {
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows] = dfVerticalDistExt;
            BoltPattern.ehL = dfTransversalDist;
            for (int i = 1; i < nNoOfColumns; i++)
            {
                BoltPattern.IntermedDistCols[i] = dfLongitudinalDistInt;
            }
            BoltPattern.IntermedDistCols[nNoOfColumns] = dfLongitudinalDistExt;
            // Both hole entries get diameter plus hole tolerance and zero offsets; a 16 bolt with
            // tolerance 2 gives 18 × 18 holes.
            for (int i = 0; i < 2; i++)
            {
                BoltPattern.Hole.HorizLength[i] = dfAllBoltsParam + m_dfHoleTolerance;
                BoltPattern.Hole.VertLength[i] = dfAllBoltsParam + m_dfHoleTolerance;
                BoltPattern.Hole.HorizOffset[i] = 0;
                BoltPattern.Hole.VertOffset[i] = 0;
            }
        }
        /// <summary>
        /// Second-beam web bolt pattern, built like getBoltPattern_MainWeb from the 2ndBeam column
        /// and plane parameters and the second gap; row parameters are shared with the first beam.
        /// </summary>
        private void getBoltPattern_SecWeb(out RectangularBoltPattern BoltPattern)
        {
            // Get Bolts Parameters
            double dfAllBoltsParam = (Double)Utils.getJointParameter(m_joint, "WebBoltsDiameter", m_dfDefaultBoltDiameter);

            double dfTransversalDist = (Double)Utils.getJointParameter(m_joint, "WebBoltsPlaneDist2ndBeam", Utils.roundValueUp(m_joint, 2 * dfAllBoltsParam, 5, 0));
            double dfLongitudinalDistInt = (Double)Utils.getJointParameter(m_joint, "WebBoltsIntermDist2ndBeam", Utils.roundValueUp(m_joint, 3 * dfAllBoltsParam, 5, 0));
            double dfLongitudinalDistExt = (Double)Utils.getJointParameter(m_joint, "WebBoltsEdgeDist2ndBeam", Utils.roundValueUp(m_joint, 2 * dfAllBoltsParam, 5, 0));
            int nNoOfColumns = (int)Utils.getJointParameter(m_joint, "WebBoltsNoCols2ndBeam", (int)2);
            dfTransversalDist -= (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            double dfLongitudinalEdgeDist = (Double)Utils.getJointParameter(m_joint, "WebBoltsEdgeDistFromEdges", Utils.roundValueUp(m_joint, 2 * dfAllBoltsParam, 5, 0));
            double dfVerticalDistInt = (Double)Utils.getJointParameter(m_joint, "WebBoltsIntermDist", Utils.roundValueUp(m_joint, 3 * dfAllBoltsParam, 5, 0));
            double dfVerticalDistExt = (Double)Utils.getJointParameter(m_joint, "WebBoltsEdgeDistFromEdges", Utils.roundValueUp(m_joint, 2 * dfAllBoltsParam, 5, 0));
            int nNoOfRows = (int)Utils.getJointParameter(m_joint, "WebBoltsNoRows", (int)2);

            BoltPattern = new RectangularBoltPattern(this.m_DesignSystem, nNoOfRows, nNoOfColumns, dfAllBoltsParam, 2);
            BoltPattern.evT = dfLongitudinalEdgeDist;
            for (int i = 1; i < nNoOfRows; i++)
            {
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows] = dfVerticalDistExt;
            BoltPattern.ehL = dfTransversalDist;
            for (int i = 1; i < nNoOfColumns; i++)
            {
                BoltPattern.IntermedDistCols[i] = dfLongitudinalDistInt;
            }
            BoltPattern.IntermedDistCols[nNoOfColumns] = dfLongitudinalDistExt;
            for (int i = 0; i < 2; i++)
            {
                BoltPattern.Hole.HorizLength[i] = dfAllBoltsParam + m_dfHoleTolerance;
                BoltPattern.Hole.VertLength[i] = dfAllBoltsParam + m_dfHoleTolerance;
                BoltPattern.Hole.HorizOffset[i] = 0;
                BoltPattern.Hole.VertOffset[i] = 0;
            }
        }

        /// <summary>
        /// Builds the first-beam top flange bolt pattern plus the per-checking offsets. Rows are
        /// counted across both halves of the flange, the middle spacing is the gauge across the
        /// web, and the vertical offset of checking 1 centres the whole group across the flange
        /// width. A third checking exists only with inner plates.
        /// </summary>
        private void getBoltPattern_MainFlangeTop(out RectangularBoltPattern BoltPattern,out double[] HorizOffset, out double[] VertOffset)
        {
            double recDim = 0;
            // Get Bolts Parameters
            double dfAllBoltsDiameter = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsDiameterTop", m_dfDefaultBoltDiameter);

            double dfTransversalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsPlaneDist1stBeamTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameter, 5, 0));
            double dfLongitudinalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDist1stBeamTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameter, 5, 0));
            double dfLongitudinalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEdgeDist1stBeamTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameter, 5, 0));
            int nNoOfColumns = (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoCols1stBeamTop", (int)2);
            double dfVerticalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameter, 5, 0));
            double dfLongitudinalEdgeDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameter, 5, 0));
            double dfVerticalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDistTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameter, 5, 0));
            double dfVerticalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameter, 5, 0));
            // The parameter counts rows per half; 1 row per half gives 2 rows in the pattern.
            int nNoOfRows = 2 * (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoRowsTop", (int)1);
            dfTransversalDist -= (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;
            int nNoOfCheckings = bCreateInnerPlates ? 3 : 2;

            // nNoOfCheckings sizes both the hole tables and the offset arrays: 2 without inner
            // plates, 3 with them.
            BoltPattern = new RectangularBoltPattern(this.m_DesignSystem, nNoOfRows, nNoOfColumns, dfAllBoltsDiameter, nNoOfCheckings, false, true);
            BoltPattern.evT = dfLongitudinalEdgeDist;
            // Slots 1 to n/2 − 1 take the inner spacing, slot n/2 the gauge, slots n/2 + 1 to n −
            // 1 the inner spacing again, and slot n the edge distance; recDim sums the spacings
            // between the outermost rows. Example: 2 rows per half (n = 4), spacing 48 and gauge
            // 90 give recDim = 48 + 90 + 48 = 186.
            for (int i = 1; i < nNoOfRows / 2; i++)
            {
                recDim += dfVerticalDistInt;
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows / 2] = dfVerticalDist;
            recDim += dfVerticalDist;
            for (int i = nNoOfRows / 2 + 1; i < nNoOfRows; i++)
            {
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
                recDim += dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows] = dfVerticalDistExt;
            BoltPattern.ehL = dfTransversalDist;
            for (int i = 1; i < nNoOfColumns; i++)
            {
                BoltPattern.IntermedDistCols[i] = dfLongitudinalDistInt;
            }
            BoltPattern.IntermedDistCols[nNoOfColumns] = dfLongitudinalDistExt;
            // Offsets default to zero; only slots 1 and 2 receive values below.
            HorizOffset = new double[nNoOfCheckings];
            VertOffset = new double[nNoOfCheckings];
            for (int i = 0; i < nNoOfCheckings; i++)
            {
                BoltPattern.Hole.HorizLength[i] = dfAllBoltsDiameter + m_dfHoleTolerance;
                BoltPattern.Hole.VertLength[i] = dfAllBoltsDiameter + m_dfHoleTolerance;
                BoltPattern.Hole.HorizOffset[i] = 0;
                BoltPattern.Hole.VertOffset[i] = 0;
                HorizOffset[i] = 0;
                VertOffset[i] = 0;
            }
            // Inner plates shift the third checking by their edge distances along and across the
            // flange.
            if (bCreateInnerPlates)
            {
                HorizOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge1stBeamTop", (Double)0);
                VertOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdgeTop", (Double)0);
            }
            // Centres the bolt group on the flange: (W − recDim) / 2. Example: W = 200 with one
            // row per half and gauge 90 gives recDim = 90 and an offset of 55.
            VertOffset[1] = (m_MainBeamProfileData.W - recDim) / 2;
        }
        /// <summary>
        /// Second-beam top flange pattern; same construction as getBoltPattern_MainFlangeTop with
        /// the 2ndBeam column, plane and inner plate parameters and the second beam's flange width
        /// for centring.
        /// </summary>
        private void getBoltPattern_SecFlangeTop(out RectangularBoltPattern BoltPattern, out double[] HorizOffset, out double[] VertOffset)
        {
            double recDim = 0;
            // Get Bolts Parameters
            double dfAllBoltsDiameter = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsDiameterTop", m_dfDefaultBoltDiameter);

            double dfTransversalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsPlaneDist2ndBeamTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameter, 5, 0));
            double dfLongitudinalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDist2ndBeamTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameter, 5, 0));
            double dfLongitudinalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEdgeDist2ndBeamTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameter, 5, 0));
            int nNoOfColumns = (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoCols2ndBeamTop", (int)2);
            double dfVerticalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameter, 5, 0));
            double dfLongitudinalEdgeDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameter, 5, 0));
            double dfVerticalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDistTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameter, 5, 0));
            double dfVerticalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameter, 5, 0));
            int nNoOfRows = 2 * (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoRowsTop", (int)1);

            dfTransversalDist -= (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;
            int nNoOfCheckings = bCreateInnerPlates ? 3 : 2;

            BoltPattern = new RectangularBoltPattern(this.m_DesignSystem, nNoOfRows, nNoOfColumns, dfAllBoltsDiameter, nNoOfCheckings,false,true);
            BoltPattern.evT = dfLongitudinalEdgeDist;
            for (int i = 1; i < nNoOfRows / 2; i++)
            {
                recDim += dfVerticalDistInt;
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows / 2] = dfVerticalDist;
            recDim += dfVerticalDist;
            for (int i = nNoOfRows / 2 + 1; i < nNoOfRows; i++)
            {
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
                recDim += dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows] = dfVerticalDistExt;
            BoltPattern.ehL = dfTransversalDist;
            for (int i = 1; i < nNoOfColumns; i++)
            {
                BoltPattern.IntermedDistCols[i] = dfLongitudinalDistInt;
            }
            BoltPattern.IntermedDistCols[nNoOfColumns] = dfLongitudinalDistExt;
            HorizOffset = new double[nNoOfCheckings];
            VertOffset = new double[nNoOfCheckings];
            for (int i = 0; i < nNoOfCheckings; i++)
            {
                BoltPattern.Hole.HorizLength[i] = dfAllBoltsDiameter + m_dfHoleTolerance;
                BoltPattern.Hole.VertLength[i] = dfAllBoltsDiameter + m_dfHoleTolerance;
                BoltPattern.Hole.HorizOffset[i] = 0;
                BoltPattern.Hole.VertOffset[i] = 0;
                HorizOffset[i] = 0;
                VertOffset[i] = 0;
            }
            if (bCreateInnerPlates)
            {
                HorizOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamTop", (Double)0);
                VertOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdgeTop", (Double)0);
            }
            VertOffset[1] = (m_SecBeamProfileData.W - recDim) / 2;
        }
        /// <summary>
        /// First-beam bottom flange pattern. BoltsFlangeSetting 1 takes diameter, columns and rows
        /// from the Top parameters, DistBoltsFlangeSetting 1 takes all distances from Top, and
        /// FlangeSetting4InnerPlates 1 takes the inner plate offsets from Top; any other value
        /// reads the Bottom parameters. dfAllBoltsDiameterTop holds whichever diameter was
        /// selected.
        /// </summary>
        private void getBoltPattern_MainFlangeBottom(out RectangularBoltPattern BoltPattern, out double[] HorizOffset, out double[] VertOffset)
        {
            double recDim = 0;
            // Get Bolts Parameters
            double dfAllBoltsDiameterTop, dfTransversalDist, dfLongitudinalDistInt, dfLongitudinalDistExt;
            int nNoOfColumns;
            double dfVerticalDist, dfLongitudinalEdgeDist, dfVerticalDistInt, dfVerticalDistExt;
            int nNoOfRows;

            int nBolt = (Int32)Utils.getJointParameter(m_joint, "BoltsFlangeSetting", (int)1);
            int nDist = (Int32)Utils.getJointParameter(m_joint, "DistBoltsFlangeSetting", (int)1);
            int nFlangeSetting4InnerPlates = (int)Utils.getJointParameter(m_joint, "FlangeSetting4InnerPlates", (int)1);

            if (nBolt == 1)
            {
                dfAllBoltsDiameterTop = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsDiameterTop", m_dfDefaultBoltDiameter);
                nNoOfColumns = (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoCols1stBeamTop", (int)2);
                nNoOfRows = 2 * (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoRowsTop", (int)1);
            }
            else
            {
                dfAllBoltsDiameterTop = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsDiameterBottom", m_dfDefaultBoltDiameter);
                nNoOfColumns = (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoCols1stBeamBottom", (int)2);
                nNoOfRows = 2 * (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoRowsBottom", (int)1);
            }


            if (nDist == 1)
            {
                dfTransversalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsPlaneDist1stBeamTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDist1stBeamTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEdgeDist1stBeamTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalEdgeDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDistTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
            }
            else
            {
                dfTransversalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsPlaneDist1stBeamBottom", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDist1stBeamBottom", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEdgeDist1stBeamBottom", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistBottom", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalEdgeDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesBottom", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDistBottom", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesBottom", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
            }
			// The gap is subtracted whichever plane distance was selected.
			dfTransversalDist -= (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;
            int nNoOfCheckings = bCreateInnerPlates ? 3 : 2;

            BoltPattern = new RectangularBoltPattern(this.m_DesignSystem, nNoOfRows, nNoOfColumns, dfAllBoltsDiameterTop, nNoOfCheckings, false, true);
            BoltPattern.evT = dfLongitudinalEdgeDist;
            // Same row layout and recDim sum as getBoltPattern_MainFlangeTop.
            for (int i = 1; i < nNoOfRows / 2; i++)
            {
                recDim += dfVerticalDistInt;
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows / 2] = dfVerticalDist;
            recDim += dfVerticalDist;
            for (int i = nNoOfRows / 2 + 1; i < nNoOfRows; i++)
            {
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
                recDim += dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows] = dfVerticalDistExt;
            BoltPattern.ehL = dfTransversalDist;
            for (int i = 1; i < nNoOfColumns; i++)
            {
                BoltPattern.IntermedDistCols[i] = dfLongitudinalDistInt;
            }
            BoltPattern.IntermedDistCols[nNoOfColumns] = dfLongitudinalDistExt;
            HorizOffset = new double[nNoOfCheckings];
            VertOffset = new double[nNoOfCheckings];
            for (int i = 0; i < nNoOfCheckings; i++)
            {
                BoltPattern.Hole.HorizLength[i] = dfAllBoltsDiameterTop + m_dfHoleTolerance;
                BoltPattern.Hole.VertLength[i] = dfAllBoltsDiameterTop + m_dfHoleTolerance;
                BoltPattern.Hole.HorizOffset[i] = 0;
                BoltPattern.Hole.VertOffset[i] = 0;
                HorizOffset[i] = 0;
                VertOffset[i] = 0;
            }
            if (bCreateInnerPlates)
            {
                if (nFlangeSetting4InnerPlates == 1)
                {
                    HorizOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge1stBeamTop", (Double)0);
                    VertOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdgeTop", (Double)0);
                }
                else
                {
                    HorizOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge1stBeamBottom", (Double)0);
                    VertOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdgeBottom", (Double)0);
                }
            }
            // Centred on the first beam's flange width.
            VertOffset[1] = (m_MainBeamProfileData.W - recDim) / 2;
        }
        /// <summary>
        /// Second-beam bottom flange pattern with the same selection rules as
        /// getBoltPattern_MainFlangeBottom, 2ndBeam parameters, the second gap and centring on the
        /// second beam's flange width.
        /// </summary>
        private void getBoltPattern_SecFlangeBottom(out RectangularBoltPattern BoltPattern, out double[] HorizOffset, out double[] VertOffset)
        {
            double recDim = 0;
            // Get Bolts Parameters
            double dfAllBoltsDiameterTop, dfTransversalDist, dfLongitudinalDistInt, dfLongitudinalDistExt;
            int nNoOfColumns;
            double dfVerticalDist, dfLongitudinalEdgeDist, dfVerticalDistInt, dfVerticalDistExt;
            int nNoOfRows;

            int nBolt = (Int32)Utils.getJointParameter(m_joint, "BoltsFlangeSetting", (int)1);
            int nDist = (Int32)Utils.getJointParameter(m_joint, "DistBoltsFlangeSetting", (int)1);
            int nFlangeSetting4InnerPlates = (int)Utils.getJointParameter(m_joint, "FlangeSetting4InnerPlates", (int)1);

            if (nBolt == 1)
            {
                dfAllBoltsDiameterTop = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsDiameterTop", m_dfDefaultBoltDiameter);
                nNoOfColumns = (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoCols2ndBeamTop", (int)2);
                nNoOfRows = 2 * (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoRowsTop", (int)1);
            }
            else
            {
                dfAllBoltsDiameterTop = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsDiameterBottom", m_dfDefaultBoltDiameter);
                nNoOfColumns = (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoCols2ndBeamBottom", (int)2);
                nNoOfRows = 2 * (int)Utils.getJointParameter(m_joint, "FlangeBoltsNoRowsBottom", (int)1);
            }


            if (nDist == 1)
            {
                dfTransversalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsPlaneDist2ndBeamTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDist2ndBeamTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEdgeDist2ndBeamTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalEdgeDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDistTop", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesTop", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
            }
            else
            {
                dfTransversalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsPlaneDist2ndBeamBottom", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDist2ndBeamBottom", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEdgeDist2ndBeamBottom", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistBottom", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfLongitudinalEdgeDist = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesBottom", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDistInt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsIntermDistBottom", Utils.roundValueUp(m_joint, 3 * dfAllBoltsDiameterTop, 5, 0));
                dfVerticalDistExt = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsEndgeDistFromEdgesBottom", Utils.roundValueUp(m_joint, 2 * dfAllBoltsDiameterTop, 5, 0));
            }
            dfTransversalDist -= (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;
            int nNoOfCheckings = bCreateInnerPlates ? 3 : 2;

            BoltPattern = new RectangularBoltPattern(this.m_DesignSystem, nNoOfRows, nNoOfColumns, dfAllBoltsDiameterTop, nNoOfCheckings, false, true);
            BoltPattern.evT = dfLongitudinalEdgeDist;
            for (int i = 1; i < nNoOfRows / 2; i++)
            {
                recDim += dfVerticalDistInt;
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows / 2] = dfVerticalDist;
            recDim += dfVerticalDist;
            for (int i = nNoOfRows / 2 + 1; i < nNoOfRows; i++)
            {
                BoltPattern.IntermedDistRows[i] = dfVerticalDistInt;
                recDim += dfVerticalDistInt;
            }
            BoltPattern.IntermedDistRows[nNoOfRows] = dfVerticalDistExt;
            BoltPattern.ehL = dfTransversalDist;
            for (int i = 1; i < nNoOfColumns; i++)
            {
                BoltPattern.IntermedDistCols[i] = dfLongitudinalDistInt;
            }
            BoltPattern.IntermedDistCols[nNoOfColumns] = dfLongitudinalDistExt;
            HorizOffset = new double[nNoOfCheckings];
            VertOffset = new double[nNoOfCheckings];
            for (int i = 0; i < nNoOfCheckings; i++)
            {
                BoltPattern.Hole.HorizLength[i] = dfAllBoltsDiameterTop + m_dfHoleTolerance;
                BoltPattern.Hole.VertLength[i] = dfAllBoltsDiameterTop + m_dfHoleTolerance;
                BoltPattern.Hole.HorizOffset[i] = 0;
                BoltPattern.Hole.VertOffset[i] = 0;
                HorizOffset[i] = 0;
                VertOffset[i] = 0;
            }
            if (bCreateInnerPlates)
            {
                if (nFlangeSetting4InnerPlates == 1)
                {
                    HorizOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamTop", (Double)0);
                    VertOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdgeTop", (Double)0);
                }
                else
                {
                    HorizOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamBottom", (Double)0);
                    VertOffset[2] = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdgeBottom", (Double)0);
                }
            }
            VertOffset[1] = (m_SecBeamProfileData.W - recDim) / 2;
        }
        /// <summary>
        /// Checks the flange bolts for one side and load case. The flange force dfM0 is the moment
        /// turned into a flange pair force plus half the axial load. The tables list plate, beam
        /// flange (tf) and, with inner plates, the inner plate; the result is GOOD only for
        /// COMPRESSION.
        /// </summary>
        private eJointStatus checkBoltsOnFlange(JointDesignReport Report,
                                                RectangularBoltPattern BoltPattern,
                                                bool bMainBeam,
                                                bool bTop,
                                                string sChapterName,
                                                bool bCreateInnerPlates,
                                                double dPlateThick,
                                                double dInnerPlateThick,
                                                string sBoltStandard,
                                                double[] HorizOffset,
                                                double[] VertOffset,
                                                int nTorsorsIndex)
        {
            eJointStatus resultat;
            double[] d_TAB_Fu;
            double[] d_TAB_Thickness;

            double dfM0, dfM1, dfM2;
            // Example: moment 100, depth H = 300 and axial load 20 give 100 × 1000 / 300 + 20 / 2
            // ≈ 343.3. H is always the first beam's depth, for either side. dfM1 and dfM2 stay
            // zero, so the check gets only this force.
            dfM0 = m_dfRequiredMoment[nTorsorsIndex] * 1000 / m_MainBeamProfileData.H + m_dfRequiredAxialLoad[nTorsorsIndex] / 2;
            dfM1 = 0;
            dfM2 = 0;
            if (bCreateInnerPlates)
            {
                d_TAB_Thickness = new double[3];
                d_TAB_Fu = new double[3];
            }
            else
            {
                d_TAB_Thickness = new double[2];
                d_TAB_Fu = new double[2];
            }

            // setting the main plate data attribute
            d_TAB_Thickness[0] = dPlateThick;
            d_TAB_Fu[0] = m_PlateMaterial.Fu;

            // add beam web data
            if (bMainBeam)
            {
                d_TAB_Thickness[1] = m_MainBeamProfileData.tf;
                d_TAB_Fu[1] = m_MainBeamMaterial.Fu;
            }
            else
            {
                d_TAB_Thickness[1] = m_SecBeamProfileData.tf;
                d_TAB_Fu[1] = m_SecBeamMaterial.Fu;
            }

            // The third entry exists only when the arrays were sized for inner plates, matching
            // the third checking in the bolt pattern.
            if (bCreateInnerPlates)
            {
                d_TAB_Thickness[2] = dInnerPlateThick;
                d_TAB_Fu[2] = m_PlateMaterial.Fu;
            }

            Report.AddChapter(Prompts.Instance[sChapterName]);
            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(
                NAJoints.SpliceJoint,
                new UnitsManager(m_joint.Units),
                Report,
                m_NAStandard,
                m_DesignSystem,
                BoltPattern, 
                d_TAB_Fu, 
                d_TAB_Thickness, 
                true, 
                0);

            BoltCheck.ThreadCondition = m_BoltThreadCondition;
            BoltCheck.BoltStandard = sBoltStandard;

            // With inner plates the group counts as two identical connecting objects and receives
            // the horizontal offsets; the vertical offsets, including the centring in slot 1, are
            // applied in every case.
            if (bCreateInnerPlates)
            {
                BoltCheck.NumberOfIdenticalConnObjs = 2;
                BoltCheck.BoltHorizontalLeftOffset = HorizOffset;

            }
            BoltCheck.BoltVerticalTopOffset = VertOffset;

            if (BoltCheck.Check(dfM0, dfM1, dfM2, 0) != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }
            else
            {
                resultat = eJointStatus.GOOD;
            }

            return resultat;
        }
        /// <summary>
        /// Checks the flange splice plate with the same flange force as checkBoltsOnFlange, passing
        /// the beam's flange thickness tf, the plate size, and the inner plate thickness, width and
        /// gauge. Callers pass zeros for the inner plate values when there are none. GOOD only for
        /// COMPRESSION.
        /// </summary>
        private eJointStatus checkPlateOnFlange(JointDesignReport Report,
                                                RectangularBoltPattern BoltPattern,
                                                bool bMainBeam,
                                                string sChapterName,
                                                double dfPlateThickness,
                                                double dfPlateHeight,
                                                double dfAddPlateThick,
                                                double dfAddPlateHeight,
                                                double dfDistBtwCenterBolts,
                                                int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;

            // Same flange force formula as the bolt and weld checks.
            double dfM0 = m_dfRequiredMoment[nTorsorsIndex] * 1000 / m_MainBeamProfileData.H + m_dfRequiredAxialLoad[nTorsorsIndex] / 2;

            double dfBeamWebThickness;

            if (bMainBeam)
            {
                dfBeamWebThickness = m_MainBeamProfileData.tf;
            }
            else
            {
                dfBeamWebThickness = m_SecBeamProfileData.tf;
            }

            // ----------------------------
            Report.AddChapter(Prompts.Instance[sChapterName]);
            PlateStrengthCheck_FlangeSplice plateCheck = new PlateStrengthCheck_FlangeSplice(
                new UnitsManager(m_joint.Units),
                Report, 
                m_NAStandard, 
                BoltPattern,
                m_DesignSystem, 
                dfPlateThickness, 
                dfBeamWebThickness, 
                dfPlateHeight, 
                m_PlateMaterial);

            // Added the Richtlinie 800 - Endplatten parameters
            plateCheck.AddPlateThickness = dfAddPlateThick;
            plateCheck.AddPlateHeight = dfAddPlateHeight;
            plateCheck.DistBtwCenterBolts = dfDistBtwCenterBolts;
            // ----------------------------
            if (plateCheck.Check(dfM0) != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }
            else
            {
                resultat = eJointStatus.GOOD;
            }

            return resultat;
        }
        /// <summary>
        /// Checks only block tension rupture of the beam flange, with the beam's web thickness tw
        /// and flange width W, against the same flange force. The result follows that single check.
        /// </summary>
        private eJointStatus checkBeamOnFlange(JointDesignReport Report,
                                               RectangularBoltPattern BoltPattern,
                                               bool bMainBeam,
                                               string sChapterName,
                                               double dfPlateThickness,
                                               bool bCheckBlockShearRuptureStrength,
                                               int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;

            double dfM0 = m_dfRequiredMoment[nTorsorsIndex] * 1000 / m_MainBeamProfileData.H + m_dfRequiredAxialLoad[nTorsorsIndex] / 2;

            double dfDimension, dfWebThickness;

            if (bMainBeam)
            {
                dfWebThickness = m_MainBeamProfileData.tw;
                dfDimension = m_MainBeamProfileData.W;
            }
            else
            {
                dfWebThickness = m_SecBeamProfileData.tw;
                dfDimension = m_SecBeamProfileData.W;
            }

            Report.AddChapter(Prompts.Instance[sChapterName]);
            BeamStrengthCheck beamCheck;
            if (bMainBeam)
            {
                beamCheck = new BeamStrengthCheck(
                                NAJoints.SpliceJoint,
                                new UnitsManager(m_joint.Units),
                                Report, 
                                m_NAStandard, 
                                BoltPattern, 
                                m_DesignSystem, 
                                dfWebThickness, 
                                dfPlateThickness, 
                                dfDimension, 
                                m_MainBeamMaterial,
                                bCheckBlockShearRuptureStrength);
            }
            else
            {
                beamCheck = new BeamStrengthCheck(
                                NAJoints.SpliceJoint,
                                new UnitsManager(m_joint.Units),
                                Report, 
                                m_NAStandard, 
                                BoltPattern, 
                                m_DesignSystem, 
                                dfWebThickness, 
                                dfPlateThickness, 
                                dfDimension, 
                                m_SecBeamMaterial,
                                bCheckBlockShearRuptureStrength);
            }

            // A section heading for block tension rupture is added before the check runs.
            Report.AddSection(Prompts.Instance["JCheck_BlockTensionRuptureStrength"]);
            if (beamCheck.Check_BlockTensionRuptureStrength(dfM0) != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }
            else
            {
                resultat = eJointStatus.GOOD;
            }

            return resultat;
        }
        /// <summary>
        /// Checks the flange plate weld for one side. In checking mode the weld configuration
        /// depends on the created weld objects; in presize mode it stays 1. With inner plates the
        /// additional weld length and thickness are included and the group counts as three
        /// identical objects. GOOD only for COMPRESSION.
        /// </summary>
        private eJointStatus checkWeldOnFlange(JointDesignReport Report,
                                               bool bUsedForChecking,
                                               bool bConnectionOnTop,
                                               bool bMainBeam,
                                               string sChapterName,
                                               double dfPlateThick, 
                                               double dfWeldThick, 
                                               double dfWeldLength,
                                               double dfAddWeldThick,
                                               double dfAddWeldLength, 
                                               int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            int nConfig = 1, nIndex = -1;
            double[] d_TAB_Fu = new double[2];
            double[] d_TAB_t = new double[2];

            double dfM0 = m_dfRequiredMoment[nTorsorsIndex] * 1000 / m_MainBeamProfileData.H + m_dfRequiredAxialLoad[nTorsorsIndex] / 2;

            d_TAB_t[0] = dfPlateThick;
            d_TAB_Fu[0] = m_PlateMaterial.Fu;

            if (bMainBeam)
            {
                // The second table entry uses the beam's web thickness tw, not the flange
                // thickness.
                d_TAB_t[1] = m_MainBeamProfileData.tw;
                d_TAB_Fu[1] = m_MainBeamMaterial.Fu;
            }
            else
            {
                d_TAB_t[1] = m_SecBeamProfileData.tw;
                d_TAB_Fu[1] = m_SecBeamMaterial.Fu;
            }

            // Scans the created objects for the weld of this side: "Weld#5" for first beam top,
            // "Weld#1" for first beam bottom, "Weld#6" for second beam top, "Weld#2" for second
            // beam bottom. The first match stores IsCombiWelding and ends the scan.
            if (bUsedForChecking)
            {
                for (int index = 0; index < m_joint.CreatedObjects.Count; index++)
                {
                    if ((m_joint.CreatedObjects[index].RoleObject.Name.ToString().Equals("Weld#5") && bMainBeam && bConnectionOnTop) ||
                        (m_joint.CreatedObjects[index].RoleObject.Name.ToString().Equals("Weld#1") && bMainBeam && !bConnectionOnTop))
                    {
                        IWeld weld = (IWeld)m_joint.CreatedObjects[index];
                        nIndex = weld.IsCombiWelding();
                        break;
                    }
                    if ((m_joint.CreatedObjects[index].RoleObject.Name.ToString().Equals("Weld#6") && bMainBeam == false && bConnectionOnTop) ||
                        (m_joint.CreatedObjects[index].RoleObject.Name.ToString().Equals("Weld#2") && bMainBeam == false && !bConnectionOnTop))
                    {
                        IWeld weld = (IWeld)m_joint.CreatedObjects[index];
                        nIndex = weld.IsCombiWelding();
                        break;
                    }
                }

            }
            // Any IsCombiWelding result other than -1, or a missing match leaving -1, decides
            // between configuration 2 and 1.
            if (nIndex != -1)
            {
                nConfig = 2;
            }
            // ----------------------------

            Report.AddChapter(Prompts.Instance[sChapterName]);
            int nCreateInnerPlates = (int)Utils.getJointParameter(m_joint, "CreateInnerPlates", (int)0);
            bool bGenerateInnerPlates = false;
            if (nCreateInnerPlates != 0)
            {
                bGenerateInnerPlates = true;
            }

            WeldStrengthCheck weldCheck = new WeldStrengthCheck(
                NAJoints.SpliceJoint,
                new UnitsManager(m_joint.Units),
                Report,
                m_NAStandard,
                m_DesignSystem, 
                dfWeldLength, 
                dfWeldThick, 
                m_dfFEXX,
                nConfig, 
                d_TAB_t, 
                d_TAB_Fu, 
                bGenerateInnerPlates);

            weldCheck.WeldLengthAdditional = dfAddWeldLength;
            weldCheck.WeldThicknessAdditional = dfAddWeldThick;
            // One connecting object without inner plates, three with them.
            if (nCreateInnerPlates == 0)
            {
                weldCheck.NumberOfIdenticalConnObjs = 1;
            }
            else
            {
                weldCheck.NumberOfIdenticalConnObjs = 3;
            }
            if (weldCheck.Check(dfM0) != eConstraintType.COMPRESSION)
            {
                resultat = eJointStatus.BAD;
            }
            else
            {
                resultat = eJointStatus.GOOD;
            }
            return resultat;
        }

        /// <summary>
        /// Presizes the first-beam top flange in three phases. Bolts: on failure the next available
        /// diameter is stored and the pattern rebuilt, until one passes or no further diameter
        /// applies. Plate: the thickness rises in steps for up to ten attempts. Weld: when welded,
        /// the weld thickness rises the same way. A phase that never passes reverts to its starting
        /// size and reports BAD, and the final sizes go back into the joint parameters.
        /// </summary>
        private eJointStatus presizeJoint_MainFlTop(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            eJointStatus Status = eJointStatus.NOT_CHECKED;
            double[] HorizOffset;
            double[] VertOffset;
            // Scratch report: every attempt adds a chapter here, and only the last chapter, the
            // final attempt's, is copied into the caller's report.
            JointDesignReport TMPReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            TMPReport.Name = Prompts.Instance["CurrentReport"];
            RectangularBoltPattern BoltPattern;
            getBoltPattern_MainFlangeTop(out BoltPattern, out HorizOffset, out VertOffset);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;

            double dfMainWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsTopFlangePlate1stBeam", m_dfDefaultWeldThickness);
            double dfMainPlateThilow = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessTop", m_dfDefaultPlateThickness);
            double dfAddPlateThick_Ck = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessTop", m_dfDefaultPlateThickness);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardTop", m_sDefaultBoltStandard);
            string sBoltSet = (string)Utils.getJointParameter(m_joint, "FlangeBoltsSetTop", m_sDefaultBoltSet);
            string sBoltMaterial = (string)Utils.getJointParameter(m_joint, "FlangeBoltsMaterialTop", m_sDefaultBoltMaterial);
            int nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeTop", (int)3);
            
            //Additional needed values
            double dfAddInnerPlateWidth = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthTop", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));
            double dfDistFromPlatesToBolts = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));

            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthTop", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
            double dfMainPlateHight1stBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength1stBeamTop", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            double dfAddPlateHight1stBeam = dfMainPlateHight1stBeam + (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge1stBeamTop", 0.0);
            double dfGapTo1stBeam = (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            // Weld related data
            double dfMainPlateThickToCheck, dfPlateHeigh2Check, dfAddWeldLength;
            dfMainPlateThickToCheck = dfMainPlateThilow;
            dfPlateHeigh2Check = 2 * (dfMainPlateHight1stBeam - dfGapTo1stBeam) + dfMainPlateWidth;
            dfAddWeldLength = 2 * (2 * (dfAddPlateHight1stBeam - dfGapTo1stBeam) + dfAddInnerPlateWidth);

            // set the correct values for the checking procedure
            if (!bCreateInnerPlates)
            {
                dfAddPlateThick_Ck = 0;
                dfAddInnerPlateWidth = 0;
                dfAddWeldLength = 0;
                dfMainPlateThickToCheck = 0;
            }

            bool bApplyToBeam = true;
            bool bApplyPresize = true;
            // Starting diameter, restored when no diameter passes.
            double dfActualDiameter = BoltPattern.BoltDiameter;
            if (nConnectionType == 0 || nConnectionType == 1)
            {
                do
                {
                    // Capacity values are reset before each attempt so only the final attempt's
                    // values are copied out.
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnFlange(
                                  TMPReport,
                                  BoltPattern,
                                  true,
                                  true,
                                  "JCheck_BoltCheckingOnMainFlangeTop",
                                  bCreateInnerPlates,
                                  dfMainPlateThilow,
                                  dfAddPlateThick_Ck,
                                  sBoltStandard,
                                  HorizOffset,
                                  VertOffset,
                                  nTorsorsIndex);
                    if (Status != eJointStatus.GOOD)
                    {
                        // The new diameter is stored in FlangeBoltsDiameterTop before the rebuild
                        // because getBoltPattern_MainFlangeTop reads the diameter from that
                        // parameter; without storing it first the rebuilt pattern would keep the
                        // old diameter.
                        BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, BoltPattern.BoltDiameter, out bApplyPresize);
                        m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterTop");
                        getBoltPattern_MainFlangeTop(out BoltPattern, out HorizOffset, out VertOffset);
                    }
                }
                while ((Status != eJointStatus.GOOD) && (bApplyPresize));

                // No diameter passed: restore and store the starting diameter, rebuild and re-run
                // the check so the copied chapter describes the size actually kept.
                if (Status != eJointStatus.GOOD)
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    BoltPattern.BoltDiameter = dfActualDiameter;
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterTop");
                    getBoltPattern_MainFlangeTop(out BoltPattern, out HorizOffset, out VertOffset);
                    Status = checkBoltsOnFlange(
                                 TMPReport,
                                 BoltPattern,
                                 true,
                                 true,
                                 "JCheck_BoltCheckingOnMainFlangeTop",
                                 bCreateInnerPlates,
                                 dfMainPlateThilow,
                                 dfAddPlateThick_Ck,
                                 sBoltStandard,
                                 HorizOffset,
                                 VertOffset, nTorsorsIndex);
                }

                // Adds a chapter with the scratch chapter's name, then puts the scratch chapter
                // object into that new slot.
                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                // don't apply check on beam
                bApplyToBeam = false;
            }

            // resultat takes the bolt phase's status; when the side is welded Status is still
            // NOT_CHECKED.
            resultat = Status;
            double dfActualPlateThick = dfMainPlateThilow;

            Status = eJointStatus.NOT_CHECKED;
            int nPlateCheckIterationCounter;
            nPlateCheckIterationCounter = 0;
            // At most ten attempts. Metric steps are 1, otherwise 1.5875. Example: starting at 10,
            // a pass at 12 stops the loop with 12 kept; if 10 to 19 all fail, the thickness
            // reverts to 10 and BAD is reported.
            while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
            {
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnFlange(
                             TMPReport,
                             BoltPattern,
                             true,
                             "JCheck_PlateCheckingOnMainFlangeTop",
                             dfMainPlateThilow,
                             dfMainPlateWidth, 
                             dfAddPlateThick_Ck,
                             dfAddInnerPlateWidth,
                             dfDistFromPlatesToBolts,
                             nTorsorsIndex);

                if (Status != eJointStatus.GOOD)
                {
                    int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                    switch (nTempPlateThickOption)
                    {
                        case 0: // Increment of 1mm for SI
                            dfMainPlateThilow = dfMainPlateThilow + 1;
                            break;
                            
                        case 1: // Increment of 1/16 inch for Imperial
                            dfMainPlateThilow = dfMainPlateThilow + 1.5875;
                            break;
                    }
                }
                nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
            }

            // Restore the starting thickness and re-check so the report matches it.
            if (Status != eJointStatus.GOOD)
            {
                TMPReport.ConnectionCapacity.resetValues();
                dfMainPlateThilow = dfActualPlateThick;
                Status = checkPlateOnFlange(
                             TMPReport,
                             BoltPattern,
                             true,
                             "JCheck_PlateCheckingOnMainFlangeTop",
                             dfMainPlateThilow,
                             dfMainPlateWidth, 
                             dfAddPlateThick_Ck,
                             dfAddInnerPlateWidth,
                             dfDistFromPlatesToBolts,
                             nTorsorsIndex);
            }
            // The final thickness is always stored, including when it was reverted.
            m_joint.SetJointParam(dfMainPlateThilow, "FlangePlateThicknessTop");

            Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
            Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
            Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

            if (Status == eJointStatus.BAD)
            {
                resultat = Status;
            }


            // The beam check runs once on the caller's report with the final plate thickness;
            // there is no retry for it.
            if (nConnectionType == 0 || nConnectionType == 1)
            {
                if (checkBeamOnFlange(
                                      Report,
                                      BoltPattern,
                                      true,
                                      "JCheck_MainBeamCheckingOnFlangeTop",
                                      dfMainPlateThilow,
                                      bApplyToBeam, 
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            // Weld phase for a welded side: same ten-step scheme applied to the weld thickness,
            // checked in presize mode so created welds are not scanned.
            if (nConnectionType == 2 || nConnectionType == 3)
            {
                double dfActualWeldThick = dfMainWeldThick;
                Status = eJointStatus.NOT_CHECKED;
                nPlateCheckIterationCounter = 0;
                while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnFlange(
                                 TMPReport,
                                 false,
                                 true,
                                 true,
                                 "JCheck_WeldCheckingOnMainFlangeTop",
                                 dfMainPlateThilow,
                                 dfMainWeldThick,
                                 dfPlateHeigh2Check,
                                 dfMainPlateThickToCheck, 
                                 dfAddWeldLength,
                                 nTorsorsIndex);

                    if (Status != eJointStatus.GOOD)
                    {
                        int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                        switch (nTempPlateThickOption)
                        {
                            case 0: // Increment of 1mm for SI
                                dfMainWeldThick = dfMainWeldThick + 1;
                                break;

                            case 1: // Increment of 1/16 inch for Imperial
                                dfMainWeldThick = dfMainWeldThick + 1.5875;
                                break;
                        }
                    }
                    nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
                }

                if (Status != eJointStatus.GOOD)
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    dfMainWeldThick = dfActualWeldThick;
                    Status = checkWeldOnFlange(
                                 TMPReport,
                                 false,
                                 true,
                                 true,
                                 "JCheck_WeldCheckingOnMainFlangeTop",
                                 dfMainPlateThilow,
                                 dfMainWeldThick,
                                 dfPlateHeigh2Check,
                                 dfMainPlateThickToCheck, 
                                 dfAddWeldLength,
                                 nTorsorsIndex);

                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

                // Stores the final weld thickness, reverted or not.
                m_joint.SetJointParam(dfMainWeldThick, "WeldsTopFlangePlate1stBeam");
                if (Status == eJointStatus.BAD)
                {
                    resultat = Status;
                }
            }
            return resultat;
        }
        /// <summary>
        /// Presizes the first-beam bottom flange with the same three phases as
        /// presizeJoint_MainFlTop. The top/bottom reuse settings decide which parameters are read
        /// and also which are written: the diameter goes to FlangeBoltsDiameterTop or Bottom by
        /// BoltsFlangeSetting, the plate thickness to FlangePlateThicknessTop or Bottom by
        /// FlangeSetting.
        /// </summary>
        private eJointStatus presizeJoint_MainFlBottom(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            eJointStatus Status = eJointStatus.NOT_CHECKED;
            double[] HorizOffset;
            double[] VertOffset;
            JointDesignReport TMPReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            TMPReport.Name = Prompts.Instance["CurrentReport"];
            RectangularBoltPattern BoltPattern;
            getBoltPattern_MainFlangeBottom(out BoltPattern, out HorizOffset, out VertOffset);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;

            double dfMainPlateThick, dfAddPlateThick_Ck, dfMainWeldThick, dfDistFromPlatesToBolts, dfMainPlateWidth;
            double dfDistFromPlatesToBoltsTop, dfDistFromPlatesToBoltsBottom;
            double dfAddPlateThickTop, dfAddPlateThickBottom;
            double dfAddPlateWidthTop, dfAddPlateWidthBottom, dfAddPlateWidth;
            string sBoltStandard;
            string sBoltSet;
            string sBoltMaterial;
            int nConnectionType;
            
            dfMainWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsBottomFlangePlate1stBeam", m_dfDefaultWeldThickness);
            int nFlangeSetting = (int)Utils.getJointParameter(m_joint, "FlangeSetting", (int)1);
            int nFlangeSetting4InnerPlates = (int)Utils.getJointParameter(m_joint, "FlangeSetting4InnerPlates", (int)1);
            int nBolt = (Int32)Utils.getJointParameter(m_joint, "BoltsFlangeSetting", (int)1);

            double dfMainPlateHight1stBeam;
            double dfAddPlateHight1stBeam;
            // additional needed values
            double dfAddInnerPlateLength = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge1stBeamTop", 0.0);

            // Weld related data
            double dfMainPlateThickToCheck, dfPlateHeigh2Check, dfAddWeldLength;

			// Same parameter selection as checkJoint_MainFlBottom, plus the bolt set and material
			// needed to find the next diameter.
			dfDistFromPlatesToBoltsBottom = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistBottom", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
			dfDistFromPlatesToBoltsTop = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
			dfAddPlateThickTop = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessTop", m_dfDefaultPlateThickness);
			dfAddPlateThickBottom = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessBottom", m_dfDefaultPlateThickness);
			dfAddPlateWidthTop = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthTop", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));
			dfAddPlateWidthBottom = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthBottom", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));

            if (nFlangeSetting == 1)
            {
                dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessTop", m_dfDefaultPlateThickness);
                nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeTop", (int)3);
                dfDistFromPlatesToBolts = dfDistFromPlatesToBoltsTop;
            }
            else
            {
                dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessBottom", m_dfDefaultPlateThickness);
                nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeBottom", (int)3);
                dfDistFromPlatesToBolts = dfDistFromPlatesToBoltsBottom;
            }

            if (nFlangeSetting4InnerPlates == 1)
			{
				dfAddPlateThick_Ck = dfAddPlateThickTop;
				dfAddPlateWidth = dfAddPlateWidthTop;
			}
			else
			{
				dfAddPlateThick_Ck = dfAddPlateThickBottom;
				dfAddPlateWidth = dfAddPlateWidthBottom;
			}

            if (nBolt == 1)
            {
                sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardTop", m_sDefaultBoltStandard);
                sBoltSet = (string)Utils.getJointParameter(m_joint, "FlangeBoltsSetTop", m_sDefaultBoltSet);
                sBoltMaterial = (string)Utils.getJointParameter(m_joint, "FlangeBoltsMaterialTop", m_sDefaultBoltMaterial);
            }
            else
            {
                sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardBottom", m_sDefaultBoltStandard);
                sBoltSet = (string)Utils.getJointParameter(m_joint, "FlangeBoltsSetBottom", m_sDefaultBoltSet);
                sBoltMaterial = (string)Utils.getJointParameter(m_joint, "FlangeBoltsMaterialBottom", m_sDefaultBoltMaterial);
            }

            if (nFlangeSetting == 1)
            {
                dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthTop", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
                dfMainPlateHight1stBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength1stBeamTop", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            }
            else
            {
                dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthBottom", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
                dfMainPlateHight1stBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength1stBeamBottom", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            }

            if (nFlangeSetting4InnerPlates == 1)
			{
				dfAddPlateHight1stBeam = dfMainPlateHight1stBeam + dfAddInnerPlateLength;
			}
			else
			{
				dfAddPlateHight1stBeam = dfMainPlateHight1stBeam + (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge1stBeamBottom", 0.0);
			}

            double dfGapTo1stBeam = (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            dfMainPlateThickToCheck = dfMainPlateThick;
            dfPlateHeigh2Check = 2 * (dfMainPlateHight1stBeam - dfGapTo1stBeam) + dfMainPlateWidth;
            dfAddWeldLength = 2 * (2 * (dfAddPlateHight1stBeam - dfGapTo1stBeam) + dfAddPlateWidth);

            // set the correct values for the checking procedure
            if (!bCreateInnerPlates)
            {
                dfAddPlateThick_Ck = 0;
                dfAddPlateWidth = 0;
                dfAddWeldLength = 0;
                dfMainPlateThickToCheck = 0;
            }

            bool bApplyToBeam = true;
            bool bApplyPresize = true;

            double dfActualDiameter = BoltPattern.BoltDiameter;
            // Bolt upsizing loop; as in the top flange, the diameter must be stored before the
            // rebuild because the pattern builder reads it back from the joint.
            if (nConnectionType == 0 || nConnectionType == 1)
            {
                do
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnFlange(
                                  TMPReport,
                                  BoltPattern,
                                  true,
                                  true,
                                  "JCheck_BoltCheckingOnMainFlangeBottom",
                                  bCreateInnerPlates,
                                  dfMainPlateThick,
                                  dfAddPlateThick_Ck,
                                  sBoltStandard,
                                  HorizOffset,
                                  VertOffset,
                                  nTorsorsIndex);

                    if (Status != eJointStatus.GOOD)
                    {
                        BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, BoltPattern.BoltDiameter, out bApplyPresize);
                        // Stored where getBoltPattern_MainFlangeBottom will read it, per
                        // BoltsFlangeSetting.
                        if (nBolt == 1)
                        {
                            m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterTop");
                        }
                        else
                        {
                            m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterBottom");
                        }
                        getBoltPattern_MainFlangeBottom(out BoltPattern, out HorizOffset, out VertOffset);
                    }
                }
                while ((Status != eJointStatus.GOOD) && (bApplyPresize));

                // No diameter passed: the starting diameter is restored to the same parameter and
                // re-checked.
                if (Status != eJointStatus.GOOD)
                {
                    BoltPattern.BoltDiameter = dfActualDiameter;
                    if (nBolt == 1)
                    {
                        m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterTop");
                    }
                    else
                    {
                        m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterBottom");
                    }
                    getBoltPattern_MainFlangeBottom(out BoltPattern, out HorizOffset, out VertOffset);
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnFlange(
                                 TMPReport,
                                 BoltPattern,
                                 true,
                                 true,
                                 "JCheck_BoltCheckingOnMainFlangeBottom",
                                 bCreateInnerPlates,
                                 dfMainPlateThick,
                                 dfAddPlateThick_Ck,
                                 sBoltStandard,
                                 HorizOffset,
                                 VertOffset, nTorsorsIndex);
                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                // don't apply check on beam
                bApplyToBeam = false;
            }

            resultat = Status;
            double dfActualPlateThick = dfMainPlateThick;

            Status = eJointStatus.NOT_CHECKED;
            int nPlateCheckIterationCounter;
            nPlateCheckIterationCounter = 0;
            // Ten-step plate thickness loop, identical to the top flange.
            while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
            {
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnFlange(
                             TMPReport,
                             BoltPattern,
                             true,
                             "JCheck_PlateCheckingOnMainFlangeBottom",
                             dfMainPlateThick,
                             dfMainPlateWidth,
                             dfAddPlateThick_Ck,
                             dfAddPlateWidth,
                             dfDistFromPlatesToBolts,
                             nTorsorsIndex);

                if (Status != eJointStatus.GOOD)
                {
                    int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                    switch (nTempPlateThickOption)
                    {
                        case 0: // Increment of 1mm for SI
                            dfMainPlateThick = dfMainPlateThick + 1;
                            break;

                        case 1: // Increment of 1/16 inch for Imperial
                            dfMainPlateThick = dfMainPlateThick + 1.5875;
                            break;
                    }
                }
                nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
            }

            if (Status != eJointStatus.GOOD)
            {
                dfMainPlateThick = dfActualPlateThick;
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnFlange(
                             TMPReport,
                             BoltPattern,
                             true,
                             "JCheck_PlateCheckingOnMainFlangeBottom",
                             dfMainPlateThick,
                             dfMainPlateWidth,
                             dfAddPlateThick_Ck,
                             dfAddPlateWidth,
                             dfDistFromPlatesToBolts,
                             nTorsorsIndex);
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
            Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
            Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

            // With FlangeSetting 1 the bottom result is stored into the top plate thickness
            // parameter, which the top flange routine had already set.
            if (nFlangeSetting == 1)
            {
                m_joint.SetJointParam(dfMainPlateThick, "FlangePlateThicknessTop");
            }
            else
            {
                m_joint.SetJointParam(dfMainPlateThick, "FlangePlateThicknessBottom");
            }
            if (Status == eJointStatus.BAD)
            {
                resultat = Status;
            }
            // Beam block tension check with the final thickness, once, on the caller's report.
            if (nConnectionType == 0 || nConnectionType == 1)
            {
                if (checkBeamOnFlange(
                                      Report,
                                      BoltPattern,
                                      true,
                                      "JCheck_MainBeamCheckingOnFlangeBottom",
                                      dfMainPlateThick,
                                      bApplyToBeam, nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }
            // Weld phase for a welded first-beam bottom side; the result goes to
            // WeldsBottomFlangePlate1stBeam.
            if (nConnectionType == 2 || nConnectionType == 3)
            {
                double dfActualWeldThick = dfMainWeldThick;
                Status = eJointStatus.NOT_CHECKED;
                nPlateCheckIterationCounter = 0;
                while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnFlange(
                                 TMPReport,
                                 false,
                                 false,
                                 true,
                                 "JCheck_WeldCheckingOnMainFlangeBottom",
                                 dfMainPlateThick,
                                 dfMainWeldThick,
                                 dfPlateHeigh2Check,
                                 dfMainPlateThickToCheck, 
                                 dfAddWeldLength, nTorsorsIndex);

                    if (Status != eJointStatus.GOOD)
                    {
                        int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                        switch (nTempPlateThickOption)
                        {
                            case 0: // Increment of 1mm for SI
                                dfMainWeldThick = dfMainWeldThick + 1;
                                break;

                            case 1: // Increment of 1/16 inch for Imperial
                                dfMainWeldThick = dfMainWeldThick + 1.5875;
                                break;
                        }
                    }
                    nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
                }

                if (Status != eJointStatus.GOOD)
                {
                    dfMainWeldThick = dfActualWeldThick;
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnFlange(
                                 TMPReport,
                                 false,
                                 false,
                                 true,
                                 "JCheck_WeldCheckingOnMainFlangeBottom",
                                 dfMainPlateThick,
                                 dfMainWeldThick,
                                 dfPlateHeigh2Check,
                                 dfMainPlateThickToCheck, 
                                 dfAddWeldLength,
                                 nTorsorsIndex);
                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

                m_joint.SetJointParam(dfMainWeldThick, "WeldsBottomFlangePlate1stBeam");
                if (Status == eJointStatus.BAD)
                {
                    resultat = Status;
                }
            }
            return resultat;
        }

        /// <summary>
        /// Presizes the second-beam top flange with the same phases and the second-side connection
        /// mapping (0 or 2 bolted, 1 or 3 welded). It reads FlangePlateThicknessTop and
        /// FlangeBoltsDiameterTop after presizeJoint_MainFlTop has stored them in PresizeJoint, so
        /// it starts from those sizes and writes its own results back into the same parameters.
        /// </summary>
        private eJointStatus presizeJoint_SecFlTop(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            eJointStatus Status = eJointStatus.NOT_CHECKED;
            double[] HorizOffset;
            double[] VertOffset;
            JointDesignReport TMPReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            TMPReport.Name = Prompts.Instance["CurrentReport"];
            RectangularBoltPattern BoltPattern;
            getBoltPattern_SecFlangeTop(out BoltPattern, out HorizOffset, out VertOffset);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;
            
            double dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessTop", m_dfDefaultPlateThickness);
            double dfSecWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsTopFlangePlate2ndBeam", m_dfDefaultWeldThickness);
            double dfAddPlateThick_Ck = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessTop", m_dfDefaultPlateThickness);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardTop", m_sDefaultBoltStandard);
            string sBoltSet = (string)Utils.getJointParameter(m_joint, "FlangeBoltsSetTop", m_sDefaultBoltSet);
            string sBoltMaterial = (string)Utils.getJointParameter(m_joint, "FlangeBoltsMaterialTop", m_sDefaultBoltMaterial);
            int nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeTop", (int)3);

            //Additional needed values
            double dfAddInnerPlateWidth = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthTop", Utils.roundValueUp(m_joint, 0.4 * m_SecBeamProfileData.W, 5, 0));
            double dfDistFromPlatesToBolts = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));

            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthTop", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
            double dfMainPlateHight2ndBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength2ndBeamTop", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            double dfAddPlateHight2ndBeam = dfMainPlateHight2ndBeam + (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamTop", 0.0);
            double dfGapTo2ndBeam = (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            // Weld related data
            double dfMainPlateThickToCheck, dfPlateHeigh2Check, dfAddWeldLength;
            dfMainPlateThickToCheck = dfMainPlateThick;
            dfPlateHeigh2Check = 2 * (dfMainPlateHight2ndBeam - dfGapTo2ndBeam) + dfMainPlateWidth;
            dfAddWeldLength = 2 * (2 * (dfAddPlateHight2ndBeam - dfGapTo2ndBeam) + dfAddInnerPlateWidth);

            // set the correct values for the checking procedure
            if (!bCreateInnerPlates)
            {
                dfAddPlateThick_Ck = 0;
                dfAddInnerPlateWidth = 0;
                dfAddWeldLength = 0;
                dfMainPlateThickToCheck = 0;
            }
            bool bApplyToBeam = true;
            bool bApplyPresize = true;

            double dfActualDiameter = BoltPattern.BoltDiameter;
            // Bolt upsizing for the second side; the diameter goes to FlangeBoltsDiameterTop
            // before getBoltPattern_SecFlangeTop rebuilds from it.
            if (nConnectionType == 0 || nConnectionType == 2)
            {
                do
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnFlange(
                                  TMPReport,
                                  BoltPattern,
                                  false,
                                  true,
                                  "JCheck_BoltCheckingOnSecFlangeTop",
                                  bCreateInnerPlates,
                                  dfMainPlateThick,
                                  dfAddPlateThick_Ck,
                                  sBoltStandard,
                                  HorizOffset,
                                  VertOffset,
                                  nTorsorsIndex);
                    if (Status != eJointStatus.GOOD)
                    {
                        BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, BoltPattern.BoltDiameter, out bApplyPresize);
                        m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterTop");
                        getBoltPattern_SecFlangeTop(out BoltPattern, out HorizOffset, out VertOffset);
                    }
                }
                while ((Status != eJointStatus.GOOD) && (bApplyPresize));

                if (Status != eJointStatus.GOOD)
                {
                    BoltPattern.BoltDiameter = dfActualDiameter;
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterTop");
                    getBoltPattern_SecFlangeTop(out BoltPattern, out HorizOffset, out VertOffset);
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnFlange(
                                 TMPReport,
                                 BoltPattern,
                                 false,
                                 true,
                                 "JCheck_BoltCheckingOnSecFlangeTop",
                                 bCreateInnerPlates,
                                 dfMainPlateThick,
                                 dfAddPlateThick_Ck,
                                 sBoltStandard,
                                 HorizOffset,
                                 VertOffset, nTorsorsIndex);
                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                // don't apply check on beam
                bApplyToBeam = false;
            }

            resultat = Status;
            double dfActualPlateThick = dfMainPlateThick;
            
            Status = eJointStatus.NOT_CHECKED;
            int nPlateCheckIterationCounter;
            nPlateCheckIterationCounter = 0;
            // Ten-step plate loop, same scheme as the first beam side.
            while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
            {
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnFlange(
                             TMPReport,
                             BoltPattern,
                             false,
                             "JCheck_PlateCheckingOnSecFlangeTop",
                             dfMainPlateThick,
                             dfMainPlateWidth,
                             dfAddPlateThick_Ck,
                             dfAddInnerPlateWidth,
                             dfDistFromPlatesToBolts,
                             nTorsorsIndex);

                if (Status != eJointStatus.GOOD)
                {
                    int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;
                    
                    switch (nTempPlateThickOption)
                    {
                        case 0: // Increment of 1mm for SI
                            dfMainPlateThick = dfMainPlateThick + 1;
                            break;
                            
                        case 1: // Increment of 1/16 inch for Imperial
                            dfMainPlateThick = dfMainPlateThick + 1.5875;
                            break;
                    }
                }
                nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
            }

            if (Status != eJointStatus.GOOD)
            {
                dfMainPlateThick = dfActualPlateThick;
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnFlange(
                             TMPReport,
                             BoltPattern,
                             false,
                             "JCheck_PlateCheckingOnSecFlangeTop",
                             dfMainPlateThick,
                             dfMainPlateWidth, 
                             dfAddPlateThick_Ck,
                             dfAddInnerPlateWidth,
                             dfDistFromPlatesToBolts, 
                             nTorsorsIndex);
            }
            // Always stores the final top plate thickness, possibly lowering it back to this
            // routine's starting value.
            m_joint.SetJointParam(dfMainPlateThick, "FlangePlateThicknessTop");

            Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
            Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
            Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

            if (Status == eJointStatus.BAD)
            {
                resultat = Status;
            }
            if (nConnectionType == 0 || nConnectionType == 2)
            {
                if (checkBeamOnFlange(
                                      Report,
                                      BoltPattern,
                                      false,
                                      "JCheck_SecBeamCheckingOnFlangeTop",
                                      dfMainPlateThick,
                                      bApplyToBeam, 
                                      nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            // Weld phase for a welded second side, stored in WeldsTopFlangePlate2ndBeam.
            if (nConnectionType == 1 || nConnectionType == 3)
            {
                double dfActualWeldThick = dfSecWeldThick;

                Status = eJointStatus.NOT_CHECKED;
                nPlateCheckIterationCounter = 0;
                while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnFlange(
                                 TMPReport,
                                 false,
                                 true,
                                 false,
                                 "JCheck_WeldCheckingOnSecFlangeTop",
                                 dfMainPlateThick,
                                 dfSecWeldThick,
                                 dfPlateHeigh2Check,
                                 dfMainPlateThickToCheck, 
                                 dfAddWeldLength, 
                                 nTorsorsIndex);

                    if (Status != eJointStatus.GOOD)
                    {
                        int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                        switch (nTempPlateThickOption)
                        {
                            case 0: // Increment of 1mm for SI
                                dfSecWeldThick = dfSecWeldThick + 1;
                                break;

                            case 1: // Increment of 1/16 inch for Imperial
                                dfSecWeldThick = dfSecWeldThick + 1.5875;
                                break;
                        }
                    }
                    nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
                }

                if (Status != eJointStatus.GOOD)
                {
                    dfSecWeldThick = dfActualWeldThick;
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnFlange(
                                 TMPReport,
                                 false,
                                 true,
                                 false,
                                 "JCheck_WeldCheckingOnSecFlangeTop",
                                 dfMainPlateThick,
                                 dfSecWeldThick,
                                 dfPlateHeigh2Check,
                                 dfMainPlateThickToCheck, 
                                 dfAddWeldLength,
                                 nTorsorsIndex);
                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

                m_joint.SetJointParam(dfSecWeldThick, "WeldsTopFlangePlate2ndBeam");
                if (Status == eJointStatus.BAD)
                {
                    resultat = Status;
                }
            }
            return resultat;
        }
        /// <summary>
        /// Presizes the second-beam bottom flange; same phases as presizeJoint_MainFlBottom with
        /// second-side parameters, connection mapping and weld parameter
        /// WeldsBottomFlangePlate2ndBeam. It starts from any sizes the earlier flange routines
        /// stored in the shared parameters.
        /// </summary>
        private eJointStatus presizeJoint_SecFlBottom(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            eJointStatus Status = eJointStatus.NOT_CHECKED;
            double[] HorizOffset;
            double[] VertOffset;
            JointDesignReport TMPReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            TMPReport.Name = Prompts.Instance["CurrentReport"];
            RectangularBoltPattern BoltPattern;
            getBoltPattern_SecFlangeBottom(out BoltPattern, out HorizOffset, out VertOffset);

            bool bCreateInnerPlates = ((int)Utils.getJointParameter(m_joint, "CreateInnerPlates", 0) == 0) ? false : true;

            double dfMainPlateThick, dfAddPlateThick_Ck, dfSecWeldThick, dfDistFromPlatesToBolts, dfMainPlateWidth;
            double dfDistFromPlatesToBoltsTop, dfDistFromPlatesToBoltsBottom;
            double dfAddPlateThickTop, dfAddPlateThickBottom;
            double dfAddPlateWidthTop, dfAddPlateWidthBottom, dfAddPlateWidth;
            string sBoltStandard;
            string sBoltSet;
            string sBoltMaterial;
            int nConnectionType;

            dfSecWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsBottomFlangePlate2ndBeam", m_dfDefaultWeldThickness);
            int nFlangeSetting = (int)Utils.getJointParameter(m_joint, "FlangeSetting", (int)1);
            int nFlangeSetting4InnerPlates = (int)Utils.getJointParameter(m_joint, "FlangeSetting4InnerPlates", (int)1);
            int nBolt = (Int32)Utils.getJointParameter(m_joint, "BoltsFlangeSetting", (int)1);

            double dfMainPlateHight2ndBeam;
            double dfAddPlateHight2ndBeam;
            // additional needed values
            double dfAddInnerPlateLength = (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamTop", 0.0);

            // Weld related data
            double dfMainPlateThickToCheck, dfPlateHeigh2Check, dfAddWeldLength;

			dfDistFromPlatesToBoltsBottom = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistBottom", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
			dfDistFromPlatesToBoltsTop = (Double)Utils.getJointParameter(m_joint, "FlangeBoltsGaugeDistTop", Utils.roundValueUp(m_joint, 3 * m_dfDefaultBoltDiameter, 5, 0));
			dfAddPlateThickTop = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessTop", m_dfDefaultPlateThickness);
			dfAddPlateThickBottom = (Double)Utils.getJointParameter(m_joint, "InnerPlatesThicknessBottom", m_dfDefaultPlateThickness);
			dfAddPlateWidthTop = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthTop", Utils.roundValueUp(m_joint, 0.4 * m_MainBeamProfileData.W, 5, 0));
			// The bottom inner plate width default derives from the second beam's flange width,
			// the top one from the first beam's.
			dfAddPlateWidthBottom = (Double)Utils.getJointParameter(m_joint, "InnerPlatesWidthBottom", Utils.roundValueUp(m_joint, 0.4 * m_SecBeamProfileData.W, 5, 0));

            if (nFlangeSetting == 1)
            {
                dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessTop", m_dfDefaultPlateThickness);
                nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeTop", (int)3);
                dfDistFromPlatesToBolts = dfDistFromPlatesToBoltsTop;
            }
            else
            {
                dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "FlangePlateThicknessBottom", m_dfDefaultPlateThickness);
                nConnectionType = (int)Utils.getJointParameter(m_joint, "FlangePlateConnectionTypeBottom", (int)3);
                dfDistFromPlatesToBolts = dfDistFromPlatesToBoltsBottom;
            }

            if (nFlangeSetting4InnerPlates == 1)
			{
				dfAddPlateThick_Ck = dfAddPlateThickTop;
				dfAddPlateWidth = dfAddPlateWidthTop;
			}
			else
			{
				dfAddPlateThick_Ck = dfAddPlateThickBottom;
				dfAddPlateWidth = dfAddPlateWidthBottom;
			}

            if (nBolt == 1)
            {
                sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardTop", m_sDefaultBoltStandard);
                sBoltSet = (string)Utils.getJointParameter(m_joint, "FlangeBoltsSetTop", m_sDefaultBoltSet);
                sBoltMaterial = (string)Utils.getJointParameter(m_joint, "FlangeBoltsMaterialTop", m_sDefaultBoltMaterial);
            }
            else
            {
                sBoltStandard = (string)Utils.getJointParameter(m_joint, "FlangeBoltsStandardBottom", m_sDefaultBoltStandard);
                sBoltSet = (string)Utils.getJointParameter(m_joint, "FlangeBoltsSetBottom", m_sDefaultBoltSet);
                sBoltMaterial = (string)Utils.getJointParameter(m_joint, "FlangeBoltsMaterialBottom", m_sDefaultBoltMaterial);
            }

            if (nFlangeSetting == 1)
            {
                dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthTop", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
                dfMainPlateHight2ndBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength2ndBeamTop", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            }
            else
            {
                dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "FlangePlateWidthBottom", Utils.roundValueUp(m_joint, 0.7 * m_MainBeamProfileData.W, 5, 0));
                dfMainPlateHight2ndBeam = (Double)Utils.getJointParameter(m_joint, "FlangePlateLength2ndBeamBottom", Utils.roundValueUp(m_joint, 1.5 * m_MainBeamProfileData.W, 5, 0));
            }

            if (nFlangeSetting4InnerPlates == 1)
			{
				dfAddPlateHight2ndBeam = dfMainPlateHight2ndBeam + dfAddInnerPlateLength;
			}
			else
			{
                dfAddPlateHight2ndBeam = dfMainPlateHight2ndBeam + (Double)Utils.getJointParameter(m_joint, "InnerPlatesDistFromEdge2ndBeamBottom", 0.0);
			}

            double dfGapTo2ndBeam = (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            dfMainPlateThickToCheck = dfMainPlateThick;
            dfPlateHeigh2Check = 2 * (dfMainPlateHight2ndBeam - dfGapTo2ndBeam) + dfMainPlateWidth;
            dfAddWeldLength = 2 * (2 * (dfAddPlateHight2ndBeam - dfGapTo2ndBeam) + dfAddPlateWidth);

            // set the correct values for the checking procedure
            if (!bCreateInnerPlates)
            {
                dfAddPlateThick_Ck = 0;
                dfAddPlateWidth = 0;
                dfAddWeldLength = 0;
                dfMainPlateThickToCheck = 0;
            }

            bool bApplyToBeam = true;
            bool bApplyPresize = true;

            double dfActualDiameter = BoltPattern.BoltDiameter;

            // Bolt upsizing writes the diameter to Top or Bottom per BoltsFlangeSetting, the
            // parameter getBoltPattern_SecFlangeBottom reads.
            if (nConnectionType == 0 || nConnectionType == 2)
            {
                do
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnFlange(
                                  TMPReport,
                                  BoltPattern,
                                  false,
                                  true,
                                  "JCheck_BoltCheckingOnSecFlangeBottom",
                                  bCreateInnerPlates,
                                  dfMainPlateThick,
                                  dfAddPlateThick_Ck,
                                  sBoltStandard,
                                  HorizOffset,
                                  VertOffset,
                                  nTorsorsIndex);

                    if (Status != eJointStatus.GOOD)
                    {
                        BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, BoltPattern.BoltDiameter, out bApplyPresize);
                        if (nBolt == 1)
                        {
                            m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterTop");
                        }
                        else
                        {
                            m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterBottom");
                        }

                        getBoltPattern_SecFlangeBottom(out BoltPattern, out HorizOffset, out VertOffset);
                    }
                }
                while ((Status != eJointStatus.GOOD) && (bApplyPresize));

                if (Status != eJointStatus.GOOD)
                {
                    BoltPattern.BoltDiameter = dfActualDiameter;
                    if (nBolt == 1)
                    {
                        m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterTop");
                    }
                    else
                    {
                        m_joint.SetJointParam(BoltPattern.BoltDiameter, "FlangeBoltsDiameterBottom");
                    }
                    getBoltPattern_SecFlangeBottom(out BoltPattern, out HorizOffset, out VertOffset);
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnFlange(
                                 TMPReport,
                                 BoltPattern,
                                 false,
                                 true,
                                 "JCheck_BoltCheckingOnSecFlangeBottom",
                                 bCreateInnerPlates,
                                 dfMainPlateThick,
                                 dfAddPlateThick_Ck,
                                 sBoltStandard,
                                 HorizOffset,
                                 VertOffset,
                                 nTorsorsIndex);
                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                // don't apply check on beam
                bApplyToBeam = false;
            }

            resultat = Status;
            double dfActualPlateThick = dfMainPlateThick;
            
            Status = eJointStatus.NOT_CHECKED;
            int nPlateCheckIterationCounter;
            nPlateCheckIterationCounter = 0;
            // Ten-step plate loop as in the other flange routines.
            while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
            {
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnFlange(
                             TMPReport,
                             BoltPattern,
                             false,
                             "JCheck_PlateCheckingOnSecFlangeBottom",
                             dfMainPlateThick,
                             dfMainPlateWidth,
                             dfAddPlateThick_Ck,
                             dfAddPlateWidth,
                             dfDistFromPlatesToBolts, 
                             nTorsorsIndex);

                if (Status != eJointStatus.GOOD)
                {
                    int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;
                    
                    switch (nTempPlateThickOption)
                    {
                        case 0: // Increment of 1mm for SI
                            dfMainPlateThick = dfMainPlateThick + 1;
                            break;
                            
                        case 1: // Increment of 1/16 inch for Imperial
                            dfMainPlateThick = dfMainPlateThick + 1.5875;
                            break;
                    }
                }
                nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
            }

            if (Status != eJointStatus.GOOD)
            {
                dfMainPlateThick = dfActualPlateThick;
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnFlange(
                             TMPReport,
                             BoltPattern,
                             false,
                             "JCheck_PlateCheckingOnSecFlangeBottom",
                             dfMainPlateThick,
                             dfMainPlateWidth,
                             dfAddPlateThick_Ck,
                             dfAddPlateWidth,
                             dfDistFromPlatesToBolts, nTorsorsIndex);
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
            Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
            Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

            // Stores the thickness into the parameter chosen by FlangeSetting.
            if (nFlangeSetting == 1)
            {
                m_joint.SetJointParam(dfMainPlateThick, "FlangePlateThicknessTop");
            }
            else
            {
                m_joint.SetJointParam(dfMainPlateThick, "FlangePlateThicknessBottom");
            }
            if (Status == eJointStatus.BAD)
            {
                resultat = Status;
            }
            if (nConnectionType == 0 || nConnectionType == 2)
            {
                if (checkBeamOnFlange(
                                      Report,
                                      BoltPattern,
                                      false,
                                      "JCheck_SecBeamCheckingOnFlangeBottom",
                                      dfMainPlateThick,
                                      bApplyToBeam, nTorsorsIndex) == eJointStatus.BAD)
                {
                    resultat = eJointStatus.BAD;
                }
            }

            // Weld phase for a welded second bottom side.
            if (nConnectionType == 1 || nConnectionType == 3)
            {
                double dfActualWeldThick = dfSecWeldThick;
                Status = eJointStatus.NOT_CHECKED;
                nPlateCheckIterationCounter = 0;
                while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnFlange(
                                 TMPReport,
                                 false,
                                 false,
                                 false,
                                 "JCheck_WeldCheckingOnSecFlangeBottom",
                                 dfMainPlateThick,
                                 dfSecWeldThick,
                                 dfPlateHeigh2Check,
                                 dfMainPlateThickToCheck, 
                                 dfAddWeldLength,
                                 nTorsorsIndex);

                    if (Status != eJointStatus.GOOD)
                    {
                        int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                        switch (nTempPlateThickOption)
                        {
                            case 0: // Increment of 1mm for SI
                                dfSecWeldThick = dfSecWeldThick + 1;
                                break;

                            case 1: // Increment of 1/16 inch for Imperial
                                dfSecWeldThick = dfSecWeldThick + 1.5875;
                                break;
                        }
                    }
                    nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
                }

                if (Status != eJointStatus.GOOD)
                {
                    dfSecWeldThick = dfActualWeldThick;
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnFlange(
                                 TMPReport,
                                 false,
                                 false,
                                 false,
                                 "JCheck_WeldCheckingOnSecFlangeBottom",
                                 dfMainPlateThick,
                                 dfSecWeldThick,
                                 dfPlateHeigh2Check,
                                 dfMainPlateThickToCheck, 
                                 dfAddWeldLength,
                                 nTorsorsIndex);
                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

                m_joint.SetJointParam(dfSecWeldThick, "WeldsBottomFlangePlate2ndBeam");
                if (Status == eJointStatus.BAD)
                {
                    resultat = Status;
                }
            }
            return resultat;
        }
        /// <summary>
        /// Presizes the first-beam web: bolt diameter (types 0 or 1), web plate thickness, then
        /// weld thickness (types 2 or 3), storing each result in WebBoltsDiameter,
        /// ThicknessWebPlate and WeldsWebPlate1stBeam. resultat takes the bolt status only when
        /// bolted; afterwards only BAD changes it.
        /// </summary>
        private eJointStatus presizeJoint_MainWeb(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            eJointStatus Status = eJointStatus.NOT_CHECKED;

            RectangularBoltPattern BoltPattern;
            getBoltPattern_MainWeb(out BoltPattern);

            JointDesignReport TMPReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            TMPReport.Name = Prompts.Instance["CurrentReport"];

            int nConnectionType = (int)Utils.getJointParameter(m_joint, "WebPlateConnectionType", (int)0);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "WebBoltsStandard", m_sDefaultBoltStandard);
            string sBoltSet = (string)Utils.getJointParameter(m_joint, "WebBoltsSet", m_sDefaultBoltSet);
            string sBoltMaterial = (string)Utils.getJointParameter(m_joint, "WebBoltsMaterial", m_sDefaultBoltMaterial);
            double dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "ThicknessWebPlate", m_dfDefaultPlateThickness);
            double dfMainWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsWebPlate1stBeam", m_dfDefaultWeldThickness);
            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "WidthWebPlate", Utils.roundValueUp(m_joint,0.7 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf) , 5, 0));
            double dfMainPlateHight1stBeam = (Double)Utils.getJointParameter(m_joint, "LengthWebPlate1stBeam", Utils.roundValueUp(m_joint,1.5 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf) , 5, 0));
            dfMainPlateHight1stBeam -= (Double)Utils.getJointParameter(m_joint, "GapTo1stBeam", (Double)5);

            bool bApplyToBeam = true;
            bool bApplyPresize;
            if (nConnectionType == 0 || nConnectionType == 1)
            {
                bApplyPresize = true;
                double dfActualDiameter = BoltPattern.BoltDiameter;

                // A pre-test loop, but Status starts NOT_CHECKED, so the check runs at least once.
                while ((Status != eJointStatus.GOOD) && (bApplyPresize))
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnWeb(TMPReport, BoltPattern, true, "JCheck_BoltCheckingOnMainWeb", sBoltStandard, dfMainPlateThick, nTorsorsIndex);
                    if (Status != eJointStatus.GOOD)
                    {
                        BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, BoltPattern.BoltDiameter, out bApplyPresize);
                        // Stored before the rebuild because getBoltPattern_MainWeb reads
                        // WebBoltsDiameter.
                        m_joint.SetJointParam(BoltPattern.BoltDiameter, "WebBoltsDiameter");
                        getBoltPattern_MainWeb(out BoltPattern);
                    }
                }

                // No diameter passed: restore the starting diameter, store it, rebuild and
                // re-check for the report.
                if (Status != eJointStatus.GOOD)
                {
                    BoltPattern.BoltDiameter = dfActualDiameter;
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "WebBoltsDiameter");
                    getBoltPattern_MainWeb(out BoltPattern);
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnWeb(TMPReport, BoltPattern, true, "JCheck_BoltCheckingOnMainWeb", sBoltStandard, dfMainPlateThick, nTorsorsIndex);
                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

                resultat = Status;
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                bApplyToBeam = false;
            }

            double dfActualPlateThick = dfMainPlateThick;
            
            Status = eJointStatus.NOT_CHECKED;
            int nPlateCheckIterationCounter;
            nPlateCheckIterationCounter = 0;
            // Ten-step web plate thickness loop: 1 per step for metric, otherwise 1.5875.
            while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
            {
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnWeb(
                             TMPReport,
                             BoltPattern,
                             true,
                             "JCheck_PlateCheckingOnMainWeb",
                             dfMainPlateThick,
                             dfMainPlateWidth, nTorsorsIndex);

                if (Status != eJointStatus.GOOD)
                {
                    int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                    switch (nTempPlateThickOption)
                    {
                        case 0: // Increment of 1mm for SI
                            dfMainPlateThick = dfMainPlateThick + 1;
                            break;

                        case 1: // Increment of 1/16 inch for Imperial
                            dfMainPlateThick = dfMainPlateThick + 1.5875;
                            break;
                    }
                }
                nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
            }

            if (Status != eJointStatus.GOOD)
            {
                dfMainPlateThick = dfActualPlateThick;
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnWeb(
                             TMPReport,
                             BoltPattern,
                             true,
                             "JCheck_PlateCheckingOnMainWeb",
                             dfMainPlateThick,
                             dfMainPlateWidth, nTorsorsIndex);
            }
            
            Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
            Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
            Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

            // Stored before checkBeamOnWeb, which reads ThicknessWebPlate from the joint rather
            // than taking it as an argument.
            m_joint.SetJointParam(dfMainPlateThick, "ThicknessWebPlate");
            if (Status == eJointStatus.BAD)
            {
                resultat = Status;
            }

            // Beam web check once on the caller's report, with block shear only when bolted.
            if (checkBeamOnWeb(
                     Report,
                     BoltPattern,
                     true,
                     "JCheck_MainBeamCheckingOnWeb",
                     bApplyToBeam, nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            // Weld phase for a welded first-beam web, with the same ten-step increase and revert.
            if (nConnectionType == 2 || nConnectionType == 3)
            {
                double dfActualWeldThick = dfMainWeldThick;
                    
                Status = eJointStatus.NOT_CHECKED;
                nPlateCheckIterationCounter = 0;
                while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnWeb(
                                   TMPReport,
                                   false,
                                   true,
                                   "JCheck_WeldCheckingOnMainWeb",
                                   dfMainWeldThick,
                                   dfMainPlateThick,
                                   dfMainPlateWidth,
                                   dfMainPlateHight1stBeam, nTorsorsIndex);

                    if (Status != eJointStatus.GOOD)
                    {
                        int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                        switch (nTempPlateThickOption)
                        {
                            case 0: // Increment of 1mm for SI
                                dfMainWeldThick = dfMainWeldThick + 1;
                                break;

                            case 1: // Increment of 1/16 inch for Imperial
                                dfMainWeldThick = dfMainWeldThick + 1.5875;
                                break;
                        }
                    }
                    nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
                }

                if (Status != eJointStatus.GOOD)
                {
                    dfMainWeldThick = dfActualWeldThick;
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnWeb(
                           TMPReport,
                           false,
                           true,
                           "JCheck_WeldCheckingOnMainWeb", 
                           dfMainWeldThick,
                           dfMainPlateThick, 
                           dfMainPlateWidth,
                           dfMainPlateHight1stBeam, nTorsorsIndex);
                }
                
                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

                m_joint.SetJointParam(dfMainWeldThick, "WeldsWebPlate1stBeam");
                if (Status == eJointStatus.BAD)
                {
                    resultat = Status;
                }
            }
            return resultat;
        }
        /// <summary>
        /// Presizes the second-beam web like presizeJoint_MainWeb, bolted for 0 or 2 and welded for
        /// 1 or 3. Because PresizeJoint runs it after the first-beam web, it starts from the
        /// WebBoltsDiameter and ThicknessWebPlate values stored there, and its results overwrite
        /// those shared parameters.
        /// </summary>
        private eJointStatus presizeJoint_SecWeb(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus resultat = eJointStatus.NOT_CHECKED;
            eJointStatus Status = eJointStatus.NOT_CHECKED;

            RectangularBoltPattern BoltPattern;
            getBoltPattern_SecWeb(out BoltPattern);

            JointDesignReport TMPReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            TMPReport.Name = Prompts.Instance["CurrentReport"];
            
            int nConnectionType = (int)Utils.getJointParameter(m_joint, "WebPlateConnectionType", (int)0);
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "WebBoltsStandard", m_sDefaultBoltStandard);
            string sBoltSet = (string)Utils.getJointParameter(m_joint, "WebBoltsSet", m_sDefaultBoltSet);
            string sBoltMaterial = (string)Utils.getJointParameter(m_joint, "WebBoltsMaterial", m_sDefaultBoltMaterial);
            double dfMainPlateThick = (Double)Utils.getJointParameter(m_joint, "ThicknessWebPlate", m_dfDefaultPlateThickness);
            double dfMainWeldThick = (Double)Utils.getJointParameter(m_joint, "WeldsWebPlate2ndBeam", m_dfDefaultWeldThickness);
            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "WidthWebPlate", Utils.roundValueUp(m_joint,0.7 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf) , 5, 0));
            double dfMainPlateHight2ndBeam = (Double)Utils.getJointParameter(m_joint, "LengthWebPlate2ndBeam", Utils.roundValueUp(m_joint,1.5 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf) , 5, 0));
            dfMainPlateHight2ndBeam -= (Double)Utils.getJointParameter(m_joint, "GapTo2ndBeam", (Double)5);

            bool bApplyToBeam = true;
            bool bApplyPresize;
            if (nConnectionType == 0 || nConnectionType == 2)
            {
                bApplyPresize = true;
                double dfActualDiameter = BoltPattern.BoltDiameter;
                // Upsizing loop for the second-beam web bolts; each new diameter is stored in
                // WebBoltsDiameter before getBoltPattern_SecWeb rebuilds from it.
                while ((Status != eJointStatus.GOOD) && (bApplyPresize))
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnWeb(TMPReport, BoltPattern, false, "JCheck_BoltCheckingOnSecWeb", sBoltStandard, dfMainPlateThick, nTorsorsIndex);
                    if (Status != eJointStatus.GOOD)
                    {
                        BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, BoltPattern.BoltDiameter, out bApplyPresize);
                        m_joint.SetJointParam(BoltPattern.BoltDiameter, "WebBoltsDiameter");
                        getBoltPattern_SecWeb(out BoltPattern);
                    }
                }

                if (Status != eJointStatus.GOOD)
                {
                    BoltPattern.BoltDiameter = dfActualDiameter;
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "WebBoltsDiameter");
                    getBoltPattern_SecWeb(out BoltPattern);
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkBoltsOnWeb(TMPReport, BoltPattern, false, "JCheck_BoltCheckingOnSecWeb", sBoltStandard, dfMainPlateThick, nTorsorsIndex);
                }

                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

                resultat = Status;
            }
            else
            {
                BoltPattern.nh = 0;
                BoltPattern.nv = 0;
                bApplyToBeam = false;
            }

            double dfActualPlateThick = dfMainPlateThick;
            
            Status = eJointStatus.NOT_CHECKED;
            int nPlateCheckIterationCounter;
            nPlateCheckIterationCounter = 0;
            // Ten-step plate loop for the shared web plate thickness.
            while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
            {
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnWeb(
                             TMPReport,
                             BoltPattern,
                             false,
                             "JCheck_PlateCheckingOnSecWeb",
                             dfMainPlateThick,
                             dfMainPlateWidth, nTorsorsIndex);

                if (Status != eJointStatus.GOOD)
                {
                    int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;
                    
                    switch (nTempPlateThickOption)
                    {
                        case 0: // Increment of 1mm for SI
                            dfMainPlateThick = dfMainPlateThick + 1;
                            break;

                        case 1: // Increment of 1/16 inch for Imperial
                            dfMainPlateThick = dfMainPlateThick + 1.5875;
                            break;
                    }
                }
                nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
            }

            if (Status != eJointStatus.GOOD)
            {
                dfMainPlateThick = dfActualPlateThick;
                TMPReport.ConnectionCapacity.resetValues();
                Status = checkPlateOnWeb(
                             TMPReport,
                             BoltPattern,
                             false,
                             "JCheck_PlateCheckingOnSecWeb",
                             dfMainPlateThick,
                             dfMainPlateWidth, nTorsorsIndex);
            }
            
            Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
            Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
            Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

            // The final thickness is stored before the beam web check reads it.
            m_joint.SetJointParam(dfMainPlateThick, "ThicknessWebPlate");
            if (Status == eJointStatus.BAD)
            {
                resultat = Status;
            }
            
            if (checkBeamOnWeb(
                     Report,
                     BoltPattern,
                     false,
                     "JCheck_SecBeamCheckingOnWeb",
                     bApplyToBeam, nTorsorsIndex) == eJointStatus.BAD)
            {
                resultat = eJointStatus.BAD;
            }

            // Weld phase for a welded second-beam web, stored in WeldsWebPlate2ndBeam.
            if (nConnectionType == 1 || nConnectionType == 3)
            {
                double dfActualWeldThick = dfMainWeldThick;
                
                Status = eJointStatus.NOT_CHECKED;
                nPlateCheckIterationCounter = 0;
                while (Status != eJointStatus.GOOD && nPlateCheckIterationCounter < 10)
                {
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnWeb(
                                   TMPReport,
                                   false,
                                   false,
                                   "JCheck_WeldCheckingOnSecWeb",
                                   dfMainWeldThick,
                                   dfMainPlateThick,
                                   dfMainPlateWidth,
                                   dfMainPlateHight2ndBeam, nTorsorsIndex);

                    if (Status != eJointStatus.GOOD)
                    {
                        int nTempPlateThickOption = (m_DesignSystem == DesignSystem.Metric) ? 0 : 1;

                        switch (nTempPlateThickOption)
                        {
                            case 0: // Increment of 1mm for SI
                                dfMainWeldThick = dfMainWeldThick + 1;
                                break;

                            case 1: // Increment of 1/16 inch for Imperial
                                dfMainWeldThick = dfMainWeldThick + 1.5875;
                                break;
                        }
                    }
                    nPlateCheckIterationCounter = nPlateCheckIterationCounter + 1;
                }

                if (Status != eJointStatus.GOOD)
                {
                    dfMainWeldThick = dfActualWeldThick;
                    TMPReport.ConnectionCapacity.resetValues();
                    Status = checkWeldOnWeb(
                           TMPReport,
                           false,
                           false,
                           "JCheck_WeldCheckingOnSecWeb",
                           dfMainWeldThick,
                           dfMainPlateThick,
                           dfMainPlateWidth,
                           dfMainPlateHight2ndBeam, nTorsorsIndex);
                }
                
                Report.ConnectionCapacity.setNecessaryValuesFrom(TMPReport.ConnectionCapacity);
                Report.AddChapter(TMPReport.Chapter[TMPReport.Chapter.Length - 1].Name);
                Report.Chapter[Report.Chapter.Length - 1] = TMPReport.Chapter[TMPReport.Chapter.Length - 1];

                m_joint.SetJointParam(dfMainWeldThick, "WeldsWebPlate2ndBeam");
                if (Status == eJointStatus.BAD)
                {
                    resultat = Status;
                }
            }
            return resultat;
        }
        /// <summary>
        /// Computes the weld group properties used by checkWeldOnWeb. The welds are modelled as a
        /// polygon strip of width c (1 for metric, 25.4 for imperial) running along the top, far
        /// end and bottom of a plate of the given length and width, open at the near end. The polar
        /// moment is Jx + Jy of that polygon; eccentricity and the x distance are both two thirds
        /// of the length, and the y distance is half the width.
        /// </summary>
        private void computeData4WebWeldCheck(
            double dfPlateLength, 
            double dfPlateWidth, 
            ref double dfPolarMoment,
            ref double dfEccentricity,
            ref double dfRadialDistanceOnX, 
            ref double dfRadialDistanceOnY)
        {
            // Example: length 300 and width 200 give Lc = 200 and Bw = 100, so the inner outline
            // runs from x = −200 to 100 and y = ±100.
            double dfLc = (2.0 / 3.0) * dfPlateLength;
            double dfBw = dfPlateWidth / 2.0;
            double dfA = dfLc;

            double dfJx, dfJy, dfJz;
            double dfConstToMm = 1;
            if (m_DesignSystem == DesignSystem.Imperial)
            {
                dfConstToMm = 25.4;
            }

            Point3d point1 = new Point3dClass();
            Point3d point2 = new Point3dClass();
            Point3d point3 = new Point3dClass();
            Point3d point4 = new Point3dClass();
            Point3d point5 = new Point3dClass();
            Point3d point6 = new Point3dClass();
            Point3d point7 = new Point3dClass();
            Point3d point8 = new Point3dClass();
            // Points 1 to 4 trace the outer outline extended by c on the far end and both long
            // sides; points 5 to 8 trace the inner outline back, so the enclosed area is only the
            // strip. Metric example from above: outer x from −200 to 101 with y = ±101.
            point1.Create(      -dfLc,                        dfBw + dfConstToMm, 0);
            point2.Create(dfPlateLength + dfConstToMm - dfLc, dfBw + dfConstToMm, 0);
            point3.Create(dfPlateLength + dfConstToMm - dfLc,-dfBw - dfConstToMm, 0);
            point4.Create(     -dfLc,                        -dfBw - dfConstToMm, 0);
            point5.Create(-dfLc,                              -dfBw, 0);
            point6.Create(dfPlateLength - dfLc,               -dfBw, 0);
            point7.Create(dfPlateLength - dfLc,                dfBw, 0);
            point8.Create(     -dfLc,                          dfBw, 0);
            AugPolygon3d Poligon = new AugPolygon3dClass();
            Poligon.AppendVertex(point1);
            Poligon.AppendVertex(point2);
            Poligon.AppendVertex(point3);
            Poligon.AppendVertex(point4);
            Poligon.AppendVertex(point5);
            Poligon.AppendVertex(point6);
            Poligon.AppendVertex(point7);
            Poligon.AppendVertex(point8);
            // Only Jx and Jy are used; point1 receives the fourth output.
            Poligon.GetMomentsOfInertia(out dfJx, out dfJy, out dfJz, out point1);
            dfPolarMoment = dfJx + dfJy;
            dfEccentricity = dfA;
            dfRadialDistanceOnX = dfLc;
            dfRadialDistanceOnY = dfBw;
            // -------------------------------------
        }
        /// <summary>
        /// Starts the report with the standard chapter (LRFD or ASD), which becomes Chapter[0], and
        /// one section per input beam with its profile run name, identifier and material run name.
        /// It also creates the formatter behind GenericString, so it must run before any
        /// GenericString.Format call and after setDefaultValues has built the materials.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            if (m_NAStandard == NAStandard.LRFD) 
            {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }
            string strRunName = "";
            string strBeamID = "";
            // First input beam: identifier and profile run name for the first section.
            strBeamID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
            strRunName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
            Report.AddSection(
                GenericString.Format( 
                    Prompts.Instance["SecondaryBeam1"], 
                    strRunName, 
                    strBeamID, 
                    m_MainBeamMaterial.MaterialRunName));

            // Same for the second input beam.
            strBeamID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
            strRunName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
            Report.AddSection(
                GenericString.Format(
                    Prompts.Instance["SecondaryBeam2"],
                    strRunName, 
                    strBeamID,
                    m_SecBeamMaterial.MaterialRunName));
        }

        /// <summary>
        /// Seeds presize starting values from the first beam's mapped nominal depth. When the
        /// lookup succeeds, all three bolt diameter parameters get the same value, the web gets the
        /// looked-up row count and plate distance, and the placement is fixed to alignment 2 with
        /// distance relation 1. The situation parameters are marked in either case.
        /// </summary>
        private void SetPresizeValues()
        {
            double    dfDiameter = 0;
            double m_dfDimension;
			int nNoOfRows;

            m_dfDimension = Utils.getMappedNominalDepth(
                (IBeam)m_joint.InputObjects[0], 
                m_DesignSystem);

            // When the lookup fails the joint parameters keep their current values.
            if (DbUtils.getGeneralPresizeValues(m_dfDimension, out dfDiameter, out nNoOfRows, out double dfPlateHeight))
            {
                m_joint.SetJointParam(dfDiameter, "WebBoltsDiameter");
                m_joint.SetJointParam(dfDiameter, "FlangeBoltsDiameterTop");
                m_joint.SetJointParam(dfDiameter, "FlangeBoltsDiameterBottom");
                m_joint.SetJointParam(nNoOfRows,  "WebBoltsNoRows");
                // Alignment 2 with relation 1 makes getVerticalTopOffset return
                // DistWebPlateFromTop minus WebBoltsEdgeDistFromEdges for the first beam.
                m_joint.SetJointParam(2, "WebPlateAlignment");
                m_joint.SetJointParam(1, "DistanceRelation");
                m_joint.SetJointParam(dfPlateHeight, "DistWebPlateFromTop");
            }
            setSituationPresizeValues();
        }
        /// <summary>
        /// Calls Utils.useSituationParameter for each bolt standard, material, set and diameter
        /// parameter of web, top flange and bottom flange, and for the splice type, the three
        /// connection types and both gaps.
        /// </summary>
        private void setSituationPresizeValues()
        {
            Utils.useSituationParameter(m_joint, "WebBoltsStandard");
            Utils.useSituationParameter(m_joint, "WebBoltsMaterial");
            Utils.useSituationParameter(m_joint, "WebBoltsSet");
            Utils.useSituationParameter(m_joint, "WebBoltsDiameter");

            Utils.useSituationParameter(m_joint, "FlangeBoltsStandardTop");
            Utils.useSituationParameter(m_joint, "FlangeBoltsMaterialTop");
            Utils.useSituationParameter(m_joint, "FlangeBoltsSetTop");
            Utils.useSituationParameter(m_joint, "FlangeBoltsDiameterTop");

            Utils.useSituationParameter(m_joint, "FlangeBoltsStandardBottom");
            Utils.useSituationParameter(m_joint, "FlangeBoltsMaterialBottom");
            Utils.useSituationParameter(m_joint, "FlangeBoltsSetBottom");
            Utils.useSituationParameter(m_joint, "FlangeBoltsDiameterBottom");

            Utils.useSituationParameter(m_joint, "TypeOfSplice");
            Utils.useSituationParameter(m_joint, "WebPlateConnectionType");
            Utils.useSituationParameter(m_joint, "FlangePlateConnectionTypeTop");
            Utils.useSituationParameter(m_joint, "FlangePlateConnectionTypeBottom");
            Utils.useSituationParameter(m_joint, "GapTo1stBeam");
            Utils.useSituationParameter(m_joint, "GapTo2ndBeam");
        }

        /// <summary>
        /// Vertical position of the web bolt group for one beam side, from WebPlateAlignment
        /// (default 2) and DistanceRelation (default 0). Alignments 0 and 1 measure from the centre
        /// of the first or second beam, 2 and 3 use the given distance directly; the side whose
        /// reference differs is shifted by the axis distance. An alignment outside 0 to 3 returns
        /// 0.
        /// </summary>
        private double getVerticalTopOffset(bool bMainBeam)
        {
            double dfResult = 0;
            int nWebpPlateAlignment = (int)Utils.getJointParameter(m_joint, "WebPlateAlignment", (int)2);
            int nDistanceRelation = (int)Utils.getJointParameter(m_joint, "DistanceRelation", (int)0);
            double dfDistWebPlateFromTop = (Double)Utils.getJointParameter(m_joint, "DistWebPlateFromTop", Utils.roundValueUp(m_joint, 2 * m_dfDefaultBoltDiameter, 5, 0));
            double dfWebBoltsEdgeDistFromEdges = (Double)Utils.getJointParameter(m_joint, "WebBoltsEdgeDistFromEdges", Utils.roundValueUp(m_joint, 2 * m_dfDefaultBoltDiameter, 5, 0));
            //
            double dfMainBeamAxisDist;
            double dfMainPlateWidth = (Double)Utils.getJointParameter(m_joint, "WidthWebPlate", Utils.roundValueUp(m_joint, 0.7 * (m_MainBeamProfileData.H - 2 * m_MainBeamProfileData.tf), 5, 0));

            // The axis distance is always positive, whichever beam is deeper. Example: depths 400
            // and 300 give 50. With alignment 0, plate width 250 and distance 0, the first beam
            // gets 200 − 125 = 75 and the second 75 − 50 = 25.
            dfMainBeamAxisDist = System.Math.Abs(m_MainBeamProfileData.H / 2.0 - m_SecBeamProfileData.H / 2.0);

            if (bMainBeam)
            {
                switch (nWebpPlateAlignment)
                {
                    case 0:
                        dfResult = m_MainBeamProfileData.H / 2.0 - dfMainPlateWidth / 2.0 + dfDistWebPlateFromTop;
                        break;
                    case 1:
                        dfResult = m_SecBeamProfileData.H / 2.0 - dfMainPlateWidth / 2.0 + dfDistWebPlateFromTop + dfMainBeamAxisDist;
                        break;
                    case 2:
                        // A nonzero distance relation measures the distance to the plate edge
                        // rather than the bolt row, so the edge distance is subtracted.
                        if (nDistanceRelation == 0)
                        {
                            dfResult = dfDistWebPlateFromTop;
                        }
                        else
                        {
                            dfResult = dfDistWebPlateFromTop - dfWebBoltsEdgeDistFromEdges;
                        }
                        break;
                    case 3:
                        if (nDistanceRelation == 0)
                        {
                            dfResult = dfDistWebPlateFromTop + dfMainBeamAxisDist;
                        }
                        else
                        {
                            dfResult = dfDistWebPlateFromTop - dfWebBoltsEdgeDistFromEdges + dfMainBeamAxisDist;
                        }
                        break;
                }
            }
            else
            {
                switch (nWebpPlateAlignment)
                {
                    case 0:
                        dfResult = m_MainBeamProfileData.H / 2.0 - dfMainPlateWidth / 2.0 + dfDistWebPlateFromTop - dfMainBeamAxisDist;
                        break;
                    case 1:
                        dfResult = m_SecBeamProfileData.H / 2.0 - dfMainPlateWidth / 2.0 + dfDistWebPlateFromTop;
                        break;
                    case 2:
                        if (nDistanceRelation == 0)
                        {
                            dfResult = dfDistWebPlateFromTop - dfMainBeamAxisDist;
                        }
                        else
                        {
                            dfResult = dfDistWebPlateFromTop - dfWebBoltsEdgeDistFromEdges - dfMainBeamAxisDist;
                        }
                        break;
                    case 3:
                        if (nDistanceRelation == 0)
                        {
                            dfResult = dfDistWebPlateFromTop;
                        }
                        else
                        {
                            dfResult = dfDistWebPlateFromTop - dfWebBoltsEdgeDistFromEdges;
                        }
                        break;
                }
            }
            return dfResult;
        }
        /// <summary>
        /// Adds a capacity section to the first chapter and, for the maximum P and V values, a
        /// paragraph naming the value and the chapter that produced it. A value is printed only
        /// when it is positive and Utils.Equals does not treat it as zero.
        /// </summary>
        private void setConnectionCappacity(JointDesignReport Report)
        {
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]); // "Connection Capacity"

            string sConnectionCapacity;
            if (Report.ConnectionCapacity.MaxP > 0 && (!Utils.Equals(Report.ConnectionCapacity.MaxP, 0)))
            {
                sConnectionCapacity = GenericString.Format( 
                    Prompts.Instance["ConnectionCapacity_MaxP"],
                    Report.ConnectionCapacity.MaxP,
                    Report.ConnectionCapacity.ChapterNameForMaxP);

                // The paragraph goes into the section just added, the last one of Chapter[0].
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sConnectionCapacity);
            }

            if (Report.ConnectionCapacity.MaxV > 0 && (!Utils.Equals(Report.ConnectionCapacity.MaxV, 0)))
            {
                sConnectionCapacity = GenericString.Format( 
                    Prompts.Instance["ConnectionCapacity_MaxV"],
                    Report.ConnectionCapacity.MaxV,
                    Report.ConnectionCapacity.ChapterNameForMaxV);

                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sConnectionCapacity);
            }
        }

        /// <summary>
        /// Loads the splice bitmap resource from the bitmap library, saves it beside the module
        /// output file (jpg for RTF reports, bmp for HTML) and adds it to the report by file name
        /// only. Callers catch any exception thrown here.
        /// </summary>
        private void AddJointPicture(JointDesignReport Report)
        {
            IntPtr instHandle;
            string sFileName = "";
            string sPictureFileName = "";

            System.Drawing.Bitmap piBitmap;
            // Flag 0x2 equals LOAD_LIBRARY_AS_DATAFILE below, so the library is mapped only to
            // read its resources, not to run its code.
            instHandle = LoadLibraryEx("AstJointsAS51Bitmaps.dll", new IntPtr(0), 0x00000002);
            piBitmap = System.Drawing.Bitmap.FromResource(instHandle, "SPLICE");
            sFileName = m_joint.GetModuleOutputFileName(this);

            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                sFileName = sFileName + ".jpg";
                piBitmap.Save(sFileName, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
            else
            {
                sFileName = sFileName + ".bmp";
                piBitmap.Save(sFileName, System.Drawing.Imaging.ImageFormat.Bmp);
            }

            // Keeps only the text after the last backslash, so "reports\joint.jpg" yields
            // "joint.jpg"; Split always returns at least one element, so the index is never
            // negative.
            string[] sSubString = sFileName.Split('\\');
            int nRemainder;
            nRemainder = sSubString.Length - 1;
            if (nRemainder > -1)
            {
                sPictureFileName = sSubString[nRemainder];
            }
            if (sPictureFileName != null)
            {
                Report.AddPicture(sPictureFileName);
            }
            // The library handle is released after the bitmap has been saved.
            FreeLibrary(instHandle);
        }

        #endregion

        /// <summary>
        /// Win32 flag value for mapping a library as a data file.
        /// </summary>
        const Int32 LOAD_LIBRARY_AS_DATAFILE = 0x00000002;
        /// <summary>
        /// Win32 imports used only by AddJointPicture to map and release the bitmap library.
        /// </summary>
        [DllImport("kernel32.dll")]
        private extern static IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, UInt32 dwFlags);
        [DllImport("kernel32.dll")]
        private extern static bool FreeLibrary(IntPtr hModule);
    }
}
