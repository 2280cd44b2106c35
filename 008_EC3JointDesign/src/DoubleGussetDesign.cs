/*
 * Checks a double-gusset bracing joint: a column (input 0) and two diagonals (input 1 and the last
 * input). The host calls it through COM. CheckJoint runs the whole check. setDefaultValues reads
 * the settings, loading cases, diagonal forces and materials into member fields. readFillerData
 * gathers the joint parameters into a JointFillerData value. Per-diagonal bolt patterns and weld
 * geometry are then built, and the column forces Mc, Nc and Vc are derived from the diagonal
 * forces N1 and N2. For each loading case the check helpers write sections into a
 * JointDesignReport and combine their statuses. The page methods create WinForms dialogs whose
 * window handles the host embeds; FreeUserPages and FreeUserTorsorsPage dispose them.
 */
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;
using System.Windows.Forms;
using AstDocReport;

namespace EC3JointDesign
{
	/// <summary>
	/// The Guid attribute fixes the COM class identity under which the host creates this module, so
	/// changing it changes which registered class the host finds.
	/// </summary>
	[ComVisible(true), Guid("52B2ECB3-4341-432b-80FE-6294E5FD9FB7")]
	public class DoubleGussetDesign : INodeStressAppModule, INodeStressAppModuleExtension
	{
		/// <summary>
		/// Win32 LoadLibraryEx flag that maps a module as a data file only, which is all
		/// AddJointPicture needs to read a bitmap resource from it.
		/// </summary>
		private const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;
		/// <summary>
		/// Numeric prompt ids handed to the host: the main one as the title of the main rule page,
		/// the settings one as both the sheet prompt and the settings page title.
		/// </summary>
		private const int SHEET_MAIN_PROMPT = 88136;
		private const int SHEET_SETTINGS_PROMPT = 88140;
		/// <summary>
		/// kernel32 import used only by AddJointPicture to map the bitmap resource module.
		/// </summary>
		[DllImport("kernel32.dll", CharSet = CharSet.Auto, SetLastError = true)]
		private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
		/// <summary>
		/// Releases the module handle obtained from LoadLibraryEx at the end of AddJointPicture.
		/// </summary>
		[DllImport("kernel32.dll", CharSet = CharSet.Auto, SetLastError = true)]
		private static extern bool FreeLibrary(IntPtr hModule);

		/// <summary>
		/// Constructor
		/// </summary>
		public DoubleGussetDesign()
		{
			// Constructor defaults only; setDefaultValues reassigns the design system, thread
			// condition and report format from the joint settings at the start of every
			// CheckJoint.
			m_DesignSystem = DesignSystem.Metric;
			// Stays 0 until the host writes RecalculateSimpleMaxTorsor.
			m_nRecalculateSimpleMaxTorsor = 0;
			m_BoltThreadCondition = eBoltThreadCondition.Threaded;
			// GetLastReportFilename and setDefaultValues both overwrite this from the stored
			// ReportFormat setting.
			m_DetailedReportFormat = eDetailedReportFormat.RTF;
			// Set in CheckJoint from the two exterior gusset points; it is then read by the column
			// force helpers and the end-plate and gusset weld checks.
			m_dGussetLengthAtColumn = 0.0;
			// Filled per diagonal by ComputeWeldData4Bracing and read later by checkWeldOnBracing
			// as the brace width at the gusset.
			m_dDiag1HeightAtGusset = 0.0;
			m_dDiag2HeightAtGusset = 0.0;
			// One-element arrays keep these fields non-null before setDefaultValues resizes them
			// to the number of loading cases.
			m_dfMc = new double[1];
			m_dfNc = new double[1];
			m_dfVc = new double[1];
			m_dfN1 = new double[1];
			m_dfN2 = new double[1];
			// The length of m_sCaseName drives every per-case loop in this class, so the force
			// arrays must be at least this long.
			m_sCaseName = new string[1];
		}

		/// <summary>
		/// Destructor
		/// </summary>
		~DoubleGussetDesign()
		{
		}

		#region INodeStressAppModuleExtension implementation
		/// <summary>
		/// The joint.
		/// </summary>
		public StressModuleJoint Joint
		{
			// The host supplies the joint. All geometry comes from its InputObjects: index 0 is
			// the column, index 1 the first diagonal, and index Count - 1 the second diagonal.
			get { return m_joint; }
			set { m_joint = value; }
		}

		/// <summary>
		/// See <see cref="IStressAppModule.ModuleName"/>
		/// </summary>
		/// <value>
		/// ModuleName.
		/// </value>
		public string ModuleName
		{
			// Fixed name the host shows for this module.
			get { return "EC3 Design"; }
		}

