/*
 * Checks a clip-angle connection between a main beam and a skewed secondary beam, and is exposed
 * to COM so the host can create it and call it through its node stress module interfaces.
 * CheckJoint drives the work. setDefaultValues loads the design system, report format, per-case
 * forces and materials into fields. readFillerData gathers the joint parameters into a
 * JointFillerData value, computeCopeData and computeAngleLength fix the cope sizes and angle
 * length in fields, and the two pattern builders lay out the bolts. Each load case then runs bolt
 * or weld, angle, beam and coped-beam checks whose statuses are OR-ed together, and text plus RTF
 * or HTML reports are written beside the module's output file name; the checks read fields that
 * those earlier steps fill, so that order must be kept.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using AstSTEELAUTOMATIONLib;

namespace EC3JointDesign
{
    /// <summary>
    /// Summary description for ClipAngleSkewedDesign.
    /// </summary>
    /// 
	[Guid("370D267F-739F-4b96-A1C1-61C3F3139F33")]
	[ComVisible(true)]
    public class ClipAngleSkewedDesign : INodeStressAppModule, INodeStressAppModuleExtension
    {
		/// <summary>
		/// Flag for LoadLibraryEx that maps the module only as a data file, so its resources can be
		/// read without running its code; AddJointPicture uses it to pull out the sketch bitmap.
		/// </summary>
		private const int LOAD_LIBRARY_AS_DATAFILE = 2;

		#region DLL Imports

		/// <summary>
		/// Native loader calls used only by AddJointPicture; the handle from LoadLibraryEx is
		/// released with FreeLibrary once the bitmap has been saved.
		/// </summary>
		[DllImport("kernel32.dll")]
		private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
		[DllImport("kernel32.dll")]
		private static extern bool FreeLibrary(IntPtr hModule);
		
		#endregion

		#region Variable definitions

		/// <summary>
		/// Formatter for unit-aware report strings; it stays null until setInputBeamData creates
		/// it, so GenericString.Format in CheckJoint's load-case loop depends on that call coming
		/// first.
		/// </summary>
		UnitFormattableString						m_UnitFormattableString;
		StressModuleJoint							m_joint = null;
		DesignSystem								m_DesignSystem = DesignSystem.Metric;
        /// <summary>
        /// Dialog pages owned by this module: GetUserPages, GetUserSettingsPages and
        /// GetUserTorsorsPage create them, and FreeUserPages or FreeUserTorsorsPage dispose them
        /// and reset the fields to null.
        /// </summary>
        TorsorsDlg									m_pTorsorsPage = null;
        SimpleTorsorsDlg							m_SimpleTorsorsPage = null;
        SettingsDlg									m_SettingsPage = null;
		/// <summary>
		/// Set in setDefaultValues from the module setting BoltThreadCondition (0 gives Threaded,
		/// any other value Unthreaded) and handed to every bolt check.
		/// </summary>
		eBoltThreadCondition						m_BoltThreadCondition = eBoltThreadCondition.Threaded;
		/// <summary>
		/// Chosen from the ReportFormat setting (0 gives RTF, any other value HTML) by both
		/// setDefaultValues and GetLastReportFilename; CheckJoint and AddJointPicture take their
		/// file extensions from it.
		/// </summary>
		eDetailedReportFormat						m_DetailedReportFormat = eDetailedReportFormat.RTF;
		/// <summary>
		/// Only stored and returned through RecalculateSimpleMaxTorsor; nothing else in the class
		/// reads it.
		/// </summary>
		int											m_nRecalculateSimpleMaxTorsor = 0;

		/// <summary>
		/// Per-load-case data, all indexed by the same case number: names, axial force N, shear V
		/// and their projected versions. The one-element arrays are placeholders; setDefaultValues
		/// replaces names, N and V from the host and sizes the projected arrays to the case count.
		/// </summary>
		string[]									m_sCaseName = new string[1];
		double[]									m_dfV = new double[1]{0d};
		double[]									m_dfN = new double[1]{0d};
		double[]									m_dfV_proj = new double[1]{0d};
		double[]									m_dfN_proj = new double[1]{0d};

		// --------------------------------------
		// connection data
		Material									m_MainBeamMaterial = null;
		/// <summary>
		/// The secondary beam and angle materials are built in setDefaultValues alongside the main
		/// beam material; bolt checks read their Fu, while weld, beam and shear checks take the
		/// Material objects.
		/// </summary>
		Material									m_SecBeamMaterial = null;
		Material									m_AngleMaterial = null;

		// cope data
		double										m_dfTopCopeLength = 0d;
		/// <summary>
		/// Cope sizes on the secondary beam, set by computeCopeData and never negative after it;
		/// checkCopedBeamStrength may reset them to zero, and the bolt offsets, beam height and
		/// coped-beam checks subtract the depths.
		/// </summary>
		double										m_dfTopCopeDepth = 0d;
		double										m_dfBottomCopeLength = 0d;
		double										m_dfBottomCopeDepth = 0d;

		// angle data
		double										m_dfAngleThickness = 0d;
		/// <summary>
		/// Angle length comes from computeAngleLength, as a given value or derived from the bolt
		/// rows; thickness comes from getAngleData. Both feed the bolt, weld and shear checks.
		/// </summary>
		double										m_dfAngleLength = 0d;

		// welding data
		double										m_dfLegLengthOnMain = 0d;
		/// <summary>
		/// Leg lengths of the cleat on each beam, read in getAngleData; they bound the horizontal
		/// bolt layouts and set the weld lengths.
		/// </summary>
		double										m_dfLegLengthOnSec = 0d;

		#endregion
		#region Constructor/Destructor

		public ClipAngleSkewedDesign()
		{}
		~ClipAngleSkewedDesign()
		{}

		#endregion
		#region INodeStressAppModule implementation

		/// <summary>
		/// The host joint being checked; every other member reads parameters, input beams and the
		/// output file name through it, so it must be set before any other call.
		/// </summary>
		public StressModuleJoint Joint
		{
			get {return m_joint;}
			set {m_joint = value;}
		}

		public string ModuleName
		{
			get 
			{
                return "EC3 Design";
			}
		}

		/// <summary>
		/// The setter discards the value, so Standard always reads back the same fixed text.
		/// </summary>
		public string Standard
		{
			get 
			{
				return "Standard";
			}
			set {}
		}

		public bool DesignEngineAvailable()
		{
			// Returns true if the design engine is available.
			return true;
		}

		/// <summary>
		/// Export, import and presizing all return NotAvailable, which matches the modes
		/// GetProcessingModes reports as off.
		/// </summary>
		public eJointStatus ExportJoint()
		{
			return eJointStatus.NotAvailable;
		}

		/// <summary>
		/// Releases the pages from GetUserPages and GetUserSettingsPages; each is disposed only if
		/// present and then nulled, so a second call does nothing.
		/// </summary>
		public void FreeUserPages()
		{
			// Free the user pages created.
			if (m_pTorsorsPage!=null)
			{
				m_pTorsorsPage.Dispose();
				m_pTorsorsPage = null;
			}
			if (m_SettingsPage!=null)
			{
				m_SettingsPage.Dispose();
				m_SettingsPage = null;
			}
		}

		/// <summary>
		/// Counterpart of GetUserTorsorsPage, with the same null guard.
		/// </summary>
		public void FreeUserTorsorsPage()
		{
			// Free the simple torsors pages created
			if (m_SimpleTorsorsPage!=null)
			{
				m_SimpleTorsorsPage.Dispose();
				m_SimpleTorsorsPage = null;
			}
		}

		/// <summary>
		/// Hands the host this module's feature name and always reports success.
		/// </summary>
		public bool GetFeatureName(ref string FeatureName)
		{
			FeatureName = "JOINT_DESIGN_EC3";
			return true;
		}

		public void InvalidFeature(int reserved)
		{
		}

		public string GetExportName()
		{
			// Not implemented.
			return "";
		}

		public string GetImportName()
		{
			// Returns the name of the import module
            // The import module must be implemented by the user.
			return "";
		}

		/// <summary>
		/// Builds the report path from the joint's module output file name. The quick report is
		/// always .txt; the detailed one is .rtf when ReportFormat is 0 and .html otherwise, and
		/// the chosen format is also stored in m_DetailedReportFormat as a side effect.
		/// </summary>
		public string GetLastReportFilename(bool bQuickReportFilename)
		{
			if (bQuickReportFilename)
				return m_joint.GetModuleOutputFileName(this) + ".txt";

			// The module-specific setting is read with the host default C0_JointDesignReportFormat
			// as its fallback value; setDefaultValues uses the same rule, so both agree on the
			// extension.
			int form = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat")); ;
			if (form == 0)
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
		/// Only checking and load-case use are marked available; presize, import and export are
		/// reported off, consistent with those methods returning NotAvailable.
		/// </summary>
		public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
		{
			// Retrieves the modes available for this Joint design module.
			// The parameters bCheckAvailable, bPresizeAvailable, bImportAvailable and bExportAvailable receives the different processing modes and
			// the user's choices regarding the load cases (BEST,WORST,COMBINE).
			bCheckAvailable = true;		// check to be done
			bPresizeAvailable = false;	// no presizing is implemented
			bImportAvailable = false;	// no import module used
			bExportAvailable = false;	// export status
			bUseLoadCasesAvailable = true;
		}

		/// <summary>
		/// Builds the torsors page for information mode: a TorsorsDlg is created and linked back to
		/// this module, and its window handle, cast to int, is passed to the host in a RulePage
		/// whose title is a prompt id. The dialog stays in m_pTorsorsPage until FreeUserPages
		/// disposes it.
		/// </summary>
		public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
		{
			// This method allows the user to return a list of opened Windows
			// HWND. Each HWND is returned in a RulePage. The method is called when the
			// AUI is invoked in INFORMATION mode.
            m_pTorsorsPage = new TorsorsDlg(false);
            m_pTorsorsPage.setJoint(this);

			RulePage pPage = m_joint.CreateRulePage();
			pPage.title = 88136;
			// Reading Handle forces the window to be created; the host gets only the handle, while
			// the field keeps the dialog object alive.
			pPage.hWnd = (int)m_pTorsorsPage.Handle;
			pagesRet.Add(pPage);
		}

		/// <summary>
		/// Same pattern for the settings page; the sheet prompt and the page title use the same
		/// prompt id.
		/// </summary>
		public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
		{
			pPropSheetData.SheetPrompt = 88140;

			m_SettingsPage = new SettingsDlg();
			m_SettingsPage.setJoint(this);

			RulePage pPage = m_joint.CreateRulePage();
			pPage.title = 88140;
			pPage.hWnd = (int)m_SettingsPage.Handle;
			pagesSettingsRet.Add(pPage);
		}

		/// <summary>
		/// Fills only the handle of the page the host supplies; the SimpleTorsorsDlg stays in
		/// m_SimpleTorsorsPage until FreeUserTorsorsPage.
		/// </summary>
		public void GetUserTorsorsPage(RulePage pageRet)
		{
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            m_SimpleTorsorsPage.setJoint(this);
			pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
		}

		public eJointStatus ImportJoint()
		{
			return eJointStatus.NotAvailable;
		}
		
		/// <summary>
		/// Nothing is checked and no report is written unless the joint has exactly two input
		/// objects, used as main beam (index 0) and secondary beam (index 1).
		/// </summary>
		public eJointStatus CheckJoint()
		{
			// Performs the design verifications
			eJointStatus retStatus = eJointStatus.NotAvailable;

			if (m_joint.InputObjects.Count != 2)
				return retStatus;

			// From here the status starts as JointChecked, and every check's result is OR-ed into
			// it across checks and load cases.
			retStatus = eJointStatus.JointChecked;

			// content of report file
			JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
			Report.Name = Prompts.Instance["ClipAngleSkewed_ReportTitle"];

			bool bShowLoadCaseName;
			// Must run before setInputBeamData, which prints the materials it creates, and before
			// any check that reads its forces and materials. Passing true makes it take the angle
			// material from the created cleat.
			setDefaultValues(true, out bShowLoadCaseName);

			// Also creates the unit formatter that GenericString returns for the load-case
			// headings below.
			setInputBeamData(Report);

			// include joint picture
			// The sketch comes from the host's bitmap library; without it the report goes on without the sketch.
			try { AddJointPicture(Report); } catch (Exception) { }

			#region Check connection

			// design data
			JointFillerData	fillerData = new JointFillerData();
			// Filled into a local struct. The bolt checks take it by ref, and the other helpers
			// receive copies.
			readFillerData(ref fillerData);
			
			// computes the data related to coping
			computeCopeData(fillerData);

			// computes the angle length if it is not read from the ATU
			computeAngleLength(fillerData);

			// computes the bolts layout on main beam
			RectangularBoltPattern						BoltOnMainPattern;
			// The main pattern is null when WeldedAt is 1 or 3, or when there are no bolt rows or
			// columns; the angle checks receive it as it is.
			getBoltPatternOnMainBeam(out BoltOnMainPattern, fillerData);

			// computes the bolts layout on secondary beam
			RectangularBoltPattern						BoltOnSecPattern;
			// The secondary pattern is null when WeldedAt is 2 or 3, or when there are no rows or
			// columns.
			getBoltPatternOnSecBeam(out BoltOnSecPattern, fillerData);

			// checks each loading case
			for (int i=0; i<m_sCaseName.Length; i++)
			{
				// A heading is added for each case unless setDefaultValues found a single case
				// whose name starts with SimpleMax.
				if (bShowLoadCaseName) // add loading case name
					Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));		

				// WeldedAt chooses the fastening on each leg: 0 bolts both, 1 welds the main leg,
				// 2 welds the secondary leg, 3 welds both. Example: WeldedAt 2 bolts the main leg
				// here and welds the secondary leg below.
				if (fillerData.nWeldedAt==0 || fillerData.nWeldedAt==2)
					retStatus |= checkBoltsOnMain(Report, BoltOnMainPattern, ref fillerData, i);
				else
					retStatus |= checkWeldOnMain(Report, fillerData, i);

				// Both angle legs are checked for every case, whatever the fastening.
				retStatus |= checkAngleOnMain(Report, BoltOnMainPattern, fillerData, i);

				if (fillerData.nWeldedAt==0 || fillerData.nWeldedAt==1)
					retStatus |= checkBoltsOnSecondary(Report, BoltOnSecPattern, ref fillerData, i);
				else
					retStatus |= checkWeldOnSecondary(Report, fillerData, i);

				retStatus |= checkAngleOnSecondary(Report, BoltOnSecPattern, fillerData, i);

				// The beam check uses the secondary pattern. The coped check after it runs only if
				// a top or bottom cope length is non-zero, and it may zero the cope fields for the
				// remaining cases.
				retStatus |= checkBeam(Report, BoltOnSecPattern, fillerData, i);

				// check beam coping
				if (!(Utils.Equals(m_dfTopCopeLength, 0d) && Utils.Equals(m_dfBottomCopeLength, 0d)))
					retStatus |= checkCopedBeamStrength(Report, fillerData, i);
			}

			// Runs once after all load cases, handing the host the report that now holds every
			// case's results.
			Utils.SetParametersConnectionCapacity(m_joint, this, Report);

			#endregion
			#region Gererate report

			// Set whether MathML language is supported for formula display
			// This will only affect HTML reports
			Report.SetSupportMathMl(true);

			// Set whether greek letters are supported in reports
			// This will only affect RTF reports
			Report.SetSupportGreekLetters(true);

			// The short report is always .txt; only the detailed report follows the chosen format,
			// and the paths match those from GetLastReportFilename.
			Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");

			if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
				Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
			else
				Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

			#endregion

			return retStatus;
		}

		public eJointStatus PresizeJoint()
		{
			return eJointStatus.NotAvailable;
		}

		public int RecalculateSimpleMaxTorsor
		{
			get {return m_nRecalculateSimpleMaxTorsor;}
			set {m_nRecalculateSimpleMaxTorsor = value;}
		}

		#endregion
		#region Private methods

		/// <summary>
		/// Returns the formatter made in setInputBeamData, which is null before that call.
		/// </summary>
		private UnitFormattableString GenericString
		{
			get {return m_UnitFormattableString;}
		}

		#region Checking methods

		/// <summary>
		/// Checks the bolts through the main-beam leg. The two plies are the angle and the part of
		/// the main beam the bolts pass through; edge offsets come from getEdgeDistancesOnMain, and
		/// the forces are the case's projected N and V. A check result of 0 gives JointChecked,
		/// anything else JointNotChecked.
		/// </summary>
		private eJointStatus checkBoltsOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, ref JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus						retStatus;

			double[] dfThickness = new double[2] {m_dfAngleThickness, 0d};
			bool bMainBeamRotated;
			// If the main beam is rotated, the bolts pass through its web; otherwise they pass
			// through its flange, and the second ply thickness follows from that.
			Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);
			if (bMainBeamRotated)
				dfThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WebThickness);
			else
				dfThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_FlangeThickness);

			double[] dfFU = new double[2] {m_AngleMaterial.Fu, m_MainBeamMaterial.Fu};

			double	dConstOffsetLeft, dConstOffsetTop, dConstOffsetBottom;
			bool	bColumnSituation;
			// Index 0 of each offset array stays 0 for the angle; index 1 carries the main beam
			// distances.
			getEdgeDistancesOnMain(BoltPattern, fillerData, out dConstOffsetLeft, out dConstOffsetTop, out dConstOffsetBottom, out bColumnSituation);

			BoltStrengthCheck BoltCheck = new BoltStrengthCheck(EC3Joints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, dfThickness, dfFU);
			BoltCheck.BoltVerticalTopOffset[0] = 0d;
			BoltCheck.BoltVerticalTopOffset[1] = dConstOffsetTop;
			BoltCheck.BoltVerticalBottomOffset[0] = 0d;
			BoltCheck.BoltVerticalBottomOffset[1] = dConstOffsetBottom;
			BoltCheck.BoltHorizontalLeftOffset[0] = 0d;
			BoltCheck.BoltHorizontalLeftOffset[1] = dConstOffsetLeft;
			BoltCheck.ThreadCondition = m_BoltThreadCondition;
			BoltCheck.BoltStandard = fillerData.sBoltsStandard;
			BoltCheck.BoltMaterial = fillerData.sBoltsMaterial;
			// nNoAngles 0 means a pair of cleats, so two identical connection objects are checked;
			// any other value means a single cleat.
			BoltCheck.NumberOfIdenticalConnObjs = fillerData.nNoAngles==0 ? 2 : 1;
			BoltCheck.SlottedHoles = fillerData.nSlottedPart;
			BoltCheck.SlottedDirection = fillerData.nSlotDirection;
			BoltCheck.BoltCheckingOnMain = true;
			BoltCheck.ColumnSituation = bColumnSituation;
			// The web thickness of the secondary beam, not the main one, is passed here.
			BoltCheck.BeamWebThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WebThickness);

			if (BoltCheck.Check(0d, m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0)
				retStatus = eJointStatus.JointChecked;
			else
				retStatus = eJointStatus.JointNotChecked;
			// The combined shear and tension check runs only for positive projected N, and its
			// status is OR-ed with that of the plain check.
			if (m_dfN_proj[nTorsorsIndex]>0)
			{
    			if (BoltCheck.BoltShearAndTensionVerification(m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], 0d) == 0)
	    			retStatus |= eJointStatus.JointChecked;
		    	else
			    	retStatus |= eJointStatus.JointNotChecked;
			}

			return retStatus;
		}

		/// <summary>
		/// Checks the bolts through the secondary leg against the secondary web. Vertically the
		/// offsets are the distance from the coped top edge to the first row and the height left
		/// below the angle; horizontally the offset is minus the cut-back.
		/// </summary>
		private eJointStatus checkBoltsOnSecondary(JointDesignReport Report, RectangularBoltPattern BoltPattern, ref JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus							retStatus;

			double dSecBeamMaxDV = 0d;
			for (int i=0; i<BoltPattern.IntermedDistRows.Length; i++)
				dSecBeamMaxDV += BoltPattern.IntermedDistRows[i];
			// Height of the secondary beam at its cut end, from getSecBeamHeightAtShortening.
			double dHeightAtShortening = getSecBeamHeightAtShortening();
			double dBoltRowsStartDistOffsetToBeam = getBoltRowsStartDistOffsetToBeam(fillerData, BoltPattern, false);

			double[] dfThickness = new double[2] {m_dfAngleThickness, 0d};
			dfThickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WebThickness);
			double[] dfFU = new double[2] {m_AngleMaterial.Fu, m_SecBeamMaterial.Fu};

			BoltStrengthCheck BoltCheck = new BoltStrengthCheck(EC3Joints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, dfThickness, dfFU);
			BoltCheck.BoltVerticalTopOffset[0] = 0d;
			BoltCheck.BoltVerticalTopOffset[1] = dBoltRowsStartDistOffsetToBeam;
			BoltCheck.BoltVerticalBottomOffset[0] = 0d;
			// Bottom offset: height minus angle length minus the top offset and both cope depths.
			// Example: height 300, angle 200, top offset 25 and no copes give 300 - 200 - 25 = 75.
			BoltCheck.BoltVerticalBottomOffset[1] = dHeightAtShortening - m_dfAngleLength - (dBoltRowsStartDistOffsetToBeam + m_dfTopCopeDepth) - m_dfBottomCopeDepth;
			BoltCheck.BoltHorizontalLeftOffset[0] = 0d;
			BoltCheck.BoltHorizontalLeftOffset[1] = -fillerData.dCutBack;
			BoltCheck.ThreadCondition = m_BoltThreadCondition;
			BoltCheck.BoltStandard = fillerData.sBoltsStandard;
			BoltCheck.BoltMaterial = fillerData.sBoltsMaterial;
			BoltCheck.NumberOfIdenticalConnObjs = fillerData.nNoAngles==0 ? 2 : 1;
			BoltCheck.SlottedHoles = fillerData.nSecSlottedPart;
			BoltCheck.SlottedDirection = fillerData.nSecSlotDirection;

			// AlignToSlope 0 uses the forces projected at the main beam; any other value uses the
			// case's raw N and V.
			if (fillerData.nBoltsAlignment == 0)
			{
				if (BoltCheck.Check(0d, m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0)
					retStatus = eJointStatus.JointChecked;
				else
					retStatus = eJointStatus.JointNotChecked;
			}
			else
			{
				if (BoltCheck.Check(0d, m_dfN[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0)
					retStatus = eJointStatus.JointChecked;
				else
					retStatus = eJointStatus.JointNotChecked;
			}
			return retStatus;
		}

		/// <summary>
		/// Checks the fillet weld of the angle to the main beam as a single seam, using the
		/// absolute values of N and V.
		/// </summary>
		private eJointStatus checkWeldOnMain(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus									retStatus;

			int												nNumberOfWeldSeams = 1;
			// The seam runs along the angle length plus the main leg at both ends. Example: angle
			// 200 and leg 75 give 200 + 2 × 75 = 350.
			double											dWeldSeamLength = m_dfAngleLength + 2d * m_dfLegLengthOnMain;
			Material[] dfMaterials = new Material[2] {m_MainBeamMaterial, m_AngleMaterial};

			WeldStrengthCheck WeldCheck = new WeldStrengthCheck(EC3Joints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_DesignSystem, fillerData.dWeldThicknessMain, dWeldSeamLength, dfMaterials);
			WeldCheck.NumberOfIdenticalConnObjs = fillerData.nNoAngles==0 ? 2 : 1;
			WeldCheck.NumberOfWeldSeams = nNumberOfWeldSeams;

			if (WeldCheck.Check(0d, Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex])) == 0)
				retStatus = eJointStatus.JointChecked;
			else
				retStatus = eJointStatus.JointNotChecked;

			return retStatus;
		}

		/// <summary>
		/// Checks the three-sided weld of the secondary leg: a run along the angle length, plus top
		/// and bottom runs along the leg shortened by the cut-back. The inertia comes from
		/// computeInertiaMomentsForWeldAtSecondary, and the cut-back is used as eccentricity.
		/// </summary>
		private eJointStatus checkWeldOnSecondary(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus									retStatus = eJointStatus.JointNotChecked;

			double											dWeldLenRight, dWeldLenTop, dWeldLenBottom;
			double											dEccOffset;
			double											dIx = 0d, dIy = 0d;

			dWeldLenRight = m_dfAngleLength;
			// Example: leg 75 and cut-back 10 give top and bottom runs of 65; with an angle of
			// 200, the total length passed below is 200 + 65 + 65 = 330.
			dWeldLenTop = m_dfLegLengthOnSec - fillerData.dCutBack;
			dWeldLenBottom = dWeldLenTop;
			dEccOffset = fillerData.dCutBack;

			computeInertiaMomentsForWeldAtSecondary(dWeldLenTop, dWeldLenBottom, dWeldLenRight, fillerData.dWeldThicknessSec, out dIx, out dIy);

			Material[] dfMaterials = new Material[2] {m_SecBeamMaterial, m_AngleMaterial};

			WeldStrengthCheck WeldCheck = new WeldStrengthCheck(EC3Joints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_DesignSystem, fillerData.dWeldThicknessSec, dWeldLenRight + dWeldLenBottom + dWeldLenTop, dfMaterials);
			WeldCheck.WeldCheckingOnMain = false;
			WeldCheck.NumberOfIdenticalConnObjs = fillerData.nNoAngles==0 ? 2 : 1;
			WeldCheck.WeldLengthRight = dWeldLenRight;
			WeldCheck.WeldLengthTop = dWeldLenTop;
			WeldCheck.WeldLengthBottom = dWeldLenBottom;
			WeldCheck.Ix = dIx;
			WeldCheck.Iy = dIy;
			WeldCheck.EccentricityOffset = dEccOffset;

			if (WeldCheck.Check(0d, Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex])) == 0)
				retStatus = eJointStatus.JointChecked;
			else
				retStatus = eJointStatus.JointNotChecked;

			return retStatus;
		}

		/// <summary>
		/// Shear check of the main leg with the absolute projected shear; it differs from
		/// checkAngleOnSecondary only in the pattern it gets and in setting ShearCheckingOnMain.
		/// </summary>
		private eJointStatus checkAngleOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus retStatus;
			ShearVerification	ShearCheck;

			// angle on main beam:
			// NOTE: angle length, material and thickness were already read
			ShearCheck = new ShearVerification(EC3Joints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, m_dfAngleLength, m_dfAngleThickness, m_AngleMaterial);
			ShearCheck.NumberOfIdenticalConnObjs = fillerData.nNoAngles==0 ? 2 : 1;
			ShearCheck.ShearCheckingOnMain = true;

			// check the leg on main
			if (ShearCheck.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0)
				retStatus = eJointStatus.JointChecked;
			else
				retStatus = eJointStatus.JointNotChecked;

			return retStatus;
		}

		/// <summary>
		/// Same as checkAngleOnMain, but with the secondary bolt pattern and without setting
		/// ShearCheckingOnMain.
		/// </summary>
		private eJointStatus checkAngleOnSecondary(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus retStatus;
			ShearVerification	ShearCheck;

			// angle on secondary beam:
			// NOTE: angle length, material and thickness were already read
			ShearCheck = new ShearVerification(EC3Joints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, m_dfAngleLength, m_dfAngleThickness, m_AngleMaterial);
			ShearCheck.NumberOfIdenticalConnObjs = fillerData.nNoAngles==0 ? 2 : 1;

			// check the leg on secondary
			if (ShearCheck.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0)
				retStatus = eJointStatus.JointChecked;
			else
				retStatus = eJointStatus.JointNotChecked;

			return retStatus;
		}

		/// <summary>
		/// Checks the secondary web under the absolute projected shear. The section height is the
		/// height at the cut end less both cope depths, and its width is the web thickness; the
		/// offsets place the pattern as in checkBoltsOnSecondary.
		/// </summary>
		private eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus		retStatus;

			double dHeight = getSecBeamHeightAtShortening();
			dHeight -= (m_dfTopCopeDepth + m_dfBottomCopeDepth);
			double dWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WebThickness);

			BeamStrengthCheck BeamCheck = new BeamStrengthCheck(EC3Joints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, dHeight, dWidth, m_SecBeamMaterial);
			BeamCheck.TopOffset = getBoltRowsStartDistOffsetToBeam(fillerData, BoltPattern, false);
			BeamCheck.LeftOffset = -fillerData.dCutBack;

			// check the secondary beam
			if (BeamCheck.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0)
				retStatus = eJointStatus.JointChecked;
			else
				retStatus = eJointStatus.JointNotChecked;

			return retStatus;
		}

		/// <summary>
		/// Checks the coped section of the secondary beam. TopCope or BottomCope above 1 clears
		/// that cope in the shared fields, which also affects later load cases. If neither cope has
		/// both a positive depth and a positive length, JointChecked is returned without a check.
		/// </summary>
		private eJointStatus checkCopedBeamStrength(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
		{
			if (fillerData.nTopCope>1)
			{
				m_dfTopCopeDepth = 0d;
				m_dfTopCopeLength = 0d;
			}
			if (fillerData.nBottomCope>1)
			{
				m_dfBottomCopeDepth = 0d;
				m_dfBottomCopeLength = 0d;
			}
			// Example: a top cope depth of 0 and a bottom cope length of 0 make both conditions
			// true, so the method returns at once.
			if (fillerData.nTopCope>1 || m_dfTopCopeDepth<0 || Utils.Equals(m_dfTopCopeDepth, 0d) || m_dfTopCopeLength<0 || Utils.Equals(m_dfTopCopeLength, 0d))
				if (fillerData.nBottomCope>1 || m_dfBottomCopeDepth<0 || Utils.Equals(m_dfBottomCopeDepth, 0d) || m_dfBottomCopeLength<0 || Utils.Equals(m_dfBottomCopeLength, 0d))
					return eJointStatus.JointChecked;

			eJointStatus						retStatus;

			ProfileData							beamProf = new ProfileData();
			Utils.setProfileData((IBeam)m_joint.InputObjects[1], ref beamProf);

			CopedBeamStrengthCheck CopedBeamCheck = new CopedBeamStrengthCheck(EC3Joints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_DesignSystem, beamProf, m_SecBeamMaterial, m_dfTopCopeLength, m_dfTopCopeDepth, m_dfBottomCopeLength, m_dfBottomCopeDepth, fillerData.dCutBack);
			// Plastic modulus of the secondary section, reduced by both cope depths.
			CopedBeamCheck.PlasticSectionModulus = Utils.getSectionPlasticModulus((IBeam)m_joint.InputObjects[1], m_dfTopCopeDepth, m_dfBottomCopeDepth);

			if (CopedBeamCheck.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0)
				retStatus = eJointStatus.JointChecked;
			else
				retStatus = eJointStatus.JointNotChecked;

			return retStatus;
		}
		
		#endregion

		#region Data retrieval

		/// <summary>
		/// Builds the bolt layout on the secondary leg. The row array holds the gap above each row
		/// after the first, ending with the end distance; columns start at the back mark and end
		/// with what is left of the leg. Hole sizes follow the slot settings for each ply, and the
		/// pattern is dropped when that side is welded or has no bolts.
		/// </summary>
		private void getBoltPatternOnSecBeam(out RectangularBoltPattern BoltPattern, JointFillerData fillerData)
		{
			// bolt pattern x axis points to the right of the secondary beam, the bolt pattern y axis
			// points downwards on the secondary beam
			// variables
			double												dConstEdgeDistRight;
			double												dHorizontalSpacingOfBoltRow;

			// Back mark from SecHorizBackMark, with a unit-dependent fallback. HorizSetOutSec 1
			// adds the cut-back, e.g. 65 + 10 = 75.
			dConstEdgeDistRight = (double)Utils.getJointParameter(m_joint, "SecHorizBackMark", Utils.getUnitDependentValue(m_joint, 65d, 63.5));
			if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutSec", 0))
				dConstEdgeDistRight += fillerData.dCutBack;

            // Stagger 4 drops one group 1 row here. fillerData is a struct passed by value, so the
            // change stays in this method's copy.
            if (fillerData.nBoltStagger == 4)
                fillerData.nGr1NoLines--;

			// The remainder of the leg past the last column. Example: leg 150, edge 65 and two
			// columns at 50 give 150 - 65 - 50 = 35.
			dHorizontalSpacingOfBoltRow = m_dfLegLengthOnSec - dConstEdgeDistRight;
			dHorizontalSpacingOfBoltRow = dHorizontalSpacingOfBoltRow - (fillerData.dHorizIntermedDistSec * (fillerData.nHorizNoBoltsSec - 1));

			// The row count is the sum of both groups, and the column count is NoBoltsSecHoriz.
			BoltPattern = new RectangularBoltPattern(m_DesignSystem, (fillerData.nGr1NoLines + fillerData.nGr2NoLines), fillerData.nHorizNoBoltsSec, fillerData.dBoltDiameter, 2);
			BoltPattern.evT = fillerData.dGr1VertStartDist;
			// Index i holds the gap above row i; the first row's distance goes to evT instead.
			// Example: 3 group 1 rows at 75, no group 2 and end 50 fill indices 1 to 3 with 75, 75
			// and 50.
			for (int i=1; i<fillerData.nGr1NoLines; i++)
				BoltPattern.IntermedDistRows[i] = fillerData.dGr1VertIntermedDist;
			if (fillerData.nGr2NoLines > 0)
			{
				BoltPattern.IntermedDistRows[fillerData.nGr1NoLines] = fillerData.dGr2VertStartDist;
				for (int i=1; i<fillerData.nGr2NoLines; i++)
					BoltPattern.IntermedDistRows[fillerData.nGr1NoLines+i] = fillerData.dGr2VertIntermedDist;
			}

			BoltPattern.IntermedDistRows[fillerData.nGr1NoLines + fillerData.nGr2NoLines] = fillerData.dVertEdgeDistEnd;
			BoltPattern.ehL = dConstEdgeDistRight;

			for (int i=1; i<fillerData.nHorizNoBoltsSec; i++)
				BoltPattern.IntermedDistCols[i] = fillerData.dHorizIntermedDistSec;
			BoltPattern.IntermedDistCols[fillerData.nHorizNoBoltsSec] = dHorizontalSpacingOfBoltRow;

			// SlottedParts 1 slots index 1 only, 2 slots index 0 only, and 3 slots both. A slot
			// has the slot length along its direction (0 horizontal, else vertical) and diameter
			// plus tolerance across it; a round hole is diameter plus tolerance both ways, e.g. 20
			// + 2 = 22.
			for (int i=0; i<2; i++)
            {
                if ( i == 0 && ( fillerData.nSecSlottedPart == 2 || fillerData.nSecSlottedPart == 3 ) || 
					 i == 1 && ( fillerData.nSecSlottedPart == 1 || fillerData.nSecSlottedPart == 3 ) )
                {
					if (fillerData.nSecSlotDirection == 0)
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

			// Built first and then dropped: the secondary side is welded for WeldedAt 2 or 3.
			if (fillerData.nWeldedAt==2 || fillerData.nWeldedAt==3 ||
				((fillerData.nGr1NoLines + fillerData.nGr2NoLines) == 0) || (fillerData.nHorizNoBoltsSec == 0))
				BoltPattern = null;
		}

		/// <summary>
		/// Builds the bolt layout on the main leg in the same way, but mirrored: the column list
		/// ends with the set-out distance, and ehL holds the remainder of the leg. For a skewed
		/// joint, the set-out is corrected by the web thickness and the clearance divided by the
		/// sine of the angle between the beams.
		/// </summary>
		private void getBoltPatternOnMainBeam(out RectangularBoltPattern BoltPattern, JointFillerData fillerData)
		{
			// bolt pattern x axis points to the left on the main beam, bolt pattern y axis points downwards on main beam
			// variables
			double												dConstEdgeDistLeft, dAngleLeft, dAngleRight;

			// Only the beam angles are needed, and the value getAngles returns is not used.
			getAngles(out dAngleLeft, out dAngleRight);
			// With a single right angle the left angle is zeroed, so the right side's angle is used.
			if (fillerData.nNoAngles == 2)
				dAngleLeft = dAngleRight;
			
			// Example for the set-out below: back mark 100 and a secondary web of 10 at 90 degrees
			// (sine 1) give (100 - 10) × 0.5 = 45; at 30 degrees the web counts as 10 / 0.5 = 20,
			// giving 40.
			dConstEdgeDistLeft = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100d, 101.6));
			if (1 == fillerData.nHorizSetOutMain)
				dConstEdgeDistLeft = (dConstEdgeDistLeft - ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WebThickness)*(1/Math.Sin(dAngleLeft))) * 0.5;
            // A clearance reduces the distance by its skewed width. Example: a clearance of 5 at
            // 30 degrees takes off 10.
            if (!Utils.Equals(fillerData.dSecClearance,0.0))
				dConstEdgeDistLeft = dConstEdgeDistLeft - (fillerData.dSecClearance / Math.Sin(dAngleLeft));

            // Stagger 3 drops a group 1 row on this side only, within this method's copy of the
            // struct.
            if (fillerData.nBoltStagger == 3)
                fillerData.nGr1NoLines--;

			// Example: leg 75, set-out 45 and one column give 30 for ehL.
			double dHorizontalSpacingOfBoltRow = m_dfLegLengthOnMain - dConstEdgeDistLeft - (fillerData.dHorizIntermedDist * (fillerData.nHorizNoBolts - 1));

			BoltPattern = new RectangularBoltPattern(m_DesignSystem, (fillerData.nGr1NoLines + fillerData.nGr2NoLines), fillerData.nHorizNoBolts, fillerData.dBoltDiameter, 2);
			BoltPattern.evT = fillerData.dGr1VertStartDist;
			for (int i=1; i<fillerData.nGr1NoLines; i++)
				BoltPattern.IntermedDistRows[i] = fillerData.dGr1VertIntermedDist;
			if (fillerData.nGr2NoLines > 0)
			{
				BoltPattern.IntermedDistRows[fillerData.nGr1NoLines] = fillerData.dGr2VertStartDist;
				for (int i=1; i<fillerData.nGr2NoLines; i++)
					BoltPattern.IntermedDistRows[fillerData.nGr1NoLines+i] = fillerData.dGr2VertIntermedDist;
			}

			BoltPattern.IntermedDistRows[fillerData.nGr1NoLines + fillerData.nGr2NoLines] = fillerData.dVertEdgeDistEnd;
			BoltPattern.ehL = dHorizontalSpacingOfBoltRow;

			for (int i=1; i<fillerData.nHorizNoBolts; i++)
				BoltPattern.IntermedDistCols[i] = fillerData.dHorizIntermedDist;
			BoltPattern.IntermedDistCols[fillerData.nHorizNoBolts] = dConstEdgeDistLeft;

			for (int i=0; i<2; i++)
            {
                if (i == 0 && (fillerData.nSlottedPart == 2 || fillerData.nSlottedPart == 3) ||
					 i == 1 && (fillerData.nSlottedPart == 1 || fillerData.nSlottedPart == 3 ) )
                {
					if (fillerData.nSlotDirection == 0)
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

			// The main side is welded for WeldedAt 1 or 3.
			if (fillerData.nWeldedAt==1 || fillerData.nWeldedAt==3 ||
					((fillerData.nGr1NoLines + fillerData.nGr2NoLines) == 0) || (fillerData.nHorizNoBolts == 0))
				BoltPattern = null;
		}

        /// <summary>
        /// Works out where the main-beam bolt pattern sits in the main beam for the bolt check. The
        /// sums of column and row gaps give the pattern's width and height.
        /// </summary>
        private void getEdgeDistancesOnMain( RectangularBoltPattern BoltPattern, JointFillerData fillerData, out double dLeftOff, out double dTopOff, out double dBottomOff, out bool bColumnSituation)
        {
			dLeftOff = 0d;
			// Top offset from the shared set-out rule for the main beam; the flange case below
			// resets it to 0.
			dTopOff = getBoltRowsStartDistOffsetToBeam(fillerData, BoltPattern, true);
            dBottomOff = 0d;
			bColumnSituation = false;
			double dDV = 0d, dDH = 0d;

            for (int i = 0; i < BoltPattern.IntermedDistCols.Length; i++)
                dDH += BoltPattern.IntermedDistCols[i];
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                dDV += BoltPattern.IntermedDistRows[i];

            // main beam geometry 
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            // secondary beam geometry
            IBeam secondaryBeam = (IBeam)m_joint.InputObjects[1];
            bool bMainBeamRotated = false;
    		Utils.isMainBeamRotated(mainBeam, secondaryBeam, out bMainBeamRotated, true);
            // If the main beam is rotated, bolts go through its web and the bottom offset is what
            // remains of its height. If it is not, the bolts are in a flange, the pattern is
            // centred across the width, and the joint is treated as a column case.
            if ( bMainBeamRotated )
                dBottomOff = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Height) - dDV - dTopOff;
            else
            {
                // Example for the rotated case above: height 400, row gaps summing to 250 and a
                // top offset of 60 give 90 at the bottom. Here the offset is the width less the
                // pattern width, halved, e.g. (200 - 100) / 2 = 50.
                dTopOff = 0d;
                dLeftOff = (mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Width) - dDH) / 2;
                bColumnSituation = true;
            }
        }

		/// <summary>
		/// Vertical distance from the beam top, taken below any top cope on the secondary beam, to
		/// where the bolt rows start, chosen by VertSetOut. Value 0 uses the set-out distance, 1
		/// subtracts evT from it, and 2 places group 1 about half the beam height.
		/// </summary>
		private double getBoltRowsStartDistOffsetToBeam(JointFillerData fillerData, RectangularBoltPattern BoltPattern, bool bMainBeam)
		{
			double											dOffsetOffVertStartDist = 0d;
            
			if (bMainBeam)
			{
				switch (fillerData.nVertLayout)
				{
					case 0:// fixed distance to edge
						dOffsetOffVertStartDist = fillerData.dVertSetOutDist;
						break;
					case 1:// fixed distance to first bolt line
						dOffsetOffVertStartDist = fillerData.dVertSetOutDist - BoltPattern.evT;
						break;
					case 2:// on NTA
						// Example: height 300, sv 75, 3 rows and evT 50 give 150 - 75 - 50 = 25.
						// Without a pattern, half the height is used.
						if (BoltPattern != null)
							dOffsetOffVertStartDist = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Height)/2 - BoltPattern.sv * (fillerData.nGr1NoLines-1)/2 - BoltPattern.evT;
						else
							dOffsetOffVertStartDist = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Height)/2;
						break;
				}
                // Main-beam results are shifted by the offset between the two beams' tops,
                // computed with the cut-back.
                dOffsetOffVertStartDist += Utils.getOffsetDistBtwSecBeamTopAndMainBeamTop((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], fillerData.dCutBack);
            }
			else
			{
				switch (fillerData.nVertLayout)
				{
					case 0:// fixed distance to edge
						// On the secondary beam each layout subtracts the top cope depth, and a
						// null pattern counts as evT 0.
						dOffsetOffVertStartDist = fillerData.dVertSetOutDist - m_dfTopCopeDepth;
						break;
					case 1:// fixed distance to first bolt line
						dOffsetOffVertStartDist = fillerData.dVertSetOutDist - (BoltPattern != null ? BoltPattern.evT : 0d) - m_dfTopCopeDepth;
						break;
					case 2:// on NTA
						if (BoltPattern != null)
							dOffsetOffVertStartDist = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Height)/2 - BoltPattern.sv * (fillerData.nGr1NoLines-1)/2 - BoltPattern.evT - m_dfTopCopeDepth;
						else
							dOffsetOffVertStartDist = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Height)/2 - m_dfTopCopeDepth;
						break;
				}
			}

			return dOffsetOffVertStartDist;
		}


		/// <summary>
		/// Returns the smaller of the angle between the beams' X axes and its supplement, unless
		/// NoAngles selects a single cleat: 1 keeps only the left angle and 2 only the right, with
		/// the other zeroed. Example: axes at 1.2 rad give left 1.2, right about 1.94, and a return
		/// value of 1.2.
		/// </summary>
		private double getAngles(out double dAngleLeft, out double dAngleRight)
		{
			double											dAlpha = 0d;
			dAngleLeft = 0d;
			dAngleRight = 0d;

			IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
			IBeam secondaryBeam = (IBeam)m_joint.InputObjects[1];

			IVector3d mainBeamXAxis = mainBeam.PhysicalCSMid.XAxis;
			IVector3d secondaryBeamXAxis = secondaryBeam.PhysicalCSMid.XAxis;

			dAngleLeft = (double)mainBeamXAxis.GetAngle(secondaryBeamXAxis);
			dAngleRight = 3.1415927 - dAngleLeft;

			dAlpha = Math.Min(dAngleLeft, dAngleRight);

			// NoAngles 0, the fallback, keeps both angles and the smaller one.
			int bAngles = (int)Utils.getJointParameter(m_joint, "NoAngles", (object) 0 );
			switch (bAngles)
			{
				case 1: // one left angle:
					dAngleRight = 0.0d;
					dAlpha = dAngleLeft;
					break;
				case 2: // one right angle
					dAngleLeft = 0.0d;
					dAlpha = dAngleRight;
					break;
			}

			return dAlpha;
		}

		#endregion

		/// <summary>
		/// Loads the run settings and per-case forces into fields. Forces come from the host's load
		/// cases, and each case is then projected at the main beam into the _proj arrays. With
		/// bUsedForChecking, the angle material is taken from the first created part whose role is
		/// FoldedCleat#1 or FoldedCleat#2, otherwise from the C300_Material default.
		/// </summary>
		private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
		{
			bShowLoadCaseName = true;
			m_DesignSystem = DesignSystem.Metric;
			Utils.getDesignSystem(m_joint, ref m_DesignSystem);

			// Retrieve the bolt data needed
			int boltType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
			if (boltType == 0)
				m_BoltThreadCondition = eBoltThreadCondition.Threaded;
			else
				m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;

			int form = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat")); ;
			if (form == 0)
				m_DetailedReportFormat = eDetailedReportFormat.RTF; 
			else
				m_DetailedReportFormat = eDetailedReportFormat.HTML;

			// get the efforts
			double[] netN_Max;
			// Replaces m_dfN, m_dfV and m_sCaseName; the projected arrays are then sized from the
			// new case count, so all five arrays keep the same length.
			Utils.computeTheEfforts(m_joint, (IJointLoadingCases)m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out netN_Max, out m_dfN, out m_dfV, out m_sCaseName, 1);
			m_dfN_proj = new double[m_sCaseName.Length];
			m_dfV_proj = new double[m_sCaseName.Length];
			if (m_sCaseName.Length == 1 && (m_sCaseName[0]).StartsWith("SimpleMax"))
				bShowLoadCaseName = false;
			double dfCutAngle;
			double dfBeamInclination;
			double dfBeamHeight;
			double dfSkewAngle;
			// Projection outputs other than N and V are discarded.
			for (int i=0; i<m_sCaseName.Length;i++)
				Utils.getCombinedForcesDataAtMain((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], null, m_dfN[i], m_dfV[i], 0d, 0d, out m_dfN_proj[i], out m_dfV_proj[i], out dfCutAngle, out dfSkewAngle, out dfBeamInclination, out dfBeamHeight);

			// material
            string sMaterial = Utils.getDefaultSTR("C300_Material");
            m_MainBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_SecBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());
            // If no created part has either role, the default material is kept.
            if (bUsedForChecking)
            {
                for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
                {
                    if (((IRole)m_joint.CreatedObjects[i].RoleObject).Name.ToString() == "FoldedCleat#1" ||
                        ((IRole)m_joint.CreatedObjects[i].RoleObject).Name.ToString() == "FoldedCleat#2")
                    {
                        sMaterial = ((IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        break;
                    }
                }
                m_AngleMaterial = new Material(sMaterial);
            }
            else
                m_AngleMaterial = new Material(sMaterial);

			// get angles data
			getAngleData();
		}

		/// <summary>
		/// Reads the leg lengths and thickness, each with a unit-dependent fallback.
		/// </summary>
		private void getAngleData()
		{
			m_dfLegLengthOnMain = (double)Utils.getJointParameter(m_joint, "MainLegLength", Utils.getUnitDependentValue(m_joint, 75d, 76.2));
			m_dfLegLengthOnSec = (double)Utils.getJointParameter(m_joint, "SecLegLength", Utils.getUnitDependentValue(m_joint, 75d, 76.2));
			m_dfAngleThickness = (double)Utils.getJointParameter(m_joint, "AngleThickness", Utils.getUnitDependentValue(m_joint, 10d, 12.7));
		}

		/// <summary>
		/// Uses AngleLength when it is at least 1e-6; otherwise it sums the end distance, each
		/// group's start distance plus (rows - 1) spacings, and half a spacing per group when
		/// BoltsStagger is 1 or 2. Example: end 50 and group 1 with 3 rows, start 50 and spacing 75
		/// give 50 + 50 + 2 × 75 = 250, or 287.5 with stagger 1.
		/// </summary>
		private void computeAngleLength(JointFillerData fillerData)
		{
			m_dfAngleLength = fillerData.dAngleLength;

			if (m_dfAngleLength < 0.000001)
			{
				m_dfAngleLength = fillerData.dVertEdgeDistEnd;

				if (fillerData.nGr1NoLines > 0)
					m_dfAngleLength += (fillerData.nGr1NoLines-1) * fillerData.dGr1VertIntermedDist + fillerData.dGr1VertStartDist;
				if (fillerData.nGr2NoLines > 0)
					m_dfAngleLength += (fillerData.nGr2NoLines-1) * fillerData.dGr2VertIntermedDist + fillerData.dGr2VertStartDist;

				if (fillerData.nBoltStagger == 1 || fillerData.nBoltStagger == 2)
				{
					if (fillerData.nGr1NoLines > 0)
						m_dfAngleLength += fillerData.dGr1VertIntermedDist / 2;
					if (fillerData.nGr2NoLines > 0)
						m_dfAngleLength += fillerData.dGr2VertIntermedDist / 2;
				}
			}
		}

		/// <summary>
		/// Fills the four cope fields. Lengths start from their parameters and are shifted by the
		/// length setting; depths are adjusted by the depth setting only when the rotation test
		/// holds both ways. Copes that are not requested are then cleared, and negative values are
		/// raised to 0.
		/// </summary>
		private void computeCopeData(JointFillerData fillerData)
		{
			IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
			IBeam beam = (IBeam)m_joint.InputObjects[1];

			double dfMainBeamHeight = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Height);
			double dfMainBeamWidth = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Width);
			double dfMainBeamWebThickness = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WebThickness);
			double dfMainBeamFlangeThickness = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_FlangeThickness);

			double dfBeamHeight = beam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Height);
			double dfBeamFlangeThickness = beam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_FlangeThickness);
			double dfBeamRootRadius = beam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_RootRadius);

			m_dfTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength", 5.0d);
			m_dfTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth", 10.0d);
			m_dfBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength", 5.0d);
			m_dfBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth", 10.0d);

			bool	bMainBeamRotated, bReverseMainBeamRotated;

			// The rotation test runs in both argument orders, and the depth rules need both
			// results true.
			Utils.isMainBeamRotated(mainBeam, beam, out bMainBeamRotated, true);
			Utils.isMainBeamRotated(beam, mainBeam, out bReverseMainBeamRotated, true);

			IVector3d vX, vY, vZ;
			double dfVerticalOffset;

			switch (fillerData.nTopCopeSetting4Length)
			{
				case 1: // cope flush with angle projection
					// Setting 1 adds the half flange outstand minus the cut-back. Example: length
					// 5, main width 200, web 10 and cut-back 10 give 5 + 95 - 10 = 90.
					m_dfTopCopeLength += (dfMainBeamWidth - dfMainBeamWebThickness)/2 - fillerData.dCutBack;
					break;
				case 2: // cope at fillet toe
					// Setting 2 subtracts half the web and the cut-back. Example: 5 - (5 + 10) =
					// -10, later raised to 0.
					m_dfTopCopeLength -= dfMainBeamWebThickness/2 + fillerData.dCutBack;
					break;
				default:// given value
					break;
			}
			switch (fillerData.nBottomCopeSetting4Length)
			{
				case 1: // cope flush with angle projection
					m_dfBottomCopeLength += (dfMainBeamWidth - dfMainBeamWebThickness)/2 - fillerData.dCutBack;
					break;
				case 2: // cope at fillet toe
					m_dfBottomCopeLength -= dfMainBeamWebThickness/2 + fillerData.dCutBack;
					break;
				default:// given value
					break;
			}
 
			// The offset from getVerticalMiddleOffset is subtracted by the top depth rules and
			// added by the bottom ones.
			Utils.getAngleDirections(mainBeam, beam, out vX, out vY, out vZ);
			dfVerticalOffset = Utils.getVerticalMiddleOffset(mainBeam, beam, vX);

			// Depth setting 0 adds minus half the height difference, 1 also adds the main flange
			// thickness, and 3 replaces the depth with the secondary flange thickness plus root
			// radius; other values keep the given depth. Example for 0: depth 10 with heights 400
			// and 300 and offset 0 gives 10 - 50 = -40, later raised to 0.
			if (bMainBeamRotated && bReverseMainBeamRotated)
			{
				switch (fillerData.nTopCopeSetting4Depth)
				{
					case 0: // cope so that the heel cuts the beam wall
						m_dfTopCopeDepth += -(dfMainBeamHeight-dfBeamHeight)/2 - dfVerticalOffset;
						break;
					case 1: // cope flush with flange
						m_dfTopCopeDepth += -(dfMainBeamHeight-dfBeamHeight)/2 + dfMainBeamFlangeThickness - dfVerticalOffset;
						break;
					case 3: // cope so that the heel is at beam inner flange
						m_dfTopCopeDepth = dfBeamFlangeThickness + dfBeamRootRadius;
						break;
				}
			}
			if (bMainBeamRotated && bReverseMainBeamRotated)
			{
				switch (fillerData.nBottomCopeSetting4Depth)
				{
					case 0: // cope so that the heel cuts the beam wall
						m_dfBottomCopeDepth += -(dfMainBeamHeight-dfBeamHeight)/2 + dfVerticalOffset;
						break;
					case 1: // cope flush with flange
						m_dfBottomCopeDepth += -(dfMainBeamHeight-dfBeamHeight)/2 + dfMainBeamFlangeThickness + dfVerticalOffset;
						break;
					case 3: // cope so that the heel is at beam inner flange
						m_dfBottomCopeDepth = dfBeamFlangeThickness + dfBeamRootRadius;
						break;
				}
			}

			// in some cases, we do not have any coping
			if (!bMainBeamRotated || (bMainBeamRotated && !bReverseMainBeamRotated) )
			{
				// Unless the rotation test holds both ways, a TopCope or BottomCope of 0 clears
				// that cope; when both tests hold, a 0 setting keeps the computed cope.
				if (fillerData.nTopCope == 0)
				{
					m_dfTopCopeLength = 0.0;
					m_dfTopCopeDepth = 0.0;
				}
				if (fillerData.nBottomCope == 0)
				{
					m_dfBottomCopeLength = 0.0;
					m_dfBottomCopeDepth = 0.0;
				}
			}
        
			// set proper values according to the option chosen in the dialog
			if (fillerData.nTopCope != 0 && fillerData.nTopCope != 1 )
			{
				// Any TopCope value other than 0 or 1 clears the top cope whatever the geometry,
				// and the same rule applies to the bottom.
				m_dfTopCopeLength = 0.0;
				m_dfTopCopeDepth = 0.0;
			}
			if (fillerData.nBottomCope != 0 && fillerData.nBottomCope != 1)
			{
				m_dfBottomCopeLength = 0.0;
				m_dfBottomCopeDepth = 0.0;
			}

			// Clamps the fields so no cope value is negative; CheckJoint's test for any cope
			// relies on lengths being 0 or more.
			if (m_dfTopCopeLength<0)
				m_dfTopCopeLength = 0.0;
			if (m_dfTopCopeDepth<0)
				m_dfTopCopeDepth = 0.0;
			if (m_dfBottomCopeLength<0)
				m_dfBottomCopeLength = 0.0;
			if (m_dfBottomCopeDepth<0)
				m_dfBottomCopeDepth = 0.0;
			return;
		}

		/// <summary>
		/// Measures the secondary beam's height at its cut end. A line through the beam's middle
		/// along its Z axis is intersected with its metal body, and the outermost points, projected
		/// along the beam's X axis onto the cut plane, give the height. With fewer than two points,
		/// the profile's width entry is divided by the sine of the angle between the beam axis and
		/// its projection.
		/// </summary>
		private double getSecBeamHeightAtShortening()
		{
			IStraightBeam beam = (IStraightBeam)m_joint.InputObjects[0];
			IStraightBeam beamSec = (IStraightBeam)m_joint.InputObjects[1];

			double dfBeamSectionHeight = beamSec.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Height);
			// This starting value is what the fallback branch divides and returns.
			double dfBeamHeight = beamSec.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Width);


			ICS3d csBeam = null, csBeamSec = null;
			eBeamEnd EndLeft = default(eBeamEnd), EndRight = default(eBeamEnd);

			// Fetches the cut coordinate systems; csBeam gives the origin and normal of the cut
			// plane used below.
			beamSec.getCutOuterCS(false, (IBeam)beam, ref csBeam, ref csBeamSec, ref EndLeft, ref EndRight, true);
			IAstModeler mdl = beamSec.getAstModeler( eBodyContext.eBodyContext_Metal );
    
			IPlane plane = (IPlane)(object)new DSCGEOMCOMLib.planeClass();
			plane.CreateFromPointAndNormal(csBeam.Origin, csBeam.ZAxis);
			ILine3d line = (ILine3d)(object)new DSCGEOMCOMLib.Line3dClass();
			line.CreateFromVectorAndPoint(beamSec.PhysicalCSMid.Origin, beamSec.PhysicalCSMid.ZAxis);
			IPoint3dArray Arr = mdl.intersectWithLine(line);

			if (Arr.Count > 1)
			{
				// Sorted along the Z axis so that the first and last entries are the extreme
				// points.
				Utils.SortPoints(ref Arr, beamSec.PhysicalCSMid.ZAxis);
				IPoint3d pp1 = (IPoint3d)(object)new DSCGEOMCOMLib.Point3dClass();
				IPoint3d pp2 = (IPoint3d)(object)new DSCGEOMCOMLib.Point3dClass();
				pp1.setFrom(Arr[0]);
				pp2.setFrom(Arr[Arr.Count - 1]);

				pp1.Project(plane, beamSec.PhysicalCSMid.XAxis);
				pp2.Project(plane, beamSec.PhysicalCSMid.XAxis);

				dfBeamHeight = pp1.DistanceTo(pp2);

				if (Arr.Count > 2)
				{
					IPoint3d pp3 = (IPoint3d)(object)new DSCGEOMCOMLib.Point3dClass();
					IPoint3d pp4 = (IPoint3d)(object)new DSCGEOMCOMLib.Point3dClass();
					double dfDist1 = double.MaxValue;
					double dfDist2 = double.MaxValue;
					pp3.setFrom(Arr[1]);
					pp3.Project(plane, beamSec.PhysicalCSMid.XAxis);
					dfDist1 = pp1.DistanceTo(pp3);
					if (Arr.Count > 3)
					{
						pp4.setFrom(Arr[2]);
						pp4.Project(plane, beamSec.PhysicalCSMid.XAxis);
						dfDist2 = pp4.DistanceTo(pp2);
					}
					dfBeamSectionHeight = Math.Min(dfDist1, dfDist2);
				}
			}
			else
			{
				IPlane Pl = (IPlane)(object)new DSCGEOMCOMLib.planeClass();
				IVector3d v = beamSec.PhysicalCSMid.XAxis;
				bool bMainBeamRotated;
				Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);
				// The projection plane's normal is the main beam's X axis when the main beam is
				// rotated, and its Y axis otherwise; the vector is then projected again onto the
				// cut plane.
				if (bMainBeamRotated)
					Pl.CreateFromPointAndNormal( csBeam.Origin, ((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.XAxis);
				else
					Pl.CreateFromPointAndNormal( csBeam.Origin, ((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.YAxis);
				v.Project(Pl);

				Pl.CreateFromPointAndNormal( csBeam.Origin, csBeam.ZAxis);
				v.Project(Pl);
    
				double dfSinOfAngleZYPlane = Math.Sin(v.GetAngle(beamSec.PhysicalCSMid.XAxis));

				// Very small sines leave the values undivided. Example: width 150 and sine 0.5
				// give 300.
				if (dfSinOfAngleZYPlane > 0.000001)
				{
					dfBeamHeight = dfBeamHeight / dfSinOfAngleZYPlane;
					dfBeamSectionHeight = dfBeamSectionHeight / dfSinOfAngleZYPlane;
				}
			}

            return dfBeamHeight;
		}

		/// <summary>
		/// Second moments of the secondary-leg weld, modelled as a band of thickness dWeldThick
		/// around three sides: a top run, a run along the angle length, and a bottom run. Points
		/// pt1 to pt4 trace the inner edge and pt5 to pt8 the outer edge of one closed eight-vertex
		/// outline.
		/// </summary>
		private void computeInertiaMomentsForWeldAtSecondary(double dWeldLenTop, double dWeldLenBottom, double dWeldLenRight, double dWeldThick, out double dIx, out double dIy)
		{
			dIx = 0d;
			dIy = 0d;
			double dA;

			DSCGEOMCOMLib.Point3d pt1 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d pt2 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d pt3 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d pt4 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d pt5 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d pt6 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d pt7 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d pt8 = new DSCGEOMCOMLib.Point3dClass();
			pt1.Create(dWeldLenTop,dWeldLenRight,0);
			pt2.Create(0,dWeldLenRight,0);
			pt3.Create(0,0,0);
			pt4.Create(dWeldLenBottom,0,0);
			pt5.Create(dWeldLenBottom,-dWeldThick,0);
			pt6.Create(-dWeldThick,-dWeldThick,0);
			pt7.Create(-dWeldThick,dWeldLenRight+dWeldThick,0);
			pt8.Create(dWeldLenTop,dWeldLenRight+dWeldThick,0);

			DSCGEOMCOMLib.AugPolygon3d Polyg = new DSCGEOMCOMLib.AugPolygon3dClass();
			Polyg.AppendVertex(pt1);
			Polyg.AppendVertex(pt2);
			Polyg.AppendVertex(pt3);
			Polyg.AppendVertex(pt4);
			Polyg.AppendVertex(pt5);
			Polyg.AppendVertex(pt6);
			Polyg.AppendVertex(pt7);
			Polyg.AppendVertex(pt8);
			// Only Ix and Iy are kept; the area and the point result are not used afterwards.
			Polyg.GetMomentsOfInertia(out dIx, out dIy, out dA, out pt1);
		}

		/// <summary>
		/// Copies the joint parameters into fillerData, each with a fallback taken from the host's
		/// defaults or from a unit-dependent value.
		/// </summary>
		private void readFillerData(ref JointFillerData fillerData)
		{
			// the intermediate bolt rows are numbered from top to bottom
			fillerData.dAngleLength	          = (double) Utils.getJointParameter(m_joint, "AngleLength", 0.0d );
			fillerData.dHoleTolerance         = (double) Utils.getDefaultDBL("C401_HoleTolerance");
			fillerData.dBoltDiameter          = (double) Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter") );
			fillerData.sBoltsStandard         = (string) Utils.getJointParameter(m_joint, "BoltsStandard", (string)Utils.getDefaultSTR("C401_Norm"));
			fillerData.sBoltsMaterial         = (string) Utils.getJointParameter(m_joint, "BoltsMaterial", (string)Utils.getDefaultSTR("C401_Material"));
			fillerData.dCutBack               = (double) Utils.getJointParameter(m_joint, "CutBack", Utils.getUnitDependentValue(m_joint, 10d, 12.7));
			fillerData.dGr1VertStartDist      = (double) Utils.getJointParameter(m_joint, "VertEdgeDist", Utils.getUnitDependentValue(m_joint, 50d, 50.8));
            fillerData.dGr2VertStartDist      = (double) Utils.getJointParameter(m_joint, "VertDistToFirstGr", Utils.getUnitDependentValue(m_joint, 75d, 76.2));
			fillerData.nGr1NoLines            = (int)    Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
			fillerData.dGr1VertIntermedDist   = (double) Utils.getJointParameter(m_joint, "VertSpacingGr1", Utils.getUnitDependentValue(m_joint, 75d, 76.2));
			fillerData.nGr2NoLines            = (int)    Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0);
			fillerData.dGr2VertIntermedDist   = (double) Utils.getJointParameter(m_joint, "VertSpacingGr2", Utils.getUnitDependentValue(m_joint, 75d, 76.2));
			fillerData.nBoltStagger           = (int)    Utils.getJointParameter(m_joint, "BoltsStagger", 0);
			fillerData.dVertEdgeDistEnd	      = (double) Utils.getJointParameter(m_joint, "VertEndDist", Utils.getUnitDependentValue(m_joint, 50d, 50.8));
			fillerData.nHorizNoBolts          = (int)    Utils.getJointParameter(m_joint, "NoBoltsMainHoriz", 1);
			fillerData.dHorizIntermedDist     = (double) Utils.getJointParameter(m_joint, "MainHorizSpacing", Utils.getUnitDependentValue(m_joint, 50d, 50.8));
			fillerData.dSecClearance          = (double) Utils.getJointParameter(m_joint, "SecClearance", 0.0d );
			fillerData.nHorizSetOutMain       = (int)    Utils.getJointParameter(m_joint, "HorizSetOutMain", 1);
			fillerData.dHorizEdgeDistStartSec = (double) Utils.getJointParameter(m_joint, "SecHorizBackMark", Utils.getUnitDependentValue(m_joint, 65d, 63.5));
			// Same cut-back rule as in getBoltPatternOnSecBeam.
			if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutSec", 0))
				fillerData.dHorizEdgeDistStartSec += fillerData.dCutBack;
			fillerData.nHorizNoBoltsSec       = (int)    Utils.getJointParameter(m_joint, "NoBoltsSecHoriz", 1);
			fillerData.dHorizIntermedDistSec  = (double) Utils.getJointParameter(m_joint, "SecHorizSpacing", Utils.getUnitDependentValue(m_joint, 75d, 76.2));
			fillerData.nVertLayout            = (int)    Utils.getJointParameter(m_joint, "VertSetOut", 0);
			fillerData.dVertSetOutDist        = (double) Utils.getJointParameter(m_joint, "VertSetOutDist", Utils.getUnitDependentValue(m_joint, 75d, 76.2));
			fillerData.nBoltsAlignment        = (int)    Utils.getJointParameter(m_joint, "AlignToSlope", 0);

			fillerData.nSlottedPart           = (int)    Utils.getJointParameter(m_joint, "MainSlottedParts", 0);
			fillerData.nSlotDirection         = (int)    Utils.getJointParameter(m_joint, "MainSlotDirection", 0);
			fillerData.dSlotOffset            = (double) Utils.getJointParameter(m_joint, "MainSlotOffset", 0.0d );
			fillerData.dSlotLength            = (double) Utils.getJointParameter(m_joint, "MainSlotLength", Utils.getUnitDependentValue(m_joint, 50d, 50.8));

			fillerData.nSecSlottedPart        = (int)    Utils.getJointParameter(m_joint, "SecSlottedParts", 0);
			fillerData.nSecSlotDirection      = (int)    Utils.getJointParameter(m_joint, "SecSlotDirection", 0);
			fillerData.dSecSlotOffset         = (double) Utils.getJointParameter(m_joint, "SecSlotOffset", 0.0d );
			fillerData.dSecSlotLength         = (double) Utils.getJointParameter(m_joint, "SecSlotLength", Utils.getUnitDependentValue(m_joint, 50d, 50.8));

			fillerData.nTopCope               = (int)    Utils.getJointParameter(m_joint, "TopCope", 0);
			fillerData.nBottomCope            = (int)    Utils.getJointParameter(m_joint, "BottomCope", 0);
			fillerData.nTopCopeSetting4Length = (int)    Utils.getJointParameter(m_joint, "TopCopeSetting4Length", 1);
			fillerData.nTopCopeSetting4Depth  = (int)    Utils.getJointParameter(m_joint, "TopCopeSetting4Depth", 1);
			fillerData.nBottomCopeSetting4Length = (int) Utils.getJointParameter(m_joint, "BottomCopeSetting4Length", 1);
			fillerData.nBottomCopeSetting4Depth  = (int) Utils.getJointParameter(m_joint, "BottomCopeSetting4Depth", 1);

			fillerData.nWeldedAt              = (int)    Utils.getJointParameter(m_joint, "WeldedAt", 0);
			fillerData.nNoAngles              = (int)    Utils.getJointParameter(m_joint, "NoAngles", 0);
			fillerData.dWeldThicknessMain     = (double) Utils.getJointParameter(m_joint, "WeldSizeMain", Utils.getDefaultDBL("C800_Thickness"));
			fillerData.dWeldThicknessSec      = (double) Utils.getJointParameter(m_joint, "WeldSizeSec", Utils.getDefaultDBL("C800_Thickness"));

		}

		/// <summary>
		/// Starts the report with the standard chapter and one section per beam giving profile,
		/// model id and material, so it needs the materials from setDefaultValues.
		/// </summary>
		private void setInputBeamData(JointDesignReport Report)
		{
			// Creating the formatter here is what makes GenericString usable.
			m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));

			Report.AddChapter(Prompts.Instance["Standard"]);
			string sAstId = "", sProfileName = "";

			// data on main beam
			sAstId = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
			sProfileName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
			Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], sProfileName, sAstId, m_MainBeamMaterial.MaterialRunName));

			// data on secondary
			sAstId = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
			sProfileName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
			Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], sProfileName, sAstId, m_SecBeamMaterial.MaterialRunName));
		}

		/// <summary>
		/// Saves the joint sketch bitmap from the host's resource library next to the output file,
		/// as JPEG for RTF reports and BMP otherwise, and adds it to the report by its bare file
		/// name. CheckJoint swallows any failure here.
		/// </summary>
		private void AddJointPicture(JointDesignReport Report)
		{
			IntPtr hLib = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
			System.Drawing.Bitmap bmSketch = Bitmap.FromResource(hLib, "CLIPANGLESKEWED");
			string strImageFileNameWithOutExtenstion = m_joint.GetModuleOutputFileName(this);

			if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
			{
				strImageFileNameWithOutExtenstion = strImageFileNameWithOutExtenstion + ".jpg";
				bmSketch.Save(strImageFileNameWithOutExtenstion, System.Drawing.Imaging.ImageFormat.Jpeg);
			}
			else
			{
				strImageFileNameWithOutExtenstion = strImageFileNameWithOutExtenstion + ".bmp";
				bmSketch.Save(strImageFileNameWithOutExtenstion, System.Drawing.Imaging.ImageFormat.Bmp);
			}

			string strReportImageFileName = "";
			// Split yields at least one element, so the last segment is the file name, or the
			// whole path if it has no backslash.
			string[] tokens = strImageFileNameWithOutExtenstion.Split(new Char[] { '\\' });
			if (tokens.Length - 1 > -1)
				strReportImageFileName = tokens[tokens.Length - 1];
			
			if (strReportImageFileName != null)
				Report.AddPicture(strReportImageFileName);

			// free the DLL
			FreeLibrary(hLib);
		}

		/// <summary>
		/// Gives the host the names of joint parameters this module reads, one string per entry.
		/// </summary>
		public void GetUsedParameters(ref System.Array pUsedParams)
		{
			string[] sReturn = null;
			sReturn = new string[] {/* 0 */ "AlignToSlope",
				/* 1 */ "AngleLength",
				/* 2 */ "AngleThickness",
				/* 3 */ "BoltsDiameter",
				/* 4 */ "BoltsStagger",
				/* 5 */ "BottomCope",
				/* 6 */ "BottomCopeDepth",
				/* 7 */ "BottomCopeLength",
				/* 8 */ "BottomCopeSetting4Depth",
				/* 9 */ "BottomCopeSetting4Length",
				/* 10 */ "CutBack",
				/* 11 */ "HorizSetOutMain",
				/* 12 */ "HorizSetOutSec",
				/* 13 */ "MainHorizBackMark",
				/* 14 */ "MainHorizSpacing",
				/* 15 */ "MainLegLength",
				/* 16 */ "MainSlotDirection",
				/* 17 */ "MainSlotLength",
				/* 18 */ "MainSlotOffset",
				/* 19 */ "MainSlottedParts",
				/* 20 */ "NoAngles",
				/* 21 */ "NoBoltsMainHoriz",
				/* 22 */ "NoBoltsSecHoriz",
				/* 23 */ "SecClearance",
				/* 24 */ "SecHorizBackMark",
				/* 25 */ "SecHorizSpacing",
				/* 26 */ "SecLegLength",
				/* 27 */ "SecSlotDirection",
				/* 28 */ "SecSlotLength",
				/* 29 */ "SecSlotOffset",
				/* 30 */ "SecSlottedParts",
				/* 31 */ "TopCope",
				/* 32 */ "TopCopeDepth",
				/* 33 */ "TopCopeLength",
				/* 34 */ "TopCopeSetting4Depth",
				/* 35 */ "TopCopeSetting4Length",
				/* 36 */ "VertDistToFirstGr",
				/* 37 */ "VertEdgeDist",
				/* 38 */ "VertEndDist",
				/* 39 */ "VertNoBoltsGr1",
				/* 40 */ "VertNoBoltsGr2",
				/* 41 */ "VertSetOut",
				/* 42 */ "VertSetOutDist",
				/* 43 */ "VertSpacingGr1",
				/* 44 */ "VertSpacingGr2",
				/* 45 */ "WeldedAt",
				/* 46 */ "WeldSizeMain",
				/* 47 */ "WeldSizeSec" };

			pUsedParams = sReturn;
		}

		#endregion

		/// <summary>
		/// Value type holding the parameters for one CheckJoint run; because it is copied when
		/// passed by value, changes made inside the pattern builders do not reach CheckJoint.
		/// </summary>
		private struct JointFillerData
		{
			public double dAngleLength;
			public double dHoleTolerance;
			public double dBoltDiameter;
			public string sBoltsStandard;
			public string sBoltsMaterial;

			public double dCutBack;
			
			public double dGr1VertStartDist;
			public double dGr2VertStartDist;
			/// <summary>
			/// Group 1 row count; BoltsStagger 3 or 4 reduces it by one within the main or
			/// secondary pattern builder's copy.
			/// </summary>
			public int nGr1NoLines;
			public double dGr1VertIntermedDist;
			public int nGr2NoLines;
			public double dGr2VertIntermedDist;
			public double dVertEdgeDistEnd;
			/// <summary>
			/// BoltsStagger: 1 or 2 add half a spacing per group to a derived angle length; 3 and 4
			/// drop a row as noted above.
			/// </summary>
			public int nBoltStagger;

			public int nHorizNoBolts;
			public int nHorizSetOutMain;
			public double dHorizIntermedDist;
			public double dSecClearance;
			public double dHorizEdgeDistStartSec;
			public int nHorizNoBoltsSec;
			public double dHorizIntermedDistSec;

			/// <summary>
			/// VertSetOut: 0 uses the set-out distance directly, 1 subtracts evT, and 2 centres on
			/// half the beam height.
			/// </summary>
			public int nVertLayout;
			public double dVertSetOutDist;

			public int nBoltsAlignment;

			/// <summary>
			/// Slotted plies use 1, 2 or 3 as in the pattern builders, and slot direction 0 means a
			/// horizontal slot.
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
			/// TopCope and BottomCope: 0 or 1 allow a cope, while higher values clear it.
			/// </summary>
			public int nTopCope;
			public int nBottomCope;
			public int nTopCopeSetting4Length;
			public int nTopCopeSetting4Depth;
			public int nBottomCopeSetting4Length;
			public int nBottomCopeSetting4Depth;
			/// <summary>
			/// 0 bolts both legs, 1 welds the main leg, 2 welds the secondary leg, and 3 welds
			/// both.
			/// </summary>
			public int nWeldedAt;

			/// <summary>
			/// 0 means a pair of cleats, 1 a left cleat only, and 2 a right cleat only.
			/// </summary>
			public int nNoAngles;
			public double dWeldThicknessMain;
			public double dWeldThicknessSec;
		}
	}
}
