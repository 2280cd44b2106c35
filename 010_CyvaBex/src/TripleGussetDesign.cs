/*
 * Implements a COM-visible joint-design module for a gusset joint that links a column to three
 * diagonals, plugged into the host's node stress automation interfaces. The host assigns the joint
 * through Joint, asks for property pages built from the dialog classes, and calls CheckJoint or
 * PresizeJoint. Both read the joint parameters into a JointFillerData, build one rectangular bolt
 * pattern per diagonal with getBoltPattern, compute the gusset edge forces, and then run
 * per-load-case checks for each diagonal and for the gusset-to-column connection, merging every
 * result into one status. Results go into a JointDesignReport, which is written as a short text
 * report and as a detailed RTF or HTML report. Both file names come from the joint's module output
 * file name. PresizeJoint repeats the whole pass for as long as m_bRedoAllChecking is true at the
 * end of a pass.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace CyvaBex
{
    [ComVisible(true),Guid("30B4FC6B-84A2-4407-90E3-C043F2EC76A9")]
    public partial class TripleGussetDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule,
                                        AstSTEELAUTOMATIONLib.INodeStressAppAutoConnection,
                                        AstSTEELAUTOMATIONLib.INodeStressAppModuleExtension
	{
		/// <summary>
		/// Windows flag for LoadLibraryEx that maps a module as a data file without running its
		/// code.
		/// </summary>
		private const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;
		/// <summary>
		/// Kernel32 import that loads a module with flags such as LOAD_LIBRARY_AS_DATAFILE and
		/// returns its handle.
		/// </summary>
		[DllImport("kernel32.dll")]
		private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
		/// <summary>
		/// Kernel32 import that releases a module handle obtained from LoadLibraryEx.
		/// </summary>
		[DllImport("kernel32.dll")]
		private static extern bool FreeLibrary(IntPtr hModule);      		
        /// <summary>
        /// Backing field for GenericString, which formats the loading-case chapter titles in
        /// CheckJoint and PresizeJoint.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;

        /// <summary>
        /// Host joint set through Joint. GetLastReportFilename, the page builders and both design
        /// passes dereference it, so it must be assigned before any of them is called.
        /// </summary>
        private AstSTEELAUTOMATIONLib.StressModuleJoint m_joint;

		/// <summary>
		/// Settings page created by GetUserSettingsPages and disposed by FreeUserPages.
		/// </summary>
		NAStandardDlg m_pSettingsPage;		
        /// <summary>
        /// Torsor page created by GetUserPages and disposed by FreeUserPages, which also disposes
        /// the settings page.
        /// </summary>
        TorsorsDlg m_pTorsorsPage;
        /// <summary>
        /// Simple torsor page created by GetUserTorsorsPage and disposed separately by
        /// FreeUserTorsorsPage.
        /// </summary>
        SimpleTorsorsDlg m_SimpleTorsorsPage;
        NAStandard m_NAStandard;
        DesignSystem m_DesignSystem;
        eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// Chooses the detailed report format: RTF by default, otherwise HTML.
        /// GetLastReportFilename updates it from the joint's ReportFormat data.
        /// </summary>
        eDetailedReportFormat m_DetailedReportFormat;
        double m_dfFEXX;
        int m_nBoltCheckMethod;
        /// <summary>
        /// Loop flag for PresizeJoint: the pass repeats while it is true, and it is cleared at the
        /// start of every pass.
        /// </summary>
        bool m_bRedoAllChecking;
        Material m_ColumnMaterial;
        Material m_Diagonal1Material;
        Material m_Diagonal2Material;
        Material m_Diagonal3Material;
        Material m_PlateMaterial;
        /// <summary>
        /// Exposed to the host through RecalculateSimpleMaxTorsor.
        /// </summary>
        int m_nRecalculateSimpleMaxTorsor;
        int m_nDefaultUniformLoad;
        double m_dfTRPlastic;
        double m_dfTRElastic;
        double m_dfVR;
        /// <summary>
        /// Load-case names, one array per diagonal. CheckJoint pairs their entries by the same
        /// index to build each chapter title.
        /// </summary>
        string [] m_sCaseName1;
        string [] m_sCaseName2;
        string [] m_sCaseName3;
        /// <summary>
        /// Force arrays per diagonal (suffix 1 to 3), plus the ones without a suffix. The check
        /// methods receive the load-case index i that walks the case-name arrays.
        /// </summary>
        double [] m_dfP1;
        double [] m_dfP2;
        double [] m_dfP3;
        double [] m_dfV1;
        double [] m_dfV2;
        double [] m_dfV3;
        double [] m_dfV;
        double [] m_dfH1;
        double [] m_dfH2;
        double [] m_dfH3;
        double [] m_dfH;
        double [] m_dfM;
        /// <summary>
        /// Gusset geometry values, all set to zero by the constructor.
        /// </summary>
        double m_dGussetLengthAtColumn;
        double dEccentricity1, dEccentricity2, dEccentricity3, emin;
        double m_dGussetWidth, Lb, Lf, dDistanceBoltsFromCenter;



		/// <summary>
		/// Each case-name array starts with one element, so the case loops have a length of 1
		/// unless the arrays are reassigned. Defaults are metric design, thread condition N and RTF
		/// detailed reports.
		/// </summary>
		public TripleGussetDesign()
		{
            m_sCaseName1 = new string[1];
            m_sCaseName2 = new string[1];
            m_sCaseName3 = new string[1];
            m_DesignSystem = DesignSystem.Metric;
            m_BoltThreadCondition = eBoltThreadCondition.N;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_dGussetLengthAtColumn = 0;

            dEccentricity1 = 0;
            dEccentricity2 = 0;
            dEccentricity3 = 0;
            emin = 0;
            m_dGussetWidth = 0;
            Lb = 0;
            Lf = 0;
            dDistanceBoltsFromCenter = 0;
        }
        ~TripleGussetDesign()
        {
        }

        #region INodeStressAppModule Members

        /// <summary>
        /// The host joint this module works on. It is stored as given, and every page, report and
        /// check reads it.
        /// </summary>
        public AstSTEELAUTOMATIONLib.StressModuleJoint Joint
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

        /// <summary>
        /// Fixed module name reported to the host.
        /// </summary>
        public string ModuleName
        {
            get
            {
                return "NA Design";
            }
        }

        /// <summary>
        /// The getter always returns the same text, and the setter ignores the value it is given.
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
        /// Always tells the host the design engine can run.
        /// </summary>
        public bool DesignEngineAvailable()
        {
            return true;
        }

        /// <summary>
        /// Export is not supported: this returns a major error, matching bExportAvailable = false
        /// in GetProcessingModes.
        /// </summary>
        public AstSTEELAUTOMATIONLib.eJointStatus ExportJoint()
        {
            return AstSTEELAUTOMATIONLib.eJointStatus.eJointMajorError;
        }

        /// <summary>
        /// Disposes the pages built by GetUserPages and GetUserSettingsPages. Setting the fields to
        /// null makes a second call do nothing.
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
        /// Disposes only the page built by GetUserTorsorsPage and clears the field so repeated
        /// calls are harmless.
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
        /// Reports a fixed feature name and always succeeds.
        /// </summary>
        public bool GetFeatureName(ref string FeatureName)
        {
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }

        public void InvalidFeature(int reserved)
        {
        }

        /// <summary>
        /// Returns an empty name because import and export are both turned off in
        /// GetProcessingModes.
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
        /// The quick report is always the .txt file. For the detailed report, the joint's
        /// ReportFormat data is read, falling back to the C0_JointDesignReportFormat default. A
        /// value of 0 gives RTF and any other value gives HTML. For example, ReportFormat 1 returns
        /// the output name plus ".html". The chosen format is also stored, so the next CheckJoint
        /// or PresizeJoint writes its detailed report in that same format.
        /// </summary>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            if (bQuickReportFilename) return m_joint.GetModuleOutputFileName(this) + ".txt";

            int nSetDetailedREportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nSetDetailedREportFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
                return m_joint.GetModuleOutputFileName(this) + ".rtf";
            }
            m_DetailedReportFormat = eDetailedReportFormat.HTML;
            return m_joint.GetModuleOutputFileName(this) + ".html";
        }

        /// <summary>
        /// Check and presize are offered, import and export are not. Load cases are offered only
        /// when the joint's AutomaticValues module data equals 0.
        /// </summary>
        public void GetProcessingModes
            (
            out bool bCheckAvailable,
            out bool bPresizeAvailable,
            out bool bImportAvailable,
            out bool bExportAvailable,
            out bool bUseLoadCasesAvailable
            )
        {
            bCheckAvailable = true;
            bPresizeAvailable = true;
            bImportAvailable = false;
            bExportAvailable = false;
            bUseLoadCasesAvailable = ((int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues")) == 0;
        }

        /// <summary>
        /// Builds the torsor dialog bound to this module and gives the host a rule page with the
        /// dialog's window handle. Reading Handle makes the form create its window.
        /// </summary>
        public void GetUserPages
            (
                 AstSTEELAUTOMATIONLib.RulePageArray pagesRet,
                 AstSTEELAUTOMATIONLib.PropertySheetData pPropSheetData
            )
        {
            m_pTorsorsPage = new TorsorsDlg(false, false);
            m_pTorsorsPage.setJoint(this);

            AstSTEELAUTOMATIONLib.RulePage PageTorsor = m_joint.CreateRulePage();
            PageTorsor.title = 88136;
            PageTorsor.hWnd = (int)m_pTorsorsPage.Handle;
            pagesRet.Add(PageTorsor);
        }

        /// <summary>
        /// Builds the settings dialog and hands its window handle to the host. The sheet prompt and
        /// the page title use the same numeric id.
        /// </summary>
        public void GetUserSettingsPages
            (
                    AstSTEELAUTOMATIONLib.RulePageArray pagesSettingsRet,
                    AstSTEELAUTOMATIONLib.PropertySheetData pPropSheetData
            )
        {
            pPropSheetData.SheetPrompt = 88140;

            m_pSettingsPage = new NAStandardDlg(false);
            m_pSettingsPage.setJoint(this);

            AstSTEELAUTOMATIONLib.RulePage PageSettings = m_joint.CreateRulePage();
            PageSettings.title = 88140;
            PageSettings.hWnd = (int)m_pSettingsPage.Handle;
            pagesSettingsRet.Add(PageSettings);
        }

        /// <summary>
        /// Fills the page supplied by the host with the window handle of a new simple torsor
        /// dialog.
        /// </summary>
        public void GetUserTorsorsPage(AstSTEELAUTOMATIONLib.RulePage pageRet)
        {
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false, false);
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
        }

        /// <summary>
        /// Import is not supported, so this always reports a major error.
        /// </summary>
        public AstSTEELAUTOMATIONLib.eJointStatus ImportJoint()
        {
            return AstSTEELAUTOMATIONLib.eJointStatus.eJointMajorError;
        }

        /// <summary>
        /// Checks the joint as it stands. Each per-diagonal and column check returns a status that
        /// is merged with |=, so flags raised by any check or load case carry through to the final
        /// result.
        /// </summary>
        public AstSTEELAUTOMATIONLib.eJointStatus CheckJoint()
        {
            AstSTEELAUTOMATIONLib.eJointStatus nJointStatus = AstSTEELAUTOMATIONLib.eJointStatus.eJointMajorError;
            bool bWithCaseNames;
            // Must run before the loop, because the loop bounds come from the case-name arrays.
            // The out flag decides whether per-case chapters are written.
            setDefaultValues(true, out bWithCaseNames);

            JointDesignReport JDReport = new JointDesignReport(new UnitsManager(((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).Units));
            JDReport.Name = Prompts.Instance["TripleGusset_ReportTitle"];
            setInputBeamData(JDReport);
            try
            {
                // A failure while adding the joint picture does not stop the check; the report
                // simply has no picture.
                AddJointPicture(JDReport);
            }
            catch (Exception exc1)
            {
            }
            JointFillerData fillerData = new JointFillerData();
            // Copies the joint parameters into fillerData, which every following step reads.
            readFillerData(ref fillerData);

            RectangularBoltPattern boltPattern1, boltPattern2, boltPattern3;
            // One pattern per diagonal, read from input objects 1 to 3. A pattern with no rows or
            // columns stands for a welded diagonal.
            getBoltPattern(fillerData, out boltPattern1, 1);
            getBoltPattern(fillerData, out boltPattern2, 2);
            getBoltPattern(fillerData, out boltPattern3, 3);

            nJointStatus = AstSTEELAUTOMATIONLib.eJointStatus.eJointOK;
            // Runs once, before any load case. It takes fillerData by reference, so the checks
            // below see whatever it stores there.
            computeGussetEdgeForce(ref fillerData, boltPattern1, boltPattern2, boltPattern3);
            // The loop stops at the shortest case-name array. For example, lengths 3, 3 and 2 give
            // two cases.
            for (int i = 0; i < Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length); i++)
            {
                // Joins the case names without repeats. A, A, B gives "A-B"; A, B, A gives "A-B";
                // A, B, C gives "A-B-C"; A, A, A gives "A".
                if (bWithCaseNames)
                {
                    string sCaseNames = m_sCaseName1[i];
                    if (sCaseNames != m_sCaseName2[i])
                        sCaseNames = sCaseNames + "-" + m_sCaseName2[i];
                    if (m_sCaseName1[i] != m_sCaseName3[i] && m_sCaseName2[i] != m_sCaseName3[i])
                        sCaseNames = sCaseNames + "-" + m_sCaseName3[i];
                    JDReport.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], sCaseNames));
                }
                // Both counts nonzero means a bolted diagonal: the bolts are checked, then the
                // brace and gusset. Otherwise the brace and gusset are checked, then the weld at
                // the brace. The same rule repeats for diagonals 2 and 3.
                if (boltPattern1.nv != 0 && boltPattern1.nh != 0)
                {
                    nJointStatus |= checkBolts(fillerData, JDReport, boltPattern1, i, 1);
                    nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern1, i, 1);
                }
                else
                {
                    nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern1, i, 1);
                    nJointStatus |= checkWeldAtBrace(fillerData, JDReport, boltPattern1, i, 1);
                }
                if (boltPattern2.nv != 0 && boltPattern2.nh != 0)
                {
                    nJointStatus |= checkBolts(fillerData, JDReport, boltPattern2, i, 2);
                    nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern2, i, 2);
                }
                else
                {
                    nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern2, i, 2);
                    nJointStatus |= checkWeldAtBrace(fillerData, JDReport, boltPattern2, i, 2);
                }
                if (boltPattern3.nv != 0 && boltPattern3.nh != 0)
                {
                    nJointStatus |= checkBolts(fillerData, JDReport, boltPattern3, i, 3);
                    nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern3, i, 3);
                }
                else
                {
                    nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern3, i, 3);
                    nJointStatus |= checkWeldAtBrace(fillerData, JDReport, boltPattern3, i, 3);
                }

                RectangularBoltPattern boltPatternOnColumn;
                double dVgi, dHgi;
                // A nCreateEndPlatePg9 of 0 means no column plate. In that case only connection
                // type 1 gets a weld-on-column check.
                if (fillerData.nCreateEndPlatePg9 == 0)
                {
                    if (1 == fillerData.nBGConnectionType)
                    {
                        JDReport.AddChapter(Prompts.Instance["JCheck_WeldOnColumnGusset"]);
                        nJointStatus |= checkWeldOnColumn(fillerData, JDReport, i);
                    }
                }
                else
                {	//sunt sudate
                    // Starts as an empty pattern. Only the bolted-plate branch (value 2) replaces
                    // it, so the welded-plate branch and the gusset checks below work on the empty
                    // pattern.
                    JDReport.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);
                    boltPatternOnColumn = new RectangularBoltPattern(m_DesignSystem, 0, 0, 0, 2);
                    if (fillerData.nCreateEndPlatePg9 == 2)
                    {
                        // Also returns dVgi and dHgi, which are passed straight to the bolt check
                        // on the column.
                        getBoltPatternOnColumn_PlateConnection(ref fillerData, out boltPatternOnColumn, false, out dVgi, out dHgi);
                        nJointStatus |= checkBoltsOnColumn(fillerData, JDReport, boltPatternOnColumn, dVgi, dHgi, 0, i);
                        nJointStatus |= checkPlateOnColumn(fillerData, JDReport, boltPatternOnColumn, false, i);
                    }
                    else
                    {
                        // Any nonzero value other than 2 is handled as a plate welded to the
                        // column: the weld is checked, then the plate with an empty pattern.
                        nJointStatus |= checkWeldOnColumn(fillerData, JDReport, i);
                        nJointStatus |= checkPlateOnColumn(fillerData, JDReport, new RectangularBoltPattern(m_DesignSystem, 0, 0, 0, 2), true, i);
                    }
                    // Connection types 1 and 3 also check the gusset weld and the plate. The last
                    // argument is true unless the plate is bolted (value 2).
                    if (1 == fillerData.nBGConnectionType || 3 == fillerData.nBGConnectionType)
                    {
                        JDReport.AddChapter(Prompts.Instance["JCheck_ColumnGuss2"]);
                        nJointStatus |= checkWeldOnGusset(fillerData, JDReport, boltPatternOnColumn, i);
                        nJointStatus |= checkPlateOnColumn(fillerData, JDReport, boltPatternOnColumn, 2 != fillerData.nCreateEndPlatePg9, i);
                    }
                }
                // Connection types 2 and 3 check the extended gusset bolts on the column, whatever
                // the end-plate setting.
                if (2 == fillerData.nBGConnectionType || 3 == fillerData.nBGConnectionType)
                {	//extended gusset
                    getBoltPatternOnColumn(fillerData, out boltPatternOnColumn);
                    nJointStatus |= checkBoltsExtendedOnColumn(fillerData, JDReport, boltPatternOnColumn, i);
                }
            }

            // Runs after all load cases: the capacity parameters are stored on the joint, and the
            // capacity is then added to the report before it is written.
            Utils.SetParametersConnectionCapacity(m_joint, this, JDReport);

            setConnectionCappacity(JDReport);
            JDReport.SetSupportMathMl(true);
            // The short .txt report is always written. The detailed report goes to .rtf or .html
            // depending on m_DetailedReportFormat.
            JDReport.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                JDReport.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            else
                JDReport.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            return nJointStatus;
        }

        /// <summary>
        /// Resizes the joint. At least four input objects are required, because getBoltPattern
        /// reads indices 0 to 3: the column and three diagonals.
        /// </summary>
        public AstSTEELAUTOMATIONLib.eJointStatus PresizeJoint()
        {
            AstSTEELAUTOMATIONLib.eJointStatus nJointStatus = AstSTEELAUTOMATIONLib.eJointStatus.eJointMajorError;
            if (Joint.InputObjects.Count < 4)
                return AstSTEELAUTOMATIONLib.eJointStatus.eJointMajorError;
            bool bWithCaseNames;
            // Called with false here, unlike CheckJoint.
            setDefaultValues(false, out bWithCaseNames);
            JointFillerData fillerData = new JointFillerData();
            readFillerData(ref fillerData);
            // Runs after readFillerData, so the situation values for bolt diameter and diagonal
            // distances replace the ones just read.
            setSituationPresizeValues(ref fillerData);

            RectangularBoltPattern boltPattern1, boltPattern2, boltPattern3;
            getBoltPattern(fillerData, out boltPattern1, 1);
            getBoltPattern(fillerData, out boltPattern2, 2);
            getBoltPattern(fillerData, out boltPattern3, 3);
            // The patterns and edge forces are built once, before the loop. Changes that
            // presizeBolts makes to a pattern by reference carry into later cases and passes.
            computeGussetEdgeForce(ref fillerData, boltPattern1, boltPattern2, boltPattern3);

            m_bRedoAllChecking = false;
            do
            {
                m_bRedoAllChecking = false;
                // Every pass starts from OK and builds a new report, so only the last pass's
                // status and report remain.
                nJointStatus = AstSTEELAUTOMATIONLib.eJointStatus.eJointOK;
                JointDesignReport JDReport = new JointDesignReport(new UnitsManager(((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).Units));
                JDReport.Name = Prompts.Instance["TripleGusset_ReportTitle"];
                setInputBeamData(JDReport);
                try
                {
                    AddJointPicture(JDReport);
                }
                catch (Exception exc1)
                {
                }
                // Here the bound and the chapter title use only the first two case-name arrays.
                // For example, names A and B give "A-B".
                for (int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
                {
                    if (bWithCaseNames)
                    {
                        string sCaseNames = m_sCaseName1[i];
                        if (sCaseNames != m_sCaseName2[i])
                            sCaseNames = sCaseNames + "-" + m_sCaseName2[i];
                        JDReport.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], sCaseNames));
                    }
                    if (boltPattern1.nv != 0 && boltPattern1.nh != 0)
                    {
                        // presizeBolts can change both fillerData and the pattern.
                        // checkBraceAndGusset on the next line then uses the updated pattern.
                        nJointStatus |= presizeBolts(ref fillerData, JDReport, ref boltPattern1, i, 1);
                        nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern1, i, 1);
                    }
                    else
                    {
                        nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern1, i, 1);
                        nJointStatus |= presizeWeldAtBrace(ref fillerData, JDReport, boltPattern1, i, 1);
                    }

                    if (boltPattern2.nv != 0 && boltPattern2.nh != 0)
                    {
                        nJointStatus |= presizeBolts(ref fillerData, JDReport, ref boltPattern2, i, 2);
                        nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern2, i, 2);
                    }
                    else
                    {
                        nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern2, i, 2);
                        nJointStatus |= presizeWeldAtBrace(ref fillerData, JDReport, boltPattern2, i, 2);
                    }

                    if (boltPattern3.nv != 0 && boltPattern3.nh != 0)
                    {
                        nJointStatus |= presizeBolts(ref fillerData, JDReport, ref boltPattern3, i, 3);
                        nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern3, i, 3);
                    }
                    else
                    {
                        nJointStatus |= checkBraceAndGusset(fillerData, JDReport, boltPattern3, i, 3);
                        nJointStatus |= presizeWeldAtBrace(ref fillerData, JDReport, boltPattern3, i, 3);
                    }

                    if (fillerData.nCreateEndPlatePg9 == 0)
                    {
                        if (1 == fillerData.nBGConnectionType)
                        {
                            nJointStatus |= presizeWeldOnColumn(ref fillerData, JDReport, false, i);
                        }
                    }
                    else
                    {	//sunt sudate
                        // Empty unless the plate is bolted (value 2), in which case it is replaced
                        // before the gusset presize below uses it.
                        RectangularBoltPattern boltPatternOnColumn
                            = new RectangularBoltPattern(m_DesignSystem, 0, 0, 0, 2);
                        if (2 == fillerData.nCreateEndPlatePg9)
                        {
                            double dVgi, dHgi;
                            getBoltPatternOnColumn_PlateConnection(ref fillerData, out boltPatternOnColumn, false, out dVgi, out dHgi);
                            // Can update the pattern and the dVgi and dHgi values in place before
                            // the plate check reads them.
                            nJointStatus |= presizeBoltsOnColumn(ref fillerData, JDReport, ref boltPatternOnColumn, ref dVgi, ref dHgi, i);
                            nJointStatus |= checkPlateOnColumn(fillerData, JDReport, boltPatternOnColumn, false, i);
                        }
                        else
                        {
                            // Welded column plate: the true argument makes presizeWeldOnColumn
                            // take the plate path, which differs from the no-plate call above.
                            nJointStatus |= presizeWeldOnColumn(ref fillerData, JDReport, true, i);
                            nJointStatus |= checkPlateOnColumn(fillerData, JDReport, new RectangularBoltPattern(m_DesignSystem, 0, 0, 0, 2), true, i);
                        }
                        if (1 == fillerData.nBGConnectionType ||
                            3 == fillerData.nBGConnectionType)
                        {	//EP/Sudura
                            // Takes the column pattern by reference, so the following plate check
                            // sees any change it makes.
                            nJointStatus |= presizeWeldOnGusset(ref fillerData, JDReport, ref boltPatternOnColumn, i);
                            nJointStatus |= checkPlateOnColumn(fillerData, JDReport, boltPatternOnColumn, 2 != fillerData.nCreateEndPlatePg9, i);
                        }
                    }
                    if (2 == fillerData.nBGConnectionType ||
                        3 == fillerData.nBGConnectionType)
                    {
                        RectangularBoltPattern boltPatternOnColumn;
                        //extended gusset
                        getBoltPatternOnColumn(fillerData, out boltPatternOnColumn);
                        // Extended gusset bolts for connection types 2 and 3, checked against a
                        // pattern rebuilt from fillerData.
                        nJointStatus |= presizeBoltsExtendedOnColumn(fillerData, JDReport, boltPatternOnColumn, i);
                    }
                }

                // Every pass writes to the same file names, so the files left on disk come from
                // the last pass.
                Utils.SetParametersConnectionCapacity(m_joint, this, JDReport);

                setConnectionCappacity(JDReport);
                JDReport.SetSupportMathMl(true);
                JDReport.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
                if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                    JDReport.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
                else
                    JDReport.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

            }  //repar greselile beam si iar fac calcule
            while (m_bRedoAllChecking);

            return nJointStatus;
        }


        /// <summary>
        /// Gives the host the names of the joint parameters this module reads. The array is
        /// returned through the ref parameter.
        /// </summary>
        public void GetUsedParameters(ref System.Array pUsedParams)
        {
            string[] usedParams = new string[]{	
                                "PlateThickness",
                                "Dist2Diag1",
                                "Dist2Diag2",
                                "Dist2Diag3",
                                "Shape",
                                "GussetPlCentered",
                                //gusset diagonal1:
								"GDDiameter",
                                "GDNoLinesDiag1",
                                "GDNoColumnsDiag1",
                                "GDNoLinesDiag2",
                                "GDNoColumnsDiag2",
                                "GDNoLinesDiag3",
                                "GDNoColumnsDiag3",
                                "DistBoltDiag1",
                                "IntermedDistLines1",
                                "DistBoltGusset1",
                                "EdgeDist1",
                                "IntermedDistCols1",
                                "DistBoltDiag2",
                                "IntermedDistLines2",
                                "DistBoltGusse2",
                                "EdgeDist2",
                                "IntermedDistCols2",
                                "DistBoltDiag3",
                                "IntermedDistLines3",
                                "DistBoltGusse3",
                                "EdgeDist3",
                                "IntermedDistCols3",
                                "Projection1",
                                "Projection2",
                                "Projection3",
                                "Projection4",
                                "ParallelGussetPlate",
                                "Projection5",
                                "Projection6",
                                "BeamGussetWeldTh",
                                "Diag2GussetWeldTh",
                                "Diag1GussetWeldTh",
                                "Diag1GussetWeldLocation",
                                "Diag1WeldLength",
                                "Diag3GussetWeldTh",
                                "Diag3GussetWeldLocation",
                                "Diag3WeldLength",
                                "BGConnectionType",
                                "BGDiameter",
                                "BoltsInGroup1Along",
                                "Dist4Gr1",
                                "BoltsInGroup2Along",
                                "Dist4Gr2",
                                "BoltsPositionAlong",
                                "DistBtwGroups",
                                "DistGussetBoltAlong",
                                "CreateBoltsInside",
                                "Trusquinage",
                                "NoBoltsAcross",
                                "DistBtwBoltsAcross", //numai colt
                                "CreateEndPlatePg9",
                                "ThicknessPg9",
                                "WidthLayoutPg9",
                                "WidthPg9",
                                "WidthOffset1Pg9",
                                "WidthOffset2Pg9",
                                "HeightLayoutPg9",
                                "HeightPg9",
                                "HeightOffset1Pg9",
                                "HeightOffset2Pg9",
                                "BoltLayout",
                                "BoltsOnGaugeLine",
                                "Gauge",
                                "EdgeDistance1",
                                "EdgeDistance2",
                                "Offset1",
                                "NumberOfBolts",
                                "IntermediateDistance",
                                "EdgeDistance3",
                                "EdgeDistance4",
                                "Offset2",
                                "BoltsDiameter",
                                "SlottedParts",
                                "SlotDirection",
                                "SlotOffset",
                                "SlotLength",
                                "Thickness",
                                "Stiffener",

                            };

            pUsedParams = usedParams;
        }


        /// <summary>
        /// Marks the bolt standard, material, set, diameter and the three diagonal distances as
        /// situation parameters. It then reads the diameter, falling back to the C401_Diameter
        /// default, and the three distances, each falling back to 20.
        /// </summary>
        private void setSituationPresizeValues(ref JointFillerData fillerData)
        {
            Utils.useSituationParameter(m_joint, "GDBoltsStandard");
            Utils.useSituationParameter(m_joint, "GDBoltsMaterial");
            Utils.useSituationParameter(m_joint, "GDBoltsSet");
            Utils.useSituationParameter(m_joint, "GDDiameter");
            Utils.useSituationParameter(m_joint, "Dist2Diag1");
            Utils.useSituationParameter(m_joint, "Dist2Diag2");
            Utils.useSituationParameter(m_joint, "Dist2Diag3");
            fillerData.dGDDiameter = (double)Utils.getJointParameter(m_joint, "GDDiameter", Utils.getDefaultDBL("C401_Diameter"));
            fillerData.dDist2Diag1 = (double)Utils.getJointParameter(m_joint, "Dist2Diag1", (double)20);
            fillerData.dDist2Diag2 = (double)Utils.getJointParameter(m_joint, "Dist2Diag2", (double)20);
            fillerData.dDist2Diag3 = (double)Utils.getJointParameter(m_joint, "Dist2Diag3", (double)20);
        }


        /// <summary>
        /// Opens the parameter dialog modally. bReadOnly is passed on to the dialog.
        /// </summary>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            TripleGussetParametersDlg conDlg = new TripleGussetParametersDlg();
            conDlg.setJoint(this, bReadOnly);
            conDlg.ShowDialog();
        }

        #endregion

        #region

        /// <summary>
        /// Formatter used to insert case names into the LoadingCaseName prompt.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get { return m_UnitFormattableString; }
        }

        #endregion

        #region INodeStressAppAutoConnection Members

        /// <summary>
        /// Value the host reads and writes. It is kept in m_nRecalculateSimpleMaxTorsor and not
        /// used anywhere else here.
        /// </summary>
        public int RecalculateSimpleMaxTorsor
        {
            get { return m_nRecalculateSimpleMaxTorsor; }
            set { m_nRecalculateSimpleMaxTorsor = value; }
        }

        #endregion

        /// <summary>
        /// Builds the bolt pattern for diagonal 1, 2 or any other index, which counts as 3, using
        /// input object 0 as the column. Row gaps are: the distance to the diagonal end, the
        /// spacing between lines, then the distance to the gusset, so n lines need n + 1 entries.
        /// Column gaps are: the edge distance, the spacing, then whatever width remains. Both hole
        /// entries are round, sized as diameter plus tolerance with no offset; for example, a
        /// diameter of 20 with a tolerance of 2 gives 22 in both directions.
        /// </summary>
        private void getBoltPattern(JointFillerData fillerData, out RectangularBoltPattern BoltPattern, int nDiagIndex)
        {
            AstSTEELAUTOMATIONLib.IBeam BeamCol = (AstSTEELAUTOMATIONLib.IBeam)
                                    (((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects[0]);
            AstSTEELAUTOMATIONLib.IBeam BeamDiag;
            int nGDNoLinesDiag, nGDNoColumnsDiag;
            double dDistBoltDiag, dEdgeDist, dIntermedDistLines, dIntermedDistColumns, dDistBoltGusset;
            if (1 == nDiagIndex)
            {
                BeamDiag = (AstSTEELAUTOMATIONLib.IBeam)
                                    (((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects[1]);
                nGDNoLinesDiag = fillerData.nGDNoLinesDiag1;
                nGDNoColumnsDiag = fillerData.nGDNoColumnsDiag1;
                dDistBoltDiag = fillerData.dDistBoltDiag1;
                dEdgeDist = fillerData.dEdgeDist1;
                dIntermedDistLines = fillerData.dIntermedDistLines1;
                dIntermedDistColumns = fillerData.dIntermedDistCols1;
                dDistBoltGusset = fillerData.dDistBoltGusset1;
            }
            else if (2 == nDiagIndex)
            {
                BeamDiag = (AstSTEELAUTOMATIONLib.IBeam)
                                    (((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects[2]);
                nGDNoLinesDiag = fillerData.nGDNoLinesDiag2;
                nGDNoColumnsDiag = fillerData.nGDNoColumnsDiag2;
                dDistBoltDiag = fillerData.dDistBoltDiag2;
                dEdgeDist = fillerData.dEdgeDist2;
                dIntermedDistLines = fillerData.dIntermedDistLines2;
                dIntermedDistColumns = fillerData.dIntermedDistCols2;
                dDistBoltGusset = fillerData.dDistBoltGusset2;
            }
            else
            {
                BeamDiag = (AstSTEELAUTOMATIONLib.IBeam)
                                    (((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects[3]);
                nGDNoLinesDiag = fillerData.nGDNoLinesDiag3;
                nGDNoColumnsDiag = fillerData.nGDNoColumnsDiag3;
                dDistBoltDiag = fillerData.dDistBoltDiag3;
                dEdgeDist = fillerData.dEdgeDist3;
                dIntermedDistLines = fillerData.dIntermedDistLines3;
                dIntermedDistColumns = fillerData.dIntermedDistCols3;
                dDistBoltGusset = fillerData.dDistBoltGusset3;
            }

            // No lines or no columns yields an empty pattern that still carries the diameter.
            // CheckJoint and PresizeJoint treat such a pattern as a welded diagonal.
            if (0 == nGDNoLinesDiag || 0 == nGDNoColumnsDiag)
            {
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, fillerData.dGDDiameter, 2);
                return;
            }
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nGDNoLinesDiag, nGDNoColumnsDiag,
                fillerData.dGDDiameter, 2);
            BoltPattern.IntermedDistRows[0] = dDistBoltDiag;
            int i;
            for (i = 1; i < nGDNoLinesDiag; i++) BoltPattern.IntermedDistRows[i] = dIntermedDistLines;
            BoltPattern.IntermedDistRows[nGDNoLinesDiag] = dDistBoltGusset;

            bool bIsMainBeamRotated;
            // Whether the diagonal is rotated relative to the column decides whether the width
            // comes from the profile's tcw or bcw value.
            Utils.isMainBeamRotated(BeamDiag, BeamCol, out bIsMainBeamRotated, true);
            double dPlateThickness = 0;
            if (bIsMainBeamRotated) dPlateThickness = BeamDiag.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.tcw);
            else dPlateThickness = BeamDiag.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.bcw);
            BoltPattern.IntermedDistCols[0] = dEdgeDist;
            for (i = 1; i < nGDNoColumnsDiag; i++)
                BoltPattern.IntermedDistCols[i] = dIntermedDistColumns;
            // The last gap closes the width. For example, width 200, edge 40 and 3 columns at
            // spacing 60 give gaps of 40, 60, 60 and 200 - 40 - 2*60 = 40.
            BoltPattern.IntermedDistCols[nGDNoColumnsDiag] = dPlateThickness - dEdgeDist - (nGDNoColumnsDiag - 1) * dIntermedDistColumns;

            //facem gaurile ca fiind circulare
            double dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");
            for (int i1 = 0; i1 < 2; i1++)
            {
                // Both hole entries get the same size horizontally and vertically, which makes
                // every hole round.
                BoltPattern.Hole.HorizLength[i1] = fillerData.dGDDiameter + dHoleTolerance;
                BoltPattern.Hole.VertLength[i1] = fillerData.dGDDiameter + dHoleTolerance;
                BoltPattern.Hole.HorizOffset[i1] = 0;
                BoltPattern.Hole.VertOffset[i1] = 0;
            }
        }

    }
}