		/// <summary>
		/// See <see cref="IStressAppModule.Standard"/>
		/// </summary>
		/// <value>
		/// The current standard.
		/// </value>
		public string Standard
		{
			// Constant value; the setter discards whatever the host assigns.
			get { return "Standard"; }
			set { }
		}
		/// <summary>
		/// See <see cref="IStressAppModule.DesignEngineAvailable"/>
		/// </summary>
		public bool DesignEngineAvailable()
		{
			// Reports the design engine as present unconditionally.
			return true;
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.ExportJoint"/>
		/// </summary>
		public eJointStatus ExportJoint() { return eJointStatus.NOK; }

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.FreeUserPages"/>
		/// </summary>
		public void FreeUserPages()
		{
			// Disposes the dialogs made by GetUserPages and GetUserSettingsPages and clears the
			// fields, so a second call finds null and does nothing.
			if (null != m_SettingsPage)
			{
				m_SettingsPage.Dispose();
				m_SettingsPage = null;
			}

			// The torsors page is created by GetUserPages and released here together with the
			// settings page.
			if (null != m_TorsorsPage)
			{
				m_TorsorsPage.Dispose();
				m_TorsorsPage = null;
			}
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.FreeUserTorsorsPage"/>
		/// </summary>
		public void FreeUserTorsorsPage()
		{
			// The simple torsors page has its own release method because GetUserTorsorsPage
			// creates it separately from the other pages.
			if (null != m_SimpleTorsorsPage)
			{
				m_SimpleTorsorsPage.Dispose();
				m_SimpleTorsorsPage = null;
			}
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetFeatureName"/>
		/// </summary>
		public bool GetFeatureName(ref string FeatureName)
		{
			// Feature name the host uses for this module; the method always reports success.
			FeatureName = "JOINT_DESIGN_EC3";
			return true;
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.InvalidFeature"/>
		/// </summary>
		public void InvalidFeature(int reserved) { }

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetExportName"/>
		/// </summary>
		public string GetExportName() { return ""; }

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetImportName"/>
		/// </summary>
		public string GetImportName() { return ""; }

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetLastReportFilename"/>
		/// </summary>
		public string GetLastReportFilename(bool bQuickReportFilename)
		{
			// The quick report is always a text file named after the host's per-module output base
			// name, the same name CheckJoint writes with GenerateShortReport.
			if (bQuickReportFilename)
				return Joint.GetModuleOutputFileName(this) + ".txt";
            
			// Reads the stored ReportFormat, falling back to the host default; 0 selects RTF and
			// any other value selects HTML. As a side effect, m_DetailedReportFormat is updated to
			// match.
			int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, 
				"ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
			if (0 == nReportFormat)
			{
				m_DetailedReportFormat = eDetailedReportFormat.RTF;
				// The extension matches the file CheckJoint writes with GenerateDetailedRTFReport.
				return Joint.GetModuleOutputFileName(this) + ".rtf";
			}
			else
			{
				m_DetailedReportFormat = eDetailedReportFormat.HTML;
				// Matches the HTML file CheckJoint writes through GenerateDetailedReport.
				return Joint.GetModuleOutputFileName(this) + ".html";
			}
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetProcessingModes"/>
		/// </summary>
		public void GetProcessingModes(out bool bCheckAvailable,
			out bool bPresizeAvailable, out bool bImportAvailable,
			out bool bExportAvailable, out bool bUseLoadCasesAvailable)
		{
			// Only checking and use of load cases are offered; presize, import and export return
			// NOK from their methods.
			bCheckAvailable = true;
			bPresizeAvailable = false;
			bImportAvailable = false;
			bExportAvailable = false;
			bUseLoadCasesAvailable = true;
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetUserPages"/>
		/// </summary>
		/// <remarks>The main  joint specific page, containing sizing rules.</remarks>
		public void GetUserPages(RulePageArray pagesRet, 
			PropertySheetData pPropSheetData)
		{
			// Each call builds a new dialog and replaces the field, and FreeUserPages disposes
			// whichever dialog the field holds. setJoint gives the dialog a link back to this
			// module.
			m_TorsorsPage = new TorsorsDlg(false, false);
			m_TorsorsPage.setJoint(this);

			// The host-made RulePage carries the dialog's window handle as an int so the host can
			// place the dialog inside its property sheet.
			RulePage page = Joint.CreateRulePage();
			page.title = SHEET_MAIN_PROMPT;
			page.hWnd = m_TorsorsPage.Handle.ToInt32();
			pagesRet.Add(page);
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetUserSettingsPages"/>
		/// </summary>
		/// <remarks>A special setting page for all Settings, insetead of a general one</remarks>
		public void GetUserSettingsPages(RulePageArray pagesSettingsRet,
			PropertySheetData pPropSheetData)
		{
			// The same prompt id serves as the whole settings sheet prompt and, below, as the
			// title of its single page.
			pPropSheetData.SheetPrompt = SHEET_SETTINGS_PROMPT;

			m_SettingsPage = new SettingsDlg();
			m_SettingsPage.setJoint(this);

			RulePage page = Joint.CreateRulePage();
			page.title = SHEET_SETTINGS_PROMPT;
			page.hWnd = m_SettingsPage.Handle.ToInt32();
			pagesSettingsRet.Add(page);
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetUserTorsorsPage"/>
		/// </summary>
		public void GetUserTorsorsPage(RulePage pageRet)
		{
			// Only the window handle is filled in; no title is set on this page.
			m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
			m_SimpleTorsorsPage.setJoint(this);
			pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.ImportJoint"/>
		/// </summary>
		public eJointStatus ImportJoint() { return eJointStatus.NOK; }

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.PresizeJoint"/>
		/// </summary>
		public eJointStatus PresizeJoint() { return eJointStatus.NOK; }

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.CheckJoint"/>
		/// </summary>
		public eJointStatus CheckJoint()
		{
			eJointStatus eJlStatus = eJointStatus.NOK;

			// A double gusset needs at least a column and two diagonals; with fewer inputs the
			// check returns NOK without writing any report.
			if (3 > m_joint.InputObjects.Count)
			{
				return eJlStatus;
			}

			// From here on, each check result is combined into this value with |=, so the returned
			// status is the bitwise union of the statuses of all checks run.
			eJlStatus = eJointStatus.OK;
			// The report formats values with the joint's unit system.
			JointDesignReport Report = new JointDesignReport(new UnitsManager(Joint.Units));
			Report.Name = Prompts.Instance["DoubleGusset_ReportTitle"];

			// read user settings
			bool bShowLoadCaseName;
			// Must run first: it fills the design system, the materials, the case names and the
			// N1/N2 arrays, and sizes the Mc/Nc/Vc arrays that later steps index.
			setDefaultValues(true, out bShowLoadCaseName);
			JointFillerData fillerData = new JointFillerData();
			// JointFillerData is a struct, so it is passed by ref to have its fields filled in
			// place.
			readFillerData(ref fillerData);

			// Also creates m_UnitFormattableString, which GenericString returns; every
			// GenericString.Format call below depends on this having run.
			setInputBeamData(Report);
			// The sketch comes from the host's bitmap library; without it the report goes on without the sketch.
			try { AddJointPicture(Report); } catch (Exception) { }

			// compute the bolts pattern on diagonal 1
			RectangularBoltPattern BoltPatternOnBrace1, BoltPatternOnBrace2;
			// Empty 0x0 placeholders with a 16.0 diameter. The bolted branch below replaces both
			// through out parameters; on the welded path they stay empty.
			RectangularBoltPattern BoltPatternOnColumn = new RectangularBoltPattern(m_DesignSystem,
                    0, 0, 16.0, 2);
			RectangularBoltPattern BoltPatternOnColumnEP = new RectangularBoltPattern(m_DesignSystem,
					0, 0, 16.0, 2);
			// Returns an empty pattern when either bolt count of the diagonal is zero, which later
			// switches that diagonal to the weld checks.
			getBoltPattern(fillerData, out BoltPatternOnBrace1, 1);
			// compute the bolts pattern on diagonal 2
			getBoltPattern(fillerData, out BoltPatternOnBrace2, 2);

			double dThroatAtGusset1, dWidthAtGusset1, dWeldLengthTopD1, dWeldLengthBottomD1, dDist2BeamsD1;
			IPoint3d ptExteriorGusset1;
			// Besides its outputs, this sets m_dDiag1HeightAtGusset, which checkWeldOnBracing
			// reads. The locals named width and throat receive the top and bottom edge distances
			// and are passed on as edge distances.
			ComputeWeldData4Bracing(fillerData, BoltPatternOnBrace1, 1, out dWeldLengthTopD1, out dWeldLengthBottomD1,
					out dWidthAtGusset1, out dThroatAtGusset1, out dDist2BeamsD1, out ptExteriorGusset1);

			double dThroatAtGusset2, dWidthAtGusset2, dWeldLengthTopD2, dWeldLengthBottomD2, dDist2BeamsD2;
			IPoint3d ptExteriorGusset2;
			// The same computation for diagonal 2, which also sets m_dDiag2HeightAtGusset.
			ComputeWeldData4Bracing(fillerData, BoltPatternOnBrace2, 2, out dWeldLengthTopD2, out dWeldLengthBottomD2,
					out dWidthAtGusset2, out dThroatAtGusset2, out dDist2BeamsD2, out ptExteriorGusset2);

			// Both exterior points lie on the column axis line, so their distance is measured
			// along the column. Example: points 500 apart with projections 20 and 30 give a gusset
			// length of 450.
			m_dGussetLengthAtColumn = ptExteriorGusset1.DistanceTo(ptExteriorGusset2) -
					fillerData.dProjection5 - fillerData.dProjection6;

			// These offsets stay zero on the welded path, where no column bolt checks use them.
			double dLeftBoltOffset = 0.0, dRightBoltOffset = 0.0;
			double dLeftBoltOffsetEP = 0.0, dRightBoltOffsetEP = 0.0;
			// Both helpers write m_dfMc, m_dfNc and m_dfVc. The end-plate helper runs second, so
			// when it gets to its force loop its values are the ones the checks read. Each helper
			// returns before its force loop when it has no bolts to lay out; if both return early,
			// the arrays keep the zeros from setDefaultValues.
			if (fillerData.nBGConnectionType == 2 || fillerData.nBGConnectionType == 3 || fillerData.nCreateEndPlatePg9 == 2)
			{
				getBoltPatternOnColumn_BoltedConnection(fillerData, ptExteriorGusset1, ptExteriorGusset2,
						out BoltPatternOnColumn, out dLeftBoltOffset, out dRightBoltOffset);
				getBoltPatternOnColumn_EndPlateConnection(fillerData, ptExteriorGusset1, ptExteriorGusset2,
						out BoltPatternOnColumnEP, out dLeftBoltOffsetEP, out dRightBoltOffsetEP);
			}
			else
				computeForcesForWeldedConnection(fillerData, ptExteriorGusset1, ptExteriorGusset2);

			// One pass per loading case. setDefaultValues trimmed m_sCaseName to the shorter force
			// array, so every index is valid for N1, N2, Mc, Nc and Vc.
			for (int nUnbalancedMomentCase = 0; nUnbalancedMomentCase < m_sCaseName.Length; ++nUnbalancedMomentCase)
			{
				// The chapter heading is skipped when the only case is the SimpleMax envelope; see
				// setDefaultValues.
				if (bShowLoadCaseName)
					Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[nUnbalancedMomentCase]));

				// A diagonal counts as bolted only when its pattern has both rows and columns.
				// Otherwise the brace weld is checked if a weld location is set; when neither
				// applies, no connection check runs for that diagonal.
				if (0 != BoltPatternOnBrace1.nv && 0 != BoltPatternOnBrace1.nh)
					eJlStatus |= checkBolts(Report, BoltPatternOnBrace1, fillerData, nUnbalancedMomentCase, 1);
				else if (0 != fillerData.nDiagGussetWeldLocation1)
					eJlStatus |= checkWeldOnBracing(Report, BoltPatternOnBrace1, fillerData, dWeldLengthTopD1,
							dWeldLengthBottomD1, dWidthAtGusset1, dThroatAtGusset1,
							nUnbalancedMomentCase, 1);
				// The brace and gusset checks run for diagonal 1 whatever its connection type.
				eJlStatus |= checkBracing(Report, BoltPatternOnBrace1, fillerData, nUnbalancedMomentCase, 1);
				eJlStatus |= checkGusset(Report, BoltPatternOnBrace1, fillerData, dWeldLengthTopD1,
						dWeldLengthBottomD1, dDist2BeamsD1, nUnbalancedMomentCase, 1);

				// Same selection for diagonal 2, based on its own pattern and weld location.
				if (0 != BoltPatternOnBrace2.nv && 0 != BoltPatternOnBrace2.nh)
					eJlStatus |= checkBolts(Report, BoltPatternOnBrace2, fillerData, nUnbalancedMomentCase, 2);
				else if (0 != fillerData.nDiagGussetWeldLocation2)
					eJlStatus |= checkWeldOnBracing(Report, BoltPatternOnBrace2, fillerData, dWeldLengthTopD2,
							dWeldLengthBottomD2, dWidthAtGusset2, dThroatAtGusset2,
							nUnbalancedMomentCase, 2);
				eJlStatus |= checkBracing(Report, BoltPatternOnBrace2, fillerData, nUnbalancedMomentCase, 2);
				eJlStatus |= checkGusset(Report, BoltPatternOnBrace2, fillerData, dWeldLengthTopD2,
						dWeldLengthBottomD2, dDist2BeamsD2, nUnbalancedMomentCase, 2);

				// At most one column-side branch runs, in this order of precedence: bolted end
				// plate (2), welded end plate (1), then a bolted gusset-to-column connection (type
				// above 1).
				if (2 == fillerData.nCreateEndPlatePg9) // check end plate on column
				{
					Report.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_EP"]);
					addColumnForcesValues(Report, nUnbalancedMomentCase);
					eJlStatus |= checkBoltsOnEndPlate(Report, BoltPatternOnColumnEP, fillerData, dLeftBoltOffsetEP,
							dRightBoltOffsetEP, nUnbalancedMomentCase);
					eJlStatus |= checkEndPlate(Report, BoltPatternOnColumnEP, fillerData, nUnbalancedMomentCase);
				}
				else if (1 == fillerData.nCreateEndPlatePg9) // check end plate weld on column
				{
					Report.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_EPWeld"]);
					addColumnForcesValues(Report, nUnbalancedMomentCase);
					eJlStatus |= checkWeldOnEndPlate(Report, fillerData, nUnbalancedMomentCase);
				}
				else if (1 < fillerData.nBGConnectionType) // check bolts on gusset-column connection
				{
					Report.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_Bolted"]);
					addColumnForcesValues(Report, nUnbalancedMomentCase);
					eJlStatus |= checkBoltsOnColumn(Report, BoltPatternOnColumn, fillerData, dLeftBoltOffset,
							dRightBoltOffset, nUnbalancedMomentCase);
					eJlStatus |= checkGussetAtColumn(Report, BoltPatternOnColumn, fillerData, nUnbalancedMomentCase);
				}

				// Checked in addition to the branch above, so connection type 3 gets both the
				// column bolt check and this weld check in the same pass.
				if (1 == fillerData.nBGConnectionType || 3 == fillerData.nBGConnectionType)
					eJlStatus |= checkWeldOnGusset(Report, fillerData, nUnbalancedMomentCase);
			}

			// Runs once after all cases; capacity parameters are written back to the joint from
			// the filled report.
			Utils.SetParametersConnectionCapacity(Joint, this, Report);
			Report.SetSupportMathMl(true);
            Report.SetSupportGreekLetters(true);
			// The short text report is always produced, under the name GetLastReportFilename
			// returns for the quick report.
			Report.GenerateShortReport(Joint.GetModuleOutputFileName(this) + ".txt");

            // The detailed format follows the setting read by setDefaultValues during this call.
            if (eDetailedReportFormat.RTF == m_DetailedReportFormat)
            {
                Report.GenerateDetailedRTFReport(Joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
                Report.GenerateDetailedReport(Joint.GetModuleOutputFileName(this) + ".html");

			return eJlStatus;
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.RecalculateSimpleMaxTorsor"/>
		/// </summary>
		public int RecalculateSimpleMaxTorsor
		{
			// Plain storage for the host; nothing in this class derives a value from it.
			get { return m_nRecalculateSimpleMaxTorsor; }
			set { m_nRecalculateSimpleMaxTorsor = value; }
		}

		/// <summary>
		/// See <see cref="INodeStressAppModuleExtension.GetUsedParameters"/>
		/// </summary>
		public void GetUsedParameters(ref System.Array pUsedParams)
		{
			// Parameter names handed to the host as the ones this module reads.
			string[] strArray = 
			{
				"PlateThickness", "Dist2Diag1", "Dist2Diag2", "GussetPlCentered",
				// template for double gusset bolts on braces
				"GDDiameter", 
				"GDNoLinesDiag1", "GDNoColumnsDiag1", "GDNoLinesDiag2", "GDNoColumnsDiag2", 
				"DistBoltDiag1", "IntermedDistLines1", "DistBoltGusset1", "EdgeDist1", 
				"IntermedDistCols1", 
				"DistBoltDiag2", "IntermedDistLines2", "DistBoltGusset2", "EdgeDist2", 
				"IntermedDistCols2", 
				// weld on double gusset beams
				"Projection1", "Projection4", "Projection5", "Projection6", 
				"BeamGussetWeldTh", 
				"Diag1GussetWeldTh", "Diag1GussetWeldLocation", "Diag1WeldLength", 
				"Diag2GussetWeldTh", "Diag2GussetWeldLocation", "Diag2WeldLength", 
				// stiffener on double gusset bracings
				"Thickness", "Stiffener", 
				// end plate on gusset-column connection
				"CreateEndPlatePg9", 
				"WidthLayoutPg9", "WidthPg9", "WidthOffset1Pg9", "WidthOffset2Pg9", 
				"HeightLayoutPg9", "HeightPg9", "HeightOffset1Pg9", "HeightOffset2Pg9", 
				"BoltLayout", "BoltsOnGaugeLine", "Gauge", "EdgeDistance1", "EdgeDistance2", 
				"Offset1", "NumberOfBolts", "IntermediateDistance", "EdgeDistance3", 
				"EdgeDistance4", "Offset2", 
				"BoltsDiameter", 
				"SlottedParts", "SlotDirection", "SlotOffset", "SlotLength", 
				// bolted gusset-column connection
				"BGConnectionType", 
				"BGDiameter", 
				"BoltsInGroup1Along", "Dist4Gr1", "BoltsInGroup2Along", "Dist4Gr2", 
				"BoltsPositionAlong", "DistBtwGroups", "DistGussetBoltAlong", 
				"CreateBoltsInside", "Trusquinage", "NoBoltsAcross", "DistBtwBoltsAcross", 
				"DistGussetBoltAcross"
			};
			// A string[] converts implicitly to System.Array, so the host receives the array
			// itself through the ref parameter.
			pUsedParams = strArray;
		}
		#endregion

		/// <summary>
		/// Check the weld of the end plate attached on column
		/// </summary>
		private eJointStatus checkWeldOnEndPlate(JointDesignReport Report,
				JointFillerData fillerData, int nTorsorsIndex)
		{
			// Checks the weld joining the end plate to the column under the column forces of one
			// loading case.
			eJointStatus eJlStatus = eJointStatus.OK;

			double dStrengthWidth = 0.0, dStrengthHeight = 0.0;
			// Weld height along the column: 0 uses the gusset length, 1 the template height, and 2
			// the gusset length plus both height offsets (for example 450 + 25 + 25 = 500).
			if (0 == fillerData.nHeightLayoutPg9) // automatic
			{
				dStrengthHeight = m_dGussetLengthAtColumn;
			}
			else if (1 == fillerData.nHeightLayoutPg9) // by template
			{
				dStrengthHeight = fillerData.dHeightPg9;
			}
			else // by offset
			{
				dStrengthHeight = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 +
						fillerData.dHeightOffset2Pg9;
			}

			// The column dimension that faces the plate depends on how the column is turned
			// relative to diagonal 1: rotated gives the profile height, otherwise the profile
			// width.
			double dBeamHeight = 0.0;
            bool bBeamRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[(object)0],
                    (IBeam)m_joint.InputObjects[(object)1], out bBeamRotated, true);
			if (bBeamRotated) // as W
				dBeamHeight = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getGeometricalData(eProfCommonData.ipHEIGHT);
			else // as HSS or RHS parallel to the connecting member
				dBeamHeight = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getGeometricalData(eProfCommonData.ipWIDTH);

			// Weld width: 0 uses that column dimension, 1 the template width, and 2 the column
			// dimension less both width offsets (for example 300 - 10 - 10 = 280).
			if (0 == fillerData.nWidthLayoutPg9) // automatic
			{
				dStrengthWidth = dBeamHeight;
			}
			else if (1 == fillerData.nWidthLayoutPg9) // by template
			{
				dStrengthWidth = fillerData.dWidthPg9;
			}
			else // by offset
			{
				dStrengthWidth = dBeamHeight - fillerData.dWidthOffset1Pg9 -
						fillerData.dWidthOffset2Pg9;
			}

			// The column is the first welded part and the plate the second, in the order
			// WeldStrengthCheck receives them.
			Material[] arrMaterial = new Material[2] { m_ColumnMaterial, m_PlateMaterial };
			// The main seam runs across the width; the height becomes the length of the two
			// additional seams below.
			WeldStrengthCheck weldCheck = new WeldStrengthCheck(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem,
					fillerData.dBeamGussetWeldTh, dStrengthWidth, arrMaterial);
			// A moment-flange weld with one main seam across the plate and two extra seams of the
			// same throat along its height.
			weldCheck.MomentFlangeCase = true;
			weldCheck.NumberOfIdenticalConnObjs = 1;
			weldCheck.NumberOfWeldSeams = 1;
			weldCheck.NumberOfWeldSeamsAdditional = 2;
			weldCheck.WeldThicknessAdditional = fillerData.dBeamGussetWeldTh;
			weldCheck.WeldLengthAdditional = dStrengthHeight;
			// Every BeamData dimension is set to the plate thickness, so the welded part is
			// described as the plate itself.
			weldCheck.BeamData.dHeight = fillerData.dPlateThickness;
			weldCheck.BeamData.dFlange = fillerData.dPlateThickness;
			weldCheck.BeamData.dWeb = fillerData.dPlateThickness;
			weldCheck.BeamData.dWidth = fillerData.dPlateThickness;
			// Position 3 is used only by this end-plate weld check; checkWeldOnGusset uses 1 or 2.
			weldCheck.WeldPosition = 3;

			// Magnitudes of Mc, Nc and Vc are checked; a zero result from Check counts as OK and
			// anything else as FAILED.
			eJlStatus = (0 == (int)weldCheck.Check(Math.Abs(m_dfMc[nTorsorsIndex]),
                    Math.Abs(m_dfNc[nTorsorsIndex]), Math.Abs(m_dfVc[nTorsorsIndex]))) ?
					eJointStatus.OK : eJointStatus.FAILED;

			return eJlStatus;
		}

		/// <summary>
		/// Check the end plate attached on column
		/// </summary>
		private eJointStatus checkEndPlate(JointDesignReport Report,
				RectangularBoltPattern BoltPattern,
				JointFillerData fillerData, int nTorsorsIndex)
		{
			// Shear check of the end plate against the column shear only.
			eJointStatus eJlStatus;

			// The row gaps include both end distances. getBoltPatternOnColumn_EndPlateConnection
			// makes the last gap close the layout, so this sum equals the plate's strength height.
			double dTotalHeight = 0.0;
			for (int nIndex = 0; nIndex < BoltPattern.IntermedDistRows.Length; ++nIndex)
                dTotalHeight += BoltPattern.IntermedDistRows[nIndex];

			// The plate is checked in shear over that height with the gusset plate thickness and
			// plate material.
			ShearVerification shearCheck = new ShearVerification(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem, BoltPattern,
					dTotalHeight, fillerData.dPlateThickness, m_PlateMaterial);
			shearCheck.NumberOfIdenticalConnObjs = 1;
			shearCheck.ShearCheckingOnMain = true;

			// Only the magnitude of Vc enters; Mc and Nc are not used by this check.
			eJlStatus = (0 == (int)shearCheck.Check(Math.Abs(m_dfVc[nTorsorsIndex]))) ?
					eJointStatus.OK : eJointStatus.FAILED;

			return eJlStatus;
		}

		/// <summary>
		/// Check the bolts ON the end plate
		/// </summary>
		private eJointStatus checkBoltsOnEndPlate(JointDesignReport Report,
				RectangularBoltPattern BoltPattern,
				JointFillerData fillerData, double dLeftOffset, double dRightOffset,
				int nTorsorsIndex)
		{
			// Checks the end-plate bolts between the plate and the column under Nc and Vc.
			eJointStatus eJlStatus = eJointStatus.OK;

			// Two plies: index 0 is the plate and index 1 the column wall the bolts pass through.
			double[] arrPlatesThickness = new double[2];
			double[] arrPlatesMaterialTensileStrength = new double[2];
			arrPlatesThickness[0] = fillerData.dPlateThickness;

			// A rotated column takes its web as the second ply, otherwise its flange.
			bool bBeamRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[(object)0],
                    (IBeam)m_joint.InputObjects[(object)1], out bBeamRotated, true);
			if (bBeamRotated) // as W
				arrPlatesThickness[1] = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getGeometricalData(eProfCommonData.ipWEB_THICK);
			else // as HSS or RHS parallel to the connecting member
				arrPlatesThickness[1] = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getGeometricalData(eProfCommonData.ipFLANGE_THICK);

			// Tensile strengths are listed in the same ply order as the thicknesses.
			arrPlatesMaterialTensileStrength[0] = m_PlateMaterial.Fu;
			arrPlatesMaterialTensileStrength[1] = m_ColumnMaterial.Fu;
			BoltStrengthCheck boltCheck = new BoltStrengthCheck(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem, BoltPattern,
					arrPlatesThickness, arrPlatesMaterialTensileStrength);
			// The column situation applies only when the column is not rotated relative to
			// diagonal 1.
			bool bColumnCheck = true; 
			if (bBeamRotated)
				bColumnCheck = false;
			boltCheck.ColumnSituation = bColumnCheck;

			// All vertical offsets are zero; only the second horizontal offsets carry the side
			// overhang of the plate computed with the bolt pattern.
			boltCheck.BoltVerticalTopOffset[0] = 0.0;
			boltCheck.BoltVerticalTopOffset[1] = 0.0;
			boltCheck.BoltVerticalBottomOffset[0] = 0.0;
			boltCheck.BoltVerticalBottomOffset[1] = 0.0;
			boltCheck.BoltVerticalBottomOffset[2] = 0.0;
			boltCheck.BoltHorizontalLeftOffset[0] = 0.0;
			boltCheck.BoltHorizontalLeftOffset[1] = dLeftOffset;
			boltCheck.BoltHorizontalRightOffset[0] = 0.0;
			boltCheck.BoltHorizontalRightOffset[1] = dRightOffset;
			boltCheck.ThreadCondition = (eBoltThreadCondition)m_BoltThreadCondition;
			boltCheck.BoltStandard = fillerData.sBoltsStandard;
			boltCheck.BoltMaterial = fillerData.sBoltsMaterial;
			boltCheck.NumberOfIdenticalConnObjs = 1;
			boltCheck.SlottedHoles = fillerData.nSlottedParts;
			boltCheck.SlottedDirection = fillerData.nSlotDirection;
			boltCheck.BoltCheckingOnMain = true;
			// 2 marks end-plate bolts. In this class, column bolts use 1 and brace bolts use 0.
			boltCheck.BoltPositionForGussetJoints = 2;
			boltCheck.BeamWebThickness =
					((IBeam)m_joint.InputObjects[(object)1]).getProfType().getGeometricalData(eProfCommonData.ipWEB_THICK);

			// Unlike the weld checks, signed Nc and Vc are passed, and the moment is 0.
			eJlStatus = (0 == (int)boltCheck.Check(0.0, m_dfNc[nTorsorsIndex], m_dfVc[nTorsorsIndex])) ?
					eJointStatus.OK : eJointStatus.FAILED;

			// Only a positive Nc triggers the combined shear-and-tension verification, and its
			// result is OR-ed into the status.
			if (0.0 < m_dfNc[nTorsorsIndex])
			{
				eJlStatus |= (0 == (int)boltCheck.BoltShearAndTensionVerification(
                        m_dfNc[nTorsorsIndex], m_dfVc[nTorsorsIndex], 0.0)) ?
						eJointStatus.OK : eJointStatus.FAILED;
			}

			return eJlStatus;
		}

		/// <summary>
		/// Check the weld between double gusset beams
		/// </summary>
		private eJointStatus checkWeldOnGusset (JointDesignReport Report, JointFillerData fillerData,
				int nTorsorsIndex)
		{
			// Checks the weld that joins the gusset to the column face or to the end plate.
			eJointStatus eJlStatus = eJointStatus.OK;

			// Two seams, one on each face of the gusset plate.
			int nNumberOfWeldSeams = 2;
			
			Material[] arrMaterial = new Material[2];
			// The first welded part is the column when there is no end plate, otherwise the end
			// plate; the second is always the gusset plate.
			if (0 == fillerData.nCreateEndPlatePg9)
				arrMaterial[0] = m_ColumnMaterial;
			else
				arrMaterial[0] = m_PlateMaterial;
			arrMaterial[1] = m_PlateMaterial;
			// The weld runs over the full gusset length at the column, with the beam-gusset
			// throat.
			WeldStrengthCheck weldCheck = new WeldStrengthCheck(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem,
					fillerData.dBeamGussetWeldTh, m_dGussetLengthAtColumn, arrMaterial);
			// Position 1 is a weld to the column and 2 a weld to the end plate.
			weldCheck.WeldPosition = (0 == fillerData.nCreateEndPlatePg9) ? 1 : 2;
			weldCheck.NumberOfWeldSeams = nNumberOfWeldSeams;

			// Magnitudes of all three column forces are checked for the given loading case.
			eJlStatus = (0 == (int)weldCheck.Check(Math.Abs(m_dfMc[nTorsorsIndex]),
                    Math.Abs(m_dfNc[nTorsorsIndex]), Math.Abs(m_dfVc[nTorsorsIndex]))) ?
					eJointStatus.OK : eJointStatus.FAILED;

			return eJlStatus;
		}

		/// <summary>
		/// Check the double gusset towards the column
		/// </summary>
		private eJointStatus checkGussetAtColumn(JointDesignReport Report,
				RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
		{
			// Shear check of the gusset plate at the column bolts, once in each direction.
			eJointStatus eJlStatus;

			// The row gap sum gives the height along the column and the column gap sum gives the
			// width across it.
			double dTotalHeight = 0.0;
			for (int nIndex = 0; nIndex < BoltPattern.IntermedDistRows.Length; ++nIndex)
                dTotalHeight += BoltPattern.IntermedDistRows[nIndex];

			double dTotalWidth = 0.0;
			for (int nIndex = 0; nIndex < BoltPattern.IntermedDistCols.Length; ++nIndex)
				dTotalWidth += BoltPattern.IntermedDistCols[nIndex];

			// A single checker instance is first set up with the width and checked across against
			// Nc.
			ShearVerification shearCheck = new ShearVerification(EC3Joints.SingleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem, BoltPattern,
					dTotalWidth, fillerData.dPlateThickness, m_PlateMaterial);
			shearCheck.NumberOfIdenticalConnObjs = 1;
			shearCheck.ShearCheckingOnMain = true;
			eJlStatus = (0 == (int)shearCheck.CheckOnOtherDir(Math.Abs(m_dfNc[nTorsorsIndex]))) ?
					eJointStatus.OK : eJointStatus.FAILED;

			// Height and main flag are switched before the second call, so the same instance then
			// checks shear along the column against Vc. The order of these assignments and calls
			// matters.
			shearCheck.ObjectHeight = dTotalHeight;
			shearCheck.ShearCheckingOnMain = false;
			eJlStatus |= (0 == (int)shearCheck.Check(Math.Abs(m_dfVc[nTorsorsIndex]))) ?
					eJointStatus.OK : eJointStatus.FAILED;

			return eJlStatus;
		}

		/// <summary>
		/// Check the bolts on column
		/// </summary>
		private eJointStatus checkBoltsOnColumn(JointDesignReport Report,
				RectangularBoltPattern BoltPattern, JointFillerData fillerData,
				double dLeftOffset, double dRightOffset, int nTorsorsIndex)
		{
			// Checks the bolts that join the gusset to the column.
			eJointStatus eJlStatus = eJointStatus.OK;

			double[] arrPlatesThickness = new double[2];
			double[] arrPlatesMaterialTensileStrength = new double[2];
			double dTotalHeight = 0.0;
			int nIndex;
			for (nIndex = 0; nIndex < BoltPattern.IntermedDistRows.Length; ++nIndex)
                dTotalHeight += BoltPattern.IntermedDistRows[nIndex];

			// The plies are the gusset plate and the column web; unlike the end-plate case, the
			// column's orientation is not considered here.
			arrPlatesThickness[0] = fillerData.dPlateThickness;
			arrPlatesThickness[1] = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getGeometricalData(eProfCommonData.ipWEB_THICK);
			arrPlatesMaterialTensileStrength[0] = m_PlateMaterial.Fu;
			arrPlatesMaterialTensileStrength[1] = m_ColumnMaterial.Fu;
			BoltStrengthCheck boltCheck = new BoltStrengthCheck(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem, BoltPattern,
					arrPlatesThickness, arrPlatesMaterialTensileStrength);
			// Only the second left offset is set; it carries the left offset from the bolted
			// column layout.
			boltCheck.BoltHorizontalLeftOffset[0] = 0.0;
			boltCheck.BoltHorizontalLeftOffset[1] = dLeftOffset;
			boltCheck.ThreadCondition = (eBoltThreadCondition)m_BoltThreadCondition;
			// The BG bolt fields are read in readFillerData only when the connection type is above
			// 1, which is always the case when this method is called.
			boltCheck.BoltStandard = fillerData.sBGBoltsStandard;
			boltCheck.BoltMaterial = fillerData.sBGBoltsMaterial;
			boltCheck.NumberOfIdenticalConnObjs = 1;
			// Bolts on both sides of the column are assumed when CreateBoltsInside is 1.
			boltCheck.BoltsOnBothSidesOfTheColumn = (1 == fillerData.nCreateBoltsInside);
			boltCheck.BoltPositionForGussetJoints = 1;

			// Signed Mc, Nc and Vc are passed for this loading case.
			eJlStatus = (0 == (int)boltCheck.Check(m_dfMc[nTorsorsIndex], m_dfNc[nTorsorsIndex],
                    m_dfVc[nTorsorsIndex])) ? eJointStatus.OK : eJointStatus.FAILED;

			return eJlStatus;
		}

		/// <summary>
		/// Check double gusset towards braces
		/// </summary>
		private eJointStatus checkGusset(JointDesignReport Report, RectangularBoltPattern BoltPattern,
				JointFillerData fillerData, double dWeldLengthTop, double dWeldLengthBottom,
				double dDistBtwBeams, int nTorsorsIndex, int nDiagIndex)
		{
			// Checks the gusset plate under the axial force of one diagonal, including buckling
			// data when that force is compressive.
			eJointStatus eJlStatus = eJointStatus.OK;
			// Input index of the diagonal: 1 for diagonal 1, the last input for diagonal 2.
			int nIndex = (1 == nDiagIndex ? nDiagIndex : m_joint.InputObjects.Count - 1);

			GussetStrengthCheck gussetCheck = new GussetStrengthCheck(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem,
					BoltPattern, m_PlateMaterial, fillerData.dPlateThickness);
			// Two identical gussets are counted when GussetPlCentered is 2, otherwise one.
			gussetCheck.NumberOfIdenticalConnObjs = (2 == fillerData.nGussetPlCentered) ? 2 : 1;
			// The distance between members comes from ComputeWeldData4Bracing for this diagonal.
			gussetCheck.DistBtwMembers = dDistBtwBeams;
			// Without bolts, the weld length is the mean of the top and bottom lengths, and the
			// brace height at the gusset is its width if rotated or its height otherwise.
			if (0 == BoltPattern.nh || 0 == BoltPattern.nh)
			{
				gussetCheck.WeldLength = (dWeldLengthTop + dWeldLengthBottom) / 2.0;
                bool bBeamRotated;
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[(object)nIndex], 
                        (IBeam)m_joint.InputObjects[(object)0], out bBeamRotated, true);
				if (bBeamRotated) // as W
					gussetCheck.BracingHeightAtGusset = ((IBeam)m_joint.InputObjects[(object)nIndex]).getProfType().getGeometricalData(eProfCommonData.ipWIDTH);
				else // as HSS or RHS perpendicular to the connecting member
					gussetCheck.BracingHeightAtGusset = ((IBeam)m_joint.InputObjects[(object)nIndex]).getProfType().getGeometricalData(eProfCommonData.ipHEIGHT);
			}
			
			// Buckling data is prepared only when the diagonal force is below -1e-6. Tension or a
			// zero force skips it, so the checker keeps its own radius and area.
			if ((1 == nDiagIndex && -1e-6 > m_dfN1[nTorsorsIndex]) ||
					(2 == nDiagIndex && -1e-6 > m_dfN2[nTorsorsIndex]))
			{
				double dStiff1Width = 0.0, dStiff2Width = 0.0;
				// Stiffener widths come from the geometry search in getStiffenerWidth and are zero
				// when no stiffener is set.
				getStiffenerWidth(fillerData, nDiagIndex, out dStiff1Width, out dStiff2Width);
				// verify if BeamData is obtained from W
				bool bBeamRotated;
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[(object)0],
                        (IBeam)m_joint.InputObjects[(object)1], out bBeamRotated, true);
				// For a rotated column the flange thickness is deducted from each stiffener width,
				// floored at zero: 80 with a 12 flange gives 68, and 10 gives 0.
				if (bBeamRotated)
				{
					double dBeamFlange = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getGeometricalData(eProfCommonData.ipFLANGE_THICK);
					dStiff1Width = Math.Max(0.0, dStiff1Width - dBeamFlange);
					dStiff2Width = Math.Max(0.0, dStiff2Width - dBeamFlange);
				}

				double dShearArea;
				// The gyration radius is computed from the buckling height, plate thickness,
				// stiffener widths and stiffener thickness. The same call returns the buckling
				// area through its out parameter.
				gussetCheck.GyrationRadius = Utils.getGyrationRadiusAndBucklingArea(
						getBucklingHeight(fillerData, BoltPattern, gussetCheck.DistBtwMembers,
							gussetCheck.WeldLength, gussetCheck.BracingHeightAtGusset),
						fillerData.dPlateThickness, dStiff1Width, dStiff2Width,
						fillerData.dStiffThickness, out dShearArea);
				gussetCheck.BucklingArea = dShearArea;
			}
			// The signed diagonal force is passed, so the checker sees whether it is tension or
			// compression.
			if (1 == nDiagIndex)
				eJlStatus = (0 == (int)gussetCheck.Check(m_dfN1[nTorsorsIndex])) ? eJointStatus.OK : eJointStatus.FAILED;
			else // if nDiagIndex = 2
				eJlStatus = (0 == (int)gussetCheck.Check(m_dfN2[nTorsorsIndex])) ? eJointStatus.OK : eJointStatus.FAILED;

			return eJlStatus;
		}

		/// <summary>
		/// Check the braces
		/// </summary>
		private eJointStatus checkBracing(JointDesignReport Report, RectangularBoltPattern BoltPattern,
				JointFillerData fillerData, int nTorsorsIndex, int nDiagIndex)
		{
			// Checks the diagonal itself at the gusset connection.
			eJointStatus eJlStatus = eJointStatus.OK;

			IBeam beamDiagonal;
			if (1 == nDiagIndex)
				beamDiagonal = (IBeam)m_joint.InputObjects[(object)1];
            else
                beamDiagonal = (IBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];

			bool bBeamRotated;
			Utils.isMainBeamRotated(beamDiagonal, (IBeam)m_joint.InputObjects[(object)0], out bBeamRotated, true);

			// Area of the profile's outer polygon, treated as a solid section.
			double dProfileSolidArea = ((DSCGEOMCOMLib.AugPolygon3d)beamDiagonal.getProfType().
					getOuterAugPolygon(true, 0.0, false, false)).Area;
			ProfileData profileData = new ProfileData();
			Utils.setProfileData(beamDiagonal, ref profileData);
			BracingStrengthCheck braceCheck = new BracingStrengthCheck(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem,
					BoltPattern, profileData, m_DiagonalMaterial, dProfileSolidArea);
			// The count of identical members is (inputs - 1) / 2 in integer division: 3 inputs
			// give 1 and 5 inputs give 2.
			braceCheck.NumberOfIdenticalConnObjs = ((m_joint.InputObjects.Count - 1) / 2);
			// A rotated brace meets the gusset with its flange, so it uses flange thickness and
			// width; otherwise it uses web thickness and height.
			if (bBeamRotated) // as W
			{
				braceCheck.BracingThicknessAtGusset =  profileData.tf;
				braceCheck.BracingHeightAtGusset = profileData.W;
			}
			else // as HSS or RHS perpendicular to the connecting member
			{
				braceCheck.BracingThicknessAtGusset =  profileData.tw;
				braceCheck.BracingHeightAtGusset = profileData.H;
			}

			// Signed diagonal force of the chosen diagonal for this loading case.
			if (1 == nDiagIndex)
				eJlStatus = (0 == (int)braceCheck.Check(m_dfN1[nTorsorsIndex])) ? eJointStatus.OK : eJointStatus.FAILED;
			else // if nDiagIndex = 2
				eJlStatus = (0 == (int)braceCheck.Check(m_dfN2[nTorsorsIndex])) ? eJointStatus.OK : eJointStatus.FAILED;

			return eJlStatus;
		}

		/// <summary>
		/// Check the weld between gusset and brace
		/// </summary>
		private eJointStatus checkWeldOnBracing(JointDesignReport Report, RectangularBoltPattern BoltPattern,
				JointFillerData fillerData, double dWeldLengthTop, double dWeldLengthBottom,
				double dEdgeDistTop, double dEdgeDistBottom, int nTorsorsIndex, int nDiagIndex)
		{
			// Checks the weld between a gusset and a diagonal when that diagonal has no bolts.
			eJointStatus eJlStatus = eJointStatus.OK;

			double dWeldThickness = 0.0;
			double dWeldLength = 0.0;
			bool bMomentFlangeCase = true;
			IProfType profileToCheck;
			// The moment-flange case holds for a non-W brace whose gusset is not centered with
			// code 1.
			if (1 == nDiagIndex)
			{
				profileToCheck = ((IStraightBeam)m_joint.InputObjects[(object)1]).getProfType();
				dWeldThickness = fillerData.dDiagGussetWeldTh1;
				dWeldLength = fillerData.dWeldLength1;
				bMomentFlangeCase = ("W" != Utils.getBeamType((IBeam)m_joint.InputObjects[(object)1])) &&
						(1 != fillerData.nGussetPlCentered);
			}
			else // if (2 == nDiagIndex)
			{
				profileToCheck = ((IStraightBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)]).getProfType();
				dWeldThickness = fillerData.dDiagGussetWeldTh2;
				dWeldLength = fillerData.dWeldLength2;
				bMomentFlangeCase = ("W" != Utils.getBeamType((IBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)])) &&
						(1 != fillerData.nGussetPlCentered);
			}
			// A gusset centered with code 1 doubles both lengths, for example 100 to 200.
			if (1 == fillerData.nGussetPlCentered)
			{
				dWeldLengthTop *= 2;
				dWeldLengthBottom *= 2;
			}
			// In the moment-flange case the shorter of the two lengths is the weld length;
			// otherwise the top length is used and the bottom length is added as a second seam
			// below.
			if (bMomentFlangeCase)
				dWeldLength = Math.Min(dWeldLengthTop, dWeldLengthBottom);
			else
				dWeldLength = dWeldLengthTop;
			int nNumberOfWeldSeams = 1;
			int nCombiWeldPos = -1;
			// Scans the created objects for the first one whose role is named "Weld". Any result
			// other than -1 from its IsCombiWelding means two seams are checked.
			for (int nCreatedObjectIndex = 0; nCreatedObjectIndex < m_joint.CreatedObjects.Count;
                    ++nCreatedObjectIndex)
			{
				if ("Weld" == m_joint.CreatedObjects[(object)nCreatedObjectIndex].RoleObject.Name.ToString())
				{
					nCombiWeldPos = ((IWeld)m_joint.CreatedObjects[(object)nCreatedObjectIndex]).IsCombiWelding();
					break;
				}
			}
			if (-1 != nCombiWeldPos)
				nNumberOfWeldSeams = 2;

			Material[] arrMaterial = new Material[2];
			// The brace is the first welded part and the gusset plate the second.
			arrMaterial[0] = m_DiagonalMaterial;
			arrMaterial[1] = m_PlateMaterial;
			WeldStrengthCheck weldCheck = new WeldStrengthCheck(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem, dWeldThickness,
					dWeldLength, arrMaterial);
			// The local moment-flange flag only selects the lengths above; the checker itself is
			// always run in the non-moment-flange mode.
			weldCheck.MomentFlangeCase = false;
			weldCheck.NumberOfIdenticalConnObjs = 1;
			weldCheck.NumberOfWeldSeams = nNumberOfWeldSeams;
			// The extra seam uses the bottom length and the same throat, and the edge distances
			// from the brace axis to both profile sides go with it.
			if (!bMomentFlangeCase)
			{
				weldCheck.WeldLengthAdditional = dWeldLengthBottom;
				weldCheck.WeldThicknessAdditional = dWeldThickness;
				double[] arrEdgeDist = new double[2] { dEdgeDistTop, dEdgeDistBottom };
				weldCheck.BracingEdgeDist = arrEdgeDist;
			}
			// Height, flange and web come from the brace profile. The width is the brace height at
			// the gusset stored earlier by ComputeWeldData4Bracing, so that method must run first.
			weldCheck.BeamData.dHeight = profileToCheck.getGeometricalData(eProfCommonData.ipHEIGHT);
			weldCheck.BeamData.dFlange = profileToCheck.getGeometricalData(eProfCommonData.ipFLANGE_THICK);
			weldCheck.BeamData.dWeb = profileToCheck.getGeometricalData(eProfCommonData.ipWEB_THICK);
			weldCheck.BeamIndex = nDiagIndex;

			if (1 == nDiagIndex)
			{
				weldCheck.BeamData.dWidth = m_dDiag1HeightAtGusset;
				// Only the magnitude of the axial force is checked, with no moment or shear.
				eJlStatus = (0 == (int)weldCheck.Check(0.0, Math.Abs(m_dfN1[nTorsorsIndex]), 0.0)) ?
						eJointStatus.OK : eJointStatus.FAILED;
			}
			else
			{
				weldCheck.BeamData.dWidth = m_dDiag2HeightAtGusset;
				eJlStatus = (0 == (int)weldCheck.Check(0.0, Math.Abs(m_dfN2[nTorsorsIndex]), 0.0)) ?
						eJointStatus.OK : eJointStatus.FAILED;
			}

			return eJlStatus;
		}

		/// <summary>
		/// Check the bolts on braces
		/// </summary>
		private eJointStatus checkBolts (JointDesignReport Report, RectangularBoltPattern BoltPattern,
				JointFillerData fillerData, int nTorsorsIndex, int nDiagIndex)
		{
			// Checks the bolts joining a diagonal to the gusset under its axial force.
			eJointStatus eJlStatus = eJointStatus.OK;

			double[] arrPlatesThickness = new double[2];
			double[] arrPlatesMaterialTensileStrength= new double[2];
			arrPlatesThickness[0] = fillerData.dPlateThickness;
			bool bBeamRotated;
			int nBraceIndex = 1;
			// Index of the diagonal in the inputs: 1, or the last input for diagonal 2.
			if (2 == nDiagIndex)
				nBraceIndex = m_joint.InputObjects.Count - 1;
			Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[(object)nBraceIndex], 
                    (IBeam)m_joint.InputObjects[(object)0], out bBeamRotated, true);
			// The brace ply is the flange when the brace is rotated relative to the column,
			// otherwise the web.
			if (bBeamRotated) // flange in the gusset plane
				arrPlatesThickness[1] = ((IBeam)m_joint.InputObjects[(object)nBraceIndex]).getProfType().getGeometricalData(eProfCommonData.ipFLANGE_THICK);
			else // as W, web in the gusset plane
				arrPlatesThickness[1] = ((IBeam)m_joint.InputObjects[(object)nBraceIndex]).getProfType().getGeometricalData(eProfCommonData.ipWEB_THICK);

			// Ply strengths follow the thickness order: gusset plate first, brace second.
			arrPlatesMaterialTensileStrength[0] = m_PlateMaterial.Fu;
			arrPlatesMaterialTensileStrength[1] = m_DiagonalMaterial.Fu;
			BoltStrengthCheck boltCheck = new BoltStrengthCheck(EC3Joints.DoubleGusset,
					new UnitsManager(Joint.Units), Report, m_DesignSystem, BoltPattern,
					arrPlatesThickness, arrPlatesMaterialTensileStrength);
			boltCheck.ColumnSituation = true; // check is done on col web
			// Shear planes are the larger of (inputs - 1) / 2 and 2 or 1 by gusset centering. 5
			// inputs with centering 0 give max(2, 1) = 2; 3 inputs with centering 2 give max(1, 2)
			// = 2.
			boltCheck.NumberOfShearPlanes = Math.Max((m_joint.InputObjects.Count - 1) / 2,
                    2 == fillerData.nGussetPlCentered ? 2 : 1);
			boltCheck.ThreadCondition = (eBoltThreadCondition)m_BoltThreadCondition;
			boltCheck.BoltStandard = fillerData.sGDBoltsStandard;
			boltCheck.BoltMaterial = fillerData.sGDBoltsMaterial;
			boltCheck.NumberOfIdenticalConnObjs = 1;
			boltCheck.SlottedHoles = 0;
			boltCheck.BoltCheckingOnMain = true;
			boltCheck.SecBeamFlange =
					((IBeam)m_joint.InputObjects[(object)nBraceIndex]).getProfType().getGeometricalData(eProfCommonData.ipFLANGE_THICK);
			boltCheck.BeamWebThickness =
					((IBeam)m_joint.InputObjects[(object)nBraceIndex]).getProfType().getGeometricalData(eProfCommonData.ipWEB_THICK);
			// The plate-side total thickness counts two plates when GussetPlCentered is 2, else
			// one.
			boltCheck.TiSum_OnPlate = ((2 == fillerData.nGussetPlCentered) ? 2 : 1) *
					fillerData.dPlateThickness;
			// A W brace counts one ply per pair of inputs beyond the column; other shapes count
			// two walls. For 3 inputs and an 8 mm ply, a W gives 8 and any other shape 16.
			if ("W" == Utils.getBeamType((IBeam)m_joint.InputObjects[(object)nBraceIndex]))
				boltCheck.TiSum_OnBeam = ((((m_joint.InputObjects.Count - 1) / 2) * arrPlatesThickness[1])) ;
			else
				boltCheck.TiSum_OnBeam = 2 * arrPlatesThickness[1];
			// 0 marks brace bolts; BeamIndex tells the checker which diagonal this is.
			boltCheck.BoltPositionForGussetJoints = 0;
			boltCheck.BeamIndex = nDiagIndex;

			// Only the magnitude of the diagonal force is checked, as pure axial load.
			if (1 == nDiagIndex)
				eJlStatus = (0 == (int)boltCheck.Check(0.0, Math.Abs(m_dfN1[nTorsorsIndex]), 0.0)) ?
						eJointStatus.OK : eJointStatus.FAILED;
			else
				eJlStatus = (0 == (int)boltCheck.Check(0.0, Math.Abs(m_dfN2[nTorsorsIndex]), 0.0)) ?
						eJointStatus.OK : eJointStatus.FAILED;

			return eJlStatus;
		}

		/// <summary>
		/// Create the joint bolt pattern
		/// </summary>
		private void getBoltPattern (JointFillerData fillerData, out RectangularBoltPattern BoltPattern,
				int nDiagIndex)
		{
			// Builds the rectangular bolt pattern of one diagonal from the joint parameters, with
			// gaps measured along and across the brace.
			IBeam columnBeam = (IBeam)m_joint.InputObjects[(object)0];
			IBeam braceBeam;
			int nNoBoltsLinesAlongBrace, nNoBoltsColumnsAcrossBrace;
			double dEdgeDist, dEdgeDistFromColumn;
			double dIntermedDistLines, dIntermedDistCols, dDistFromLastLine;
			if (1 == nDiagIndex)
			{
				braceBeam = (IBeam)m_joint.InputObjects[(object)1];
				nNoBoltsLinesAlongBrace = fillerData.nGDNoLinesDiag1;
				nNoBoltsColumnsAcrossBrace = fillerData.nGDNoColumnsDiag1;
				dEdgeDist = fillerData.dEdgeDist1;
				dEdgeDistFromColumn = fillerData.dDistBoltDiag1;
				dIntermedDistLines = fillerData.dIntermedDistLines1;
				dIntermedDistCols = fillerData.dIntermedDistCols1;
				dDistFromLastLine = fillerData.dDistBoltGusset1;
			}
			else
			{
				braceBeam = (IBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];
				nNoBoltsLinesAlongBrace = fillerData.nGDNoLinesDiag2;
				nNoBoltsColumnsAcrossBrace = fillerData.nGDNoColumnsDiag2;
				dEdgeDist = fillerData.dEdgeDist2;
				dEdgeDistFromColumn = fillerData.dDistBoltDiag2;
				dIntermedDistLines = fillerData.dIntermedDistLines2;
				dIntermedDistCols = fillerData.dIntermedDistCols2;
				dDistFromLastLine = fillerData.dDistBoltGusset2;
			}
			// If either count is zero, an empty pattern is returned at once; CheckJoint uses the
			// zero counts to switch that diagonal to the weld checks.
			if (0 != nNoBoltsLinesAlongBrace && 0 != nNoBoltsColumnsAcrossBrace)
				BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNoBoltsLinesAlongBrace, 
						nNoBoltsColumnsAcrossBrace, fillerData.dGDDiameter, 2);
			else
			{
				BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, fillerData.dGDDiameter, 2);
				return;
			}
			// The rows array holds n + 1 gaps: the first distance, n - 1 spacings, and the
			// distance after the last line. Three lines with 40, 70 and 40 give [40, 70, 70, 40],
			// 220 in total.
			BoltPattern.IntermedDistRows[0] = dEdgeDistFromColumn;
			for (int nIndex = 1; nIndex < nNoBoltsLinesAlongBrace; ++nIndex)
				BoltPattern.IntermedDistRows[nIndex] = dIntermedDistLines;
			BoltPattern.IntermedDistRows[nNoBoltsLinesAlongBrace] = dDistFromLastLine;

			// vertical bolt spacing, it could be RHS horizontal or vertical, or W profile horizontal or vertical
			bool bBeamRotated;
			// The dimension across the brace is its width when rotated relative to the column,
			// otherwise its height.
			Utils.isMainBeamRotated(braceBeam, columnBeam, out bBeamRotated, true);
			double dProfileTotalDimension = 0.0;
			if (bBeamRotated)
				dProfileTotalDimension = braceBeam.getProfType().getGeometricalData(eProfCommonData.ipWIDTH);
			else
				dProfileTotalDimension = braceBeam.getProfType().getGeometricalData(eProfCommonData.ipHEIGHT);

			// Column gaps are the edge distance, the spacings, and a remainder that makes the gaps
			// add up to the profile dimension. Profile 100, edge 30, two columns at 40 give [30,
			// 40, 30].
			BoltPattern.IntermedDistCols[0] = dEdgeDist;
			for (int nIndex = 1; nIndex < nNoBoltsColumnsAcrossBrace; ++nIndex)
				BoltPattern.IntermedDistCols[nIndex] = dIntermedDistCols;
			BoltPattern.IntermedDistCols[nNoBoltsColumnsAcrossBrace] = dProfileTotalDimension -
					dEdgeDist - (nNoBoltsColumnsAcrossBrace - 1) * dIntermedDistCols;
			// Both plies get round holes of bolt diameter plus the default tolerance, with no
			// offset.
			double dHoleTol = Utils.getDefaultDBL("C401_HoleTolerance");
			for (int nPlateIndex = 0; nPlateIndex < 2; ++nPlateIndex)
			{
				BoltPattern.Hole.HorizLength[nPlateIndex] = fillerData.dGDDiameter + dHoleTol;
				BoltPattern.Hole.VertLength[nPlateIndex] = fillerData.dGDDiameter + dHoleTol;
				BoltPattern.Hole.HorizOffset[nPlateIndex] = 0.0;
				BoltPattern.Hole.VertOffset[nPlateIndex] = 0.0;
			}
		}

		/// <summary>
		/// Compute the buckling height for double gusset
		/// </summary>
		private double getBucklingHeight(JointFillerData fillerData, RectangularBoltPattern BoltPattern,
			double dDistBtwBeams, double dWeldLength, double BracingHeightAtGusset)
		{
			// Buckling height of the gusset, used by checkGusset as the length input to the
			// gyration radius calculation.
			if (0 == fillerData.nStiffener)
			{
				// The second column gap is used only when there are at least two bolt columns,
				// that is, when the array has more than two entries.
				double dHorizontalDist = (2 < BoltPattern.IntermedDistCols.Length) ? BoltPattern.IntermedDistCols[1] : 0.0;
				double dVerticalDist = 0.0;
				// With bolts, the vertical length is every row gap except the last, which runs
				// from the first gap's edge to the last bolt line. Without bolts, the weld length
				// and the brace height at the gusset are used.
				if (0 != BoltPattern.nh && 0 != BoltPattern.nv)
				{
					for (int nIndex = 0; nIndex < BoltPattern.IntermedDistRows.Length - 1;
					        ++nIndex)
						dVerticalDist += BoltPattern.IntermedDistRows[nIndex];
				}
				else
				{
					dVerticalDist = dWeldLength;
					dHorizontalDist = BracingHeightAtGusset;
				}
				// Without stiffeners, the buckling height is the horizontal spacing plus a 30
				// degree spread on both sides over half the distance between members plus the
				// connection length. Example: spacing 60, distance 100 and connection length 60
				// give 60 + 2·tan30°·(50 + 60) ≈ 60 + 127.0 = 187.0.
				return dHorizontalDist + 2 * Math.Tan((30.0 * Math.PI)/180.0) * (dDistBtwBeams / 2.0 + dVerticalDist);
			}
			// With stiffeners the height is 30·sqrt(235/Fy) plus the stiffener thickness. Fy 355
			// gives 30·0.8136 ≈ 24.41, and a 10 stiffener makes it ≈ 34.41.
			return 30.0 * Math.Sqrt(235.0 / m_PlateMaterial.Fy) + fillerData.dStiffThickness;
		}

		/// <summary>
		/// Compute the Mc, Nc, Vc forces
		/// </summary>
		private void computeForcesForWeldedConnection(JointFillerData fillerData, IPoint3d ptExteriorGusset1,
				IPoint3d ptExteriorGusset2)
		{
			// Derives the column forces for a welded gusset, taken about the gusset mid-length.
			// The two planes are rebuilt several times below.
			IPlane plaIntersect = (IPlane)new DSCGEOMCOMLib.planeClass();
			IPlane plaCoordSys = (IPlane)new DSCGEOMCOMLib.planeClass();

			IStraightBeam beamCol = (IStraightBeam)m_joint.InputObjects[(object)0];
			IStraightBeam beamD1 = (IStraightBeam)m_joint.InputObjects[(object)1];
			IStraightBeam beamD2 = (IStraightBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];

			// get the column vertical axe at the joint
			ICS3d csColumn = null, csD1 = null;
			eBeamEnd eb1 = default(eBeamEnd), eb2 = default(eBeamEnd);
			IVector3d vcrVertical;
			IPoint3d ptOrigin;
			// The cut coordinate system of diagonal 1 on the column supplies the reference origin
			// and the column's Z axis used as the intersect-plane normal.
			beamD1.getCutOuterCS(true, beamCol, ref csColumn, ref csD1, ref eb1, ref eb2, true);
			vcrVertical = csColumn.ZAxis;
			ptOrigin = csColumn.Origin;

			IVector3d vectorDistBtwBeams;
			IPoint3d ptD1Beam = beamD1.PhysicalCSMid.Origin;
			IPoint3d ptD2Beam = beamD2.PhysicalCSMid.Origin;

			// initialize distance between braces
			plaIntersect.CreateFromPointAndNormal(ptOrigin, vcrVertical);
			plaCoordSys.CreateFromPointAndNormal(ptOrigin, beamCol.PhysicalCSMid.ZAxis);
			ptD2Beam.Project(plaIntersect, beamD2.PhysicalCSMid.XAxis);
			ptD2Beam.orthoProject(plaCoordSys);
			plaCoordSys.CreateFromPointAndNormal(ptOrigin, beamCol.PhysicalCSMid.YAxis);
			ptD2Beam.orthoProject(plaCoordSys);

			vectorDistBtwBeams = ptD1Beam.Subtract(ptD2Beam);

			// getDist
			double dHalfGussetHeight = m_dGussetLengthAtColumn / 2.0;

			IPoint3d ptGuss = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IVector3d vectorColumnRotation = ptExteriorGusset2.Subtract(ptExteriorGusset1);
			ptGuss.setFrom(ptExteriorGusset1);
			vectorColumnRotation.Normalize();
			vectorColumnRotation.Multiply(dHalfGussetHeight);
			ptGuss.Add(vectorColumnRotation);

			// find distance between gusset point and beam axe
			plaIntersect.CreateFromPointAndNormal(ptOrigin, vcrVertical);
			plaCoordSys.CreateFromPointAndNormal(ptOrigin, beamCol.PhysicalCSMid.ZAxis);

			ptD1Beam.Project(plaIntersect, beamD1.PhysicalCSMid.XAxis);
			ptD2Beam.Project(plaIntersect, beamD2.PhysicalCSMid.XAxis);
			ptGuss.orthoProject(plaCoordSys);
			ptD1Beam.orthoProject(plaCoordSys);
			ptD2Beam.orthoProject(plaCoordSys);

			plaCoordSys.CreateFromPointAndNormal(ptOrigin, beamCol.PhysicalCSMid.YAxis);
			ptGuss.orthoProject(plaCoordSys);
			ptD1Beam.orthoProject(plaCoordSys);
			ptD2Beam.orthoProject(plaCoordSys);

			double dDistGussettoD1 = ptGuss.DistanceTo(ptD1Beam);
			double dDistGussettoD2 = ptGuss.DistanceTo(ptD2Beam);

			// get relative deformation
			double dAngle1 = beamCol.PhysicalCSMid.XAxis.GetAngle(beamD1.PhysicalCSMid.XAxis);
			if (1.57079635 < dAngle1)
				dAngle1 = 3.1415927 - dAngle1;
			double dAngle2 = beamCol.PhysicalCSMid.XAxis.GetAngle(beamD2.PhysicalCSMid.XAxis);
			if (1.57079635 < dAngle2)
				dAngle2 = 3.1415927 - dAngle2;
			// In shear, diagonal 1 counts positive and diagonal 2 negative. A moment sign becomes
			// -1 when the vector from the gusset point to that diagonal is not codirectional with
			// the reference direction.
			int nGoDownSign = 1;
			int nGoUpSign = -1;
			int nDiag1Sign = 1;
			int nDiag2Sign = 1;
			IVector3d vectorDistGussetD1 = ptD1Beam.Subtract(ptGuss);
			IVector3d vectorDistGussetD2 = ptD2Beam.Subtract(ptGuss);
			if (!vectorDistGussetD1.IsCodirectionalWithTol(vectorDistBtwBeams, 1e-2))
				nDiag1Sign = -1;
			if (!vectorDistGussetD2.IsCodirectionalWithTol(vectorDistBtwBeams, 1e-2))
				nDiag2Sign = -1;

			for (int nUnbalancedMomentCase = 0; nUnbalancedMomentCase < m_sCaseName.Length;
					++nUnbalancedMomentCase)
			{
				// Example: N1 = 100, N2 = -100, both at 45°, both lever arms 200, signs +1 and -1.
				// Then Nc = 70.7 - 70.7 = 0, Vc = 70.7 + 70.7 = 141.4, and Mc = 14.14 + 14.14 =
				// 28.28. The lever arms are divided by 1000.
				m_dfNc[nUnbalancedMomentCase] = m_dfN1[nUnbalancedMomentCase] * System.Math.Sin(dAngle1) +
					m_dfN2[nUnbalancedMomentCase] * System.Math.Sin(dAngle2);
				m_dfVc[nUnbalancedMomentCase] = nGoDownSign * m_dfN1[nUnbalancedMomentCase] *
					System.Math.Cos(dAngle1) + nGoUpSign * m_dfN2[nUnbalancedMomentCase] *
						System.Math.Cos(dAngle2);
				m_dfMc[nUnbalancedMomentCase] = nDiag1Sign * m_dfN1[nUnbalancedMomentCase] *
					System.Math.Sin(dAngle1) * dDistGussettoD1/ 1000.0 + nDiag2Sign *
						m_dfN2[nUnbalancedMomentCase] * System.Math.Sin(dAngle2) * dDistGussettoD2/ 1000.0;
			}
		}

		/// <summary>
		/// Create the bolt pattern on column when bolts or end plate and compute the column forces
		/// </summary>
		private void getBoltPatternOnColumn_EndPlateConnection(JointFillerData fillerData,
				IPoint3d ptExteriorGusset1, IPoint3d ptExteriorGusset2,
				out RectangularBoltPattern BoltPattern, out double dLeftOffset, out double dRightOffset)
		{
			// Lays out the end-plate bolts (rows along the column, two gauge columns) and then
			// derives the column forces about the bolt group.
			dLeftOffset = 0.0;
			dRightOffset = 0.0;
			// With zero bolts the method returns here; the offsets stay zero and the column forces
			// are not touched.
			BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nNumberOfBolts, 2,
                    fillerData.dBoltsDiameter, 2);
			if (0 == fillerData.nNumberOfBolts)
				return;
			// compute the vertical distance between bolts
			double dStrengthHeigth = 0.0;
			// Strength height by layout: 0 gusset length, 1 template, 2 gusset length plus both
			// offsets, any other value manual. Manual is edge3 + edge4 + (n - 1)·spacing, for
			// example 40 + 40 + 2·80 = 240 for 3 bolts.
			if (0 == fillerData.nHeightLayoutPg9) // gusset height
			{
				dStrengthHeigth = m_dGussetLengthAtColumn;
			}
			else if (1 == fillerData.nHeightLayoutPg9) // template
			{
				dStrengthHeigth = fillerData.dHeightPg9;
			}
			else if (2 == fillerData.nHeightLayoutPg9) // offset
			{
				dStrengthHeigth = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9+
						fillerData.dHeightOffset2Pg9;
			}
			else // manual
			{
				dStrengthHeigth = fillerData.dEdgeDistance3 + fillerData.dEdgeDistance4 +
						(fillerData.nNumberOfBolts - 1) * fillerData.dIntermediateDistance;
			}
			double dProfHeight = 0.0;
			// Outside manual mode the bolts are centred on the height and shifted by Offset2. With
			// H 450, 3 bolts at 80 and Offset2 10, the first gap is (450 - 160) / 2 - 10 = 135.
			if (3 != fillerData.nHeightLayoutPg9)
			{
				double dBeginDist = (dStrengthHeigth - (fillerData.nNumberOfBolts - 1) *
						fillerData.dIntermediateDistance) / 2.0;
				dProfHeight += dBeginDist - fillerData.dOffset2;
				BoltPattern.IntermedDistRows[0] = dBeginDist - fillerData.dOffset2;
			}
			else
			{
				dProfHeight += fillerData.dEdgeDistance3;
				BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3;
			}
			for (int nIndex = 1; nIndex < fillerData.nNumberOfBolts; ++nIndex)
			{
				dProfHeight += fillerData.dIntermediateDistance;
				BoltPattern.IntermedDistRows[nIndex] = fillerData.dIntermediateDistance;    
			}
			// The closing gap makes the rows add up to H; in the example 450 - (135 + 80 + 80) =
			// 155.
			BoltPattern.IntermedDistRows[fillerData.nNumberOfBolts] = dStrengthHeigth - dProfHeight;

			bool bBeamRotated = false;
			double dBeamProfileHeight = 0.0;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[(object)0],
                    (IBeam)m_joint.InputObjects[(object)1], out bBeamRotated, true);
			// The column dimension facing the plate is its height when rotated relative to
			// diagonal 1, otherwise its width.
			if (bBeamRotated) // as W
				dBeamProfileHeight = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getGeometricalData(eProfCommonData.ipHEIGHT);
			else // as HSS or RHS parallel to the connecting member
				dBeamProfileHeight = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getGeometricalData(eProfCommonData.ipWIDTH);

			// compute the gauge value
			double dStrengthWidth = 0.0, dStrengthGauge = 0.0;
			// The gauge comes from the column's gauge lines when BoltsOnGaugeLine is 1, otherwise
			// from the Gauge parameter.
			if (1 == fillerData.nBoltsOnGaugeLine)
				Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[(object)0], out dStrengthGauge, false);
			else
				dStrengthGauge = fillerData.dGauge;

