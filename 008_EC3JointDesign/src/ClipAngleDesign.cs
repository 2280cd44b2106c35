/*
 * Checks a clip angle joint between a main beam and a secondary beam with the host's Eurocode 3
 * bolt, weld, shear and coping checks, and writes a short text report plus a detailed RTF or HTML
 * report. The host calls CheckJoint. It reads load cases and materials (setDefaultValues) and
 * joint parameters (readFillerData), then derives cope sizes, the angle length and one bolt
 * pattern per beam. It then runs every applicable check for every load case. Derived geometry
 * lives in shared fields, so the order matters: getAngleData must set the leg lengths before
 * readFillerData and the secondary pattern use them, and setInputBeamData must create the unit
 * formatter before load-case titles are formatted. The other interface members report fixed
 * capabilities or create and dispose the host's property-sheet dialogs.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;

using System.Drawing;
using System.Drawing.Imaging;

namespace EC3JointDesign
{
    /// <summary>
    /// Clip Angle joint design module.
    /// </summary>
	[Guid("7EABA52E-56B2-4298-BDFD-805446DB4926")]
	[ComVisible(true)]
	public class ClipAngleDesign : INodeStressAppModule, INodeStressAppModuleExtension
    {
        #region structures

        /// <summary>
        /// Joint settings that readFillerData fills once per check. The struct is passed by value
        /// to the geometry and check methods, so a method that changes a field changes only its own
        /// copy.
        /// </summary>
        private struct JointFillerData
        {
            public double dHoleTolerance;
            public double dBoltDiameter;
            public string sBoltsStandard;
            public string sBoltsMaterial;
            /// <summary>
            /// Gap that is subtracted from the cope lengths and the secondary weld legs. It is
            /// added to the secondary back mark when HorizSetOutSec is 1, and is negated to give
            /// the left offset on the secondary beam.
            /// </summary>
            public double dCutBack;
            /// <summary>
            /// Main back mark. Unless HorizSetOutMain is 0, readFillerData reduces it by the
            /// secondary web thickness and halves it.
            /// </summary>
            public double dHorizEdgeDistStart;
            public int nHorizNoBolts;
            public double dHorizIntermedDist;
            public double dHorizEdgeDistStartSec;
            public int nHorizNoBoltsSec;
            public double dHorizIntermedDistSec;
            public double dGr1VertStartDist;
            public double dGr2VertStartDist;
            public int nGr1NoLines;
            /// <summary>
            /// Values 1 and 2 lengthen the angle by half a vertical spacing per non-empty group.
            /// Value 3 drops one Gr1 line from the main pattern only, and value 4 drops one from
            /// the secondary pattern only.
            /// </summary>
            public int nBoltStagger;
            public double dGr1VertIntermedDist;
            public int nGr2NoLines;
            public double dGr2VertIntermedDist;
            public double dVertEdgeDistEnd;
            /// <summary>
            /// Derived, not read: what is left of the main leg plus clearance after the back mark
            /// and the horizontal spacings.
            /// </summary>
            public double dHorizEdgeDistEnd;
            /// <summary>
            /// 0 outer, 1 inner, 2 center, as interpreted by getBoltRowsStartDistOffsetToBeam for
            /// both beams.
            /// </summary>
            public int nVertLayout;
            public double dVertSetOutDist;
            /// <summary>
            /// 0 makes the secondary bolt check use the forces projected at the main beam; any
            /// other value uses the raw forces.
            /// </summary>
            public int nBoltsAlignment;
            /// <summary>
            /// Value 1 slots hole entry 1, value 2 slots entry 0, and value 3 slots both. Other
            /// values leave both holes round. The secondary fields follow the same scheme on their
            /// own pattern.
            /// </summary>
            public int nSlottedPart;
            public int nSlotDirection;
            public double dSlotOffset;
            public double dSlotLength;
            public int nSecSlottedPart;
            public int nSecSlotDirection;
            public double dSecSlotOffset;
            public double dSecSlotLength;
            /// <summary>
            /// Only 0 and 1 can keep a top cope. computeCopeData clears the cope for any other
            /// value, and also clears it for 0 unless both beams count as rotated. The bottom cope
            /// follows the same rules.
            /// </summary>
            public int nTopCope;
            public int nBottomCope;
            /// <summary>
            /// Length settings 1 and 2 adjust the read cope length by main-beam geometry; other
            /// values keep the read length.
            /// </summary>
            public int nTopCopeSetting4Length;
            /// <summary>
            /// Depth settings 0, 1 and 3 change the read depth only when both beams count as
            /// rotated; other values keep it.
            /// </summary>
            public int nTopCopeSetting4Depth;
            public int nBottomCopeSetting4Length;
            public int nBottomCopeSetting4Depth;
            /// <summary>
            /// 0 bolts both legs, 1 welds the main leg, 2 welds the secondary leg, 3 welds both. A
            /// welded leg gets a null bolt pattern.
            /// </summary>
            public int nWeldedAt;
            /// <summary>
            /// 0 makes every check count two identical angles; any other value counts one.
            /// </summary>
            public int nNoAngles;
            public double dWeldThicknessMain;
            public double dWeldThicknessSec;
        }

        #endregion

        #region constants
        /// <summary>
        /// Win32 LoadLibraryEx flag that maps the module only for resource access, without running
        /// its code.
        /// </summary>
        const int LOAD_LIBRARY_AS_DATAFILE = 2;
		#endregion

		/// <summary>
		/// Created by setInputBeamData and read through GenericString; it stays null until then.
		/// </summary>
		private UnitFormattableString m_UnitFormattableString = null;
		/// <summary>
		/// Host joint. InputObjects[0] is treated as the main beam and InputObjects[1] as the
		/// secondary beam throughout.
		/// </summary>
		private StressModuleJoint m_joint = null;

        private DesignSystem m_DesignSystem;
        private TorsorsDlg m_pTorsorsPage;
        private SimpleTorsorsDlg m_SimpleTorsorsPage;
        private SettingsDlg m_SettingsPage;
        private eBoltThreadCondition m_BoltThreadCondition;
        private eDetailedReportFormat m_DetailedReportFormat;
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// Parallel per-load-case arrays: case names, raw axial and shear forces, and their
        /// projections at the main beam. setDefaultValues sizes them all to the case count.
        /// </summary>
        private string[] m_sCaseName;
        private double[] m_dfV, m_dfN, m_dfV_proj, m_dfN_proj;
        private Material m_MainBeamMaterial;
        private Material m_SecBeamMaterial;
        private Material m_AngleMaterial;
        /// <summary>
        /// Cope sizes set by computeCopeData. checkCopedBeamStrength may zero them again. The
        /// secondary-side geometry and checks read them.
        /// </summary>
        private double m_dfTopCopeLength;
        private double m_dfTopCopeDepth;
        private double m_dfBottomCopeLength;
        private double m_dfBottomCopeDepth;
        /// <summary>
        /// Thickness and leg lengths come from getAngleData; m_dfAngleLength comes from
        /// computeAngleLength.
        /// </summary>
        private double m_dfAngleThickness;
        private double m_dfAngleLength;
        private double m_dfLegLengthOnMain;
        private double m_dfLegLengthOnSec;

        /// <summary>
        /// These one-element arrays and metric defaults hold only until setDefaultValues replaces
        /// them at the start of a check.
        /// </summary>
        public ClipAngleDesign()
        {
            //Initialize the variables
            #region 
            m_DesignSystem = DesignSystem.Metric;
            m_nRecalculateSimpleMaxTorsor = 0;
            m_sCaseName = new string[1];
            m_dfV = new double[1];
            m_dfN = new double[1];
            m_dfV_proj = new double[1];
            m_dfN_proj = new double[1];
            m_dfTopCopeLength = 0.0;
            m_dfTopCopeDepth = 0.0;
            m_dfBottomCopeLength = 0.0;
            m_dfBottomCopeDepth = 0.0;
            m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            #endregion
        }

        ~ClipAngleDesign()
        {
        }

        #region DLL Import functions

        /// <summary>
        /// Used by AddJointPicture to open the host's bitmap module as data.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern IntPtr LoadLibraryEx(
        string lpFileName,
        IntPtr hFile,
        uint dwFlags);

        /// <summary>
        /// Releases the handle that LoadLibraryEx returned.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern bool FreeLibrary(
        IntPtr hModule);

        #endregion

        #region INodeStressAppModule Members

        /// <summary>
        /// The host must set this before calling any member that reads m_joint, which covers nearly
        /// every method below.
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

        public string ModuleName
        {
            get
            {
                return "EC3 Design";
            }
        }

        /// <summary>
        /// The getter returns a fixed text, and the setter discards any value given.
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
        /// Always reports the engine as available; no resource or licence lookup happens here.
        /// </summary>
        public bool DesignEngineAvailable()
		{
            return true;
		}

        /// <summary>
        /// Export is switched off in GetProcessingModes, so this only returns NOT_DESIGNED.
        /// </summary>
        public eJointStatus ExportJoint()
		{
			return eJointStatus.NOT_DESIGNED;
		}

        /// <summary>
        /// Releases the dialogs created by GetUserPages and GetUserSettingsPages. Nulling the
        /// fields makes a repeated call do nothing. The simple torsors page has its own release
        /// method.
        /// </summary>
        public void FreeUserPages()
        {
            // must destroy all dynamically allocated "User Pages"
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

        /// <summary>
        /// Counterpart of GetUserTorsorsPage; a second call does nothing.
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
        /// Gives the host the feature name it checks before running this module; it always reports
        /// success.
        /// </summary>
        public bool GetFeatureName(ref string FeatureName)
        {
            FeatureName = "JOINT_DESIGN_EC3"; //feature required for checking the joint
            return true;
        }

        public void InvalidFeature(int reserved)
        {
        }

        public string GetExportName()
        {
            return "";
        }

        public string GetImportName()
        {
            return "";
        }

        /// <summary>
        /// Picks the report file the host should open. The quick report is always the .txt file.
        /// For the detailed report, a ReportFormat of 0 (default taken from
        /// C0_JointDesignReportFormat) means RTF and any other value means HTML.
        /// </summary>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            if (bQuickReportFilename)
                return m_joint.GetModuleOutputFileName(this) + ".txt";

            int cdReportFormat = (int)m_joint.getJointNSAModuleSpecificData(this, "ReportFormat", (int)Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (cdReportFormat == 0)
            {
                // Setting the format field here keeps it in step with the rule that
                // setDefaultValues applies before CheckJoint writes the files.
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
        /// Only load-case checking is offered; presizing, import and export all stay off.
        /// </summary>
        public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable,
            out bool bExportAvailable, out bool bUseLoadCasesAvailable)
        {
            bCheckAvailable = true;
            bPresizeAvailable = false;
            bImportAvailable = false;
            bExportAvailable = false;
            bUseLoadCasesAvailable = true;
        }

        /// <summary>
        /// The host receives the dialog only as a window handle cast to int. The dialog object
        /// lives in m_pTorsorsPage until FreeUserPages disposes it.
        /// </summary>
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            // allocate user page for the Simple Torsors modal sheet
            m_pTorsorsPage = new TorsorsDlg(false);
            m_pTorsorsPage.setJoint(this);
            RulePage pg = m_joint.CreateRulePage();
            pg.title = 88136;
            pg.hWnd = (int)m_pTorsorsPage.Handle;
            pagesRet.Add(pg);
        }

        /// <summary>
        /// Same pattern as GetUserPages, but for the settings dialog. It also sets the sheet
        /// prompt, and FreeUserPages releases the dialog.
        /// </summary>
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            pPropSheetData.SheetPrompt = 88140; //set the data settings
            m_SettingsPage = new SettingsDlg();
            m_SettingsPage.setJoint(this);
            RulePage pg = m_joint.CreateRulePage();
            pg.title = 88140;
            pg.hWnd = (int)m_SettingsPage.Handle;
            pagesSettingsRet.Add(pg);
        }

        /// <summary>
        /// Here the host supplies the RulePage and this method only fills in the handle.
        /// FreeUserTorsorsPage disposes the dialog.
        /// </summary>
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
        }

        /// <summary>
        /// Import is switched off in GetProcessingModes, so this only returns NOT_DESIGNED.
        /// </summary>
        public eJointStatus ImportJoint()
		{
			return eJointStatus.NOT_DESIGNED;
		}

        /// <summary>
        /// Runs the whole design and writes the reports. The status starts as NOT_DESIGNED and is
        /// returned unchanged, with no report, unless the joint has exactly two input objects.
        /// </summary>
        public eJointStatus CheckJoint()
		{
            eJointStatus bRetStatus = eJointStatus.NOT_DESIGNED;

            if (m_joint.InputObjects.Count != 2)
                return bRetStatus;

            // From here the status starts as CHECK_SUCCEEDED, and every check result is
            // OR-combined into it across all load cases.
            bRetStatus = eJointStatus.CHECK_SUCCEEDED;
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["ClipAngle_ReportTitle"];

            bool bShowLoadCaseName;
            // Must run first: it fills the load-case arrays, the design system, the three
            // materials and the angle leg lengths that every later step reads.
            setDefaultValues(true, out bShowLoadCaseName);
            // Besides adding the beam sections, this creates the unit formatter behind
            // GenericString, which the load-case titles below need.
            setInputBeamData(Report);
            // The sketch comes from the host's bitmap library; without it the report goes on without the sketch.
            try { AddJointPicture(Report); } catch (Exception) { }

            #region get joint's parameters

            // readFillerData uses m_dfLegLengthOnMain from setDefaultValues. The bolt patterns and
            // checks then need the cope fields and the angle length computed next.
            JointFillerData fillerData = new JointFillerData();
            readFillerData(ref fillerData);
            computeCopeData(fillerData);
            computeAngleLength(fillerData);

            //construct bolt pattern on main beam
            RectangularBoltPattern BoltPatternMain;
            // Null when the main leg is welded or the pattern has no lines or no columns.
            getBoltPatternOnMainBeam(fillerData, out BoltPatternMain);

            //construct bolt pattern on secondary beam
            RectangularBoltPattern BoltPatternSec;
            // Null when the secondary leg is welded or the pattern has no lines or no columns.
            getBoltPatternOnSecBeam(fillerData, out BoltPatternSec);
            #endregion

            #region design process

            //for each torsors
            for (int i = 0; i < m_sCaseName.Length; ++i)
            {
                if (bShowLoadCaseName)
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

                //check elements on main beam
                if ((fillerData.nWeldedAt == 0) || (fillerData.nWeldedAt == 2))
                {
                    bRetStatus |= checkBoltsOnMain(Report, BoltPatternMain, ref fillerData, i);	//bolts verification
                }
                else
                {
                    bRetStatus |= checkWeldOnMain(Report, fillerData, i);	//end/fillet welds verification	
                }
                bRetStatus |= checkAngleOnMain(Report, BoltPatternMain, fillerData, i);	//angle shear verification 

                //check elements on secondary beam
                if ((fillerData.nWeldedAt == 0) || (fillerData.nWeldedAt == 1))
                {
                    bRetStatus |= checkBoltsOnSecondary(Report, BoltPatternSec, ref fillerData, i);	//bolts verification
                }
                else
                {
                    bRetStatus |= checkWeldOnSecondary(Report, fillerData, i);	//end/fillet welds verification
                }
                bRetStatus |= checkAngleOnSecondary(Report, BoltPatternSec, fillerData, i);	//angle verification 
                bRetStatus |= checkBeam(Report, BoltPatternSec, fillerData, i);	//web verification 

                //coping verification
                if (!Utils.Equals(m_dfTopCopeLength, 0.0) || !Utils.Equals(m_dfBottomCopeLength, 0.0))
                {
                    bRetStatus |= checkCopedBeamStrength(Report, fillerData, i);
                }
            }

            #endregion

            Utils.SetParametersConnectionCapacity(m_joint, this, Report);

            Report.SetSupportMathMl(true);
            Report.SetSupportGreekLetters(true);
            // The short report always goes to the .txt file. The detailed format follows
            // m_DetailedReportFormat, which gives the same file names that GetLastReportFilename
            // returns.
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            else
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

            return bRetStatus;
		}
 
        public eJointStatus PresizeJoint()
		{
			return eJointStatus.NOT_DESIGNED;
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

        #endregion

        /// <summary>
        /// Returns the formatter created in setInputBeamData, or null before that call.
        /// </summary>
        private UnitFormattableString GenericString
		{
			get
			{
				return m_UnitFormattableString;
			}
		}

        #region verification tasks

        /// <summary>
        /// Bolt check for the leg on the main beam. Plate 0 is the angle. Plate 1 is the main beam:
        /// its web thickness when the main beam is rotated, otherwise its flange thickness. Plate 1
        /// gets its edge offsets from getEdgeDistancesOnMain, and plate 0 gets zero offsets. The
        /// load case's projected N and V drive the check.
        /// </summary>
        private eJointStatus checkBoltsOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, ref JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus bRetStatus;
            double[] plate_thickness = new double[2];
            double[] f_ub = new double[2];
            plate_thickness[0] = m_dfAngleThickness;
            bool bRotated;
            Utils.isMainBeamRotated((Beam)m_joint.InputObjects[0], (Beam)m_joint.InputObjects[1], out bRotated);
            if (bRotated)
            {
                plate_thickness[1] = ((Beam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_THICKNESS);
            }
            else
            {
                plate_thickness[1] = ((Beam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFILE_THICKNESS);
            }

            f_ub[0] = m_AngleMaterial.Fu;
            f_ub[1] = m_MainBeamMaterial.Fu;
            double dLeftOffset;
            double dTopOffset;
            double dBottomOffset;
            bool bColumnSituation;
            getEdgeDistancesOnMain(BoltPattern, fillerData, out dLeftOffset, out dTopOffset, out dBottomOffset, out bColumnSituation);

            BoltStrengthCheck bolt_check = new BoltStrengthCheck(EC3Joints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                BoltPattern, plate_thickness, f_ub);

            // eccentricity offset parameters
            bolt_check.BoltVerticalTopOffset[0] = 0.0;					//upper plate
            bolt_check.BoltVerticalTopOffset[1] = dTopOffset; //lower plate
            bolt_check.BoltVerticalBottomOffset[0] = 0.0;				//upper plate
            bolt_check.BoltVerticalBottomOffset[1] = dBottomOffset; //lower plate
            bolt_check.BoltHorizontalLeftOffset[0] = 0.0;				//upper plate
            bolt_check.BoltHorizontalLeftOffset[1] = dLeftOffset; //lower plate
            bolt_check.ThreadCondition = m_BoltThreadCondition;
            bolt_check.BoltStandard = fillerData.sBoltsStandard;
            bolt_check.BoltMaterial = fillerData.sBoltsMaterial;
            // nNoAngles 0 means two identical angles share the load.
            bolt_check.NumberOfIdenticalConnObjs = (fillerData.nNoAngles == 0) ? 2 : 1;
            bolt_check.SlottedHoles = fillerData.nSlottedPart;
            bolt_check.SlottedDirection = fillerData.nSlotDirection;
            bolt_check.BoltCheckingOnMain = true;
            bolt_check.ColumnSituation = bColumnSituation; //true if the main beam is a column, or a beam rotated, eg frame with lateral connections
            // The secondary web thickness is passed too, although the two plates here are the
            // angle and the main beam.
            bolt_check.BeamWebThickness = ((Beam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_THICKNESS);
            // Check returns 0 for a pass; any other value maps to CHECK_FAILED.
            bRetStatus = bolt_check.Check(0.0, m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;
            // Combined shear and tension is verified only when the projected axial force is
            // positive. Zero or compressive N skips it. Its status is OR-combined with the first
            // result.
            if (m_dfN_proj[nTorsorsIndex] > 0)
                bRetStatus |= bolt_check.BoltShearAndTensionVerification(m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], 0.0) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;

            return bRetStatus;
        }

        /// <summary>
        /// Bolt check for the leg on the secondary web. Plate 1's top offset is the distance from
        /// the first row to the edge left below the top cope. Its bottom offset is what remains of
        /// the section height after the angle length, that distance and both cope depths. Example:
        /// height 400, angle 250, top distance 25, no copes gives 400 - 250 - 25 = 125.
        /// </summary>
        private eJointStatus checkBoltsOnSecondary(JointDesignReport Report, RectangularBoltPattern BoltPattern, ref JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus bRetStatus;
            double[] plate_thickness = new double[2];
            double[] f_ub = new double[2];

            double dHorizSum = 0.0;
            for (int j = 0; j < BoltPattern.IntermedDistRows.Length; ++j)
            {
                dHorizSum += BoltPattern.IntermedDistRows[j];
            }

            double dSecBeamHeightAtShortening = getSecBeamHeightAtShortening();
            double dEdgeVerticalDist = getBoltRowsStartDistOffsetToBeam(fillerData, BoltPattern, false);

            // Plate 0 is the angle and plate 1 the secondary web, matching the hole entries set in
            // getBoltPatternOnSecBeam.
            plate_thickness[0] = m_dfAngleThickness;
            plate_thickness[1] = ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_THICKNESS);
            f_ub[0] = m_AngleMaterial.Fu;
            f_ub[1] = m_SecBeamMaterial.Fu;

            BoltStrengthCheck bolt_check = new BoltStrengthCheck(EC3Joints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                BoltPattern, plate_thickness, f_ub);

            // eccentricity offset parameters
            bolt_check.BoltVerticalTopOffset[0] = 0.0;				//secondary angle
            bolt_check.BoltVerticalTopOffset[1] = dEdgeVerticalDist; //secondary beam
            bolt_check.BoltVerticalBottomOffset[0] = 0.0;			//secondary angle
            bolt_check.BoltVerticalBottomOffset[1] = dSecBeamHeightAtShortening - m_dfAngleLength - (dEdgeVerticalDist + m_dfTopCopeDepth) - m_dfBottomCopeDepth; //secondary beam
            bolt_check.BoltHorizontalLeftOffset[0] = 0.0;			//secondary angle
            // The left offset is the negated cut back, the same value checkBeam uses.
            bolt_check.BoltHorizontalLeftOffset[1] = -fillerData.dCutBack; //secondary beam
            bolt_check.ThreadCondition = m_BoltThreadCondition;
            bolt_check.BoltStandard = fillerData.sBoltsStandard;
            bolt_check.BoltMaterial = fillerData.sBoltsMaterial;
            bolt_check.NumberOfIdenticalConnObjs = (fillerData.nNoAngles == 0) ? 2 : 1;
            bolt_check.SlottedHoles = fillerData.nSecSlottedPart;
            bolt_check.SlottedDirection = fillerData.nSecSlotDirection;

            // Bolts aligned to the slope (nBoltsAlignment non-zero) take the raw forces; otherwise
            // the forces projected at the main beam are used. No combined tension check follows on
            // this side.
            if (fillerData.nBoltsAlignment == 0)
                bRetStatus = bolt_check.Check(0.0, m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;
            else
                bRetStatus = bolt_check.Check(0.0, m_dfN[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;

            return bRetStatus;
        }

        /// <summary>
        /// Shear check of the angle over its full length and thickness, driven by the absolute
        /// projected shear and flagged as the main-side check.
        /// </summary>
        private eJointStatus checkAngleOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus bRetStatus;
            ShearVerification shear_check = new ShearVerification(EC3Joints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern,
                m_dfAngleLength, m_dfAngleThickness, m_AngleMaterial);
            shear_check.NumberOfIdenticalConnObjs = (fillerData.nNoAngles == 0) ? 2 : 1;
            shear_check.ShearCheckingOnMain = true;

            bRetStatus = shear_check.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;
            return bRetStatus;
        }

        /// <summary>
        /// Same as checkAngleOnMain but uses the secondary bolt pattern and lacks the main-side
        /// flag.
        /// </summary>
        private eJointStatus checkAngleOnSecondary(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus bRetStatus;
            ShearVerification shear_check = new ShearVerification(EC3Joints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern,
                m_dfAngleLength, m_dfAngleThickness, m_AngleMaterial);
            shear_check.NumberOfIdenticalConnObjs = (fillerData.nNoAngles == 0) ? 2 : 1;

            bRetStatus = shear_check.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;
            return bRetStatus;
        }

        /// <summary>
        /// Checks the secondary web at the connection. The depth passed is the height at the
        /// shortening less both cope depths. Example: 400 with a 30 top cope gives 370. The bolt
        /// group is offset from that reduced top edge and by the negated cut back.
        /// </summary>
        private eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus bRetStatus;

            //section height at shortening
            double dSecBeamHeightAtShortening = getSecBeamHeightAtShortening();

            //section height at shortening - depth of coping
            dSecBeamHeightAtShortening -= m_dfTopCopeDepth + m_dfBottomCopeDepth;

            double dSecBeamThickness = ((Beam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_THICKNESS);
            BeamStrengthCheck beam_check = new BeamStrengthCheck(EC3Joints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                BoltPattern, dSecBeamHeightAtShortening, dSecBeamThickness, m_SecBeamMaterial);

            beam_check.TopOffset = getBoltRowsStartDistOffsetToBeam(fillerData, BoltPattern, false);
            beam_check.LeftOffset = -fillerData.dCutBack;

            bRetStatus = beam_check.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;
            return bRetStatus;
        }

        /// <summary>
        /// Cope flags above 1 first clear the shared cope fields, so later load cases and checks
        /// also see those copes as zero. The coped-section check runs only when the top or the
        /// bottom cope has both depth and length strictly positive. Otherwise it passes without
        /// adding anything to the report.
        /// </summary>
        private eJointStatus checkCopedBeamStrength(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
        {
            if (fillerData.nTopCope > 1)
            {
                m_dfTopCopeDepth = 0.0;
                m_dfTopCopeLength = 0.0;
            }
            
            if (fillerData.nBottomCope > 1)
            {
                m_dfBottomCopeDepth = 0.0;
                m_dfBottomCopeLength = 0.0;
            }

            if ((fillerData.nTopCope <= 1 && (m_dfTopCopeDepth >= 0.0 && !Utils.Equals(m_dfTopCopeDepth, 0.0) && m_dfTopCopeLength >= 0.0 && !Utils.Equals(m_dfTopCopeLength, 0.0))) ||
                (fillerData.nBottomCope <= 1 && (m_dfBottomCopeDepth >= 0.0 && !Utils.Equals(m_dfBottomCopeDepth, 0.0) && m_dfBottomCopeLength >= 0.0 && !Utils.Equals(m_dfBottomCopeLength, 0.0))))
            {
                eJointStatus bRetStatus;
                ProfileData secondaryBeamProfile = new ProfileData();
                Utils.setProfileData((Beam)m_joint.InputObjects[1], ref secondaryBeamProfile);

                CopedBeamStrengthCheck cbCheck = new CopedBeamStrengthCheck(EC3Joints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                    secondaryBeamProfile, m_SecBeamMaterial, m_dfTopCopeLength, m_dfTopCopeDepth, m_dfBottomCopeLength, m_dfBottomCopeDepth, fillerData.dCutBack);

                // The plastic modulus is computed by Utils from the secondary beam and both cope
                // depths, then handed to the check.
                cbCheck.PlasticSectionModulus = Utils.getSectionPlasticModulus((Beam)m_joint.InputObjects[1], m_dfTopCopeDepth, m_dfBottomCopeDepth);

                bRetStatus = cbCheck.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;
                return bRetStatus;
            }
            return eJointStatus.CHECK_SUCCEEDED;
        }

        /// <summary>
        /// Main-side weld: a single seam along the angle length plus twice the main leg length.
        /// Example: 250 + 2 × 90 = 430. Absolute raw N and V are used, not the projected values.
        /// </summary>
        private eJointStatus checkWeldOnMain(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus bRetStatus;
            int nNoSeams = 1;	//one weld on each side of the the secondary beam
            double dWeldLength = m_dfAngleLength + 2 * m_dfLegLengthOnMain;

            Material[] mtrl = new Material[2];
            mtrl[0] = m_MainBeamMaterial;
            mtrl[1] = m_AngleMaterial;

            WeldStrengthCheck weld_check = new WeldStrengthCheck(EC3Joints.ClipAngle, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                fillerData.dWeldThicknessMain, dWeldLength, mtrl);

            weld_check.NumberOfIdenticalConnObjs = (fillerData.nNoAngles == 0) ? 2 : 1;
            weld_check.NumberOfWeldSeams = nNoSeams;

            bRetStatus = weld_check.Check(0.0, Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex])) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;
            return bRetStatus;
        }

        private eJointStatus checkWeldOnSecondary(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus bRetStatus = eJointStatus.CHECK_FAILED;
            double dWeldLengthRight = m_dfAngleLength;
            // Top and bottom seams run along the secondary leg less the cut back. Example: leg 90,
            // cut back 10 gives 80 each.
            double dWeldLengthBottom = m_dfLegLengthOnSec - fillerData.dCutBack;
            double dWeldLengthTop = dWeldLengthBottom;
            double dWeldLengthOffset = fillerData.dCutBack;
            double dIx = 0;
            double dIy = 0;
            // Inertia moments of the three-sided seam feed the check. The cut back is passed as
            // its eccentricity offset.
            computeInertiaMomentsForWeldAtSecondary(dWeldLengthTop, dWeldLengthBottom, dWeldLengthRight, fillerData.dWeldThicknessSec, out dIx, out dIy);

            var mtrl = new Material[2];
            mtrl[0] = m_SecBeamMaterial;
            mtrl[1] = m_AngleMaterial;

            // The total length given to the check is the sum of the three seams. Example: 250 + 80
            // + 80 = 410.
            WeldStrengthCheck weld_check = new WeldStrengthCheck(EC3Joints.ClipAngle, new UnitsManager(m_joint.Units), Report,
                m_DesignSystem, fillerData.dWeldThicknessSec, dWeldLengthRight + dWeldLengthBottom + dWeldLengthTop, mtrl);

            weld_check.WeldCheckingOnMain = false;
            weld_check.NumberOfIdenticalConnObjs = (fillerData.nNoAngles == 0) ? 2 : 1;
            weld_check.WeldLengthRight = dWeldLengthRight;
            weld_check.WeldLengthTop = dWeldLengthTop;
            weld_check.WeldLengthBottom = dWeldLengthBottom;
            weld_check.Ix = dIx;
            weld_check.Iy = dIy;
            weld_check.EccentricityOffset = dWeldLengthOffset;

            // Like the main-side weld, this uses absolute raw forces.
            bRetStatus = weld_check.Check(0.0, Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex])) == 0 ? eJointStatus.CHECK_SUCCEEDED : eJointStatus.CHECK_FAILED;

            return bRetStatus;
        }

        #endregion

        #region misc functions

        /// <summary>
        /// Gives checkBoltsOnMain the offsets for the main-beam plate. The top offset starts as the
        /// first row's distance to the beam top. With the main beam rotated, the bottom offset is
        /// the height less the summed row distances and that top offset. Otherwise the top offset
        /// becomes zero, the summed column distances are centred in the profile width (width 200,
        /// sum 100 gives 50), and the column situation is flagged.
        /// </summary>
        private void getEdgeDistancesOnMain(RectangularBoltPattern BoltPattern, JointFillerData fillerData, out double dLeftOff, out double dTopOff, out double dBottomOff, out bool bColumnSituation)
        {
            dLeftOff = 0.0;
            dTopOff = getBoltRowsStartDistOffsetToBeam(fillerData, BoltPattern, true);
            dBottomOff = 0.0;
            bColumnSituation = false;
            double dVerticalSum = 0;
            double dHorizSum = 0;
            int i;
            // Sums every entry of the column and row distance arrays, including the edge distances
            // stored at their ends.
            for ( i = 0; i < BoltPattern.IntermedDistCols.Length; ++i)
            {
                dHorizSum += BoltPattern.IntermedDistCols[i];
            }
            
            for (i = 0; i < BoltPattern.IntermedDistRows.Length; ++i)
            {
                dVerticalSum +=  BoltPattern.IntermedDistRows[i];
            }

            Beam mainBeam = (Beam)m_joint.InputObjects[0];
            Beam secondaryBeam = (Beam)m_joint.InputObjects[1];
            bool bRotated;
            Utils.isMainBeamRotated(mainBeam, secondaryBeam, out bRotated);

            if (bRotated)
            {
                dBottomOff = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_HEIGHT) - dVerticalSum - dTopOff;
            }
            else
            {
                dTopOff = 0.0;
                var size = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_WIDTH);
                dLeftOff = (size - dHorizSum) / 2.0;
                bColumnSituation = true;
            }
            return;
        }

        /// <summary>
        /// The angle length is the end distance plus, for each group with lines, its start distance
        /// and the spacings between its lines. Staggers 1 and 2 add half a spacing per such group.
        /// Example: end 50, Gr1 of 3 lines with start 50 and spacing 75, no Gr2 gives 50 + 50 + 2 ×
        /// 75 = 250, or 287.5 when staggered.
        /// </summary>
        private void computeAngleLength(JointFillerData fillerData)
        {
            m_dfAngleLength = fillerData.dVertEdgeDistEnd;
            if (fillerData.nGr1NoLines > 0)
            {
                m_dfAngleLength += (fillerData.nGr1NoLines - 1) * fillerData.dGr1VertIntermedDist + fillerData.dGr1VertStartDist;
            }
            if (fillerData.nGr2NoLines > 0)
            {
                m_dfAngleLength += (fillerData.nGr2NoLines - 1) * fillerData.dGr2VertIntermedDist + fillerData.dGr2VertStartDist;
            }
            if (fillerData.nBoltStagger == 1 || fillerData.nBoltStagger == 2)
            {
                if (fillerData.nGr1NoLines > 0)
                {
                    m_dfAngleLength += fillerData.dGr1VertIntermedDist / 2.0;
                }
                if (fillerData.nGr2NoLines > 0)
                {
                    m_dfAngleLength += fillerData.dGr2VertIntermedDist / 2.0;
                }
            }
        }

        /// <summary>
        /// Builds the main-leg pattern with one row per vertical line and one column per horizontal
        /// bolt. evT holds the first vertical distance. Row entries 1 onward hold the Gr1 spacings,
        /// the gap to Gr2, the Gr2 spacings and, at the index equal to the line count, the end
        /// distance. Columns work the same way, with ehL first and the back mark at the last index.
        /// </summary>
        private void getBoltPatternOnMainBeam(JointFillerData fillerData, out RectangularBoltPattern BoltPattern)
        {
            // This reduction changes only this method's copy of the struct, so it affects the
            // pattern built here and nothing else.
            if (fillerData.nBoltStagger == 3)
            {
                fillerData.nGr1NoLines = fillerData.nGr1NoLines - 1; //staggering at the center of the bolt pattern
            }

            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nGr1NoLines + fillerData.nGr2NoLines,
                fillerData.nHorizNoBolts, fillerData.dBoltDiameter, 2);
            BoltPattern.evT = fillerData.dGr1VertStartDist;
            for (int j = 1; j < fillerData.nGr1NoLines; ++j)
            {
                BoltPattern.IntermedDistRows[j] = fillerData.dGr1VertIntermedDist;
            }
            if (fillerData.nGr2NoLines > 0)
            {
                BoltPattern.IntermedDistRows[fillerData.nGr1NoLines] = fillerData.dGr2VertStartDist;

                for (int j = 1; j < fillerData.nGr2NoLines; ++j)
                {
                    BoltPattern.IntermedDistRows[fillerData.nGr1NoLines + j] = fillerData.dGr2VertIntermedDist;
                }
            }
            BoltPattern.IntermedDistRows[fillerData.nGr1NoLines + fillerData.nGr2NoLines] = fillerData.dVertEdgeDistEnd;

            BoltPattern.ehL = fillerData.dHorizEdgeDistEnd;
            for (int j = 1; j < fillerData.nHorizNoBolts; ++j)
            {
                BoltPattern.IntermedDistCols[j] = fillerData.dHorizIntermedDist;
            }
            BoltPattern.IntermedDistCols[fillerData.nHorizNoBolts] = fillerData.dHorizEdgeDistStart;

            //slotted holes
            for (int i = 0; i < 2; ++i)
            {
                if ((i == 0 && (fillerData.nSlottedPart == 2 || fillerData.nSlottedPart == 3)) || (i == 1 && (fillerData.nSlottedPart == 1 || fillerData.nSlottedPart == 3)))
                {
                    if (fillerData.nSlotDirection == 0) //horizontal slots
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.VertLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0.0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0.0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0.0;
                    BoltPattern.Hole.VertOffset[i] = 0.0;
                }
            }

            // The pattern is built first and dropped afterwards for a welded main leg (1 or 3) or
            // an empty layout, so every caller must accept null.
            if (fillerData.nWeldedAt == 1 || fillerData.nWeldedAt == 3 || fillerData.nGr1NoLines + fillerData.nGr2NoLines == 0 || fillerData.nHorizNoBolts == 0)
                BoltPattern = null;
        }

        /// <summary>
        /// Builds the secondary-leg pattern the same way as the main one. The horizontal start is
        /// the secondary back mark, and the far edge is the leg length left after the back mark and
        /// the spacings. Stagger 4 drops a Gr1 line, again only in this method's copy.
        /// </summary>
        private void getBoltPatternOnSecBeam(JointFillerData fillerData, out RectangularBoltPattern BoltPattern)
        {
            // Read here again rather than taken from dHorizEdgeDistStartSec, with the same rule of
            // adding the cut back when HorizSetOutSec is 1.
            double dHorizBackMark = (double)m_joint.getJointParameter("SecHorizBackMark", Utils.getUnitDependentValue(m_joint, 65d, 63.5));
            if (1 == (int)m_joint.getJointParameter("HorizSetOutSec", 0))
            {
                dHorizBackMark += fillerData.dCutBack;
            }
            if (fillerData.nBoltStagger == 4)
            {
                fillerData.nGr1NoLines = fillerData.nGr1NoLines - 1; //staggering at the center of the bolt pattern
            }
            // Example: leg 90, back mark 65, one column gives 90 - 65 - 0 = 25.
            double dHorizEdgeDist = m_dfLegLengthOnSec - dHorizBackMark - fillerData.dHorizIntermedDistSec * (fillerData.nHorizNoBoltsSec - 1);

            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nGr1NoLines + fillerData.nGr2NoLines, fillerData.nHorizNoBoltsSec,
                fillerData.dBoltDiameter, 2);
            BoltPattern.evT = fillerData.dGr1VertStartDist;
            for (int j = 1; j < fillerData.nGr1NoLines; ++j)
            {
                BoltPattern.IntermedDistRows[j] = fillerData.dGr1VertIntermedDist;
            }
            if (fillerData.nGr2NoLines > 0)
            {
                BoltPattern.IntermedDistRows[fillerData.nGr1NoLines] = fillerData.dGr2VertStartDist;

                for (int j = 1; j < fillerData.nGr2NoLines; ++j)
                {
                    BoltPattern.IntermedDistRows[fillerData.nGr1NoLines + j] = fillerData.dGr2VertIntermedDist;
                }
            }
            BoltPattern.IntermedDistRows[fillerData.nGr1NoLines + fillerData.nGr2NoLines] = fillerData.dVertEdgeDistEnd;
            BoltPattern.ehL = dHorizBackMark;

            for (int j = 1; j < fillerData.nHorizNoBoltsSec; ++j)
            {
                BoltPattern.IntermedDistCols[j] = fillerData.dHorizIntermedDistSec;
            }
            BoltPattern.IntermedDistCols[fillerData.nHorizNoBoltsSec] = dHorizEdgeDist;

            //slotted holes
            for (int i = 0; i < 2; ++i)
            {
                if ((i == 0 && (fillerData.nSecSlottedPart == 2 || fillerData.nSecSlottedPart == 3)) || (i == 1 && (fillerData.nSecSlottedPart == 1 || fillerData.nSecSlottedPart == 3)))
                {
                    if (fillerData.nSecSlotDirection == 0) //horizontal slots
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSecSlotLength;
                        BoltPattern.Hole.VertLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSecSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0.0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSecSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0.0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSecSlotOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0.0;
                    BoltPattern.Hole.VertOffset[i] = 0.0;
                }
            }

            // Null for a welded secondary leg (2 or 3) or an empty layout.
            if (fillerData.nWeldedAt == 2 || fillerData.nWeldedAt == 3 || fillerData.nGr1NoLines + fillerData.nGr2NoLines == 0 || fillerData.nHorizNoBoltsSec == 0)
                BoltPattern = null;
        }

        // Distance between the first bolt row (centerline) and the beam edge (top flange). Can be negative.
        private double getBoltRowsStartDistOffsetToBeam(JointFillerData fillerData, RectangularBoltPattern BoltPattern, bool bMainBeam)
        {
            // Main beam: outer uses the set-out distance as is, and inner subtracts evT from it.
            // Center places the Gr1 lines about mid-height, for example height 400, sv 75, 3 lines
            // and evT 50 give 200 - 75 - 50 = 75. Utils then adds the offset between the two
            // beams' tops. A layout outside 0 to 2 leaves the base at 0.
            double dEdgeVerticalDist = 0;
            if (bMainBeam)
            {
                switch (fillerData.nVertLayout) //vert bolt pattern layout
                {
                    case 0:	//Outer
                        dEdgeVerticalDist = fillerData.dVertSetOutDist;
                        break;
                    case 1: //Inner 
                        dEdgeVerticalDist = fillerData.dVertSetOutDist - BoltPattern.evT;
                        break;
                    case 2: //Center
                        if (BoltPattern != null)
                        {
                            dEdgeVerticalDist = ((Beam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFILE_HEIGHT) / 2.0 - BoltPattern.sv * (fillerData.nGr1NoLines - 1) / 2.0 - BoltPattern.evT;
                        }
                        else
                        {
                            dEdgeVerticalDist = ((Beam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFILE_HEIGHT) / 2.0;
                        }
                        break;
                }
                //Add a dist for angles at the top, if needed
                dEdgeVerticalDist += Utils.getOffsetDistBtwSecBeamTopAndMainBeamTop((Beam)m_joint.InputObjects[0], (Beam)m_joint.InputObjects[1], fillerData.dCutBack);
            }
            else //Secondary
            {
                // Secondary beam: the same three cases measured on the secondary profile, each
                // reduced by the top cope depth and without the top offset. A null pattern counts
                // evT as 0 for the inner layout.
                switch (fillerData.nVertLayout)
                {
                    case 0:	//Outer
                        dEdgeVerticalDist = fillerData.dVertSetOutDist - m_dfTopCopeDepth;
                        break;
                    case 1:
                        dEdgeVerticalDist = fillerData.dVertSetOutDist - (BoltPattern != null ? BoltPattern.evT : 0.0) - m_dfTopCopeDepth;
                        break;
                    case 2: //Center
                        if (BoltPattern != null)
                        {
                            dEdgeVerticalDist = ((Beam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFILE_HEIGHT) / 2.0 - BoltPattern.sv * (fillerData.nGr1NoLines - 1) / 2.0 - BoltPattern.evT - m_dfTopCopeDepth;
                        }
                        else
                        {
                            dEdgeVerticalDist = ((Beam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFILE_HEIGHT) / 2.0 - m_dfTopCopeDepth;
                        }
                        break;
                }
            }
            return dEdgeVerticalDist;
        }

        /// <summary>
        /// Returns the secondary profile height used as the web depth at the cut against the main
        /// beam. The cut coordinate system comes from getCutOuterCS. If any step of the
        /// intersection work throws, the fallback divides the height by the sine of the angle
        /// between the beam's mid X axis and its projection onto the cut plane. It does so only
        /// when that sine exceeds 0.000001, so the result grows as that sine falls.
        /// </summary>
        private double getSecBeamHeightAtShortening()
        {
            //initialize the secondary beam data
            var secondaryBeam = (StraightBeam)m_joint.InputObjects[1];
            var mainBeam = (StraightBeam)m_joint.InputObjects[0];

            double dSecondaryBeamHeightAtShortening = secondaryBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_HEIGHT);
            double dSecondaryBeamHeightAtShorteningSimple = secondaryBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_HEIGHT);
            ICS3d cs = null, cs1 = null;
            eBeamEnd end = default(eBeamEnd), outerCSendType = default(eBeamEnd);
            secondaryBeam.getCutOuterCS(false, mainBeam, ref cs, ref cs1, ref end, ref outerCSendType);
            try
            {
                IAstModeler m = secondaryBeam.getAstModeler(eBodyContext.HOT);
                IPlane p = (IPlane)new DSCGEOMCOMLib.planeClass();
                p.CreateFromPointAndNormal(cs.Origin, cs.ZAxis);
                ILine3d line = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                line.CreateFromVectorAndPoint(secondaryBeam.PhysicalCSMid.Origin, secondaryBeam.PhysicalCSMid.ZAxis);
                IPoint3dArray lstIntersections = m.intersectWithLine(line);
                // Needs at least two hits of the beam's mid line with the body. The outermost two,
                // projected onto the cut plane, span the section. With three hits only len1 is
                // set, so the minimum is len1. With four or more, the shorter of the first and
                // last segment is taken.
                if (lstIntersections.Count > 1)
                {
                    Utils.SortPoints(ref lstIntersections, secondaryBeam.PhysicalCS.ZAxis);
                    IPoint3d start3d = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IPoint3d end3d = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    start3d.setFrom(lstIntersections[0]);
                    end3d.setFrom(lstIntersections[lstIntersections.Count - 1]);
                    start3d.Project(p, secondaryBeam.PhysicalCS.XAxis);
                    end3d.Project(p, secondaryBeam.PhysicalCS.XAxis);
                    dSecondaryBeamHeightAtShorteningSimple = start3d.DistanceTo(end3d);
                    if (lstIntersections.Count > 2)
                    {
                        IPoint3d pt1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        IPoint3d pt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        double len1 = Double.MaxValue;
                        double len2 = Double.MaxValue;
                        pt1.setFrom(lstIntersections[1]);
                        pt1.Project(p, secondaryBeam.PhysicalCS.XAxis);
                        len1 = start3d.DistanceTo(pt1);
                        if (lstIntersections.Count > 3)
                        {
                            pt2.setFrom(lstIntersections[2]);
                            pt2.Project(p, secondaryBeam.PhysicalCS.XAxis);
                            len2 = pt2.DistanceTo(end3d);
                        }
                        dSecondaryBeamHeightAtShorteningSimple = Math.Min(len1, len2);
                    }
                }
            }
            catch (Exception)
            {
                IPlane p = (IPlane)new DSCGEOMCOMLib.planeClass();
                p.CreateFromPointAndNormal(cs.Origin, cs.ZAxis);
                IVector3d axis1 = (IVector3d)secondaryBeam.PhysicalCSMid.XAxis;
                axis1.Project(p);
                double phi = Math.Sin(axis1.GetAngle(secondaryBeam.PhysicalCSMid.XAxis));
                if (phi > 0.000001)
                {
                    dSecondaryBeamHeightAtShortening = dSecondaryBeamHeightAtShortening / phi;
                    dSecondaryBeamHeightAtShorteningSimple = dSecondaryBeamHeightAtShorteningSimple / phi;
                }
            }
            return dSecondaryBeamHeightAtShortening;
        }

        /// <summary>
        /// Models the three-sided weld as one closed polygon in the XY plane. The inner edge runs
        /// from the top seam's end along the top, down the side and out along the bottom. The outer
        /// edge comes back offset by the weld thickness. Example: top and bottom 80, side 250,
        /// thickness 5 gives vertices (80,250), (0,250), (0,0), (80,0), (80,-5), (-5,-5), (-5,255),
        /// (80,255). Only Ix and Iy from GetMomentsOfInertia are used.
        /// </summary>
        private void computeInertiaMomentsForWeldAtSecondary(double dWeldLenTop, double dWeldLenBottom, double dWeldLenRight, double dWeldThick,
            out double dIx, out double dIy)
        {
            dIx = 0;
            dIy = 0;
            double dArea;
            DSCGEOMCOMLib.Point3d pt1 = new DSCGEOMCOMLib.Point3dClass();
            DSCGEOMCOMLib.Point3d pt2 = new DSCGEOMCOMLib.Point3dClass();
            DSCGEOMCOMLib.Point3d pt3 = new DSCGEOMCOMLib.Point3dClass();
            DSCGEOMCOMLib.Point3d pt4 = new DSCGEOMCOMLib.Point3dClass();
            DSCGEOMCOMLib.Point3d pt5 = new DSCGEOMCOMLib.Point3dClass();
            DSCGEOMCOMLib.Point3d pt6 = new DSCGEOMCOMLib.Point3dClass();
            DSCGEOMCOMLib.Point3d pt7 = new DSCGEOMCOMLib.Point3dClass();
            DSCGEOMCOMLib.Point3d pt8 = new DSCGEOMCOMLib.Point3dClass();

            pt1.Create(dWeldLenTop, dWeldLenRight, 0);
            pt2.Create(0, dWeldLenRight, 0);
            pt3.Create(0, 0, 0);
            pt4.Create(dWeldLenBottom, 0, 0);
            pt5.Create(dWeldLenBottom, -dWeldThick, 0);
            pt6.Create(-dWeldThick, -dWeldThick, 0);
            pt7.Create(-dWeldThick, dWeldLenRight + dWeldThick, 0);
            pt8.Create(dWeldLenTop, dWeldLenRight + dWeldThick, 0);

            DSCGEOMCOMLib.AugPolygon3d weld = new DSCGEOMCOMLib.AugPolygon3dClass();
            weld.AppendVertex(pt1);
            weld.AppendVertex(pt2);
            weld.AppendVertex(pt3);
            weld.AppendVertex(pt4);
            weld.AppendVertex(pt5);
            weld.AppendVertex(pt6);
            weld.AppendVertex(pt7);
            weld.AppendVertex(pt8);
            weld.GetMomentsOfInertia(out dIx, out dIy, out dArea, out pt1);
        }

        /// <summary>
        /// Loads the per-check state: design system, thread condition, report format, load cases
        /// with their projected forces, the three materials and the angle data. The projected
        /// arrays are reallocated to the case count that computeTheEfforts returns.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            bShowLoadCaseName = true;
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            // BoltThreadCondition 0 means threaded; any other value means unthreaded.
            int cdThreadCondition = (int)m_joint.getJointNSAModuleSpecificData(this, "BoltThreadCondition", 0);
            if (cdThreadCondition == 0)
                m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            else
                m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;

            // The same format rule as GetLastReportFilename, so the files written match the names
            // the host asks for.
            int cdReportFormat = (int)m_joint.getJointNSAModuleSpecificData(this, "ReportFormat", (int)Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (cdReportFormat == 0)
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
                m_DetailedReportFormat = eDetailedReportFormat.HTML;

            //read torsors
            double[] dfVz;
            // Utils returns one name, N and V per load case in parallel arrays; the Vz output is
            // not used.
            Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out dfVz, out m_dfN, out m_dfV, out m_sCaseName, 1);
            m_dfN_proj = new double[m_sCaseName.Length];
            m_dfV_proj = new double[m_sCaseName.Length];
            // A single case whose name starts with SimpleMax gets no load-case chapter title.
            if ((m_sCaseName.Length == 1) && (m_sCaseName[0].StartsWith("SimpleMax")))
                bShowLoadCaseName = false;

            double dMzPrj=0, dMyPrj=0, dVz_prj=0;
            for (int i = 0; i < m_sCaseName.Length; ++i)
            {
                // Each case's N and V are projected at the main beam. Only the N and V projections
                // are kept; the moment and Vz outputs are discarded.
                Utils.getCombinedForcesDataAtMain((Beam)m_joint.InputObjects[0], (Beam)m_joint.InputObjects[1],
                    null, m_dfN[i], m_dfV[i], 0.0, 0.0, out m_dfN_proj[i], out m_dfV_proj[i], out dMzPrj, out dMyPrj, out dVz_prj, out dMyPrj);
            }

            // The angle material defaults to the C300_Material default. When checking, the
            // material of the first created object in role Angle_Cleat#1 or Angle_Cleat#2 replaces
            // it.
            string sBetaWWeldingMaterial = Utils.getDefaultSTR("C300_Material");
            m_MainBeamMaterial = new Material(((EqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_SecBeamMaterial = new Material(((EqualPartObject)m_joint.InputObjects[1]).Material.ToString());
            m_AngleMaterial = new Material(sBetaWWeldingMaterial);
            if (bUsedForChecking)
            {
                string material = sBetaWWeldingMaterial;
                for (int i = 0; i < m_joint.CreatedObjects.Count; ++i)
                {
                    if (((AstObjects)m_joint.CreatedObjects)[i].RoleObject.Name.ToString() == "Angle_Cleat#1" || ((AstObjects)m_joint.CreatedObjects)[i].RoleObject.Name.ToString() == "Angle_Cleat#2")
                    {
                        material = ((EqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        break;
                    }
                }
                m_AngleMaterial = new Material(material);
            }

            // Sets the angle thickness and leg lengths that readFillerData, the bolt patterns and
            // the checks read.
            getAngleData();
        }

        /// <summary>
        /// Copies the joint parameters into fillerData. Each read has a fallback used when the
        /// joint lacks the value, often a pair chosen by design system through
        /// getUnitDependentValue.
        /// </summary>
        private void readFillerData(ref JointFillerData fillerData)
        {
            //Bolts
            int nHorizLayout = (int)m_joint.getJointParameter("HorizSetOutMain", 1);
            fillerData.sBoltsStandard = (string)m_joint.getJointParameter("BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            fillerData.sBoltsMaterial = (string)m_joint.getJointParameter("BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            fillerData.dBoltDiameter = (double)m_joint.getJointParameter("BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            fillerData.dCutBack = (double)m_joint.getJointParameter("CutBack", Utils.getUnitDependentValue(m_joint, 10.0, 12.7));
            fillerData.dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");
            fillerData.nBoltStagger = (int)m_joint.getJointParameter("BoltsStagger", 0);
            // For layouts 1 and 2 this value is then reduced and halved. Example: back mark 100
            // and secondary web 10 give (100 - 10) × 0.5 = 45.
            fillerData.dHorizEdgeDistStart = (double)m_joint.getJointParameter("MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100.0, 101.6));
            
            //nHorizLayout for Clip Angle
            //0 - Back (of angle), uses the values taken from GUI
            //1 - Front (of angle) 
            //2 - Both (angles), and in this case dHorizEdgeDictStart = full width (legLength) of the angle
            if (nHorizLayout != 0)
                fillerData.dHorizEdgeDistStart = (fillerData.dHorizEdgeDistStart - ((Beam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_THICKNESS)) * 0.5;

            fillerData.nHorizNoBolts = (int)m_joint.getJointParameter("NoBoltsMainHoriz", 1);
            fillerData.dGr1VertStartDist = (double)m_joint.getJointParameter("VertEdgeDist", Utils.getUnitDependentValue(m_joint, 50.0, 50.8));
            fillerData.dGr2VertStartDist = (double)m_joint.getJointParameter("VertDistToFirstGr", Utils.getUnitDependentValue(m_joint, 75.0, 76.2));
            fillerData.dHorizIntermedDist = (double)m_joint.getJointParameter("MainHorizSpacing", Utils.getUnitDependentValue(m_joint, 50.0, 50.8));
            fillerData.nGr1NoLines = (int)m_joint.getJointParameter("VertNoBoltsGr1", 3);

            //secondary beam horizontal data
            fillerData.dHorizEdgeDistStartSec = (double)m_joint.getJointParameter("SecHorizBackMark", Utils.getUnitDependentValue(m_joint, 65.0, 63.5));
            if (1 == (int)m_joint.getJointParameter("HorizSetOutSec", 0))
            {
                //bolts from gui are measures based on maximum cutback -> need to add it to the variable
                fillerData.dHorizEdgeDistStartSec += fillerData.dCutBack;
            }
            fillerData.nHorizNoBoltsSec = (int)m_joint.getJointParameter("NoBoltsSecHoriz", 1);
            fillerData.dHorizIntermedDistSec = (double)m_joint.getJointParameter("SecHorizSpacing", Utils.getUnitDependentValue(m_joint, 75.0, 76.2));
            fillerData.dGr1VertIntermedDist = (double)m_joint.getJointParameter("VertSpacingGr1", Utils.getUnitDependentValue(m_joint, 75.0, 76.2));
            fillerData.nGr2NoLines = (int)m_joint.getJointParameter("VertNoBoltsGr2", 0);
            fillerData.dGr2VertIntermedDist = (double)m_joint.getJointParameter("VertSpacingGr2", Utils.getUnitDependentValue(m_joint, 75.0, 76.2));
            fillerData.dVertEdgeDistEnd = (double)m_joint.getJointParameter("VertEndDist", Utils.getUnitDependentValue(m_joint, 50.0, 50.8));
            // Negative clearance is clamped to 0. Layout 2 replaces the clearance with
            // computeDistCleat2Sec, also clamped to 0.
            double dSecClearance = Math.Max((double)m_joint.getJointParameter("SecClearance", 0.0), 0.0);
            if (2 == nHorizLayout)
            {
                dSecClearance = Math.Max(computeDistCleat2Sec(), 0.0);
            }
            // Needs m_dfLegLengthOnMain from getAngleData. Example: leg 90, clearance 0, start 45,
            // one bolt gives 90 + 0 - 45 - 0 = 45.
            fillerData.dHorizEdgeDistEnd = m_dfLegLengthOnMain + dSecClearance - fillerData.dHorizEdgeDistStart - fillerData.dHorizIntermedDist * (fillerData.nHorizNoBolts - 1);
            fillerData.nVertLayout = (int)m_joint.getJointParameter("VertSetOut", 0);
            fillerData.dVertSetOutDist = (double)m_joint.getJointParameter("VertSetOutDist", Utils.getUnitDependentValue(m_joint, 75.0, 76.2));
            fillerData.nBoltsAlignment = (int)m_joint.getJointParameter("AlignToSlope", 0);
            fillerData.nSlottedPart = (int)m_joint.getJointParameter("MainSlottedParts", 0);
            fillerData.nSlotDirection = (int)m_joint.getJointParameter("MainSlotDirection", 0);
            fillerData.dSlotOffset = (double)m_joint.getJointParameter("MainSlotOffset", 0.0);
            fillerData.dSlotLength = (double)m_joint.getJointParameter("MainSlotLength", Utils.getUnitDependentValue(m_joint, 50.0, 50.8));
            fillerData.nSecSlottedPart = (int)m_joint.getJointParameter("SecSlottedParts", 0);
            fillerData.nSecSlotDirection = (int)m_joint.getJointParameter("SecSlotDirection", 0);
            fillerData.dSecSlotOffset = (double)m_joint.getJointParameter("SecSlotOffset", 0.0);
            fillerData.dSecSlotLength = (double)m_joint.getJointParameter("SecSlotLength", Utils.getUnitDependentValue(m_joint, 50.0, 50.8));

            //secondary beam coping
            fillerData.nTopCope = (int)m_joint.getJointParameter("TopCope", 0);
            fillerData.nBottomCope = (int)m_joint.getJointParameter("BottomCope", 0);
            fillerData.nTopCopeSetting4Length = (int)m_joint.getJointParameter("TopCopeSetting4Length", 1);
            fillerData.nTopCopeSetting4Depth = (int)m_joint.getJointParameter("TopCopeSetting4Depth", 1);
            fillerData.nBottomCopeSetting4Length = (int)m_joint.getJointParameter("BottomCopeSetting4Length", 1);
            fillerData.nBottomCopeSetting4Depth = (int)m_joint.getJointParameter("BottomCopeSetting4Depth", 1);

            //angle welded parts
            fillerData.nWeldedAt = (int)m_joint.getJointParameter("WeldedAt", 0);
            fillerData.nNoAngles = (int)m_joint.getJointParameter("NoAngles", 0);
            fillerData.dWeldThicknessMain = (double)m_joint.getJointParameter("WeldSizeMain", Utils.getDefaultDBL("C800_Thickness"));
            fillerData.dWeldThicknessSec = (double)m_joint.getJointParameter("WeldSizeSec", Utils.getDefaultDBL("C800_Thickness"));
        }

        /// <summary>
        /// Clearance for horizontal layout 2: half of what remains of the main back mark after
        /// twice the DSTV value ss and the main web thickness. Example: (100 - 2 × 40 - 8) / 2 = 6.
        /// It returns 0 when the profile has no DSTV values.
        /// </summary>
        private double computeDistCleat2Sec()
        {
            //data from canvas
            Beam mainBeam = (Beam)m_joint.InputObjects[0];
            DSCPROFILESACCESSCOMLib.ProfType pfCleat = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
            string AngleType, AngleSize;
            string SectionType = Utils.getDefaultSTR("C0_HyperSectionW");
            Utils.splitBeamsInternalName(SectionType, out AngleType, out AngleSize);
            AngleType = (string)m_joint.getJointParameter("AngleType", AngleType);
            AngleSize = (string)m_joint.getJointParameter("AngleSize", AngleSize);
            pfCleat.createProfType(AngleType, AngleSize);

            double dAngleLegLongerLength = pfCleat.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROFILE_LENGTH);
            double dAngleLegShorterLength = pfCleat.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROFILE_WIDTH);
            DSCPROFILESACCESSCOMLib.IProfTypeDSTVValues dstvVal = pfCleat.getDSTVValues();
            double ss = 0.0;
            if (dstvVal == null)
                return 0.0;

            // ss is W3 when LongLegSide is 0 and the two legs differ by more than 10.0; otherwise
            // it is W1.
            int dRotateAngle = (int)m_joint.getJointParameter("LongLegSide", 0);
            if ((0 == dRotateAngle) && (Math.Abs(dAngleLegLongerLength - dAngleLegShorterLength) > 10.0))
            {
                ss = dstvVal.W3;
            }
            else
            {
                ss = dstvVal.W1;
            }

            //horizontal (web) thickness for main beam
            double dbm = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_THICKNESS);
            double dbb = (double)m_joint.getJointParameter("MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100.0, 101.6));

            return (dbb - 2.0 * ss - dbm) / 2.0;
        }

        /// <summary>
        /// Reads the cope parameters (defaults: length 5.0, depth 10.0) and adjusts them from the
        /// main-beam and secondary-beam geometry. Length setting 1 adds half the main flange
        /// overhang less the cut back. Setting 2 subtracts half the main web and the cut back.
        /// Example: width 200, web 10, cut back 10 gives +85 or -15.
        /// </summary>
        private void computeCopeData(JointFillerData fillerData)
        {
            Beam mainBeam = (Beam)m_joint.InputObjects[0];
            Beam secondaryBeam = (Beam)m_joint.InputObjects[1];

            double dfMainBeamHeight = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_HEIGHT);
            double dfMainBeamWidth = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_WIDTH);
            double dfMainBeamWebThickness = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_THICKNESS);
            double dfMainBeamFlangeThickness = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_THICKNESS);

            //secondary beam dimensions
            double dfSecondaryBeamHeight = secondaryBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_HEIGHT);
            double dfSecondaryBeamFlangeThickness = secondaryBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_THICKNESS);
            double dfSecondaryBeamWebHeight = secondaryBeam.getProfType().getGeometricalData(eProfCommonData.PROFILE_WEB_HEIGHT);

            m_dfTopCopeLength = (double)m_joint.getJointParameter("TopCopeLength", 5.0);
            m_dfTopCopeDepth = (double)m_joint.getJointParameter("TopCopeDepth", 10.0);
            m_dfBottomCopeLength = (double)m_joint.getJointParameter("BottomCopeLength", 5.0);
            m_dfBottomCopeDepth = (double)m_joint.getJointParameter("BottomCopeDepth", 10.0);

            bool mainBeamRotated;
            Utils.isMainBeamRotated(mainBeam, secondaryBeam, out mainBeamRotated);

            bool secondaryBeamRotated;
            // The same helper with the arguments swapped tells whether the secondary beam counts
            // as rotated relative to the main beam.
            Utils.isMainBeamRotated(secondaryBeam, mainBeam, out secondaryBeamRotated);

            //top cope length
            switch (fillerData.nTopCopeSetting4Length)
            {
                case 1:
                    m_dfTopCopeLength += (dfMainBeamWidth - dfMainBeamWebThickness) / 2.0 - fillerData.dCutBack;
                    break;
                case 2:
                    m_dfTopCopeLength -= (dfMainBeamWebThickness / 2.0 + fillerData.dCutBack);
                    break;
            }

            //bottom cope length
            switch (fillerData.nBottomCopeSetting4Length)
            {
                case 1:
                    m_dfBottomCopeLength += (dfMainBeamWidth - dfMainBeamWebThickness) / 2.0 - fillerData.dCutBack;
                    break;
                case 2:
                    m_dfBottomCopeLength -= (dfMainBeamWebThickness / 2.0 + fillerData.dCutBack);
                    break;
            }

            // cope depth compensation

            // beam's coordinate systems
            IVector3d cs1XAxis, cs1YAxis, cs1ZAxis;
            // The angle directions feed getVerticalMiddleOffset, whose result v is the vertical
            // offset between the beams used in the depth formulas.
            Utils.getAngleDirections(mainBeam, secondaryBeam, out cs1XAxis, out cs1YAxis, out cs1ZAxis);

            // vertical offset between the beams
            double v = Utils.getVerticalMiddleOffset(mainBeam, secondaryBeam, cs1XAxis);

            // top cope depth
            if (mainBeamRotated && secondaryBeamRotated)
            {
                // Applies only when both beams count as rotated. Setting 0 adds half the height
                // difference, setting 1 also adds the main flange thickness, and setting 3
                // replaces the depth with secondary flange plus web height. v is subtracted for
                // the top cope and added for the bottom.
                if (fillerData.nTopCopeSetting4Depth == 0) //3 pt
                {
                    m_dfTopCopeDepth += -(dfMainBeamHeight - dfSecondaryBeamHeight) / 2.0 - v;
                }
                else if (fillerData.nTopCopeSetting4Depth == 1) //4 pt
                {
                    m_dfTopCopeDepth += -(dfMainBeamHeight - dfSecondaryBeamHeight) / 2.0 + dfMainBeamFlangeThickness - v;
                }
                else if (fillerData.nTopCopeSetting4Depth == 3)
                {
                    m_dfTopCopeDepth = dfSecondaryBeamFlangeThickness + dfSecondaryBeamWebHeight;
                }
                // else -> Manually -> no need to modify
            }

            // bottom cope depth
            if (mainBeamRotated && secondaryBeamRotated)
            {
                if (fillerData.nBottomCopeSetting4Depth == 0) //3 pt
                {
                    m_dfBottomCopeDepth += -(dfMainBeamHeight - dfSecondaryBeamHeight) / 2.0 + v;
                }
                else if (fillerData.nBottomCopeSetting4Depth == 1) //4 pt
                {
                    m_dfBottomCopeDepth += -(dfMainBeamHeight - dfSecondaryBeamHeight) / 2.0 + dfMainBeamFlangeThickness + v;
                }
                else if (fillerData.nBottomCopeSetting4Depth == 3)
                {
                    m_dfBottomCopeDepth = dfSecondaryBeamFlangeThickness + dfSecondaryBeamWebHeight;
                }
                // else -> Manually -> no need to modify
            }

            // This condition means that not both beams are rotated. In that case a cope flagged 0
            // is removed completely.
            if (!mainBeamRotated || (mainBeamRotated && !secondaryBeamRotated))
            {
                if (fillerData.nTopCope == 0)
                {
                    m_dfTopCopeLength = 0;
                    m_dfTopCopeDepth = 0;
                }
                if (fillerData.nBottomCope == 0)
                {
                    m_dfBottomCopeLength = 0;
                    m_dfBottomCopeDepth = 0;
                }
            }

            // Flags other than 0 and 1 always clear the cope. Any negative result of the
            // adjustments above is then clamped to 0.
            if (fillerData.nTopCope != 0 && fillerData.nTopCope != 1)
            {
                m_dfTopCopeLength = 0.0;
                m_dfTopCopeDepth = 0.0;
            }
            if (fillerData.nBottomCope != 0 && fillerData.nBottomCope != 1)
            {
                m_dfBottomCopeLength = 0.0;
                m_dfBottomCopeDepth = 0.0;
            }
            if (m_dfTopCopeLength < 0.0)
                m_dfTopCopeLength = 0.0;
            if (m_dfTopCopeDepth < 0.0)
                m_dfTopCopeDepth = 0.0;
            if (m_dfBottomCopeLength < 0.0)
                m_dfBottomCopeLength = 0.0;
            if (m_dfBottomCopeDepth < 0.0)
                m_dfBottomCopeDepth = 0.0;
        }

        /// <summary>
        /// The angle section comes from AngleType and AngleSize, defaulting to the parts of the
        /// C0_HyperSectionW name. LongLegSide 1 puts the profile's length leg on the main beam; any
        /// other value puts it on the secondary beam.
        /// </summary>
        private void getAngleData()
        {
            string sAngleType, sAngleSize;
            string AngleSectionType = Utils.getDefaultSTR("C0_HyperSectionW");
            Utils.splitBeamsInternalName(AngleSectionType, out sAngleType, out sAngleSize);
            sAngleType = (string)m_joint.getJointParameter("AngleType", sAngleType);
            sAngleSize = (string)m_joint.getJointParameter("AngleSize", sAngleSize);
            DSCPROFILESACCESSCOMLib.ProfType pfCleat = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
            pfCleat.createProfType(sAngleType, sAngleSize);

            m_dfAngleThickness = pfCleat.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROFILE_THICKNESS);
            int dRotateAngle = (int)m_joint.getJointParameter("LongLegSide", 0);
            if (dRotateAngle == 1) //y
            {
                m_dfLegLengthOnMain = pfCleat.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROFILE_LENGTH);
                m_dfLegLengthOnSec = pfCleat.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROFILE_WIDTH);
            }
            else
            {
                m_dfLegLengthOnSec = pfCleat.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROFILE_LENGTH);
                m_dfLegLengthOnMain = pfCleat.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROFILE_WIDTH);
            }
        }

        /// <summary>
        /// Opens the report with the standard chapter and one section per beam, giving its run
        /// name, host ID and material. Needs the materials from setDefaultValues.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
			m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            Report.AddChapter(Prompts.Instance["Standard"]);
            string sRunName = "", sAstID = "";

            // MAIN BEAM DATA
            sAstID = Utils.GetAstID(m_joint, (Beam)m_joint.InputObjects[0]);
            sRunName = ((Beam)m_joint.InputObjects[0]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], sRunName, sAstID, m_MainBeamMaterial.MaterialRunName));

            // SECONDARY BEAM DATA
            sAstID = Utils.GetAstID(m_joint, (Beam)m_joint.InputObjects[1]);
            sRunName = ((Beam)m_joint.InputObjects[1]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], sRunName, sAstID, m_SecBeamMaterial.MaterialRunName));
        }

        private void AddJointPicture(JointDesignReport Report)
		{
            // Loads the CLIPANGLE bitmap from the host's resource module. Any failure here
            // propagates to CheckJoint, which ignores it.
            IntPtr strphModule = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            System.Drawing.Bitmap getBmp = System.Drawing.Bitmap.FromResource(strphModule, "CLIPANGLE");

            string sImageFilename = m_joint.GetModuleOutputFileName(this);
            // The image is saved next to the report output: JPEG for RTF reports, BMP for HTML.
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                sImageFilename += ".jpg";
                getBmp.Save(sImageFilename, ImageFormat.Jpeg);
            }
            else
            {
                sImageFilename += ".bmp";
                getBmp.Save(sImageFilename, ImageFormat.Bmp);
            }

            string sHTMLImageFilename = "";
            // Only the part after the last backslash is passed to the report, so the picture is
            // referenced by file name alone.
            string[] aux = sImageFilename.Split('\\');
            if (aux.Length - 1 > -1)
            {
                sHTMLImageFilename = aux[aux.Length - 1];
            }

            if (sHTMLImageFilename != null)
                Report.AddPicture(sHTMLImageFilename);

            // Releases the resource module after the bitmap has been saved.
            FreeLibrary(strphModule);
		}

        #endregion

        #region  INodeStressAppModuleExtension Members

        /// <summary>
        /// Hands the host the names of the joint parameters this module reads, in alphabetical
        /// order.
        /// </summary>
        public void GetUsedParameters(ref Array pUsedParams)
        {
           string[] astrUsedParams = new string[] {  "AlignToSlope"
                                            ,"AngleSize"
                                            ,"AngleType"
                                            ,"BoltsDiameter"
                                            ,"BoltsMaterial"
                                            ,"BoltsStagger"
                                            ,"BoltsStandard"
                                            ,"BottomCope"
                                            ,"BottomCopeDepth"
                                            ,"BottomCopeLength"
                                            ,"BottomCopeSetting4Depth"
                                            ,"BottomCopeSetting4Length"
                                            ,"CutBack"
                                            ,"HorizSetOutMain"
                                            ,"HorizSetOutSec"
                                            ,"LongLegSide"
                                            ,"MainHorizBackMark"
                                            ,"MainHorizSpacing"
                                            ,"MainSlotDirection"
                                            ,"MainSlotLength"
                                            ,"MainSlotOffset"
                                            ,"MainSlottedParts"
                                            ,"NoAngles"
                                            ,"NoBoltsMainHoriz"
                                            ,"NoBoltsSecHoriz"
                                            ,"SecClearance"
                                            ,"SecHorizBackMark"
                                            ,"SecHorizSpacing"
                                            ,"SecSlotDirection"
                                            ,"SecSlotLength"
                                            ,"SecSlotOffset"
                                            ,"SecSlottedParts"
                                            ,"TopCope"
                                            ,"TopCopeDepth"
                                            ,"TopCopeLength"
                                            ,"TopCopeSetting4Depth"
                                            ,"TopCopeSetting4Length"
                                            ,"VertDistToFirstGr"
                                            ,"VertEdgeDist"
                                            ,"VertEndDist"
                                            ,"VertNoBoltsGr1"
                                            ,"VertNoBoltsGr2"
                                            ,"VertSetOut"
                                            ,"VertSetOutDist"
                                            ,"VertSpacingGr1"
                                            ,"VertSpacingGr2"
                                            ,"WeldedAt"
                                            ,"WeldSizeMain"
                                            ,"WeldSizeSec"

            };
            pUsedParams = astrUsedParams;
        }

        #endregion
    }
}