			// compute width and gauge distance between bolts
			if (0 == fillerData.nWidthLayoutPg9) // profile width
			{
				dStrengthWidth = dBeamProfileHeight;
				BoltPattern.IntermedDistCols[0] = (dStrengthWidth - dStrengthGauge) / 2.0 + fillerData.dOffset1;
				BoltPattern.IntermedDistCols[1] = dStrengthGauge;
				BoltPattern.IntermedDistCols[2] = (dStrengthWidth - dStrengthGauge) / 2.0 - fillerData.dOffset1;
			}
			else if (1 == fillerData.nWidthLayoutPg9) // template
			{
				// A template plate wider than the column overhangs equally on both sides: 340
				// against 300 gives offsets of 20 each.
				dStrengthWidth = fillerData.dWidthPg9;
				dLeftOffset = (dStrengthWidth - dBeamProfileHeight) / 2.0;
				dRightOffset = dLeftOffset;
				BoltPattern.IntermedDistCols[0] = (dStrengthWidth - dStrengthGauge) / 2.0 +
						fillerData.dOffset1;
				BoltPattern.IntermedDistCols[1] = dStrengthGauge;
				BoltPattern.IntermedDistCols[2] = (dStrengthWidth - dStrengthGauge) / 2.0 -
						fillerData.dOffset1;
			}
			else if (2 == fillerData.nWidthLayoutPg9) // offset
			{
				// The offset layout narrows the plate, so both side offsets are negative.
				// BoltLayout 1 centres the bolts on the narrowed plate; otherwise they stay
				// centred on the column and only the edge gaps shrink.
				dStrengthWidth = dBeamProfileHeight - fillerData.dWidthOffset1Pg9 -
						fillerData.dWidthOffset2Pg9;
				dLeftOffset = -fillerData.dWidthOffset1Pg9;
				dRightOffset = -fillerData.dWidthOffset2Pg9;
				if (1 == fillerData.nBoltLayout)
				{
					BoltPattern.IntermedDistCols[0] = (dStrengthWidth - dStrengthGauge) / 2.0 +
							fillerData.dOffset1;
					BoltPattern.IntermedDistCols[1] = dStrengthGauge;
					BoltPattern.IntermedDistCols[2] = (dStrengthWidth - dStrengthGauge) / 2.0 -
							fillerData.dOffset1;
				}
				else
				{
					BoltPattern.IntermedDistCols[0] = (dBeamProfileHeight - dStrengthGauge) / 2.0 -
							fillerData.dWidthOffset1Pg9 - fillerData.dOffset1;
					BoltPattern.IntermedDistCols[1] = dStrengthGauge;
					BoltPattern.IntermedDistCols[2] = (dBeamProfileHeight - dStrengthGauge) / 2.0 -
							fillerData.dWidthOffset2Pg9 + fillerData.dOffset1;
				}
			}
			else // manual
			{
				// Manual width is gauge plus both edges. Each offset is that edge less the
				// column's half margin: gauge 140, edges 50, column 300 give width 240 and offsets
				// 50 - 80 = -30.
				dStrengthWidth = dStrengthGauge + fillerData.dEdgeDistance1 + fillerData.dEdgeDistance2;
				dLeftOffset = fillerData.dEdgeDistance1 - (dBeamProfileHeight - dStrengthGauge) / 2.0;
				dRightOffset = fillerData.dEdgeDistance2 - (dBeamProfileHeight - dStrengthGauge) / 2.0;
				BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDistance1;
				BoltPattern.IntermedDistCols[1] = dStrengthGauge;
				BoltPattern.IntermedDistCols[2] = fillerData.dEdgeDistance2;
			}
			
			// SlottedParts 1 slots ply 1, 2 slots ply 0, and 3 slots both. SlotDirection 0 makes
			// the slot horizontal, any other value vertical; unslotted plies get round holes.
			double dHoleTol = Utils.getDefaultDBL("C401_HoleTolerance");
			for (int nPlate = 0; nPlate < 2; ++nPlate)
			{
				if ((0 == nPlate && (2 == fillerData.nSlottedParts || 3 == fillerData.nSlottedParts)) ||
						(1 == nPlate && (1 == fillerData.nSlottedParts || 3 == fillerData.nSlottedParts)))
				{
					if (0 == fillerData.nSlotDirection) // horizontal
					{
						BoltPattern.Hole.HorizLength[nPlate] = fillerData.dSlotLength;
						BoltPattern.Hole.VertLength[nPlate] = fillerData.dBoltsDiameter + dHoleTol;
						BoltPattern.Hole.HorizOffset[nPlate] = fillerData.dSlotOffset;
						BoltPattern.Hole.VertOffset[nPlate] = 0.0;
					}
					else
					{
						BoltPattern.Hole.HorizLength[nPlate] = fillerData.dBoltsDiameter + dHoleTol;
						BoltPattern.Hole.VertLength[nPlate] = fillerData.dSlotLength;
						BoltPattern.Hole.HorizOffset[nPlate] = 0.0;
						BoltPattern.Hole.VertOffset[nPlate] = fillerData.dSlotOffset;
					}
				}
				else
				{
					BoltPattern.Hole.HorizLength[nPlate] = fillerData.dBoltsDiameter + dHoleTol;
					BoltPattern.Hole.VertLength[nPlate] = fillerData.dBoltsDiameter + dHoleTol;
					BoltPattern.Hole.HorizOffset[nPlate] = 0.0;
					BoltPattern.Hole.VertOffset[nPlate] = 0.0;
				}
			}

			// compute the forces on column
			IPlane plaIntersect = (IPlane)new DSCGEOMCOMLib.planeClass();
			IPlane plaCoordSys = (IPlane)new DSCGEOMCOMLib.planeClass();

			IStraightBeam beamCol = (IStraightBeam)m_joint.InputObjects[(object)0];
			IStraightBeam beamD1 = (IStraightBeam)m_joint.InputObjects[(object)1];
			IStraightBeam beamD2 = (IStraightBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];

			ICS3d csColumn = null, csD1 = null;
			eBeamEnd eb1 = default(eBeamEnd), eb2 = default(eBeamEnd);
			IVector3d vcrVertical;
			IPoint3d ptOrigin;
			beamD1.getCutOuterCS(true, beamCol, ref csColumn, ref csD1, ref eb1, ref eb2, true);
			vcrVertical = csColumn.ZAxis;
			ptOrigin = csColumn.Origin;

			IVector3d vectorDistBtwBeams;
			IPoint3d ptD1Beam = beamD1.PhysicalCSMid.Origin;
			IPoint3d ptD2Beam = beamD2.PhysicalCSMid.Origin;

			// initialize distance between braces
			plaIntersect.CreateFromPointAndNormal(ptOrigin, vcrVertical);
			plaCoordSys.CreateFromPointAndNormal(ptOrigin, beamCol.PhysicalCSMid.ZAxis);
			ptD2Beam.Project(plaIntersect, beamD2.PhysicalCSMid.XAxis);
			ptD2Beam.orthoProject(plaCoordSys);
			plaCoordSys.CreateFromPointAndNormal(ptOrigin, beamCol.PhysicalCSMid.YAxis);
			ptD2Beam.orthoProject(plaCoordSys);

			vectorDistBtwBeams = ptD1Beam.Subtract(ptD2Beam);

			// Mean position of the bolt lines measured from the first line; adding the first gap
			// below measures it from the exterior gusset point.
			double dGussHeight = getWeightCenterCoordinateOnOneDir(BoltPattern.IntermedDistRows);

			// getDist
			IPoint3d ptGuss = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IVector3d vectorColumnRotation = ptExteriorGusset2.Subtract(ptExteriorGusset1);
			ptGuss.setFrom(ptExteriorGusset1);
			vectorColumnRotation.Normalize();
			vectorColumnRotation.Multiply(dGussHeight + BoltPattern.IntermedDistRows[0]);
			ptGuss.Add(vectorColumnRotation);

			// find distance between gusset point and beam axe
			plaIntersect.CreateFromPointAndNormal(ptOrigin, vcrVertical);
			plaCoordSys.CreateFromPointAndNormal(ptOrigin, beamCol.PhysicalCSMid.ZAxis);
			ptD1Beam.Project(plaIntersect, beamD1.PhysicalCSMid.XAxis);
			ptD2Beam.Project(plaIntersect, beamD2.PhysicalCSMid.XAxis);
			ptGuss.orthoProject(plaCoordSys);
			ptD1Beam.orthoProject(plaCoordSys);
			ptD2Beam.orthoProject(plaCoordSys);
			plaCoordSys.CreateFromPointAndNormal(ptOrigin, beamCol.PhysicalCSMid.YAxis);
			ptGuss.orthoProject(plaCoordSys);
			ptD1Beam.orthoProject(plaCoordSys);
			ptD2Beam.orthoProject(plaCoordSys);

			double dDistGussettoD1 = ptGuss.DistanceTo(ptD1Beam);
			double dDistGussettoD2 = ptGuss.DistanceTo(ptD2Beam);

			// get relative deformation
			double dAngle1 = beamCol.PhysicalCSMid.XAxis.GetAngle(beamD1.PhysicalCSMid.XAxis);
			if (1.57079635 < dAngle1)
				dAngle1 = 3.1415927 - dAngle1;
			double dAngle2 = beamCol.PhysicalCSMid.XAxis.GetAngle(beamD2.PhysicalCSMid.XAxis);
			if (1.57079635 < dAngle2)
				dAngle2 = 3.1415927 - dAngle2;
			int nGoDownSign = 1;
			int nGoUpSign = -1;
			int nDiag1Sign = 1;
			int nDiag2Sign = 1;
			IVector3d vectorDistGussetD1 = ptD1Beam.Subtract(ptGuss);
			IVector3d vectorDistGussetD2 = ptD2Beam.Subtract(ptGuss);
			if (!vectorDistGussetD1.IsCodirectionalWithTol(vectorDistBtwBeams, 1e-2))
				nDiag1Sign = -1;
			if (!vectorDistGussetD2.IsCodirectionalWithTol(vectorDistBtwBeams, 1e-2))
				nDiag2Sign = -1;

			// Same force formulas as the welded case, with lever arms taken from the bolt-group
			// centre.
			for (int nUnbalancedMomentCase = 0; nUnbalancedMomentCase < m_sCaseName.Length;
					++nUnbalancedMomentCase)
			{
				m_dfNc[nUnbalancedMomentCase] = m_dfN1[nUnbalancedMomentCase] * System.Math.Sin(dAngle1) +
					m_dfN2[nUnbalancedMomentCase] * System.Math.Sin(dAngle2);
				m_dfVc[nUnbalancedMomentCase] = nGoDownSign * m_dfN1[nUnbalancedMomentCase] *
					System.Math.Cos(dAngle1) + nGoUpSign * m_dfN2[nUnbalancedMomentCase] *
						System.Math.Cos(dAngle2);
				m_dfMc[nUnbalancedMomentCase] = nDiag1Sign * m_dfN1[nUnbalancedMomentCase] *
					System.Math.Sin(dAngle1) * dDistGussettoD1/ 1000.0 + nDiag2Sign *
						m_dfN2[nUnbalancedMomentCase] * System.Math.Sin(dAngle2) * dDistGussettoD2/ 1000.0;
			}
		}

		/// <summary>
		/// Compute the bolt pattern on column when bolted or welded connection
		/// </summary>
		private void getBoltPatternOnColumn_BoltedConnection(JointFillerData fillerData,
				IPoint3d ptExteriorGusset1, IPoint3d ptExteriorGusset2,
				out RectangularBoltPattern BoltPattern, out double dLeftOffset, out double dRightOffset)
		{
			// Lays out the gusset-to-column bolts in two groups along the column and then derives
			// the column forces about the bolt group.
			dLeftOffset = 0.0;
			dRightOffset = 0.0;
			// Connection types below 2 have no column bolts; they keep this empty pattern and the
			// method returns before computing any forces.
			BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, 16.0, 2);
			if (fillerData.nBGConnectionType < 2)
				return;
			// Rows are both groups together; the column count is doubled when CreateBoltsInside is
			// 1.
			BoltPattern = new RectangularBoltPattern(m_DesignSystem,
					fillerData.nBoltsInGroup1Along + fillerData.nBoltsInGroup2Along,
					(1 == fillerData.nCreateBoltsInside) ? 2 * fillerData.nNoBoltsAcross : fillerData.nNoBoltsAcross,
					fillerData.dBGDiameter, 2);

			IStraightBeam beamCol = (IStraightBeam)m_joint.InputObjects[(object)0];
			IStraightBeam beamD1 = (IStraightBeam)m_joint.InputObjects[(object)1];
			IStraightBeam beamD2 = (IStraightBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];

			// the vertical axe of follow the column
			ICS3d csColumn = null, csD1 = null;
			eBeamEnd eb1 = default(eBeamEnd), eb2 = default(eBeamEnd);
			IVector3d vcrVertical;
			// The column Z axis from diagonal 1's cut coordinate system is the normal of the
			// intersect planes.
			beamD1.getCutOuterCS(true, beamCol, ref csColumn, ref csD1, ref eb1, ref eb2, true);
			vcrVertical = csColumn.ZAxis;

			// find the middle distance on bracings
			IPoint3d ptD1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptD2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptHalfDist;
			ptD1.setFrom(beamD1.PhysicalCSMid.Origin);
			ptD2.setFrom(beamD2.PhysicalCSMid.Origin);

			// project points on gusset plane
			IPoint3d ptGusset1 = ptExteriorGusset1;
			IPlane plaIntersect = (IPlane)new DSCGEOMCOMLib.planeClass();
			IPlane plaCoordSys = (IPlane)new DSCGEOMCOMLib.planeClass();
			plaIntersect.CreateFromPointAndNormal(ptGusset1, vcrVertical);
			plaCoordSys.CreateFromPointAndNormal(ptGusset1, beamCol.PhysicalCSMid.ZAxis);
			ptD1.Project(plaIntersect, beamD1.PhysicalCSMid.XAxis);
			ptD2.Project(plaIntersect, beamD2.PhysicalCSMid.XAxis);
			ptD1.orthoProject(plaCoordSys);
			ptD2.orthoProject(plaCoordSys);
			plaCoordSys.CreateFromPointAndNormal(ptGusset1, beamCol.PhysicalCSMid.YAxis);
			ptD1.orthoProject(plaCoordSys);
			ptD2.orthoProject(plaCoordSys);

			// find the half distance between braces
			Utils.getMiddlePoint(ptD1, ptD2, out ptHalfDist);
			double dHalfDist = ptHalfDist.DistanceTo(ptGusset1);

			// compute the vertical distance between bolts
			double dProfHeight;
			// Aligned mode stacks the gaps from the gusset end. Example: 2 + 2 bolts, start 40,
			// spacing 70, group gap 100, gusset length 500 give [40, 70, 100, 70, 220].
			if (1 == fillerData.nBoltsPositionAlong) // bolts axes aligned
			{
				dProfHeight = fillerData.dDistGussetBoltAlong;
				int nProfHeightIndex = 0;
				BoltPattern.IntermedDistRows[0] = fillerData.dDistGussetBoltAlong;
				for (int nIndex = 1; nIndex < fillerData.nBoltsInGroup1Along; ++nIndex) // 1st group bolts
				{
					BoltPattern.IntermedDistRows[nIndex] = fillerData.dDist4Gr1;
					dProfHeight += fillerData.dDist4Gr1;
					++nProfHeightIndex;
				}
				if (0 < fillerData.nBoltsInGroup1Along)
				{
					BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along] = fillerData.dDistBtwGroups;
					dProfHeight += fillerData.dDistBtwGroups;
					++nProfHeightIndex;
				}
				else // very rare case, it is not aligned anyway
				{
					// With no bolts in group 1, the first gap is built from the group gap, less
					// one group-1 spacing, plus the start distance.
					BoltPattern.IntermedDistRows[0] = fillerData.dDistBtwGroups - fillerData.dDist4Gr1 + fillerData.dDistGussetBoltAlong;
					dProfHeight = BoltPattern.IntermedDistRows[0];
				}
				for (int nIndex = 1; nIndex < fillerData.nBoltsInGroup2Along; ++nIndex) // 2nd group bolts
				{
					++nProfHeightIndex;
					BoltPattern.IntermedDistRows[nProfHeightIndex] = fillerData.dDist4Gr2;
					dProfHeight += fillerData.dDist4Gr2;
				}
				++nProfHeightIndex;
				BoltPattern.IntermedDistRows[nProfHeightIndex] = m_dGussetLengthAtColumn - dProfHeight;
			}
			else // auto aligned bolts axes
			{
				// Auto mode centres the two groups on dHalfDist. With dHalfDist 250, group gap
				// 100, 2 bolts at 70 in group 1: half height 50 + 70 = 120 and first gap 130,
				// giving [130, 70, 100, 70, L - 370].
				int nProfHeightIndex = 0;
				double dProfHeight2 = 0.0;
				double dHalfHeight2Group = fillerData.dDistBtwGroups / 2.0 +
						(fillerData.nBoltsInGroup1Along - 1) * fillerData.dDist4Gr1;
				if (0 < fillerData.nBoltsInGroup1Along) // both groups
				{
					BoltPattern.IntermedDistRows[0] = dHalfDist - dHalfHeight2Group;
					dProfHeight2 = BoltPattern.IntermedDistRows[0];
					for (int nIndex = 1; nIndex < fillerData.nBoltsInGroup1Along; ++nIndex) // 1st group bolts
					{
						BoltPattern.IntermedDistRows[nIndex] = fillerData.dDist4Gr1;
						dProfHeight2 += fillerData.dDist4Gr1;
						++nProfHeightIndex;
					}
					BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along] = fillerData.dDistBtwGroups;
					dProfHeight2 += fillerData.dDistBtwGroups;
					++nProfHeightIndex;
					for (int nIndex = 1; nIndex < fillerData.nBoltsInGroup2Along; ++nIndex) // 2nd group bolts
					{
						++nProfHeightIndex;
						BoltPattern.IntermedDistRows[nProfHeightIndex] = fillerData.dDist4Gr2;
						dProfHeight2 += fillerData.dDist4Gr2;
					}
					++nProfHeightIndex;
					BoltPattern.IntermedDistRows[nProfHeightIndex] = m_dGussetLengthAtColumn - dProfHeight2;
				}
				else // only 2nd group
				{
					// With only group 2, its first bolt is placed half the group gap past the
					// midpoint between the diagonals.
					BoltPattern.IntermedDistRows[0] = fillerData.dDistBtwGroups/2.0 + dHalfDist;
					dProfHeight2 = BoltPattern.IntermedDistRows[0];
					for (int nIndex = 1; nIndex < fillerData.nBoltsInGroup2Along; ++nIndex) // 2nd group bolts
					{
						++nProfHeightIndex;
						BoltPattern.IntermedDistRows[nProfHeightIndex] = fillerData.dDist4Gr2;
						dProfHeight2 += fillerData.dDist4Gr2;
					}
					++nProfHeightIndex;
					BoltPattern.IntermedDistRows[nProfHeightIndex] = m_dGussetLengthAtColumn - dProfHeight2;
				}
			}

			// compute the horizontal distance between bolts
			double dBeamTotalWidth = 0.0;
			// Column height is used when diagonal 1's Y or Z axis is parallel to the column's Y
			// axis, otherwise column width.
			IVector3d vectorD1 = beamCol.PhysicalCSMid.YAxis;
			IVector3d vectorD1Beam = beamD1.PhysicalCSMid.YAxis;
			IVector3d vectorD1BeamSecond = beamD1.PhysicalCSMid.ZAxis;
			bool bParallelD1 = vectorD1.IsParallelWith(vectorD1Beam);
			bool bParallelD2 = vectorD1.IsParallelWith(vectorD1BeamSecond);
			if (bParallelD1 || bParallelD2)
				dBeamTotalWidth = beamCol.getProfType().getGeometricalData(eProfCommonData.ipHEIGHT);
			else
				dBeamTotalWidth = beamCol.getProfType().getGeometricalData(eProfCommonData.ipWIDTH);
			// middle alignment
			if (1 == fillerData.nCreateBoltsInside) // convert to inside the profile
			{
				double dGaugesWidth = 2.0 * fillerData.dTrusquinage +
						2.0 * (fillerData.nNoBoltsAcross - 1) * fillerData.dDistBtwBoltsAcross;
				double dMarge = (dBeamTotalWidth - dGaugesWidth) / 2.0;
				dLeftOffset = -fillerData.dDistGussetBoltAcross;
				int nWidthIndex = 0;
				BoltPattern.IntermedDistCols[0] = dMarge + fillerData.dDistGussetBoltAcross;
				for (int nIndex = 1; nIndex < fillerData.nNoBoltsAcross; ++nIndex)
				{
					BoltPattern.IntermedDistCols[++nWidthIndex] = fillerData.dDistBtwBoltsAcross;
				}
				BoltPattern.IntermedDistCols[++nWidthIndex] = 2.0 * fillerData.dTrusquinage;
				for (int nIndex = 1; nIndex < fillerData.nNoBoltsAcross; ++nIndex)
				{
					BoltPattern.IntermedDistCols[++nWidthIndex] = fillerData.dDistBtwBoltsAcross;
				}
				BoltPattern.IntermedDistCols[++nWidthIndex] = dMarge;
			}
			else // hors the beam : supported only on double gusset connection
			{
				double dGaugesWidth = 2.0 * fillerData.dTrusquinage +
						2.0 * (fillerData.nNoBoltsAcross - 1) * fillerData.dDistBtwBoltsAcross;
				double dMarge = (dBeamTotalWidth - dGaugesWidth) / 2.0;
				dLeftOffset = dBeamTotalWidth / 2.0 - fillerData.dDistGussetBoltAcross;
				int nWidthIndex = 0;
				BoltPattern.IntermedDistCols[0] = fillerData.dTrusquinage + fillerData.dDistGussetBoltAcross;
				for (int nIndex = 1; nIndex < fillerData.nNoBoltsAcross; ++nIndex)
					BoltPattern.IntermedDistCols[++nWidthIndex] = fillerData.dDistBtwBoltsAcross;
				BoltPattern.IntermedDistCols[++nWidthIndex] = dMarge;
			}

			// compute the forces on bolts
			IVector3d distD1D2;
			IPoint3d ptD1Beam = beamD1.PhysicalCSMid.Origin;
			IPoint3d ptD2Beam = beamD2.PhysicalCSMid.Origin;

			// initialize distance between braces
			plaIntersect.CreateFromPointAndNormal(ptD1Beam, vcrVertical);
			plaCoordSys.CreateFromPointAndNormal(ptD1Beam, beamCol.PhysicalCSMid.ZAxis);
			ptD2Beam.Project(plaIntersect, beamD2.PhysicalCSMid.XAxis);
			ptD2Beam.orthoProject(plaCoordSys);
			plaCoordSys.CreateFromPointAndNormal(ptD1Beam, beamCol.PhysicalCSMid.YAxis);
			ptD2Beam.orthoProject(plaCoordSys);

			distD1D2 = ptD1Beam.Subtract(ptD2Beam);

			double dGussHeight = getWeightCenterCoordinateOnOneDir(BoltPattern.IntermedDistRows);
			
			// getDist
			IPoint3d ptGuss = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IVector3d vectorColumnRotation = ptExteriorGusset2.Subtract(ptExteriorGusset1);
			ptGuss.setFrom(ptExteriorGusset1);
			vectorColumnRotation.Normalize();
			vectorColumnRotation.Multiply(dGussHeight + BoltPattern.IntermedDistRows[0]);
			ptGuss.Add(vectorColumnRotation);

			// find distance between gusset point and beam axe
			plaIntersect.CreateFromPointAndNormal(ptGusset1, vcrVertical);
			plaCoordSys.CreateFromPointAndNormal(ptGusset1, beamCol.PhysicalCSMid.ZAxis);
			ptD1Beam.Project(plaIntersect, beamD1.PhysicalCSMid.XAxis);
			ptD2Beam.Project(plaIntersect, beamD2.PhysicalCSMid.XAxis);
			ptGuss.orthoProject(plaCoordSys);
			ptD1Beam.orthoProject(plaCoordSys);
			ptD2Beam.orthoProject(plaCoordSys);
			plaCoordSys.CreateFromPointAndNormal(ptGusset1, beamCol.PhysicalCSMid.YAxis);
			ptGuss.orthoProject(plaCoordSys);
			ptD1Beam.orthoProject(plaCoordSys);
			ptD2Beam.orthoProject(plaCoordSys);

			double dDistGussettoD1 = ptGuss.DistanceTo(ptD1Beam);
			double dDistGussettoD2 = ptGuss.DistanceTo(ptD2Beam);

			// get relative deformation
			double dAngle1 = beamCol.PhysicalCSMid.XAxis.GetAngle(beamD1.PhysicalCSMid.XAxis);
			if (1.57079635 < dAngle1)
				dAngle1 = 3.1415927 - dAngle1;
			double dAngle2 = beamCol.PhysicalCSMid.XAxis.GetAngle(beamD2.PhysicalCSMid.XAxis);
			if (1.57079635 < dAngle2)
				dAngle2 = 3.1415927 - dAngle2;
			int nGoDownSign = 1;
			int nGoUpSign = -1;
			int nDiag1Sign = 1;
			int nDiag2Sign = 1;
			IVector3d vectorDistGussetD1 = ptD1Beam.Subtract(ptGuss);
			IVector3d vectorDistGussetD2 = ptD2Beam.Subtract(ptGuss);
			if (!vectorDistGussetD1.IsCodirectionalWithTol(distD1D2, 1e-2))
				nDiag1Sign = -1;
			if (!vectorDistGussetD2.IsCodirectionalWithTol(distD1D2, 1e-2))
				nDiag2Sign = -1;

			// Same force formulas as the other two helpers; these values stay in the arrays unless
			// the end-plate helper overwrites them afterwards.
			for (int nUnbalancedMomentCase = 0; nUnbalancedMomentCase < m_sCaseName.Length;
					++nUnbalancedMomentCase)
			{
				m_dfNc[nUnbalancedMomentCase] = m_dfN1[nUnbalancedMomentCase] * System.Math.Sin(dAngle1) +
					m_dfN2[nUnbalancedMomentCase] * System.Math.Sin(dAngle2);
				m_dfVc[nUnbalancedMomentCase] = nGoDownSign * m_dfN1[nUnbalancedMomentCase] *
					System.Math.Cos(dAngle1) + nGoUpSign * m_dfN2[nUnbalancedMomentCase] *
						System.Math.Cos(dAngle2);
				m_dfMc[nUnbalancedMomentCase] = nDiag1Sign * m_dfN1[nUnbalancedMomentCase] *
					System.Math.Sin(dAngle1) * dDistGussettoD1/ 1000.0 + nDiag2Sign *
						m_dfN2[nUnbalancedMomentCase] * System.Math.Sin(dAngle2) * dDistGussettoD2/ 1000.0;
			}
		}

		/// <summary>
		/// Compute data for weld group calculation
		/// </summary>
		/// <param name="fillerData">[I] Filler data</param>
		/// <param name="BoltPattern">[I] Bolt pattern</param>
		/// <param name="nDiagIndex">[I] Diagonal index</param>
		/// <param name="dWeldLengthTop">[O] Weld length on top</param> 
		/// <param name="dWeldLengthBottom">[O] Weld length on bottom</param> 
		/// <param name="dEdgeDistTop">[O] Distance from tip to edge on top</param> 
		/// <param name="dEdgeDistBottom">[O] Distance from tip to edge bottom</param> 
		/// <param name="dDistBtwBeams">[O] Distance between the two generated diagonals</param> 
		/// <param name="ptExteriorGusset">[O] Point exterior on gusset</param> 
		private void ComputeWeldData4Bracing(JointFillerData fillerData, RectangularBoltPattern BoltPattern,
				int nDiagIndex, out double dWeldLengthTop, out double dWeldLengthBottom,
				out double dEdgeDistTop, out double dEdgeDistBottom,
				out double dDistBtwBeams, out IPoint3d ptExteriorGusset)
		{
			// init the out variables
			dWeldLengthTop = 0.0;
			// Outputs are cleared first, so every early return leaves zero lengths, distances and
			// edge distances.
			dWeldLengthBottom = 0.0;
			dEdgeDistTop = 0.0;
			dEdgeDistBottom = 0.0;
			dDistBtwBeams = 0.0;
			ptExteriorGusset = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

			IStraightBeam columnBeam = (IStraightBeam)m_joint.InputObjects[(object)0];
			IStraightBeam braceBeam;
			if (1 == nDiagIndex)
				braceBeam = (IStraightBeam)m_joint.InputObjects[(object)1];
			else
				braceBeam = (IStraightBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];

			//1 - Get the point on the end of compression diagonal/strut
			IPoint3d boltPattern;
			IVector3d boltDirection;
			boltPattern = braceBeam.PhysicalCSMid.Origin;
			boltDirection = braceBeam.PhysicalCSMid.XAxis;

			//2 - Compute Column orientation
			ICS3d colCSAtIntersect = null;
			ICS3d braceCS = null;
			eBeamEnd eb1 = default(eBeamEnd), eb2 = default(eBeamEnd);
			IVector3d ptExtrusion;
			IPoint3d ptOrigin;
			// Gives the column coordinate system at the cut, whose Z axis and origin anchor the
			// gusset plane, and tells which brace end meets the column.
			braceBeam.getCutOuterCS(true, columnBeam, ref colCSAtIntersect, ref braceCS, ref eb1, ref eb2, true);
			ptExtrusion = colCSAtIntersect.ZAxis;
			ptOrigin = colCSAtIntersect.Origin;

			// When the brace meets the column with its end, the axis is flipped so the
			// direction points from the column out along the brace.
			if (eBeamEnd.eBeamEndIDEnd == eb1) // flip the vector
				boltDirection.Multiply(-1.0);

			IPlane plPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
			
			// find bracing profile axis vertical on gusset plane
			bool bBeamRotated;
            // The axis spanning the brace depth in the gusset plane is Z for an unrotated brace
            // and Y for a rotated one.
            Utils.isMainBeamRotated(braceBeam, columnBeam, out bBeamRotated, true);
			IVector3d vcrVertical;
			if (!bBeamRotated)
				vcrVertical = braceBeam.PhysicalCSMid.ZAxis;
			else
				vcrVertical = braceBeam.PhysicalCSMid.YAxis;
			// first get the point to compute distance for gusset length = top or bottom
			// here bottom is where origin is = opposite to brace bolts connection
			IPoint3d ptAlignPoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptAlignPoint.setFrom(ptOrigin);
			IPlane plAxisPerp = (IPlane)new DSCGEOMCOMLib.planeClass();
			// With Dist2Diag 20, the start point moves 20 against the column Z from the cut
			// origin, and the vector is then turned back into a unit +Z normal. Below 1e-6 the
			// unit vector itself is added and then reversed.
			ptExtrusion.Normalize();
			if (1 == nDiagIndex && 1e-6 < Math.Abs(fillerData.dDist2Diag1))
				ptExtrusion.Multiply(-fillerData.dDist2Diag1);
			else if (2 == nDiagIndex && 1e-6 < Math.Abs(fillerData.dDist2Diag2))
				ptExtrusion.Multiply(-fillerData.dDist2Diag2);
			ptAlignPoint.Add(ptExtrusion); // opposite to brace bolts connection
			ptExtrusion.Multiply(-1.0);
			ptExtrusion.Normalize();
			// The four profile reference points are first flattened onto one cross-section plane
			// through the brace midpoint, normal to the brace direction.
			plAxisPerp.CreateFromPointAndNormal(braceBeam.PhysicalCSMid.Origin, boltDirection);
			IPoint3d ptProfileBoltConnectionHeight = null;
			IPoint3d ptProfileTopHeight = null;
			IPoint3d ptProfileBottomHeight = null;
			IPoint3d ptProfileOppositeHeight = null;
			IVector3d assemblyCS = null;
			braceBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_U, ref ptProfileBoltConnectionHeight, ref assemblyCS);
			braceBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_L, ref ptProfileTopHeight, ref assemblyCS);
			braceBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_M, ref ptProfileBottomHeight, ref assemblyCS);
			braceBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_LR, ref ptProfileOppositeHeight, ref assemblyCS);
			ptProfileBoltConnectionHeight.orthoProject(plAxisPerp);
			ptProfileTopHeight.orthoProject(plAxisPerp);
			ptProfileBottomHeight.orthoProject(plAxisPerp);
			ptProfileOppositeHeight.orthoProject(plAxisPerp);

			// gusset direction - plane
			plAxisPerp.CreateFromPointAndNormal(ptAlignPoint, ptExtrusion);
			// project copies of the points along the brace
			IPoint3d ptProjBoltConnectionHeight = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptProjTopHeight = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptProjBottomHeight = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptProjOppositeHeight = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptProjBoltConnectionHeight.setFrom(ptProfileBoltConnectionHeight);
			ptProjBoltConnectionHeight.Project(plAxisPerp, boltDirection);
			ptProjTopHeight.setFrom(ptProfileTopHeight);
			ptProjTopHeight.Project(plAxisPerp, boltDirection);
			ptProjBottomHeight.setFrom(ptProfileBottomHeight);
			ptProjBottomHeight.Project(plAxisPerp, boltDirection);
			ptProjOppositeHeight.setFrom(ptProfileOppositeHeight);
			ptProjOppositeHeight.Project(plAxisPerp, boltDirection);
			// Running minimum starting from double.MaxValue, so the first candidate always wins
			// its comparison.
			double dProfHeight = double.MaxValue;
			double dCurrentDist = ptProfileBoltConnectionHeight.DistanceTo(ptProjBoltConnectionHeight);
			if (dProfHeight > dCurrentDist)
			{
				dProfHeight = dCurrentDist;
				ptAlignPoint = ptProjBoltConnectionHeight;
			}
			dCurrentDist = ptProfileTopHeight.DistanceTo(ptProjTopHeight);
			if (dProfHeight > dCurrentDist)
			{
				dProfHeight = dCurrentDist;
				ptAlignPoint = ptProjTopHeight;
			}
			dCurrentDist = ptProfileBottomHeight.DistanceTo(ptProjBottomHeight);
			if (dProfHeight > dCurrentDist)
			{
				dProfHeight = dCurrentDist;
				ptAlignPoint = ptProjBottomHeight;
			}
			dCurrentDist = ptProfileOppositeHeight.DistanceTo(ptProjOppositeHeight);
			if (dProfHeight > dCurrentDist)
			{
				dProfHeight = dCurrentDist;
				ptAlignPoint = ptProjOppositeHeight;
			}

			// get another aligment point and chose the longer distance for gusset
			IPoint3d ptAlignPointOpposite = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptAlignPointBase = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptAlignPointBase.setFrom(ptAlignPoint);
			plPlane.CreateFromPointAndNormal(ptAlignPoint, boltDirection);
			ILine3d lineCriticalAxe = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
			lineCriticalAxe.CreateFromVectorAndPoint(ptAlignPoint, vcrVertical);

			try
			{
				IPoint3dArray intersectPointsB1 = braceBeam.getAstModeler(
					eBodyContext.ASTMAX_ADVANCED_PROFILE_WITH_BARS).intersectWithLine(lineCriticalAxe);
				// No intersection returns with the zeroed outputs.
				if (0 < intersectPointsB1.Count)
				{
					// get farthest point to alignpoint
					double dDist1 = intersectPointsB1[(object)0].DistanceTo(ptAlignPoint);
					double dDist2 = intersectPointsB1[(object)(intersectPointsB1.Count - 1)].
						DistanceTo(ptAlignPoint);
					if (dDist1 > dDist2)
						ptAlignPointOpposite.setFrom(intersectPointsB1[(object)0]);
					else
						ptAlignPointOpposite.setFrom(intersectPointsB1[(object)(intersectPointsB1.Count - 1)]);
				}
				else
					return; // error occurred
			}
			catch (Exception)
			{
				// If the modeler throws, the profile outline is placed at the brace end that meets
				// the column and intersected instead. The hit only fixes a direction: the opposite
				// point is then moved the brace width or height from the base point.
				IProfType profCol = braceBeam.getProfType();
				IAugPolygon3d augCol = profCol.getOuterAugPolygon(true, .0001, false, false);
				augCol.TransformBy(braceBeam.getMatSysAsXY2Sys());
				if (eb1 == eBeamEnd.eBeamEndIDStart)
					augCol.TransformBy(braceBeam.PhysicalCSStart.Matrix3d);
				else
					augCol.TransformBy(braceBeam.PhysicalCSEnd.Matrix3d);
				IPlane plColPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
				plColPlane.CreateFromPointAndNormal(ptAlignPointBase, braceBeam.PhysicalCSMid.XAxis);
				augCol.orthoProject(plColPlane);
				IPoint3dArray inters = augCol.IntersectWithCurve((ICurve3d)lineCriticalAxe);
				if (0 < inters.Count)
				{
					double dDist1 = inters[(object)0].DistanceTo(ptAlignPoint);
					double dDist2 = inters[(object)(inters.Count - 1)].DistanceTo(ptAlignPoint);
					if (dDist1 > dDist2)
						ptAlignPointOpposite.setFrom(inters[(object)0]);
					else
						ptAlignPointOpposite.setFrom(inters[(object)(inters.Count - 1)]);
				}
				else
					return; // error occurred, no intersect could be found

				// now move the intersection points
				IVector3d vectorMove = ptAlignPointOpposite.Subtract(ptAlignPointBase);

				IVector3d currentBeamDir, coldir1, coldir2;
				bool parallelD1, parallelD2;
				double dHorizontalWidth;
				currentBeamDir = braceBeam.PhysicalCSMid.YAxis;
				coldir1 = columnBeam.PhysicalCSMid.YAxis;
				coldir2 = columnBeam.PhysicalCSMid.ZAxis;
				parallelD1 = currentBeamDir.IsParallelWith(coldir1);
				parallelD2 = currentBeamDir.IsParallelWith(coldir2);
				// find dist to move the intersection point - add it in the good direction
				IProfType profCurrent = braceBeam.getProfType();
				// The width is used when the brace Y axis is parallel to the column's Y or Z axis,
				// otherwise the height.
				if (parallelD1 || parallelD2) // get width
					dHorizontalWidth = profCurrent.getGeometricalData(eProfCommonData.ipWIDTH);
				else // get the height
					dHorizontalWidth = profCurrent.getGeometricalData(eProfCommonData.ipHEIGHT);
				ptAlignPointOpposite.setFrom(ptAlignPointBase);
				vectorMove.Normalize();
				vectorMove.Multiply(dHorizontalWidth);
				ptAlignPointOpposite.Add(vectorMove);
			}

			// the distance between beam axes
			ptExtrusion = colCSAtIntersect.ZAxis;
			// The brace midpoint is flattened onto the plane through the alignment point, so the
			// two edge distances run from the brace axis to each side of the profile.
			boltPattern.orthoProject(plPlane);
			dEdgeDistTop = boltPattern.DistanceTo(ptAlignPointBase);
			dEdgeDistBottom = boltPattern.DistanceTo(ptAlignPointOpposite);
			// distance between the 2 diagonals
			IPlane plIntersectCol = (IPlane)new DSCGEOMCOMLib.planeClass();
			plIntersectCol.CreateFromPointAndNormal(ptOrigin, ptExtrusion);
			IPoint3d ptMiddleAlignPoint, ptMiddleAlignPointProjected = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			Utils.getMiddlePoint(ptAlignPointOpposite, ptAlignPointBase, out ptMiddleAlignPoint);
			ptMiddleAlignPointProjected.setFrom(ptMiddleAlignPoint);
			ptMiddleAlignPointProjected.Project(plIntersectCol, braceBeam.PhysicalCSMid.XAxis);
			dDistBtwBeams = ptMiddleAlignPoint.DistanceTo(ptMiddleAlignPointProjected);

			// get the connection length: bolt pattern length or weld length
			double dConnectionLength = 0.0;
			// The connection length is the full row gap sum when bolted, otherwise the weld length
			// of that diagonal.
			if (0 != BoltPattern.nv && 0 != BoltPattern.nh)
			{
				for (int nIndex = 0; nIndex < BoltPattern.IntermedDistRows.Length; ++nIndex)
					dConnectionLength += BoltPattern.IntermedDistRows[nIndex];
			}
			else // there is no bolt patern, so take the weld length
			{
				dConnectionLength = (1 == nDiagIndex) ? fillerData.dWeldLength1 :
						fillerData.dWeldLength2;
			}
			// set these values to ADM class for computation for the and plate at column
			if (1 == nDiagIndex)
				m_dDiag1HeightAtGusset = ptAlignPointBase.DistanceTo(ptAlignPointOpposite);
			else // if (2 == nDiagIndex)
				m_dDiag2HeightAtGusset = ptAlignPointBase.DistanceTo(ptAlignPointOpposite);

			// Top and bottom are both the connection length.
			dWeldLengthTop = dConnectionLength;
			dWeldLengthBottom = dConnectionLength;

			IPlane plHalfTheWidth = (IPlane)new DSCGEOMCOMLib.planeClass();
			plHalfTheWidth.CreateFromPointAndNormal(ptOrigin, ptExtrusion);
			IVector3d vectD2Decal = ptAlignPoint.Subtract(ptAlignPointOpposite);

			// The exterior point is the base edge moved along the brace by the connection length
			// and sideways by Projection1 or Projection4. It is then reduced to the column axis
			// line, so both exterior points can be compared along the column.
			boltDirection.Normalize();
			boltDirection.Multiply(dConnectionLength);
			ptAlignPointBase.Add(boltDirection);

			// take care of the trusquinage for this one
            if (1 == nDiagIndex && 1e-6 < Math.Abs(fillerData.dProjection1))
            {
				vectD2Decal.Normalize();
				vectD2Decal.Multiply(fillerData.dProjection1);
				ptAlignPointBase.Add(vectD2Decal);
            }
			else if (2 == nDiagIndex && 1e-6 < Math.Abs(fillerData.dProjection4))
			{
				vectD2Decal.Normalize();
				vectD2Decal.Multiply(fillerData.dProjection4);
				ptAlignPointBase.Add(vectD2Decal);
			}
			ptAlignPointBase.orthoProject(plHalfTheWidth);

			// if gusset and column orientation is different, find middle plane
			plAxisPerp.CreateFromPointAndNormal(columnBeam.PhysicalCSMid.Origin,
				columnBeam.PhysicalCSMid.YAxis);
			ptAlignPointBase.orthoProject(plAxisPerp);
			plAxisPerp.CreateFromPointAndNormal(columnBeam.PhysicalCSMid.Origin,
				columnBeam.PhysicalCSMid.ZAxis);
			ptAlignPointBase.orthoProject(plAxisPerp);
			// in plane project it gives distance to side of the column - and thus the good
			// gusset length
			ptExteriorGusset.setFrom(ptAlignPointBase);
		}

		/// <summary>
		/// Compute the weighted center coordinate
		/// </summary>
		private double getWeightCenterCoordinateOnOneDir(double[] dist)
		{
			// Ignores the first and last gaps and averages the positions of the bolt lines from
			// the first line. [40, 70, 100, 70, 220] gives lines at 0, 70, 170 and 240, and 480 /
			// 4 = 120.
			double dBufferSum = 0.0;
			double dSumBufferGaugesDist = 0.0;
			int nDenominatorLength = dist.Length - 1;
			// Two or fewer entries (at most one bolt line) return 0, which is also the mean
			// position of a single line.
			if (1 >= nDenominatorLength)
				return 0.0;
			for (int nIndex = 1; nIndex < dist.Length - 1; ++nIndex) // don't take care of first and last
			{
				dBufferSum += dist[nIndex];
				dSumBufferGaugesDist += dBufferSum;
			}
			return dSumBufferGaugesDist/nDenominatorLength;
		}

		/// <summary>
		/// Compute the width of the stiffeners on the double gusset
		/// </summary>
		private void getStiffenerWidth(JointFillerData fillerData, int nDiagIndex,
				out double dStiff1Width, out double dStiff2Width)
		{
			dStiff1Width = 0.0;
			dStiff2Width = 0.0;
			// No stiffener leaves both widths at zero, and the geometry search is skipped.
			if (0 == fillerData.nStiffener)
				return; // no need to care about stifffener width

			IStraightBeam columnBeam = (IStraightBeam)m_joint.InputObjects[(object)0];
			IStraightBeam braceBeam;
			if (1 == nDiagIndex)
				braceBeam = (IStraightBeam)m_joint.InputObjects[(object)1];
			else
				braceBeam = (IStraightBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];

			//1 - Get the point on the end of compression diagonal/strut
			IPoint3d boltPattern;
			IVector3d boltDirection;
			boltPattern = braceBeam.PhysicalCSMid.Origin;
			boltDirection = braceBeam.PhysicalCSMid.XAxis;

			//2 - Compute Column orientation
			ICS3d colCSAtIntersect = null;
			ICS3d braceCS = null;
			eBeamEnd eb1 = default(eBeamEnd), eb2 = default(eBeamEnd);
			IVector3d ptExtrusion;
			IPoint3d ptOrigin;
			braceBeam.getCutOuterCS(true, columnBeam, ref colCSAtIntersect, ref braceCS, ref eb1, ref eb2, true);
			ptExtrusion = colCSAtIntersect.ZAxis;
			ptOrigin = colCSAtIntersect.Origin;

			// Here the axis is reversed when the brace's start meets the column.
			if (eBeamEnd.eBeamEndIDStart == eb1) // flip the vector
				boltDirection.Multiply(-1.0);

			IPlane plPlane = (IPlane)new DSCGEOMCOMLib.planeClass();

			// find bracing profile axis vertical on gusset plane
			bool bBeamRotated;
            Utils.isMainBeamRotated(braceBeam, columnBeam, out bBeamRotated, true);
			IVector3d vcrVertical;
			IVector3d vcrHorizontal;
			// The horizontal axis, across the brace, is the line along which stiffener widths are
			// measured.
			if (!bBeamRotated)
			{
				vcrVertical = braceBeam.PhysicalCSMid.ZAxis;
				vcrHorizontal = braceBeam.PhysicalCSMid.YAxis;
			}
			else
			{
				vcrVertical = braceBeam.PhysicalCSMid.YAxis;
				vcrHorizontal = braceBeam.PhysicalCSMid.ZAxis;
			}
			// first get the point to compute distance for gusset length = top or bottom
			// here bottom is where origin is = opposite to brace bolts connection
			IPoint3d ptAlignPoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptAlignPoint.setFrom(ptOrigin);
			IPlane plAxisPerp = (IPlane)new DSCGEOMCOMLib.planeClass();
			IPoint3d ptAlignPointOpposite = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptExtrusion.Normalize();
			if (1 == nDiagIndex && 1e-6 < Math.Abs(fillerData.dDist2Diag1))
				ptExtrusion.Multiply(-fillerData.dDist2Diag1);
			else if (2 == nDiagIndex && 1e-6 < Math.Abs(fillerData.dDist2Diag2))
				ptExtrusion.Multiply(-fillerData.dDist2Diag2);
			ptAlignPoint.Add(ptExtrusion); // opposite to brace bolts connection
			ptExtrusion.Multiply(-1.0);
			ptExtrusion.Normalize();
			plAxisPerp.CreateFromPointAndNormal(braceBeam.PhysicalCSMid.Origin, boltDirection);
			IPoint3d ptProfileBoltConnectionHeight = null;
			IPoint3d ptProfileTopHeight = null;
			IPoint3d ptProfileBottomHeight = null;
			IPoint3d ptProfileOppositeHeight = null;
			IVector3d assemblyCS = null;
			braceBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_U, ref ptProfileBoltConnectionHeight, ref assemblyCS);
			braceBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_L, ref ptProfileTopHeight, ref assemblyCS);
			braceBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_M, ref ptProfileBottomHeight, ref assemblyCS);
			braceBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_LR, ref ptProfileOppositeHeight, ref assemblyCS);
			ptProfileBoltConnectionHeight.orthoProject(plAxisPerp);
			ptProfileTopHeight.orthoProject(plAxisPerp);
			ptProfileBottomHeight.orthoProject(plAxisPerp);
			ptProfileOppositeHeight.orthoProject(plAxisPerp);

			// gusset direction - plane
			plAxisPerp.CreateFromPointAndNormal(ptAlignPoint, ptExtrusion);
			// project copies of the points along the brace
			IPoint3d ptProjBoltConnectionHeight = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptProjTopHeight = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptProjBottomHeight = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptProjOppositeHeight = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptProjBoltConnectionHeight.setFrom(ptProfileBoltConnectionHeight);
			ptProjBoltConnectionHeight.Project(plAxisPerp, boltDirection);
			ptProjTopHeight.setFrom(ptProfileTopHeight);
			ptProjTopHeight.Project(plAxisPerp, boltDirection);
			ptProjBottomHeight.setFrom(ptProfileBottomHeight);
			ptProjBottomHeight.Project(plAxisPerp, boltDirection);
			ptProjOppositeHeight.setFrom(ptProfileOppositeHeight);
			ptProjOppositeHeight.Project(plAxisPerp, boltDirection);
			double dProfHeight = double.MaxValue;
			double dCurrentDist = ptProfileBoltConnectionHeight.DistanceTo(ptProjBoltConnectionHeight);
			if (dProfHeight > dCurrentDist)
			{
				dProfHeight = dCurrentDist;
				ptAlignPoint = ptProjBoltConnectionHeight;
			}
			dCurrentDist = ptProfileTopHeight.DistanceTo(ptProjTopHeight);
			if (dProfHeight > dCurrentDist)
			{
				dProfHeight = dCurrentDist;
				ptAlignPoint = ptProjTopHeight;
			}
			dCurrentDist = ptProfileBottomHeight.DistanceTo(ptProjBottomHeight);
			if (dProfHeight > dCurrentDist)
			{
				dProfHeight = dCurrentDist;
				ptAlignPoint = ptProjBottomHeight;
			}
			dCurrentDist = ptProfileOppositeHeight.DistanceTo(ptProjOppositeHeight);
			if (dProfHeight > dCurrentDist)
			{
				dProfHeight = dCurrentDist;
				ptAlignPoint = ptProjOppositeHeight;
			}

			plPlane.CreateFromPointAndNormal(ptAlignPoint, boltDirection);
			ILine3d lineCriticalAxe = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
			lineCriticalAxe.CreateFromVectorAndPoint(ptAlignPoint, vcrVertical);

			// This search for the brace's opposite edge mirrors ComputeWeldData4Bracing. A failure
			// to find any intersection returns with zero widths.
			try
			{
				IPoint3dArray intersectPointsB1 = braceBeam.getAstModeler(
					eBodyContext.ASTMAX_ADVANCED_PROFILE_WITH_BARS).intersectWithLine(lineCriticalAxe);
				if (0 < intersectPointsB1.Count)
				{
					double dDist1 = intersectPointsB1[(object)0].DistanceTo(ptAlignPoint);
					double dDist2 = intersectPointsB1[(object)(intersectPointsB1.Count - 1)].
						DistanceTo(ptAlignPoint);
					if (dDist1 > dDist2)
						ptAlignPointOpposite.setFrom(intersectPointsB1[(object)0]);
					else
						ptAlignPointOpposite.setFrom(intersectPointsB1[(object)(intersectPointsB1.Count - 1)]);
				}
				else
					return; // error occurred
			}
			catch (Exception)
			{
				IProfType profCol = braceBeam.getProfType();
				IAugPolygon3d augCol = profCol.getOuterAugPolygon(true, .0001, false, false);
				augCol.TransformBy(braceBeam.getMatSysAsXY2Sys());
				if (eb1 == eBeamEnd.eBeamEndIDStart)
					augCol.TransformBy(braceBeam.PhysicalCSStart.Matrix3d);
				else
					augCol.TransformBy(braceBeam.PhysicalCSEnd.Matrix3d);
				IPlane plColPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
				plColPlane.CreateFromPointAndNormal(ptAlignPoint, braceBeam.PhysicalCSMid.XAxis);
				augCol.orthoProject(plColPlane);
				IPoint3dArray inters = augCol.IntersectWithCurve((ICurve3d)lineCriticalAxe);
				if (0 == inters.Count)
					return; // error occurred, no intersect could be found
			}

			ptExtrusion = colCSAtIntersect.ZAxis;
			boltPattern.orthoProject(plPlane);

			// find the brace axis towards the column
			braceBeam.getCutOuterCS(true, columnBeam, ref colCSAtIntersect, ref braceCS, ref eb1, ref eb2, true);
			IVector3d vectColumnNormal = colCSAtIntersect.ZAxis;
			vectColumnNormal.Multiply(-1.0);
			vectColumnNormal.Normalize();

			IPoint3d ptBraceFrom, ptBraceTo;
			if (eBeamEnd.eBeamEndIDEnd == eb1)
			{
				ptBraceFrom = braceBeam.EndPoint;
				ptBraceTo = braceBeam.StartPoint;
			}
			else
			{
				ptBraceTo = braceBeam.EndPoint;
				ptBraceFrom = braceBeam.StartPoint;
			}
			IVector3d vectAxis = ptBraceTo.Subtract(ptBraceFrom);
			vectAxis.Normalize();

			// A brace parallel to the column normal has no perpendicular direction, so the widths
			// stay zero.
			IVector3d vectPerp;
			if (false == vectColumnNormal.IsParallelWith(vectAxis))
				vectPerp = vectColumnNormal.CrossProduct(vectAxis);
			else
				return; // beams are parallel
			vectPerp.Normalize();
			IVector3d vectSort = vectPerp.CrossProduct(vectAxis);
			vectSort.Normalize();

			IPoint3dArray ptsIntersect;
			ILine3d lineStiffener = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
			// The brace body is cut along the horizontal line and the hits are sorted. With a
			// centred gusset the first side moves to mid-brace, and the point is pushed onto the
			// column plane as the gusset position.
			try
			{
				IAstModeler braceModeler = braceBeam.getAstModeler(eBodyContext.ASTMAX_DETAILED);
				lineStiffener.CreateFromVectorAndPoint(boltPattern, vcrHorizontal);
				ptsIntersect = braceModeler.intersectWithLine(lineStiffener);
				vectSort.Multiply(-1.0);
				if (0 < ptsIntersect.Count)
				{
					Utils.SortPoints(ref ptsIntersect, vectSort);
					IPoint3d ptSide1 = ptsIntersect[(object)0];
					IPoint3d ptSide2 = ptsIntersect[(object)(ptsIntersect.Count - 1)];
					IPoint3d ptGussetAtColumn = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
					if (0 != fillerData.nGussetPlCentered)
					{
						IVector3d vectHalf = ptSide1.Subtract(ptSide2);
						double dHalf = ptSide1.DistanceTo(ptSide2) / 2.0;
						vectHalf.Normalize();
						vectHalf.Multiply(-dHalf);
						ptSide1.Add(vectHalf);
					}
					plPlane.CreateFromPointAndNormal(columnBeam.PhysicalCSMid.Origin, ptExtrusion);
					ptSide1.Project(plPlane, boltDirection);
					ptGussetAtColumn.setFrom(ptSide1);

					// intersect the column
					IAstModeler columnModeler = columnBeam.getAstModeler(eBodyContext.ASTMAX_ADVANCED_PROFILE_WITH_BARS);
					lineStiffener.CreateFromVectorAndPoint(ptSide1, vcrHorizontal);
					// The column body is cut by a horizontal line through the gusset position; the
					// distances to the extreme hits are the raw widths on each side.
					ptsIntersect = columnModeler.intersectWithLine(lineStiffener);
					if (0 < ptsIntersect.Count)
					{
						Utils.SortPoints(ref ptsIntersect, vectSort);
						ptSide1 = ptsIntersect[(object)0];
						ptSide2 = ptsIntersect[(object)(ptsIntersect.Count - 1)];
						dStiff1Width = ptSide1.DistanceTo(ptGussetAtColumn);
						dStiff2Width = ptSide2.DistanceTo(ptGussetAtColumn);
						// Centred: half the plate thickness comes off each side, then stiffener 1
						// keeps side 1 only and 2 keeps side 2 only. For example 150 and 150 with
						// plate 10 and stiffener 1 give 145 and 0.
						if (0 != fillerData.nGussetPlCentered)
						{
							dStiff1Width = dStiff1Width - fillerData.dPlateThickness / 2.0;
							dStiff2Width = dStiff2Width - fillerData.dPlateThickness / 2.0;
							if (1 == fillerData.nStiffener)
								dStiff2Width = 0.0;
							else if (2 == fillerData.nStiffener)
								dStiff1Width = 0.0;
						}
						else if (1 == fillerData.nStiffener)
						{
							dStiff2Width = 0.0;
							dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
						}
						else if (2 == fillerData.nStiffener)
							dStiff1Width = 0.0;
						else
							dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
					}
				}
			}
			catch (Exception)
			{
				// Fallback when a modeler throws: the brace outline replaces the brace body, and
				// the column sides are set at half the column width or height either side of its
				// axis.
				IProfType profBrace = braceBeam.getProfType();
				IAugPolygon3d augBrace = profBrace.getOuterAugPolygon(true, .0001, false, false);
				augBrace.TransformBy(braceBeam.getMatSysAsXY2Sys());
				if (eb1 == eBeamEnd.eBeamEndIDStart)
					augBrace.TransformBy(braceBeam.PhysicalCSStart.Matrix3d);
				else
					augBrace.TransformBy(braceBeam.PhysicalCSEnd.Matrix3d);
				IPlane plBracePlane = (IPlane)new DSCGEOMCOMLib.planeClass();
				plBracePlane.CreateFromPointAndNormal(boltPattern, boltDirection);
				lineStiffener.CreateFromVectorAndPoint(boltPattern, vcrHorizontal);
				augBrace.orthoProject(plBracePlane);
				ptsIntersect = augBrace.IntersectWithCurve((ICurve3d)lineStiffener);
				if (0 < ptsIntersect.Count)
				{
					Utils.SortPoints(ref ptsIntersect, vectPerp);
					IPoint3d ptSide1 = ptsIntersect[(object)0];
					IPoint3d ptSide2 = ptsIntersect[(object)(ptsIntersect.Count - 1)];
					IPoint3d ptGussetAtColumn = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
					if (0 != fillerData.nGussetPlCentered)
					{
						IVector3d vectHalf = ptSide1.Subtract(ptSide2);
						double dHalf = ptSide1.DistanceTo(ptSide2) / 2.0;
						vectHalf.Normalize();
						vectHalf.Multiply(-dHalf);
						ptSide1.Add(vectHalf);
					}
					plPlane.CreateFromPointAndNormal(columnBeam.PhysicalCSMid.Origin, ptExtrusion);
					ptSide1.Project(plPlane, boltDirection);
					ptGussetAtColumn.setFrom(ptSide1);

					// use the column profile sides
					IPoint3d ptColumnOrigin = columnBeam.PhysicalCSMid.Origin;
					IVector3d braceDirY = braceBeam.PhysicalCSMid.YAxis;
					IVector3d braceDirZ = braceBeam.PhysicalCSMid.ZAxis;
					IVector3d columnDirY = columnBeam.PhysicalCSMid.YAxis;
					bool bParallelY = columnDirY.IsParallelWith(braceDirY);
					bool bParallelZ = columnDirY.IsParallelWith(braceDirZ);
					IProfType profColumn = columnBeam.getProfType();
					double dColumnWidth;
					if (bParallelY || bParallelZ)
						dColumnWidth = profColumn.getGeometricalData(eProfCommonData.ipWIDTH);
					else
						dColumnWidth = profColumn.getGeometricalData(eProfCommonData.ipHEIGHT);
					IPoint3d ptColumnSide1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
					IPoint3d ptColumnSide2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
					IPlane plColumnPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
					plColumnPlane.CreateFromPointAndNormal(ptSide1, columnBeam.PhysicalCSMid.XAxis);
					ptColumnOrigin.orthoProject(plColumnPlane);
					ptColumnSide1.setFrom(ptColumnOrigin);
					ptColumnSide2.setFrom(ptColumnOrigin);
					vcrHorizontal.Normalize();
					// vcrHorizontal is scaled and reversed in place to place both sides, then
					// turned back; it keeps the half-width length afterwards.
					vcrHorizontal.Multiply(dColumnWidth / 2.0);
					ptColumnSide1.Add(vcrHorizontal);
					vcrHorizontal.Multiply(-1.0);
					ptColumnSide2.Add(vcrHorizontal);
					IPoint3dArray ptsColumnSides = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
					ptsColumnSides.Add(ptColumnSide2);
					ptsColumnSides.Add(ptColumnSide1);
					vcrHorizontal.Multiply(-1.0);
					// Sorting here uses vectPerp rather than vectSort, and the same thickness
					// deductions as the main path follow.
					Utils.SortPoints(ref ptsColumnSides, vectPerp);
					ptSide1 = ptsColumnSides[(object)0];
					ptSide2 = ptsColumnSides[(object)1];
					dStiff1Width = ptSide1.DistanceTo(ptGussetAtColumn);
					dStiff2Width = ptSide2.DistanceTo(ptGussetAtColumn);
					if (0 != fillerData.nGussetPlCentered)
					{
						dStiff1Width = dStiff1Width - fillerData.dPlateThickness / 2.0;
						dStiff2Width = dStiff2Width - fillerData.dPlateThickness / 2.0;
						if (1 == fillerData.nStiffener)
							dStiff2Width = 0.0;
						else if (2 == fillerData.nStiffener)
							dStiff1Width = 0.0;
					}
					else if (1 == fillerData.nStiffener)
					{
						dStiff2Width = 0.0;
						dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
					}
					else if (2 == fillerData.nStiffener)
						dStiff1Width = 0.0;
					else
						dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
				}
			}
		}

		/// <summary>
		/// Retrieve all the input parameters for the calculation
		/// </summary>
		private void readFillerData(ref JointFillerData fillerData)
		{
			// Each value is read from a joint parameter with a fallback default and cast to the
			// struct field's type.
			fillerData.dPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness",
                    Utils.getDefaultDBL("C300_Thickness"));
			fillerData.dDist2Diag1 = (double)Utils.getJointParameter(m_joint, "Dist2Diag1", 20.0);
			fillerData.dDist2Diag2 = (double)Utils.getJointParameter(m_joint, "Dist2Diag2", 20.0);
            fillerData.dGap = (double)Utils.getJointParameter(m_joint, "Gap", 0.0);
            fillerData.nShape = (int)Utils.getJointParameter(m_joint, "Shape", 0);
            fillerData.nGussetPlCentered = (int)Utils.getJointParameter(m_joint, "GussetPlCentered", 0);
            // bolted gusset
            fillerData.dGDDiameter = (double)Utils.getJointParameter(m_joint, "GDDiameter",
                    Utils.getDefaultDBL("C401_Diameter"));
            fillerData.sGDBoltsStandard = (string)Utils.getJointParameter(m_joint, "GDBoltsStandard",
                    Utils.getDefaultSTR("C401_Norm"));
            fillerData.sGDBoltsMaterial = (string)Utils.getJointParameter(m_joint, "GDBoltsMaterial",
                    Utils.getDefaultSTR("C401_Material"));
            fillerData.sGDBoltsSet = (string)Utils.getJointParameter(m_joint, "GDBoltsSet",
                    Utils.getDefaultSTR("C401_Garnitur"));
            fillerData.nGDNoLinesDiag1 = (int)Utils.getJointParameter(m_joint, "GDNoLinesDiag1", 2);
            fillerData.nGDNoColumnsDiag1 = (int)Utils.getJointParameter(m_joint, "GDNoColumnsDiag1", 1);
            fillerData.nGDNoLinesDiag2 = (int)Utils.getJointParameter(m_joint, "GDNoLinesDiag2", 2);
            fillerData.nGDNoColumnsDiag2 = (int)Utils.getJointParameter(m_joint, "GDNoColumnsDiag2", 1);
            // Several defaults below are products of these host defaults, passed to
            // Utils.roundValueUp with a step of 5.
            double dMinIntermedDistHoles = Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
            double dBoltsPatternDiam = Utils.getDefaultDBL("C0_Pattern_Diameter");
            double dMinEdgeDistHoles = Utils.getDefaultDBL("C0_MinEdgeDistanceHoles");
            fillerData.dDistBoltDiag1 = (double)Utils.getJointParameter(m_joint, "DistBoltDiag1",
                    Utils.roundValueUp(dMinEdgeDistHoles * dBoltsPatternDiam, 5.0));
            fillerData.dIntermedDistLines1 = (double)Utils.getJointParameter(m_joint, "IntermedDistLines1",
                    Utils.roundValueUp(dBoltsPatternDiam * dMinIntermedDistHoles, 5.0));
            fillerData.dDistBoltGusset1 = (double)Utils.getJointParameter(m_joint, "DistBoltGusset1",
                    Utils.roundValueUp(dMinEdgeDistHoles * dBoltsPatternDiam, 5.0));
			// The default argument is evaluated before the call, so the gauge-line geometry query
			// runs even when EdgeDist1 is stored.
			fillerData.dEdgeDist1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1",
					computeDistToGaugeLines4Angles(1));
            fillerData.dIntermedDistCols1 = (double)Utils.getJointParameter(m_joint, "IntermedDistCols1",
                    Utils.roundValueUp(2.0 * fillerData.dGDDiameter, 5.0));
            fillerData.dDistBoltDiag2 = (double)Utils.getJointParameter(m_joint, "DistBoltDiag2",
                    Utils.roundValueUp(dMinEdgeDistHoles * dBoltsPatternDiam, 5.0));
            fillerData.dIntermedDistLines2 = (double)Utils.getJointParameter(m_joint, "IntermedDistLines2",
                    Utils.roundValueUp(dBoltsPatternDiam * dMinIntermedDistHoles, 5.0));
            fillerData.dDistBoltGusset2 = (double)Utils.getJointParameter(m_joint, "DistBoltGusset2",
                    Utils.roundValueUp(dMinEdgeDistHoles * dBoltsPatternDiam, 5.0));
			fillerData.dEdgeDist2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2",
					computeDistToGaugeLines4Angles(2));
            fillerData.dIntermedDistCols2 = (double)Utils.getJointParameter(m_joint, "IntermedDistCols2",
                    Utils.roundValueUp(2.0 * fillerData.dGDDiameter, 5.0));
            // weld on double gusset beams
			fillerData.dProjection1 = (double)Utils.getJointParameter(m_joint, "Projection1", 0.0);
			fillerData.dProjection2 = (double)Utils.getJointParameter(m_joint, "Projection2", 0.0);
			fillerData.dProjection3 = (double)Utils.getJointParameter(m_joint, "Projection3", 0.0);
			fillerData.dProjection4 = (double)Utils.getJointParameter(m_joint, "Projection4", 0.0);
			fillerData.nParallelGussetPlate = (int)Utils.getJointParameter(m_joint, "ParallelGussetPlate", 0);
			fillerData.dHeight = (double)Utils.getJointParameter(m_joint, "Height", 0.0);
			fillerData.dProjection5 = (double)Utils.getJointParameter(m_joint, "Projection5", 0.0);
			fillerData.dProjection6 = (double)Utils.getJointParameter(m_joint, "Projection6", 0.0);
			fillerData.dProjection7 = (double)Utils.getJointParameter(m_joint, "Projection7", 0.0);
			fillerData.dLength = (double)Utils.getJointParameter(m_joint, "Length", 0.0);
			// One default throat is shared by the beam-gusset weld and both diagonal welds.
			double defaultGussetWeldTh = Utils.getDefaultDBL("C800_Thickness");
            fillerData.dBeamGussetWeldTh = (double)Utils.getJointParameter(m_joint, "BeamGussetWeldTh",
                    defaultGussetWeldTh);
            fillerData.nBeamGussetWeldLocation = (int)Utils.getJointParameter(m_joint, "BeamGussetWeldLocation", 2);
            fillerData.dDiagGussetWeldTh1 = (double)Utils.getJointParameter(m_joint, "Diag1GussetWeldTh",
                    defaultGussetWeldTh);
            fillerData.nDiagGussetWeldLocation1 = (int)Utils.getJointParameter(m_joint, "Diag1GussetWeldLocation", 0);
            fillerData.dWeldLength1 = (double)Utils.getJointParameter(m_joint, "Diag1WeldLength", 100.0);
            fillerData.dDiagGussetWeldTh2 = (double)Utils.getJointParameter(m_joint, "Diag2GussetWeldTh",
                    defaultGussetWeldTh);
            fillerData.nDiagGussetWeldLocation2 = (int)Utils.getJointParameter(m_joint, "Diag2GussetWeldLocation", 0);
            fillerData.dWeldLength2 = (double)Utils.getJointParameter(m_joint, "Diag2WeldLength", 100.0);
            // stiffener on double gusset bracings
            fillerData.dStiffThickness = (double)Utils.getJointParameter(m_joint, "Thickness",
                    Utils.getDefaultDBL("C300_Thickness"));
            fillerData.nStiffener = (int)Utils.getJointParameter(m_joint, "Stiffener", 0);
			// One pattern default is shared by all four end-plate edge distances.
			double dDefaultEdgeDistEP_Pattern = Utils.getDefaultDBL("C0_Pattern_Wy");
			// end plate
            fillerData.nCreateEndPlatePg9 = (int)Utils.getJointParameter(m_joint, "CreateEndPlatePg9", 0);
            fillerData.dThicknessPg9 = (double)Utils.getJointParameter(m_joint, "ThicknessPg9",
                    Utils.getDefaultDBL("C300_Thickness"));
            fillerData.nWidthLayoutPg9 = (int)Utils.getJointParameter(m_joint, "WidthLayoutPg9", 0);
            fillerData.dWidthPg9 = (double)Utils.getJointParameter(m_joint, "WidthPg9", 0.0);
            fillerData.dWidthOffset1Pg9 = (double)Utils.getJointParameter(m_joint, "WidthOffset1Pg9", 0.0);
            fillerData.dWidthOffset2Pg9 = (double)Utils.getJointParameter(m_joint, "WidthOffset2Pg9", 0.0);
            fillerData.nHeightLayoutPg9 = (int)Utils.getJointParameter(m_joint, "HeightLayoutPg9", 0);
            fillerData.dHeightPg9 = (double)Utils.getJointParameter(m_joint, "HeightPg9", 0.0);
            fillerData.dHeightOffset1Pg9 = (double)Utils.getJointParameter(m_joint, "HeightOffset1Pg9", 0.0);
            fillerData.dHeightOffset2Pg9 = (double)Utils.getJointParameter(m_joint, "HeightOffset2Pg9", 0.0);
            fillerData.nBoltLayout = (int)Utils.getJointParameter(m_joint, "BoltLayout", 0);
            fillerData.nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", 1);
            fillerData.dGauge = (double)Utils.getJointParameter(m_joint, "Gauge", 0.0);
            fillerData.dEdgeDistance1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1",
					dDefaultEdgeDistEP_Pattern);
            fillerData.dEdgeDistance2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2",
					dDefaultEdgeDistEP_Pattern);
            fillerData.dOffset1 = (double)Utils.getJointParameter(m_joint, "Offset1", 0.0);
            fillerData.nNumberOfBolts = (int)Utils.getJointParameter(m_joint, "NumberOfBolts", 2);
            fillerData.dIntermediateDistance = (double)Utils.getJointParameter(m_joint, "IntermediateDistance",
                    Utils.getDefaultDBL("C0_Pattern_Dx"));
            fillerData.dEdgeDistance3 = (double)Utils.getJointParameter(m_joint, "EdgeDistance3",
					dDefaultEdgeDistEP_Pattern);
            fillerData.dEdgeDistance4 = (double)Utils.getJointParameter(m_joint, "EdgeDistance4",
					dDefaultEdgeDistEP_Pattern);
            fillerData.dOffset2 = (double)Utils.getJointParameter(m_joint, "Offset2", 0.0);
            fillerData.dBoltsDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter",
                    Utils.getDefaultDBL("C401_Diameter"));
            fillerData.sBoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard",
                    Utils.getDefaultSTR("C401_Norm"));
            fillerData.sBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial",
                    Utils.getDefaultSTR("C401_Material"));
            fillerData.sBoltsSet = (string)Utils.getJointParameter(m_joint, "BoltsSet",
                    Utils.getDefaultSTR("C401_Garnitur"));
            fillerData.nSlottedParts = (int)Utils.getJointParameter(m_joint, "SlottedParts", 0);
            fillerData.nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", 0);
            fillerData.dSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", 0.0);
            fillerData.dSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", 2.0 *
                    Utils.getDefaultDBL("C401_Diameter"));
            // bolted gusset-column connection
            fillerData.nBGConnectionType = (int)Utils.getJointParameter(m_joint, "BGConnectionType", 1);
            // The bolted column fields are read only for connection types above 1; otherwise they
            // keep the struct's default zero or null values.
            if (1 < fillerData.nBGConnectionType)
            {
                fillerData.dBGDiameter = (double)Utils.getJointParameter(m_joint, "BGDiameter",
                        Utils.getDefaultDBL("C401_Diameter"));
                fillerData.sBGBoltsStandard = (string)Utils.getJointParameter(m_joint, "BGBoltsStandard",
                        Utils.getDefaultSTR("C401_Norm"));
                fillerData.sBGBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BGBoltsMaterial",
                        Utils.getDefaultSTR("C401_Material"));
                fillerData.sBGBoltsSet = (string)Utils.getJointParameter(m_joint, "BGBoltsSet",
                        Utils.getDefaultSTR("C401_Garnitur"));
                fillerData.nBoltsInGroup1Along = (int)Utils.getJointParameter(m_joint, "BoltsInGroup1Along", 2);
                fillerData.dDist4Gr1 = (double)Utils.getJointParameter(m_joint, "Dist4Gr1",
                        Utils.roundValueUp(dMinIntermedDistHoles * dBoltsPatternDiam, 5.0));
                fillerData.nBoltsInGroup2Along = (int)Utils.getJointParameter(m_joint, "BoltsInGroup2Along", 2);
                fillerData.dDist4Gr2 = (double)Utils.getJointParameter(m_joint, "Dist4Gr2",
                        Utils.roundValueUp(dMinIntermedDistHoles * dBoltsPatternDiam, 5.0));
                fillerData.nBoltsPositionAlong = (int)Utils.getJointParameter(m_joint, "BoltsPositionAlong", 0);
                fillerData.dDistBtwGroups = (double)Utils.getJointParameter(m_joint, "DistBtwGroups", 100.0);
                fillerData.dDistGussetBoltAlong = (double)Utils.getJointParameter(m_joint, "DistGussetBoltAlong",
                        Utils.roundValueUp(dMinEdgeDistHoles * dBoltsPatternDiam, 5.0));
                fillerData.dOffset = (double)Utils.getJointParameter(m_joint, "Offset", 0.0);
                fillerData.nCreateBoltsInside = (int)Utils.getJointParameter(m_joint, "CreateBoltsInside", 1);
                double dTrusquinage = 0.0;
                // The column gauge distance becomes the Trusquinage default when positive,
                // otherwise 30.
                Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[(object)0], out dTrusquinage, false);
                fillerData.dTrusquinage = (double)Utils.getJointParameter(m_joint, "Trusquinage",
                        (0.0 < dTrusquinage ? dTrusquinage : 30.0));
                fillerData.nNoBoltsAcross = (int)Utils.getJointParameter(m_joint, "NoBoltsAcross", 1);
                fillerData.dDistBtwBoltsAcross = (double)Utils.getJointParameter(m_joint, "DistBtwBoltsAcross", 50.0);
                fillerData.dDistGussetBoltAcross = (double)Utils.getJointParameter(m_joint, "DistGussetBoltAcross", 0.0);
            }
		}

		/// <summary>
		/// Read the user settings, the efforts and the materials
		/// </summary>
		private void setDefaultValues (bool bUsedForChecking, out bool bShowLoadCaseName)
		{
			// The loading case name is shown unless the only case is the SimpleMax envelope; see
			// below.
			bShowLoadCaseName = true;

			m_DesignSystem = DesignSystem.Metric;
			// The joint's own design system overrides the metric default.
			Utils.getDesignSystem(m_joint, ref m_DesignSystem);
            // A stored 0 selects threaded bolts and any other value unthreaded.
            int nBoltThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint,
                    this, "BoltThreadCondition", 0);
            if (0 == nBoltThreadCondition)
                m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            else
                m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;
            // Same format rule as GetLastReportFilename: 0 selects RTF, anything else HTML.
            int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this,
                "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (0 == nReportFormat)
				m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
				m_DetailedReportFormat = eDetailedReportFormat.HTML;

			double[] fNX, fVY;
			// Called twice with selectors 1 and 2 to get the N1 and N2 arrays; the other force
			// arrays are discarded and the case names from the second call are kept.
			Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), 
					m_joint.UseDetailedTorsors, out fNX, out m_dfN1, out fVY, out m_sCaseName, 1);
			Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), 
					m_joint.UseDetailedTorsors, out fNX, out m_dfN2, out fVY, out m_sCaseName, 2);
			if (1 == m_sCaseName.Length && (true == m_sCaseName[0].StartsWith("SimpleMax")))
				bShowLoadCaseName = false;

			// make sure the size is the same
			if (m_sCaseName.Length > Math.Min(m_dfN1.Length, m_dfN2.Length))
			{
				int nNewSize = Math.Min(m_dfN1.Length, m_dfN2.Length);
				string[] sTmp = m_sCaseName;
				m_sCaseName = new string[nNewSize];
				for (int nIndex = 0; nIndex < nNewSize; ++nIndex)
					m_sCaseName[nIndex] = sTmp[nIndex];
			}
			// Fresh zero-filled column force arrays; they stay zero unless a force helper reaches
			// its loop.
			int nSize = m_sCaseName.Length;
			m_dfMc = new double[nSize];
			m_dfNc = new double[nSize];
			m_dfVc = new double[nSize];

			// set material of main beam
			m_ColumnMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[(object)0]).Material.ToString());
			m_DiagonalMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[(object)1]).Material.ToString());

			// When checking, the plate material comes from the first created object whose role
			// name starts with "Gusset", falling back to the default plate material.
			if (bUsedForChecking)
			{
				// get from output plate material and thickness
				string sGussetMaterial = Utils.getDefaultSTR("C300_Material");
				for (int nIndex = 0; nIndex < m_joint.CreatedObjects.Count; ++nIndex)
				{
					if (true == m_joint.CreatedObjects[(object)nIndex].RoleObject.Name.ToString().
							StartsWith("Gusset"))
					{
						sGussetMaterial = ((IEqualPartObject)m_joint.CreatedObjects[(object)nIndex]).Material.ToString();
						break; // exit the loop
					}
				}
				m_PlateMaterial = new Material(sGussetMaterial);
			}
			else
				m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
		}

		/// <summary>
		/// Compute the distance to gauge lines on one side extremity
		/// </summary>
		private double computeDistToGaugeLines4Angles(int nDiagIndex)
		{
			// Default edge distance across a diagonal: the distance from a profile corner to its
			// gauge line, or half the profile side when no matching gauge line is found.
			double dDist = 0.0;

			// step 1 : get column and diagonal beams
			IBeam columnBeam = (IBeam)m_joint.InputObjects[(object)0];
			IBeam diagonalBeam;
			if (1 == nDiagIndex)
				diagonalBeam = (IBeam)m_joint.InputObjects[(object)1];
			else // if (2 == nDiagIndex)
				diagonalBeam = (IBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];

			// step 2 : get orientation from both beams - used for gauge line(s)
			ICS3d columnCS = columnBeam.PhysicalCSStart;
			ICS3d diagCS = diagonalBeam.PhysicalCSStart;
			IVector3d columndirection = columnCS.XAxis;
			IVector3d beamdirection = diagCS.XAxis;
			IVector3d boltCentralOrigin;
			IVector3d diagXAxis = diagCS.XAxis;
			IVector3d diagYAxis = diagCS.YAxis;
			IVector3d diagZAxis = diagCS.ZAxis;

			ICS3d colCSStart = null, colCSEnd = null;
			eBeamEnd ebDiagonal = default(eBeamEnd), ebColumn = default(eBeamEnd);
			// getCutOuterCS runs here with false; the brace direction is reversed when its end
			// meets the column.
			diagonalBeam.getCutOuterCS(false, columnBeam, ref colCSStart, ref colCSEnd, ref ebDiagonal,
				ref ebColumn, true);
			if (eBeamEnd.eBeamEndIDEnd == ebDiagonal)
				beamdirection.Multiply(-1.0);

			IPoint3d cutOrigin = colCSStart.Origin;
			// this is the XAxis used to bolt both profile together - used to place the gauge
			// lines parallel to column and parallel to the brace
			boltCentralOrigin = columndirection.CrossProduct(beamdirection);
			beamdirection = columndirection.CrossProduct(boltCentralOrigin);
			IPlane plOrthoPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
			IPlane projectPointPlane = (IPlane)new DSCGEOMCOMLib.planeClass();

			// The brace Y axis, flattened onto the plane normal to that direction, decides the
			// bolt orientation and therefore which axes the branches below use.
			plOrthoPlane.CreateFromPointAndNormal(cutOrigin, beamdirection);
			diagYAxis.Project(plOrthoPlane);
			bool bParallelToBolts = diagYAxis.IsParallelWith(boltCentralOrigin);
			diagYAxis = diagCS.YAxis;

			// find points for gauge line(s)
			IPoint3dArray aryPointGauge = diagonalBeam.getProfType().getDraftLines();
			IPoint3dArray resultPointGauge = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
			int nCounter = aryPointGauge.Count;
			for (int i = 0; i < nCounter; i++)
			{
				IPoint3d ptGauge = aryPointGauge[(object)i];
				IMatrix3d PointMatrix = diagonalBeam.getMatSysAsXY2Sys();
				ptGauge.TransformBy(PointMatrix);

				IMatrix3d PointMatrix2 = diagonalBeam.PhysicalCSMid.Matrix3d;
				ptGauge.TransformBy(PointMatrix2);
			}

			IVector3d finalDistvect = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
			IPoint3d ptCorner = null, ptExtremePointCloud = null;
			IPlane plGaugeSplit = (IPlane)new DSCGEOMCOMLib.planeClass();
			IPlane plProjection = (IPlane)new DSCGEOMCOMLib.planeClass();
			// The corner reference point is fixed; each branch picks the split plane, the opposite
			// reference point and the projection plane for its orientation.
			diagonalBeam.getRefAxisWCS(eProfRefAxis.ipRA_MxyzR, ref ptCorner, ref finalDistvect);
			if (bParallelToBolts)
			{
				diagonalBeam.getRefAxisWCS(eProfRefAxis.ipRA_MxyzL, ref ptExtremePointCloud, ref finalDistvect);
				plGaugeSplit.CreateFromPointAndNormal(ptExtremePointCloud, diagZAxis);
				diagonalBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_RxyzR, ref ptExtremePointCloud, ref finalDistvect);
				plProjection.CreateFromPointAndNormal(ptCorner, diagYAxis);
			}
			else
			{
				diagonalBeam.getRefAxisWCS(eProfRefAxis.ipRA_MxyzL, ref ptExtremePointCloud, ref finalDistvect);
				plGaugeSplit.CreateFromPointAndNormal(ptExtremePointCloud, diagYAxis);
				diagonalBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_RxyzL, ref ptExtremePointCloud, ref finalDistvect);
				plProjection.CreateFromPointAndNormal(ptCorner, diagZAxis);
			}
			finalDistvect = ptExtremePointCloud.Subtract(ptCorner);
			// With gauge points: keep those on the far side of the split plane from the corner,
			// take the highest along the corner-to-opposite vector, and push it along the brace
			// onto the corner's cross-section.
			if (0 < aryPointGauge.Count)
			{
				// keep the gauge points on the other side and take the highest one
				splitGaugePoints(aryPointGauge, ptCorner, plGaugeSplit, out resultPointGauge);
				getHighestPt(resultPointGauge, finalDistvect, out ptExtremePointCloud);
				projectPointPlane.CreateFromPointAndNormal(ptCorner, diagXAxis);
				ptExtremePointCloud.Project(projectPointPlane, diagXAxis);
				finalDistvect = ptCorner.Subtract(ptExtremePointCloud);
			}
			// The distance is used only when the flattened vector is parallel to the relevant
			// brace axis; otherwise half the corner-to-side distance is returned.
			finalDistvect.Project(plProjection);
			// get the distance to gauge line only if the directions are the same
			bool bGaugeParallel;
			if (!bParallelToBolts)
				bGaugeParallel = finalDistvect.IsParallelWith(diagYAxis);
			else
				bGaugeParallel = finalDistvect.IsParallelWith(diagZAxis);
			if (bGaugeParallel)
			{
				dDist = finalDistvect.Length;
			}
			else // otherwise, take the middle of the profile side
			{
				if (bParallelToBolts)
					diagonalBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_RxyzR, ref ptExtremePointCloud, ref finalDistvect);
				else
					diagonalBeam.getRefAxisWCS(eProfRefAxis.ipRA_M_RxyzL, ref ptExtremePointCloud, ref finalDistvect);

				finalDistvect = ptExtremePointCloud.Subtract(ptCorner);
				dDist = finalDistvect.Length;
				dDist *= 0.5;
			}
			return dDist;
		}

		/// <summary>
		/// Returns the gauge points that lie on the other side of the split plane from the
		/// reference corner.
		/// </summary>
		private void splitGaugePoints(IPoint3dArray ptsGauge, IPoint3d ptKLowLeft, IPlane plSplit,
				out IPoint3dArray ptsGaugeSplitted)
		{
			ptsGaugeSplitted = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
			int nPointsNumber = ptsGauge.Count;
			for (int nIndex = 0; nIndex < nPointsNumber; ++nIndex)
			{
				IPoint3d ptSinglePointTmp = ptsGauge[(object)nIndex];
				bool bSolveBlockages;
				pointsOnSameSideOfPlane(plSplit, ptKLowLeft, ptSinglePointTmp, out bSolveBlockages);

				if (false == bSolveBlockages)
				{
					ptsGaugeSplitted.Add(ptSinglePointTmp);
				}
			}
		}

		/// <summary>
		/// Projects both points onto the plane and compares their offset vectors; codirectional
		/// within 0.001 counts as the same side.
		/// </summary>
		private void pointsOnSameSideOfPlane(IPlane plane, IPoint3d pt1, IPoint3d pt2, out bool bPointsOnSameSide)
		{
			IVector3d distPt1, distPt2;
			IPoint3d ptToMovePt1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptToMovePt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptToMovePt1.setFrom(pt1);
			ptToMovePt2.setFrom(pt2);
			ptToMovePt1.orthoProject(plane);
			ptToMovePt2.orthoProject(plane);
			// get distance from points to orign (projected);
			distPt1 = pt1.Subtract(ptToMovePt1);
			distPt2 = pt2.Subtract(ptToMovePt2);
			bool bResult = distPt1.IsCodirectionalWithTol(distPt2, .001);
			if (bResult)
				bPointsOnSameSide = true;
			else
				bPointsOnSameSide = false;
		}

		/// <summary>
		/// Sorts copies along the vector and returns the first, so the caller's array keeps its
		/// order.
		/// </summary>
		private void getHighestPt(IPoint3dArray points, IVector3d vector, out IPoint3d ptHighest)
		{
			ptHighest = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

			IPoint3dArray ptsCpy = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
			int nIndex;
			for (nIndex = 0; nIndex < points.Count; ++nIndex)
			{
				IPoint3d pt2Cpy = points[(object)nIndex];
				IPoint3d pt3dCpy = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
				pt3dCpy.setFrom(pt2Cpy);
				ptsCpy.Add(pt3dCpy);
			}

			Utils.SortPoints(ref ptsCpy, vector);

			ptHighest = ptsCpy[(object)0];
		}

		/// <summary>
		/// Return the column forces
		/// </summary>
		private void addColumnForcesValues(JointDesignReport Report,
				int nTorsorsIndex)
		{
			// Writes the Mc, Nc and Vc of one loading case as a section of the report.
			Report.AddSection(Prompts.Instance["JColumnEfforts"]);
			Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_M"], m_dfMc[nTorsorsIndex]));
			Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_N"], m_dfNc[nTorsorsIndex]));
			Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_V"], m_dfVc[nTorsorsIndex]));
		}

		/// <summary>
		/// Add to the report the beams input data
		/// </summary>
		private void setInputBeamData(JointDesignReport Report)
		{
			// Creates the formatter GenericString returns; it must run before any
			// GenericString.Format call.
			m_UnitFormattableString = new UnitFormattableString(new UnitsManager(Joint.Units));
			Report.AddChapter(Prompts.Instance["Standard"]);
			string sName = "", sSection = "";

			// column
			sSection = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[(object)0]);
			sName = ((IBeam)m_joint.InputObjects[(object)0]).getProfType().getRunname();

			
			Report.AddSection(GenericString.Format(Prompts.Instance["Column"], 
					sName, sSection, m_ColumnMaterial.MaterialRunName));

			// diagonal 1
			sSection = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[(object)1]);
			sName = ((IBeam)m_joint.InputObjects[(object)1]).getProfType().getRunname();
			// Both diagonal sections report the material read from input 1.
			Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal_n"], (int)1, 
					sName, sSection, m_DiagonalMaterial.MaterialRunName));

			// diagonal 2
			sSection = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)]);
			sName = ((IBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)]).getProfType().getRunname();
			Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal_n"], (int)2, 
					sName, sSection, m_DiagonalMaterial.MaterialRunName));
		}

		/// <summary>
		/// Returns null until setInputBeamData has run.
		/// </summary>
		private UnitFormattableString GenericString { get { return m_UnitFormattableString; } }

		/// <summary>
		/// Add to the report the joint picture
		/// </summary>
		private void AddJointPicture(JointDesignReport Report)
		{
			// The bitmap module is mapped as data only, so its resource can be read without
			// running code from it.
			IntPtr moduleHandle = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero,
					LOAD_LIBRARY_AS_DATAFILE);
			System.Drawing.Bitmap bitmap =
				System.Drawing.Bitmap.FromResource(moduleHandle, "DOUBLEGUSSET");
			string sPictureFileName = Joint.GetModuleOutputFileName(this);
			// The image is saved next to the reports with the same base name: JPEG for RTF and BMP
			// for HTML.
			if (eDetailedReportFormat.RTF == m_DetailedReportFormat)
			{
				sPictureFileName += ".jpg";
				bitmap.Save(sPictureFileName, System.Drawing.Imaging.ImageFormat.Jpeg);
			}
			else // ef_HTML
			{
				sPictureFileName += ".bmp";
				bitmap.Save(sPictureFileName, System.Drawing.Imaging.ImageFormat.Bmp);
			}
			string sPictureFileNameWithoutPath = "";
			// The report refers to the picture by file name only, so it resolves relative to the
			// report's folder.
			string[] arrPathSlices = sPictureFileName.Split('\\');
			if (0 < arrPathSlices.Length)
				sPictureFileNameWithoutPath = arrPathSlices[arrPathSlices.Length - 1];
			if (null != sPictureFileNameWithoutPath)
				Report.AddPicture(sPictureFileNameWithoutPath);

			FreeLibrary(moduleHandle);
		}

        // members with no get and set members to access
        private UnitFormattableString m_UnitFormattableString;
		#region joint data
		/// <summary>
		/// Joint from AST
		/// </summary>
		private StressModuleJoint m_joint;

		#region design methods data
		/// <summary>
		/// Set in setDefaultValues and passed to every pattern and checker.
		/// </summary>
		private DesignSystem m_DesignSystem;
		/// <summary>
		/// The page dialogs are created by the Get...Pages methods and disposed by the Free...
		/// methods.
		/// </summary>
		private TorsorsDlg m_TorsorsPage;
		private SimpleTorsorsDlg m_SimpleTorsorsPage;
		private SettingsDlg m_SettingsPage;
		#endregion

		// user selections
		private eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// Chooses between RTF and HTML for the detailed report and the picture format.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat;
        private int m_nRecalculateSimpleMaxTorsor;

		// materials
		private Material m_ColumnMaterial;
		private Material m_DiagonalMaterial;
		/// <summary>
		/// Gusset plate material, from the created gusset in check mode.
		/// </summary>
		private Material m_PlateMaterial;

		// other computed data in order to be retrieved when calculating other plates
		private double m_dGussetLengthAtColumn;
		/// <summary>
		/// Brace heights at the gusset from ComputeWeldData4Bracing, read by checkWeldOnBracing.
		/// </summary>
		private double m_dDiag1HeightAtGusset;
		private double m_dDiag2HeightAtGusset;
		
		// torsors data
		private string[] m_sCaseName;
		/// <summary>
		/// Signed axial forces of diagonals 1 and 2 per case; below -1e-6 checkGusset treats them
		/// as compression.
		/// </summary>
		double[] m_dfN1;
		double[] m_dfN2;
		/// <summary>
		/// Column forces per case, written by the force helpers and read by the column checks.
		/// </summary>
		double[] m_dfMc;
		double[] m_dfNc;
		double[] m_dfVc;
		#endregion

		#region struct data
		/// <summary>
		/// A value type filled by readFillerData through ref; the check helpers receive copies of
		/// it.
		/// </summary>
		private struct JointFillerData
		{
			public double dPlateThickness;
			public double dDist2Diag1;
			public double dDist2Diag2;
			public double dGap;
			public int nShape;
			public double dGDDiameter;
			public string sGDBoltsStandard;
			public string sGDBoltsMaterial;
			public string sGDBoltsSet;
			public int nGDNoLinesDiag1;
			public int nGDNoColumnsDiag1;
			public int nGDNoLinesDiag2;
			public int nGDNoColumnsDiag2;
			public double dDistBoltDiag1;
			public double dIntermedDistLines1;
			public double dDistBoltGusset1;
			public double dEdgeDist1;
			public double dIntermedDistCols1;
			public double dDistBoltDiag2;
			public double dIntermedDistLines2;
			public double dDistBoltGusset2;
			public double dEdgeDist2;
			public double dIntermedDistCols2;
			public double dProjection1;
			public double dProjection2;
			public double dProjection3;
			public double dProjection4;
			public int nParallelGussetPlate;
			public double dHeight;
			public double dProjection5;
			public double dProjection6;
			public double dProjection7;
			public double dLength;
			public double dBeamGussetWeldTh;
			public int nBeamGussetWeldLocation;
			public double dDiagGussetWeldTh1;
			public int nDiagGussetWeldLocation1;
			public double dWeldLength1;
			public double dDiagGussetWeldTh2;
			public int nDiagGussetWeldLocation2;
			public double dWeldLength2;
			/// <summary>
			/// 0 means no stiffener; 1 and 2 keep only one side's width in getStiffenerWidth.
			/// </summary>
			public int nStiffener;
			public double dStiffThickness;
            /// <summary>
            /// As CheckJoint uses it: 2 checks a bolted end plate, 1 a welded end plate, 0 no end
            /// plate.
            /// </summary>
            public int nCreateEndPlatePg9;
			public double dThicknessPg9;
            public int nWidthLayoutPg9;
			public double dWidthPg9;
			public double dWidthOffset1Pg9;
			public double dWidthOffset2Pg9;
            /// <summary>
            /// 0 gusset length, 1 template, 2 gusset length plus offsets, anything else manual in
            /// the end-plate layout.
            /// </summary>
            public int nHeightLayoutPg9;
			public double dHeightPg9;
			public double dHeightOffset1Pg9;
			public double dHeightOffset2Pg9;
            public int nBoltLayout;
            public int nBoltsOnGaugeLine;
			public double dGauge;
			public double dEdgeDistance1;
			public double dEdgeDistance2;
			public double dOffset1;
			public int nNumberOfBolts;
			public double dIntermediateDistance;
			public double dEdgeDistance3;
			public double dEdgeDistance4;
			public double dOffset2;
			public double dBoltsDiameter;
			public string sBoltsStandard;
			public string sBoltsMaterial;
			public string sBoltsSet;
			public int nSlottedParts;
			public int nSlotDirection;
			public double dSlotOffset;
			public double dSlotLength;
            /// <summary>
            /// As CheckJoint uses it: 1 welded, 2 bolted, 3 both a column bolt check and a gusset
            /// weld check.
            /// </summary>
            public int nBGConnectionType;
			public double dBGDiameter;
			public string sBGBoltsStandard;
			public string sBGBoltsMaterial;
			public string sBGBoltsSet;
			public int nBoltsInGroup1Along;
			public double dDist4Gr1;
			public int nBoltsInGroup2Along;
			public double dDist4Gr2;
			public int nBoltsPositionAlong;
			public double dDistBtwGroups;
			public double dDistGussetBoltAlong;
			public double dOffset;
			public int nCreateBoltsInside;
			public double dTrusquinage;
			public int nNoBoltsAcross;
			public double dDistBtwBoltsAcross;
			public double dDistGussetBoltAcross;
            /// <summary>
            /// Code 1 doubles brace weld lengths; code 2 counts two gussets and extra shear planes.
            /// </summary>
            public int nGussetPlCentered;
		}
		#endregion
	}
}
