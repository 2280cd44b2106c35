/*
 * Checks and presizes a bolted end-plate splice between the joint's two input beams, and writes a
 * short text report plus a detailed RTF or HTML report. CheckJoint and PresizeJoint each first
 * call computeJointSituation, which uses the bolt-row layout to choose between a beam-to-beam path
 * and a column-flange path. Each path calls setDefaultValues before any check runs. That call
 * fills the shared fields the check helpers read: standard, materials, plate size, bolt diameter
 * and the per-load-case force arrays. Every path loops over load cases and then over the two
 * sides, checking bolts, plate and welds. Presize helpers raise bolt diameter, plate thickness and
 * weld thickness step by step and write the results back as joint parameters. A changed plate
 * thickness sets m_bRedoAllChecking, so the whole report pass runs again with the new values.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.IO;
using System.Windows.Forms;
using DotNetRoots;

using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = AstSTEELAUTOMATIONLib.eProfCommonData;
using IProfType = AstSTEELAUTOMATIONLib.IProfType;
using AstDocReport;

namespace CyvaBex
{
	/// <summary>
	/// Summary description for FrontPlateSpliceDesign
	/// </summary>
	[ComVisible(true)]
	[GuidAttribute("F65A9690-77D6-4408-964E-9FEB899D6E76")]
	public class FrontPlateSpliceDesign: INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
	{
		#region Variables

		/// <summary>
		/// Win32 import used only by AddJointPicture to open the picture's resource module. The
		/// handle it returns is released through FreeLibrary at the end of the same method.
		/// </summary>
		[DllImport("Kernel32.dll")]
		private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
		/// <summary>
		/// Win32 flag that maps the module as a data file, so its bitmap resources can be read
		/// without running any of its code.
		/// </summary>
		private const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;
		[DllImport("Kernel32.dll")]
		private static extern bool FreeLibrary(IntPtr hModule);

		
		// Joint to design
		StressModuleJoint m_joint;
									
		// User Interface
		private UnitFormattableString m_UnitFormattableString;
		/// <summary>
		/// Dialog pages are created on demand by the Get*Pages methods and each holds a
		/// back-reference to this module. FreeUserPages disposes the settings and torsors pages;
		/// FreeUserTorsorsPage disposes the simple torsors page.
		/// </summary>
		NAStandardDlg m_pSettingsPage; 
		TorsorsDlg m_pTorsorsPage;
		SimpleTorsorsDlg m_SimpleTorsorsPage;

		/// <summary>
		/// LRFD or ASD, set in setDefaultValues from "DefaultNAStandard" (0 gives LRFD, anything
		/// else ASD). The weld presize estimates use it to choose a 0.75 factor or a divisor of
		/// 2.0.
		/// </summary>
		NAStandard m_NAStandard;
		DesignSystem m_DesignSystem;
		/// <summary>
		/// Set in setDefaultValues: a stored "BoltThreadCondition" of 0 gives N, any other value
		/// gives X. The value is passed to every BoltStrengthCheck in the beam-to-beam path.
		/// </summary>
		eBoltThreadCondition m_BoltThreadCondition;
		eDetailedReportFormat m_DetailedReportFormat;
		/// <summary>
		/// Filled by Utils.getConfigurationData, then set back to 0 in setDefaultValues.
		/// </summary>
		int m_nBoltCheckMethod;
		/// <summary>
		/// Stored for the host through the RecalculateSimpleMaxTorsor property; nothing in this
		/// class reads it.
		/// </summary>
		int m_nRecalculateSimpleMaxTorsor;

		/// <summary>
		/// Current bolt diameter, read from "BoltsDiameter" in setDefaultValues. getBoltPattern
		/// builds holes from it. Bolt presize raises it and writes each new value back to the joint
		/// parameter.
		/// </summary>
		double m_dfBoltDiameter;
		double m_dfHoleTolerance;

		/// <summary>
		/// Capacities from Utils.getBeamUniformLoadEffort. After setDefaultValues these fields hold
		/// the second call's results (beam 1 first, beam 0 second). The first call's results are
		/// kept only in locals there.
		/// </summary>
		double m_dfMPlastic;
		double m_dfMElastic;
		double m_dfTRPlastic;
		double m_dfTRElastic;
		double m_dfVR;

		/// <summary>
		/// Parallel per-load-case arrays indexed by case j, all with the same length as
		/// m_sCaseName. The constructor allocates length-one arrays, so the case loops run once
		/// even before real data is loaded.
		/// </summary>
		string[] m_sCaseName;
		double[] m_dfV;
		double[] m_dfP;
		double[] m_dfM;
		/// <summary>
		/// Shear and axial force projected into the plate's coordinate system, one entry per load
		/// case. Bolt, plate and axial checks use these; the beam-to-beam weld checks use the raw
		/// m_dfV and m_dfP instead.
		/// </summary>
		double[] m_dfV_proj;
		double[] m_dfP_proj;
		/// <summary>
		/// Weld electrode strength from Utils.getFEXXValue, used in every weld check and in the
		/// weld-size estimates.
		/// </summary>
		double m_dfFEXX;

		/// <summary>
		/// Index 0 and 1 follow Joint.InputObjects and the side index nSide, so side 0 always uses
		/// the *0 materials.
		/// </summary>
		Material m_BeamMaterial0;
		Material m_BeamMaterial1;
		Material m_PlateMaterial0;
		Material m_PlateMaterial1;
		int m_nDefaultUniformLoad;			// 0 -> RES; 1 -> UFL

		/// <summary>
		/// Plate thickness, height and width read by the plate and bolt checks. Presize changes
		/// m_dfPlateThickness in place, so a later side or load case in the same pass starts from
		/// the raised value.
		/// </summary>
		double m_dfPlateThickness;
		double m_dfPlateHeight;
		double m_dfPlateWidth;

		/// <summary>
		/// Set only when computeJointSituation detects the column-flange case. Passed as the last
		/// distance argument to BoltStrengthCheck_MomentEndPlate.
		/// </summary>
		double m_dfBoltFlangeDist;
		/// <summary>
		/// Loop flag for the presize passes. A plate presize that ends on a new thickness sets it,
		/// forcing bolts and welds to be checked again against that thickness.
		/// </summary>
		bool m_bRedoAllChecking;
		bool m_bColumnFlange_BeamSituation;						// 0 -> without column flange situation; 1 -> with column flange situation
		/// <summary>
		/// Bending lengths for side 0 and side 1, recomputed for each load case in the
		/// column-flange path. They are then given to EndPlateStrengthCheck.PlateBendingLength.
		/// </summary>
		double m_dfPlateBendingLength0;
		double m_dfPlateBendingLength1;		

		#endregion
		#region Constructor

		/// <summary>
		/// Starts with metric LRFD, RTF reports and zero geometry. The length-one arrays keep every
		/// Length-based loop and index 0 valid until setDefaultValues replaces them.
		/// </summary>
		public FrontPlateSpliceDesign()
		{
			m_DesignSystem = DesignSystem.Metric;
			m_NAStandard = NAStandard.LRFD;
			m_DetailedReportFormat = eDetailedReportFormat.RTF;
			m_nRecalculateSimpleMaxTorsor = 0;
			m_dfHoleTolerance = 0;
			m_dfPlateHeight = 0;
			m_dfPlateWidth = 0;
			m_nBoltCheckMethod = 0;
			m_sCaseName = new string[1];
			m_dfV = new double[1];
			m_dfP = new double[1];
			m_dfM = new double[1];
			m_dfP_proj = new double[1];
			m_dfV_proj = new double[1];
			m_bRedoAllChecking = false;
			m_bColumnFlange_BeamSituation = false;
			m_dfPlateBendingLength0 = 0;
			m_dfPlateBendingLength1 = 0;
			m_dfBoltFlangeDist = 0;
			m_dfMPlastic = 0;
			m_dfMElastic = 0;
			m_dfTRPlastic = 0;
			m_dfTRElastic = 0;
			m_dfVR = 0;
		}

		~FrontPlateSpliceDesign ()
		{
		}

		#endregion

		#region INodeStressAppModule

		/// <summary>
		/// Set by the host before any other call. Nearly every method casts InputObjects[0] and [1]
		/// to IBeam, so the joint must hold the two beams first.
		/// </summary>
		public StressModuleJoint Joint
		{
			set
			{
				m_joint = value;
			}

			get
			{
				return m_joint;
			}
		}
		
		public string ModuleName
		{
			get
			{
				// Fixed module name reported to the host.
				return "NA Design";
			}
		}

		public string Standard
		{
			get
			{
				// Always returns the fixed text; the setter has no effect.
				return "Standard";
			}

			set
			{
			}
		}

		public bool DesignEngineAvailable()
		{
			return true;
		}
		
		public eJointStatus ExportJoint()
		{
			// Import and export are not supported, which matches the false flags reported by
			// GetProcessingModes.
			return eJointStatus.JointStatus_NotAvailable;
		}
		
		/// <summary>
		/// Disposes the settings and torsors pages and sets each field to null. A second call then
		/// finds nothing to dispose.
		/// </summary>
		public void FreeUserPages()
		{
			if(m_pSettingsPage != null)
			{
				m_pSettingsPage.Dispose();
				m_pSettingsPage = null;
			}
			if(m_pTorsorsPage != null)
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
		
		public bool GetFeatureName(ref string FeatureName)
		{
            // Fixed feature name returned by reference; the method always reports success.
            FeatureName = "JOINT_DESIGN_NA";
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
		/// Returns the report path the last check would have written. Quick reports always use
		/// ".txt". Otherwise the stored "ReportFormat" chooses ".rtf" for 0 and ".html" for
		/// anything else, and also updates m_DetailedReportFormat. Example: ReportFormat 1 gives
		/// the module output name plus ".html".
		/// </summary>
		public string GetLastReportFilename(bool bQuickReportFilename)
		{
			if (bQuickReportFilename)
				return m_joint.GetModuleOutputFileName(this) + ".txt";

			int nReportFormat = (int) Utils.getJointNSAModuleSpecificData (m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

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
		
		public void GetProcessingModes(
			out bool bCheckAvailable,
			out bool bPresizeAvailable,
			out bool bImportAvailable,
			out bool bExportAvailable,
			out bool bUseLoadCasesAvailable)
		{
			bCheckAvailable = true;
			bPresizeAvailable = true;
			bImportAvailable = false;
			bExportAvailable = false;
			// Load cases can be chosen only when "AutomaticValues" is 0. In setDefaultValues the
			// value 1 means forces come from the beams' own capacities rather than from load
			// cases.
			bUseLoadCasesAvailable = 0 == (int) Joint.GetJointNSAModuleSpecificData (this, "AutomaticValues");

		}
		
		/// <summary>
		/// Decides the situation first, so the torsors dialog is built with the current
		/// column-flange flag.
		/// </summary>
		public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
		{
			computeJointSituation();

			if (!m_bColumnFlange_BeamSituation)
				m_pTorsorsPage = new TorsorsDlg(false);
			else
				m_pTorsorsPage = new TorsorsDlg(true);

			m_pTorsorsPage.setJoint(this); 

			RulePage pRulePage = m_joint.CreateRulePage();
			pRulePage.title = (int) Prompts.PromptIndices.Torsors;
			// The host receives the dialog's window handle as a 32-bit integer inside the rule
			// page.
			pRulePage.hWnd = m_pTorsorsPage.Handle.ToInt32();
			pagesRet.Add(pRulePage);
		}
		
		public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
		{
			// The property sheet and its single page both use the Standard prompt as their title.
			pPropSheetData.SheetPrompt = (int) Prompts.PromptIndices.Standard;

			m_pSettingsPage = new NAStandardDlg (true);
			m_pSettingsPage.setJoint(this); 

			RulePage pRulePage = m_joint.CreateRulePage();
			pRulePage.title = (int) Prompts.PromptIndices.Standard;
			pRulePage.hWnd = m_pSettingsPage.Handle.ToInt32();
			pagesSettingsRet.Add(pRulePage);			
		}

		public void GetUserTorsorsPage(RulePage pageRet)
		{
			// Same situation-dependent choice as GetUserPages, but fills the page the caller
			// supplies instead of adding a new one.
			computeJointSituation();

			if (!m_bColumnFlange_BeamSituation)
				m_SimpleTorsorsPage = new SimpleTorsorsDlg (false);
			else
				m_SimpleTorsorsPage = new SimpleTorsorsDlg (true);

			m_SimpleTorsorsPage.setJoint (this); 
			pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
		}
		
		public eJointStatus ImportJoint()
		{
			return eJointStatus.JointStatus_NotAvailable;
		}
		
		/// <summary>
		/// A splice needs exactly two input objects. With any other count the method returns
		/// NotAvailable before reading data or writing a report.
		/// </summary>
		public eJointStatus CheckJoint()
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			if (Joint.InputObjects.Count != 2)
				return eJointStatus.JointStatus_NotAvailable;

			// The situation is decided from the current bolt parameters, and only then is the
			// matching check path chosen.
			computeJointSituation ();
			if (!m_bColumnFlange_BeamSituation)
				status = checkJoint4Beam_BeamSituation ();
			else
				status = checkJoint4ColumnFlange_BeamSituation ();
			return status;
		}
		
		/// <summary>
		/// Presize runs in a fixed order: gauge values, default data, database starting values,
		/// then the situation test. The situation is tested last because SetPresizeValues can
		/// change the bolt rows it depends on.
		/// </summary>
		public eJointStatus PresizeJoint()
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			if (Joint.InputObjects.Count != 2)
				return eJointStatus.JointStatus_NotAvailable;

			// Starting from the gauge type given by GetGaugeType4EndPlateJoints, the loop writes
			// that type's gauge values and tests the horizontal edge distance. On failure it moves
			// to the next type, up to type 1. Example: type 0 fails, so type 1 is written and kept
			// whether or not it passes.
			int nGaugeType = Utils.GetGaugeType4EndPlateJoints (false);
			bool bFEvaluateAsRes = true;
			do
			{
				setGaugeValues (nGaugeType);
				bFEvaluateAsRes = verifySituation4Presize ();
				nGaugeType++;
			}
			while (!bFEvaluateAsRes && nGaugeType <= 1);

			bool bShowLoadCaseName;
			// false makes setDefaultValues use the default plate material instead of the materials
			// of the created end plates.
			setDefaultValues (false, out bShowLoadCaseName);
			RectangularBoltPattern BoltPattern;
			// May overwrite BoltsDiameter, VertStartDistGr1, CenterGr1, BoltDistFrom and
			// NoLinesGr1 from a database lookup. It also returns the bolt pattern built from them.
			SetPresizeValues (out BoltPattern);

			computeJointSituation();
			if (!m_bColumnFlange_BeamSituation)
				status = presizeJoint4Beam_BeamSituation (BoltPattern, bShowLoadCaseName);
			else
				status = presizeJoint4ColumnFlange_BeamSituation (BoltPattern, bShowLoadCaseName);

			return status;
		}

		#endregion
		#region INodeStressAppAutoConnection

		public void ShowAutoConnectionSituationPages(System.Boolean bReadOnly)
		{
			// Modal dialog; bReadOnly is passed straight through to it.
			FrontPlateSpliceParametersDlg dlgPage = new FrontPlateSpliceParametersDlg ();
			dlgPage.setJoint (this, bReadOnly);
			dlgPage.ShowDialog ();
		}

		#endregion
		#region INodeStressAppModuleExtension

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
		/// Hands the host the names of the joint parameters this module reads or writes, as a
		/// string array.
		/// </summary>
		public void GetUsedParameters (ref Array pUsedParams)
		{
			string [] sUsedParametersArray = new string [] 
			{"BoltDistFrom",
			"BoltsDiameter",
			"CenterGr1",
			"DistToPrevBolt",
			"GaugeDist",
			"HorizIntermDist",
			"NoBoltsPerSide",
			"NoLinesGr1",
			"NoLinesGr2",
			"NoLinesGr3",
			"Orientation",
			"PlateHeight",
			"PlateThickness",
			"PlateType",
			"PlateWidth",
			"ProjBottom",
			"ProjLeft",
			"ProjRight",
			"ProjTop",
			"VertIntermDistGr1",
			"VertIntermDistGr2",
			"VertIntermDistGr3",
			"VertStartDistGr1",
			"VertStartDistGr2",
			"VertStartDistGr3",
			"WeldThickAtFlange",
			"WeldThickAtWeb"};
			pUsedParams = sUsedParametersArray;
		}

		#endregion
		#region Properties

		/// <summary>
		/// Null until setInputBeamData creates the formatter. Every report path calls
		/// setInputBeamData before any GenericString.Format call.
		/// </summary>
		private UnitFormattableString GenericString
		{
			get 
			{
				return m_UnitFormattableString;
			}
		}

		#endregion
		#region Methods - Check

		/// <summary>
		/// Beam-to-beam check. With load cases, the profile check runs once for both beams at the
		/// top of the report. Without them, it runs inside each side. Side 0 is titled RIGHT and
		/// side 1 LEFT. Once any check reports ProblemsFound, the overall status stays
		/// ProblemsFound.
		/// </summary>
		private eJointStatus checkJoint4Beam_BeamSituation ()
		{
			eJointStatus status = eJointStatus.JointStatus_OK;
			bool bShowLoadCaseName;
			// true takes the plate materials from the joint's created end plates "Endplate#1" and
			// "Endplate#2".
			setDefaultValues (true, out bShowLoadCaseName);

			JointDesignReport Report = new JointDesignReport (new UnitsManager (m_joint.Units));
			Report.Name = Prompts.Instance ["FrontPlateSplice_ReportTitle"];

			setInputBeamData (Report);
			// A missing or unreadable picture is ignored, so the report is still generated without
			// it.
			try
			{
				AddJointPicture (Report);
			}
			catch (Exception)
			{}

			RectangularBoltPattern BoltPattern;
			// Built once, because the check path never changes joint parameters.
			getBoltPattern (out BoltPattern, false);

			if (bShowLoadCaseName)
			{
				Report.AddChapter (Prompts.Instance ["ProfileStrengthCheck"]);
				checkSecondaryBeamProfile (Report, 0, true);
				checkSecondaryBeamProfile (Report, 1, true);
			}

			for(int j = 0 ; j < m_sCaseName.Length ; j ++)
			{
				if (bShowLoadCaseName)
					Report.AddChapter (GenericString.Format (Prompts.Instance ["LoadingCaseName"], m_sCaseName[j]));

				for(int i = 0 ; i < 2 ; i ++)
				{
					if (i == 1)
						Report.AddChapter (Prompts.Instance ["LEFT_SideCheck_Title"]);
					else
						Report.AddChapter (Prompts.Instance ["RIGHT_SideCheck_Title"]);

					if (!bShowLoadCaseName)
					{
						Report.AddChapter (Prompts.Instance ["ProfileStrengthCheck"]);
						checkSecondaryBeamProfile (Report, i, false);
					}

					//Check bolts
					if (checkBolts4Beam_BeamSituation (Report, BoltPattern, i, j) == eJointStatus.JointStatus_ProblemsFound)
						status = eJointStatus.JointStatus_ProblemsFound;

					//Check plate
					if (checkPlate4Beam_BeamSituation (Report, BoltPattern, i, j) == eJointStatus.JointStatus_ProblemsFound)
						status = eJointStatus.JointStatus_ProblemsFound;

					//Check weld
					if (checkWeld4Beam_BeamSituation (Report, i, j) == eJointStatus.JointStatus_ProblemsFound)
						status = eJointStatus.JointStatus_ProblemsFound;

					// The axial check runs only for a projected axial force that is strictly
					// positive and not near zero. Compression or zero skips it.
					if (m_dfP_proj[j] > 0 && !Utils.Equals (m_dfP_proj[j], 0))
						if (checkAxialLoad (Report, BoltPattern, true, i, j) == eJointStatus.JointStatus_ProblemsFound)
							status = eJointStatus.JointStatus_ProblemsFound;
				}
			}

			//Add Connection Capacity
			Utils.SetParametersConnectionCapacity (m_joint, this, Report);
			// Adds the maximum-capacity summary to chapter 0, the standard chapter created by
			// setInputBeamData.
			setConnectionCappacity (Report);

			Report.SetSupportMathMl (true);
			// Both outputs use the module output file name, so each run replaces the previous
			// report files.
			Report.GenerateShortReport (m_joint.GetModuleOutputFileName(this) + ".txt");
			if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
				Report.GenerateDetailedRTFReport (m_joint.GetModuleOutputFileName(this) + ".rtf");
			else
				Report.GenerateDetailedReport (m_joint.GetModuleOutputFileName(this) + ".html");

			return status;
		}

		/// <summary>
		/// The plate is the only clamped material, with its thickness and the side's plate Fu. The
		/// bolts are checked for projected shear first. When the projected axial force is tension,
		/// the combined check also runs so its text reaches the report, but it can only change the
		/// status when the shear check passed.
		/// </summary>
		private eJointStatus checkBolts4Beam_BeamSituation (JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			double[] arrBoltMinFu;
			double[] arrMaterialThickness;

			arrMaterialThickness = new double [1];
			arrMaterialThickness[0] = m_dfPlateThickness;
			arrBoltMinFu = new double [1];
			if (nSide == 0)
				arrBoltMinFu[0] = m_PlateMaterial0.Fu;
			else
				arrBoltMinFu[0] = m_PlateMaterial1.Fu;

			Report.AddChapter (Prompts.Instance ["JCheck_BoltChecking"]);
			BoltStrengthCheck BoltStrengthCheckObj = new BoltStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, arrBoltMinFu, arrMaterialThickness, false, 0);
			BoltStrengthCheckObj.BoltVerticalTopOffset[0] = 0;
			BoltStrengthCheckObj.ThreadCondition = m_BoltThreadCondition;
			BoltStrengthCheckObj.BoltStandard = (string) Utils.getJointParameter (m_joint, "BoltsStandard", Utils.getDefaultSTR ("C401_Norm"));
			BoltStrengthCheckObj.NumberOfIdenticalConnObjs = 1;
			// A projected axial force of zero or compression marks the bolts as shear-only.
			if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals (m_dfP_proj[nTorsorsIndex], 0))
				BoltStrengthCheckObj.OnlyShearForceExists = true;
			// Uses the nominal width of the beam on this side.
			BoltStrengthCheckObj.SecBeamWidth = ((IBeam) Joint.InputObjects[nSide]).getProfType ().getGeometricalData (eProfCommonData.cDnominalWidth);
			status = BoltStrengthCheckObj.Check (m_dfV_proj[nTorsorsIndex], 0, 0, 0) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals (m_dfP_proj[nTorsorsIndex], 0))
			{
				if (status == eJointStatus.JointStatus_OK )
					status = BoltStrengthCheckObj.BoltStrengthVerificationAtCombinedForces (m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
				else 
					BoltStrengthCheckObj.BoltStrengthVerificationAtCombinedForces (m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
			}

			return status;
		}

		/// <summary>
		/// Side 0 uses the face thickness of beam 0 seen from beam 1 and the depth of beam 1. Side
		/// 1 swaps both. The plate material follows the side.
		/// </summary>
		private eJointStatus checkPlate4Beam_BeamSituation (JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			if (nSide == 0)
			{
				double dfMainBeamThickness = getMainBeamFaceThickness (0, 1);
				IProfType beamProfType = ((IBeam) Joint.InputObjects[1]).getProfType ();
				double dfBeamWidth = beamProfType.getGeometricalData (eProfCommonData.cDnominalDepth);

				Report.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
				EndPlateStrengthCheck PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial0, dfBeamWidth);
				status = PlateCheckObj.Check (m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}
			else
			{
				double dfMainBeamThickness = getMainBeamFaceThickness (1, 0);
				IProfType BeamProfType = ((IBeam) Joint.InputObjects[0]).getProfType ();
				double dfBeamWidth = BeamProfType.getGeometricalData (eProfCommonData.cDnominalDepth);

				Report.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
				EndPlateStrengthCheck PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial1, dfBeamWidth);
				status = PlateCheckObj.Check (m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}

			return status;
		}

		/// <summary>
		/// Checks the web weld and adds the flange weld as the additional length and thickness. The
		/// joined parts are the plate and the beam's cDweb value, each with its own Fu. The load is
		/// the resultant of raw P and V. Example: P = 30 and V = 40 give sqrt(900 + 1600) = 50.
		/// </summary>
		private eJointStatus checkWeld4Beam_BeamSituation (JointDesignReport Report, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			double dfWeldThickness = (double) Utils.getJointParameter (m_joint, "WeldThickAtWeb", Utils.getDefaultDBL ("C800_Thickness"));
			double dfWeldThicknessFlange = (double) Utils.getJointParameter (m_joint, "WeldThickAtFlange", Utils.getDefaultDBL ("C800_Thickness"));
			int iNumberOfWeldAreasPerBeam = 1;
			double [] adfThicknesses = new double [2] {0, 0};
			double [] adfMinVerificationsUtimateStress = new double [2] {0, 0};
			adfThicknesses[0] = m_dfPlateThickness;
			adfThicknesses[1] = ((IBeam) Joint.InputObjects[nSide]).getProfType().getGeometricalData (eProfCommonData.cDweb);

			if (nSide == 0)
			{
				adfMinVerificationsUtimateStress[0] = m_PlateMaterial0.Fu;
				adfMinVerificationsUtimateStress[1] = m_BeamMaterial0.Fu;
			}
			else
			{
				adfMinVerificationsUtimateStress[0] = m_PlateMaterial1.Fu;
				adfMinVerificationsUtimateStress[1] = m_BeamMaterial1.Fu;
			}

			double dfWeldLengthOnFlange, dfWeldLengthOnWeb;
			// Weld lengths depend on profile type, projections and the joint situation;
			// getWeldLengths4Presize shows the rules.
			getWeldLengths4Presize (out dfWeldLengthOnFlange, out dfWeldLengthOnWeb, nSide);

			Report.AddChapter (Prompts.Instance["JCheck_WeldChecking"]);
			WeldStrengthCheck WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), Report, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfWeldThickness, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, adfMinVerificationsUtimateStress, true);
			WeldChecking.WeldLengthAdditional = dfWeldLengthOnFlange;
			WeldChecking.WeldThicknessAdditional = dfWeldThicknessFlange;
			WeldChecking.doCheckMaxWeldSize = false;
			WeldChecking.StrengthCheck1Obj = true;

			double dfResultantForce = 0;
			dfResultantForce = System.Math.Pow (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex] + m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex], 0.5);

			status = WeldChecking.Check (dfResultantForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;

			return status;
		}

		/// <summary>
		/// Passes the profile's nominal width and its flange thickness. BeamSide is 1 or 2 when the
		/// side should be named in the report, and 0 otherwise.
		/// </summary>
		private void checkSecondaryBeamProfile (JointDesignReport Report, int nSide, bool bShowBeamSide)
		{
			double webThickness = ((IBeam) Joint.InputObjects[nSide]).getProfType ().getGeometricalData (eProfCommonData.cDnominalWidth);
			double flangeThickness = ((IBeam) Joint.InputObjects[nSide]).getProfType ().getGeometricalData (eProfCommonData.cTflange);

			ProfileStrengthCheck ProfileCheck = new ProfileStrengthCheck (new UnitsManager (m_joint.Units), Report, webThickness, flangeThickness);
			ProfileCheck.BeamSide = bShowBeamSide ? (nSide + 1) : 0;
			ProfileCheck.Check ();
		}

		/// <summary>
		/// Checks the plate, not the bolts, under the projected axial tension. The prying flag is
		/// passed through, the cDweb value of the side's beam is used as the width argument, and
		/// the plate material follows the side.
		/// </summary>
		private eJointStatus checkAxialLoad (JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bPryingCheck, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;
			AxialLoadCheck AxialLoadCheckObj;
			double dfAxialForce;

			string sBoltClass = (string) Utils.getJointParameter (m_joint, "BoltsStandard", Utils.getDefaultSTR ("C401_Norm"));
			double dfBeamWidth = ((IBeam) Joint.InputObjects[nSide]).getProfType().getGeometricalData (eProfCommonData.cDweb); 
			if (nSide == 0)
				AxialLoadCheckObj = new AxialLoadCheck (new UnitsManager (m_joint.Units), Report, m_NAStandard, BoltPattern, null, m_DesignSystem, m_dfPlateThickness, m_PlateMaterial0, sBoltClass, dfBeamWidth);
			else
				AxialLoadCheckObj = new AxialLoadCheck (new UnitsManager (m_joint.Units), Report, m_NAStandard, BoltPattern, null, m_DesignSystem, m_dfPlateThickness, m_PlateMaterial1, sBoltClass, dfBeamWidth);
			dfAxialForce = m_dfP_proj[nTorsorsIndex];
			AxialLoadCheckObj.PryingCheck = bPryingCheck;
			AxialLoadCheckObj.ObjectStrengthOnAxialLoad = false;
			AxialLoadCheckObj.ObjectIsPlate = true;

			status = AxialLoadCheckObj.Check (dfAxialForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;

			return status;
		}


		#endregion
		#region Methods - Presize

		/// <summary>
		/// Beam-to-beam presize. Each pass builds a new report and resets status. Passes repeat
		/// while a plate presize changed the thickness. BoltPattern is passed by ref, so the
		/// pattern after bolt presize feeds the plate and axial checks of the same side.
		/// </summary>
		private eJointStatus presizeJoint4Beam_BeamSituation (RectangularBoltPattern BoltPattern, bool bShowLoadCaseName)
		{
			eJointStatus status = eJointStatus.JointStatus_OK;
			m_bRedoAllChecking = true;

			while (m_bRedoAllChecking)					// Until passing found
			{
				m_bRedoAllChecking = false;
				status = eJointStatus.JointStatus_OK;

				JointDesignReport Report = new JointDesignReport (new UnitsManager (m_joint.Units));
				Report.Name = Prompts.Instance ["FrontPlateSplice_ReportTitle"];

				setInputBeamData (Report);
				try
				{
					AddJointPicture (Report);
				}
				catch (Exception)
				{}



				if (bShowLoadCaseName)
				{
					Report.AddChapter (Prompts.Instance ["ProfileStrengthCheck"]);
					checkSecondaryBeamProfile (Report, 0, true);
					checkSecondaryBeamProfile (Report, 1, true);
				}

				for(int j = 0 ; j < m_sCaseName.Length ; j ++)
				{
					if (bShowLoadCaseName)
						Report.AddChapter (GenericString.Format (Prompts.Instance ["LoadingCaseName"], m_sCaseName[j]));

					for(int i = 0 ; i < 2 ; i ++)
					{
						if (i == 1)
							Report.AddChapter (Prompts.Instance ["LEFT_SideCheck_Title"]);
						else
							Report.AddChapter (Prompts.Instance ["RIGHT_SideCheck_Title"]);

						if (!bShowLoadCaseName)
						{
							Report.AddChapter (Prompts.Instance ["ProfileStrengthCheck"]);
							checkSecondaryBeamProfile (Report, i, false);
						}

						//Presize bolts
						if (presizeBolts4Beam_BeamSituation (Report, ref BoltPattern, i, j) == eJointStatus.JointStatus_ProblemsFound)
							status = eJointStatus.JointStatus_ProblemsFound;

						//Presize plate
						if (presizePlate4Beam_BeamSituation (Report, BoltPattern, i, j) == eJointStatus.JointStatus_ProblemsFound)
							status = eJointStatus.JointStatus_ProblemsFound;

						//Presize weld
						if (presizeWeld4Beam_BeamSituation (Report, i, j) == eJointStatus.JointStatus_ProblemsFound)
							status = eJointStatus.JointStatus_ProblemsFound;

						//Check axial load
						if (m_dfP_proj[j] > 0 && !Utils.Equals (m_dfP_proj[j], 0))
							if (checkAxialLoad (Report, BoltPattern, true, i, j) == eJointStatus.JointStatus_ProblemsFound)
								status = eJointStatus.JointStatus_ProblemsFound;
					}
				}

				//Add Connection Capacity
				Utils.SetParametersConnectionCapacity (m_joint, this, Report);
				setConnectionCappacity (Report);

				Report.SetSupportMathMl (true);
				Report.GenerateShortReport (m_joint.GetModuleOutputFileName(this) + ".txt");
				if	(m_DetailedReportFormat == eDetailedReportFormat.RTF)
					Report.GenerateDetailedRTFReport (m_joint.GetModuleOutputFileName(this) + ".rtf");
				else
					Report.GenerateDetailedReport (m_joint.GetModuleOutputFileName(this) + ".html");
			}
			 
			return status;
		}

		/// <summary>
		/// Remembers the incoming diameter and "NoLinesGr1". Each failed attempt moves to the next
		/// catalogue diameter for the bolt standard, set and material, until a check passes or no
		/// larger size exists. Example: 16 fails and 20 passes, so "BoltsDiameter" becomes 20. If
		/// nothing passes, the original values are restored and checked once more for the report.
		/// </summary>
		private eJointStatus presizeBolts4Beam_BeamSituation (JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_ProblemsFound;
			double[] arrBoltMinFu;
			double[] arrMaterialThickness;

			// Check bolt strength		
			int iNumberBoldsPerLine = (int) Utils.getJointParameter (m_joint, "NoLinesGr1", 2);
			double dfBoldDiameter = m_dfBoltDiameter;
			string sBoltStandard = (string) Utils.getJointParameter (m_joint, "BoltsStandard", Utils.getDefaultSTR ("C401_Norm"));
			string sBoltGarnitur = (string) Utils.getJointParameter (m_joint, "BoltsSet", Utils.getDefaultSTR ("C401_Garnitur"));
			string sBoltMaterial = (string) Utils.getJointParameter (m_joint, "BoltsMaterial", Utils.getDefaultSTR ("C401_Material"));

			arrMaterialThickness = new double [1];
			arrMaterialThickness[0] = m_dfPlateThickness;
			arrBoltMinFu = new double [1];
			if (nSide == 0)
				arrBoltMinFu[0] = m_PlateMaterial0.Fu;
			else
				arrBoltMinFu[0] = m_PlateMaterial1.Fu;

			double dfshearForce = m_dfV_proj[nTorsorsIndex];
			double dfAxialForce = m_dfP_proj[nTorsorsIndex];
			bool bFound = true;
			JointDesignReport LocalReport = new JointDesignReport (new UnitsManager (m_joint.Units));
			LocalReport.Name = Prompts.Instance ["CurrentReport"];
			// bFound becomes false when getNextAvailableBoltDiameter has no larger size, which
			// ends the search even while failing.
			while (status != eJointStatus.JointStatus_OK && bFound != false)
			{
				// Rebuilt on every attempt because getBoltPattern reads m_dfBoltDiameter, which
				// the previous failure may have raised.
				getBoltPattern (out BoltPattern, false);

				LocalReport.AddChapter (Prompts.Instance ["JCheck_BoltChecking"]);
				// Clears capacities left over from earlier attempts, so the copied values come
				// from the last one.
				LocalReport.ConnectionCapacity.resetValues ();
				BoltStrengthCheck BoltCheckingObj = new BoltStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, BoltPattern, arrBoltMinFu, arrMaterialThickness, false, 0);
				BoltCheckingObj.BoltVerticalTopOffset[0] = 0;
				// Marks the check as part of presize rather than a plain check.
				BoltCheckingObj.UsedForChecking = false;
				BoltCheckingObj.ThreadCondition = m_BoltThreadCondition;
				BoltCheckingObj.BoltStandard = sBoltStandard;
				BoltCheckingObj.NumberOfIdenticalConnObjs = 1;
				if (dfAxialForce < 0 || Utils.Equals (dfAxialForce, 0))
					BoltCheckingObj.OnlyShearForceExists = true;
				BoltCheckingObj.SecBeamWidth = ((IBeam) Joint.InputObjects[nSide]).getProfType().getGeometricalData (eProfCommonData.cDnominalWidth);

				status = BoltCheckingObj.Check (dfshearForce, 0, 0, 0) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
				if (dfAxialForce > 0 && !Utils.Equals (dfAxialForce, 0))
				{
					if (status == eJointStatus.JointStatus_OK )
						status = BoltCheckingObj.BoltStrengthVerificationAtCombinedForces (dfAxialForce, dfshearForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
					else 
						BoltCheckingObj.BoltStrengthVerificationAtCombinedForces (dfAxialForce, dfshearForce);
				}

				if (status != eJointStatus.JointStatus_OK)
				{
					double dfTempBoldDiameter = m_dfBoltDiameter;
					// Looks up the size after the current one and stores it in the pattern, the
					// joint parameter and the field. The next attempt therefore rebuilds with it.
					BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter (sBoltStandard, sBoltGarnitur, sBoltMaterial, dfTempBoldDiameter, out bFound); 
					m_joint.SetJointParam (BoltPattern.BoltDiameter, "BoltsDiameter");
					m_dfBoltDiameter = BoltPattern.BoltDiameter;
				}
			}

			// All sizes failed. Restore the starting diameter and row count, then check again so
			// the report shows the original design.
			if (status != eJointStatus.JointStatus_OK)
			{
				m_joint.SetJointParam (dfBoldDiameter, "BoltsDiameter");
				m_dfBoltDiameter = dfBoldDiameter;
				m_joint.SetJointParam (iNumberBoldsPerLine, "NoLinesGr1");
				BoltPattern.BoltDiameter = m_dfBoltDiameter;
				getBoltPattern (out BoltPattern, false);

				LocalReport.AddChapter (Prompts.Instance ["JCheck_BoltChecking"]);
				LocalReport.ConnectionCapacity.resetValues ();
				BoltStrengthCheck BoltCheckingObj = new BoltStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, BoltPattern, arrBoltMinFu, arrMaterialThickness, false, 0);
				BoltCheckingObj.BoltVerticalTopOffset[0] = 0;
				BoltCheckingObj.UsedForChecking = false;
				BoltCheckingObj.ThreadCondition = m_BoltThreadCondition;
				BoltCheckingObj.BoltStandard = sBoltStandard;
				BoltCheckingObj.NumberOfIdenticalConnObjs = 1;
				if (dfAxialForce < 0 || Utils.Equals (dfAxialForce, 0))
					BoltCheckingObj.OnlyShearForceExists = true;
				BoltCheckingObj.SecBeamWidth = ((IBeam) Joint.InputObjects[nSide]).getProfType().getGeometricalData (eProfCommonData.cDnominalWidth);
				status = BoltCheckingObj.Check (dfshearForce, 0, 0, 0) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
				if (dfAxialForce > 0 && !Utils.Equals (dfAxialForce, 0))
				{
					if (status == eJointStatus.JointStatus_OK )
						status = BoltCheckingObj.BoltStrengthVerificationAtCombinedForces (dfAxialForce, dfshearForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
					else 
						BoltCheckingObj.BoltStrengthVerificationAtCombinedForces (dfAxialForce, dfshearForce);
				}
			}
			else
			{
				m_dfBoltDiameter = BoltPattern.BoltDiameter;
				m_joint.SetJointParam (m_dfBoltDiameter, "BoltsDiameter");
			} 

			// Copies the capacities of the last attempt. Then it adds a chapter and overwrites it
			// with the last local chapter, so the report shows only the final attempt.
			Report.ConnectionCapacity.setNecessaryValuesFrom (LocalReport.ConnectionCapacity);
			Report.AddChapter (Prompts.Instance["JCheck_BoltChecking"]);
			Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];
			return status;
		}

		/// <summary>
		/// Raises m_dfPlateThickness by 1 (metric) or 1.5875 (otherwise) after each failure, for at
		/// most 10 attempts. Example, metric: start 10, passes at 12, so "PlateThickness" is 12 and
		/// the redo flag is set. If 10 through 19 all fail, 10 is restored.
		/// </summary>
		private eJointStatus presizePlate4Beam_BeamSituation (JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;
			double dfOriginalPlateThickness = m_dfPlateThickness;
			double dfPlateWeldLength;
			double dfShearForce = m_dfV_proj[nTorsorsIndex];
			IProfType beamProfType;
			if (nSide == 0)
			{
				dfPlateWeldLength = getMainBeamFaceThickness (0, 1);
				beamProfType = ((IBeam) Joint.InputObjects[1]).getProfType ();
			}
			else
			{
				dfPlateWeldLength = getMainBeamFaceThickness (1, 0);
				beamProfType = ((IBeam) Joint.InputObjects[0]).getProfType ();
			}
			double dfBeamWidth = beamProfType.getGeometricalData (eProfCommonData.cDnominalDepth);

			JointDesignReport LocalReport = new JointDesignReport (new UnitsManager (m_joint.Units));
			LocalReport.Name = Prompts.Instance ["CurrentReport"];
			// The cap of 10 attempts bounds the search when no thickness passes.
			for (int i = 0 ; status != eJointStatus.JointStatus_OK && i < 10 ; i ++)			// Do this until the situation is correct
			{
				LocalReport.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
				LocalReport.ConnectionCapacity.resetValues ();
				EndPlateStrengthCheck PlateCheckObj;
				if (nSide == 0)
				{
					PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfPlateWeldLength, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial0, dfBeamWidth);
				}
				else
				{
					PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfPlateWeldLength, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial1, dfBeamWidth);
				}
				status = PlateCheckObj.Check (dfShearForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
				if (status != eJointStatus.JointStatus_OK)
				{
					if (m_DesignSystem == DesignSystem.Metric)
						m_dfPlateThickness += 1;
					else
						m_dfPlateThickness += 1.5875;
				}
			}
			// Restores both the joint parameter and the field. The final check then reports the
			// starting thickness.
			if (status != eJointStatus.JointStatus_OK)
			{
				m_joint.SetJointParam (dfOriginalPlateThickness, "PlateThickness");
				m_dfPlateThickness = dfOriginalPlateThickness;
				LocalReport.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
				LocalReport.ConnectionCapacity.resetValues ();
				EndPlateStrengthCheck PlateCheckObj;
				if (nSide == 0)
				{
					PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfPlateWeldLength, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial0, dfBeamWidth);
				}
				else
				{
					PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfPlateWeldLength, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial1, dfBeamWidth);
				}
				status = PlateCheckObj.Check (dfShearForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}
			else
			{
				m_joint.SetJointParam (m_dfPlateThickness, "PlateThickness");
				// A new thickness changes the inputs of the bolt and weld checks already done in
				// this pass. The flag makes the caller run the whole pass again.
				if (!Utils.Equals (m_dfPlateThickness, dfOriginalPlateThickness))
					m_bRedoAllChecking = true;
			}
			
			Report.ConnectionCapacity.setNecessaryValuesFrom (LocalReport.ConnectionCapacity);
			Report.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
			Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];
			return status;
		}

		/// <summary>
		/// Presizes both welds on one side. Each thickness starts at the larger of its stored value
		/// and a size estimated from V. Then up to 10 checks follow, and each failure adds one step
		/// to one of the two welds. The load passed to Check is the resultant of raw P and V.
		/// </summary>
		private eJointStatus presizeWeld4Beam_BeamSituation (JointDesignReport Report, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			double dfWeldThickness;
			double dfWeldThicknessAtWeb = (double) Utils.getJointParameter (m_joint, "WeldThickAtWeb", Utils.getDefaultDBL ("C800_Thickness"));
			double dfWeldThicknessAtFlange = (double) Utils.getJointParameter (m_joint, "WeldThickAtFlange", Utils.getDefaultDBL ("C800_Thickness"));
			double dfOriginalWeldThicknessAtWeb = dfWeldThicknessAtWeb;
			double dfOriginalWeldThicknessAtFlange = dfWeldThicknessAtFlange;
			double dfWeldLengthOnFlange, dfWeldLengthOnWeb;
			getWeldLengths4Presize (out dfWeldLengthOnFlange, out dfWeldLengthOnWeb, nSide);

			// Despite its name, this holds the resultant force sqrt(P² + V²) given to
			// WeldChecking.Check, not a thickness.
			dfWeldThickness = System.Math.Pow (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex] + m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex], 0.5);
			// Holds the raw shear V of this load case. It is used only in the starting weld-size
			// estimate.
			double dfEC3Thickness =  m_dfV[nTorsorsIndex];
			int iNumberOfWeldAreasPerBeam = 1;
			double [] adfThicknesses = new double [2] {0, 0};
			double [] dfMinVerificationsUtimateStress = new double [2] {0, 0};
			adfThicknesses[0] = m_dfPlateThickness;
			adfThicknesses[1] = ((IBeam) Joint.InputObjects[nSide]).getProfType().getGeometricalData (eProfCommonData.cDweb);

			if (nSide == 0)
			{
				dfMinVerificationsUtimateStress[0] = m_PlateMaterial0.Fu;
				dfMinVerificationsUtimateStress[1] = m_BeamMaterial0.Fu;
			}
			else
			{
				dfMinVerificationsUtimateStress[0] = m_PlateMaterial1.Fu;
				dfMinVerificationsUtimateStress[1] = m_BeamMaterial1.Fu;
			}

			double dfWeldSize = 0;
			double dfSafetyWeldSize;
			if (m_NAStandard == NAStandard.LRFD)
			{
				dfSafetyWeldSize = 0.75;
				// This sets an initial weld size from the shear V alone before iterating. Math.Cos
				// takes radians, so 45° is passed as π/4. A longer web weld length gives a smaller
				// starting size.
				dfWeldSize = dfEC3Thickness / (dfSafetyWeldSize * iNumberOfWeldAreasPerBeam * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dfWeldLengthOnWeb);
			}
			else
			{
				// ASD divides the capacity term by 2.0. Example: V 100, FEXX 480, web length 200
				// gives 100 / (0.6·480·0.7071·200/2), about 0.0049.
				double m_dfWeldSafetyFactor = 2.0;
				dfWeldSize = dfEC3Thickness / (iNumberOfWeldAreasPerBeam * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dfWeldLengthOnWeb / m_dfWeldSafetyFactor);
			}
			// The estimate can only raise the starting thicknesses, never lower the stored ones.
			if (dfWeldThicknessAtWeb < dfWeldSize)
				dfWeldThicknessAtWeb = dfWeldSize;
			if (dfWeldThicknessAtFlange < dfWeldSize)
				dfWeldThicknessAtFlange = dfWeldSize;

			int iNumberOfIterations = 0;
			JointDesignReport LocalReport = new JointDesignReport (new UnitsManager (m_joint.Units));
			LocalReport.Name = Prompts.Instance ["CurrentReport"];
			for ( ; status != eJointStatus.JointStatus_OK && iNumberOfIterations < 10 ; iNumberOfIterations ++)
			{
				LocalReport.AddChapter (Prompts.Instance["JCheck_WeldChecking"]);
				LocalReport.ConnectionCapacity.resetValues (); 
				WeldStrengthCheck WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfWeldThicknessAtWeb, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, dfMinVerificationsUtimateStress, true);
				WeldChecking.WeldLengthAdditional = dfWeldLengthOnFlange;
				WeldChecking.WeldThicknessAdditional = dfWeldThicknessAtFlange;
				WeldChecking.doCheckMaxWeldSize = false;
				WeldChecking.StrengthCheck1Obj = true;
				status = WeldChecking.Check (dfWeldThickness) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;

				if (status != eJointStatus.JointStatus_OK)
				{
					// On odd-numbered attempts, and only when there is a flange weld length, the
					// flange weld grows. Otherwise the web weld grows. Example: attempt 0 fails
					// and the web gains a step; attempt 1 fails and the flange gains a step.
					if (iNumberOfIterations % 2 == 1 && dfWeldLengthOnFlange > 0 && !Utils.Equals (dfWeldLengthOnFlange, 0))
					{
						if (m_DesignSystem == DesignSystem.Metric)
							dfWeldThicknessAtFlange += 1;
						else
							dfWeldThicknessAtFlange += 1.5875;
					}
					else
					{
						if (m_DesignSystem == DesignSystem.Metric)
							dfWeldThicknessAtWeb += 1;
						else
							dfWeldThicknessAtWeb += 1.5875;
					}
				}
			}
			// No combination passed. The stored web and flange thicknesses are put back, and the
			// web weld is checked again at its starting size for the report.
			if (status != eJointStatus.JointStatus_OK)
			{
				m_joint.SetJointParam (dfOriginalWeldThicknessAtWeb, "WeldThickAtWeb");
				m_joint.SetJointParam (dfOriginalWeldThicknessAtFlange, "WeldThickAtFlange");
				LocalReport.AddChapter (Prompts.Instance["JCheck_WeldChecking"]);
				LocalReport.ConnectionCapacity.resetValues (); 
				WeldStrengthCheck WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfOriginalWeldThicknessAtWeb, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, dfMinVerificationsUtimateStress, true);
				WeldChecking.WeldLengthAdditional = dfWeldLengthOnFlange;
				WeldChecking.WeldThicknessAdditional = dfWeldThicknessAtFlange;
				WeldChecking.doCheckMaxWeldSize = false;
				WeldChecking.StrengthCheck1Obj = true;
				status = WeldChecking.Check (dfWeldThickness) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}
			else
			{
				// Stores both thicknesses that passed.
				m_joint.SetJointParam (dfWeldThicknessAtWeb, "WeldThickAtWeb");
				m_joint.SetJointParam (dfWeldThicknessAtFlange, "WeldThickAtFlange");
			}
			
			Report.ConnectionCapacity.setNecessaryValuesFrom (LocalReport.ConnectionCapacity);
			Report.AddChapter (Prompts.Instance["JCheck_WeldChecking"]);
			Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];
			return status;
		}
	
		#endregion
		#region Methods - ColumnFlange_BeamSituation

		/// <summary>
		/// Column-flange check. The bending lengths are recomputed for each load case from the
		/// fixed bolt pattern. Each side then gets a bolt, a plate, a web-weld and a flange-weld
		/// check. This path runs no profile or axial-load check, and the status stays ProblemsFound
		/// once any check fails.
		/// </summary>
		private eJointStatus checkJoint4ColumnFlange_BeamSituation ()
		{
			eJointStatus status = eJointStatus.JointStatus_OK;
			bool bShowLoadCaseName;
			setDefaultValues (true, out bShowLoadCaseName);

			JointDesignReport Report = new JointDesignReport (new UnitsManager (m_joint.Units));
			Report.Name = Prompts.Instance ["FrontPlateSplice_ReportTitle"];

			setInputBeamData (Report);
			try
			{
				AddJointPicture (Report);
			}
			catch (Exception)
			{}

			RectangularBoltPattern BoltPattern;
			getBoltPattern (out BoltPattern, false);

			for(int j = 0 ; j < m_sCaseName.Length ; j ++)
			{ 
				// Both sides' lengths depend on the sign of this case's moment, so they are
				// computed before the side loop.
				m_dfPlateBendingLength0 = getPlateBendingLength (BoltPattern, 0, j);
				m_dfPlateBendingLength1 = getPlateBendingLength (BoltPattern, 1, j);

				if (bShowLoadCaseName)
					Report.AddChapter (GenericString.Format (Prompts.Instance ["LoadingCaseName"], m_sCaseName[j]));

				for(int i = 0 ; i < 2 ; i ++)
				{
					if (i == 1)
						Report.AddChapter (Prompts.Instance ["LEFT_SideCheck_Title"]);
					else
						Report.AddChapter (Prompts.Instance ["RIGHT_SideCheck_Title"]);

					//Check bolts
					if (checkBolts4ColumnFlange_BeamSituation (Report, BoltPattern, i, j) == eJointStatus.JointStatus_ProblemsFound)
						status = eJointStatus.JointStatus_ProblemsFound;

					//Check plate
					if (checkPlate4ColumnFlange_BeamSituation (Report, BoltPattern, i, j) == eJointStatus.JointStatus_ProblemsFound)
						status = eJointStatus.JointStatus_ProblemsFound;

					//Check weld on web
					if (checkWeld4ColumnFlange_BeamSituation (Report, true, i, j) == eJointStatus.JointStatus_ProblemsFound)
						status = eJointStatus.JointStatus_ProblemsFound;

					//Check weld on flange
					if (checkWeld4ColumnFlange_BeamSituation (Report, false, i, j) == eJointStatus.JointStatus_ProblemsFound)
						status = eJointStatus.JointStatus_ProblemsFound;
				}
			}

			//Add Connection Capacity
			Utils.SetParametersConnectionCapacity (m_joint, this, Report);
			setConnectionCappacity (Report);

			Report.SetSupportMathMl (true);
			Report.GenerateShortReport (m_joint.GetModuleOutputFileName(this) + ".txt");
			if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
				Report.GenerateDetailedRTFReport (m_joint.GetModuleOutputFileName(this) + ".rtf");
			else
				Report.GenerateDetailedReport (m_joint.GetModuleOutputFileName(this) + ".html");

			return status;
		}

		/// <summary>
		/// Moment end-plate bolt check with two clamped thicknesses, both equal to the plate.
		/// computeBoltData4ColumnFlange_BeamSituation supplies the lever distance and the moment
		/// and shear bolt counts. The loads are this case's M, projected P and projected V.
		/// </summary>
		private eJointStatus checkBolts4ColumnFlange_BeamSituation (JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			eJointStatus status;
			double [] adfMaterialThickness = new double [2];
			adfMaterialThickness[0] = m_dfPlateThickness; 
			adfMaterialThickness[1] = m_dfPlateThickness;

			double dfBoltFlangeDist;
			int iNumberOfMomentCapableBolts, iNumberOfShearCapableBolts;
			computeBoltData4ColumnFlange_BeamSituation (BoltPattern, out dfBoltFlangeDist, out iNumberOfMomentCapableBolts, out iNumberOfShearCapableBolts);
			
			Report.AddChapter (Prompts.Instance ["JCheck_BoltChecking"]);
			BoltStrengthCheck_MomentEndPlate BoltCheckingObj = new BoltStrengthCheck_MomentEndPlate (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, adfMaterialThickness, dfBoltFlangeDist, iNumberOfMomentCapableBolts, iNumberOfShearCapableBolts, m_dfBoltFlangeDist, false);
			BoltCheckingObj.BoltStandard = (string) Utils.getJointParameter (m_joint, "BoltsStandard", Utils.getDefaultSTR ("C401_Norm"));
			BoltCheckingObj.SecBeamWidth = ((IBeam) Joint.InputObjects[nSide]).getProfType ().getGeometricalData (eProfCommonData.cDnominalWidth);
			status = BoltCheckingObj.Check (m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			return status;
		}

		/// <summary>
		/// Side 0 uses the face thickness of beam 1 seen from beam 0 and the depth of beam 1. Side
		/// 1 swaps both. The load is the flange force from
		/// computePlateForcesColumnFlange_BeamSituation, and the side's bending length is applied.
		/// </summary>
		private eJointStatus checkPlate4ColumnFlange_BeamSituation (JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;
			IProfType BeamProfType;
			double dfMainBeamThickness;

			if (nSide == 0)
			{
				dfMainBeamThickness = getMainBeamFaceThickness (1, 0);
				BeamProfType = ((IBeam) Joint.InputObjects[1]).getProfType ();
			}
			else
			{
				dfMainBeamThickness = getMainBeamFaceThickness (0, 1);
				BeamProfType = ((IBeam) Joint.InputObjects[0]).getProfType ();
			}
			double dfBeamWidth = BeamProfType.getGeometricalData (eProfCommonData.cDnominalDepth);

			Report.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
			EndPlateStrengthCheck PlateCheckObj;
			double dfShearForce = computePlateForcesColumnFlange_BeamSituation (nSide, nTorsorsIndex);
			if (nSide == 0)
			{
				PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial0, dfBeamWidth);
				PlateCheckObj.ColumnSituation = true;
				PlateCheckObj.PlateBendingLength = m_dfPlateBendingLength0;
				status = PlateCheckObj.Check (dfShearForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}
			else
			{
				PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial1, dfBeamWidth);
				PlateCheckObj.ColumnSituation = true;
				PlateCheckObj.PlateBendingLength = m_dfPlateBendingLength1;
				status = PlateCheckObj.Check (dfShearForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}
			
			return status;
		}

		/// <summary>
		/// Checks either the web weld or the flange weld of one side. The second joined thickness
		/// is the beam's cDweb or flange value to match, and the chapter title says which weld it
		/// is.
		/// </summary>
		private eJointStatus checkWeld4ColumnFlange_BeamSituation (JointDesignReport Report, bool bCheckWeldOnWeb, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			double dfWeldThicknessAtWeb = (double) Utils.getJointParameter (m_joint, "WeldThickAtWeb", Utils.getDefaultDBL ("C800_Thickness"));
			double dfWeldThicknessAtFlange = (double) Utils.getJointParameter (m_joint, "WeldThickAtFlange", Utils.getDefaultDBL ("C800_Thickness"));
			int iNumberOfWeldAreasPerBeam = 1;
			double [] adfThicknesses = new double [2] {0, 0};
			double [] adfMinVerificationsUtimateStress = new double [2] {0, 0};
			adfThicknesses[0] = m_dfPlateThickness;
			if (bCheckWeldOnWeb)
				adfThicknesses[1] = ((IBeam) Joint.InputObjects[nSide]).getProfType().getGeometricalData (eProfCommonData.cDweb);
			else
				adfThicknesses[1] = ((IBeam) Joint.InputObjects[nSide]).getProfType().getGeometricalData (eProfCommonData.cTflange) ;
			
			if (nSide == 0)
			{
				adfMinVerificationsUtimateStress[0] = m_PlateMaterial0.Fu;
				adfMinVerificationsUtimateStress[1] = m_BeamMaterial0.Fu;
			}
			else
			{
				adfMinVerificationsUtimateStress[0] = m_PlateMaterial1.Fu;
				adfMinVerificationsUtimateStress[1] = m_BeamMaterial1.Fu;
			}
			
			if (bCheckWeldOnWeb)
				Report.AddChapter (Prompts.Instance ["JCheck_WeldCheckingOnWeb"]);
			else 
				Report.AddChapter (Prompts.Instance ["JCheck_WeldCheckingOnFlange"]);
			
			double dfWeldLengthOnFlange, dfWeldLengthOnWeb;
			// The out values arrive in swapped order, so dfWeldLengthOnFlange holds the web length
			// here and dfWeldLengthOnWeb the flange length. The web check below therefore receives
			// the web length.
			getWeldLengths4Presize (out dfWeldLengthOnWeb, out dfWeldLengthOnFlange, nSide);	
			WeldStrengthCheck WeldChecking;
			if (bCheckWeldOnWeb)
				WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), Report, m_NAStandard, m_DesignSystem, dfWeldLengthOnFlange, dfWeldThicknessAtWeb, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, adfMinVerificationsUtimateStress, true);
			else
				WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), Report, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfWeldThicknessAtFlange, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, adfMinVerificationsUtimateStress, true);
			
			// The same flange force used by the plate check is the load on both welds.
			double dfShearForce = computePlateForcesColumnFlange_BeamSituation (nSide, nTorsorsIndex);
			WeldChecking.doCheckMaxWeldSize = false;
			WeldChecking.StrengthCheck1Obj = true;
			WeldChecking.ColumnFlangeSituation = true;
			status = WeldChecking.Check (dfShearForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			return status;
		}
	
		/// <summary>
		/// Column-flange presize. Each pass rebuilds the bolt pattern from parameters, replacing
		/// the one passed in. It repeats while a plate presize changed the thickness.
		/// </summary>
		private eJointStatus presizeJoint4ColumnFlange_BeamSituation (RectangularBoltPattern BoltPattern, bool bShowLoadCaseName)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;
			m_bRedoAllChecking = false;

			do
			{
				m_bRedoAllChecking = false;
				status = eJointStatus.JointStatus_OK;

				JointDesignReport Report = new JointDesignReport (new UnitsManager (m_joint.Units));
				Report.Name = Prompts.Instance ["FrontPlateSplice_ReportTitle"];

				setInputBeamData (Report);
				try
				{
					AddJointPicture (Report);
				}
				catch (Exception)
				{}

				getBoltPattern (out BoltPattern, false);

				for(int j = 0 ; j < m_sCaseName.Length ; j ++)
				{ 
					if (bShowLoadCaseName)
						Report.AddChapter (GenericString.Format (Prompts.Instance ["LoadingCaseName"], m_sCaseName[j]));

					for(int i = 0 ; i < 2 ; i ++)
					{
						if (i == 1)
							Report.AddChapter (Prompts.Instance ["LEFT_SideCheck_Title"]);
						else
							Report.AddChapter (Prompts.Instance ["RIGHT_SideCheck_Title"]);

						//Presize bolts
						if (presizeBolts4ColumnFlange_BeamSituation (Report, ref BoltPattern, i, j) == eJointStatus.JointStatus_ProblemsFound)
							status = eJointStatus.JointStatus_ProblemsFound;

						// Recomputed after bolt presize, because a new diameter rebuilds the
						// pattern the lengths are read from.
						m_dfPlateBendingLength0 = getPlateBendingLength (BoltPattern, 0, j);
						m_dfPlateBendingLength1 = getPlateBendingLength (BoltPattern, 1, j);

						//Presize plate
						if (presizePlate4ColumnFlange_BeamSituation (Report, BoltPattern, i, j) == eJointStatus.JointStatus_ProblemsFound)
							status = eJointStatus.JointStatus_ProblemsFound;

						//Presize weld on web
						if (presizeWeld4ColumnFlange_BeamSituation (Report, true, i, j) == eJointStatus.JointStatus_ProblemsFound)
							status = eJointStatus.JointStatus_ProblemsFound;

						//Presize weld on flange
						if (presizeWeld4ColumnFlange_BeamSituation (Report, false, i, j) == eJointStatus.JointStatus_ProblemsFound)
							status = eJointStatus.JointStatus_ProblemsFound;
					}
				}

				//Add Connection Capacity
				Utils.SetParametersConnectionCapacity (m_joint, this, Report);
				setConnectionCappacity (Report);

				Report.SetSupportMathMl (true);
				Report.GenerateShortReport (m_joint.GetModuleOutputFileName(this) + ".txt");
				if	(m_DetailedReportFormat == eDetailedReportFormat.RTF)
					Report.GenerateDetailedRTFReport (m_joint.GetModuleOutputFileName(this) + ".rtf");
				else
					Report.GenerateDetailedReport (m_joint.GetModuleOutputFileName(this) + ".html");
			}
			while (m_bRedoAllChecking);
			
			return status;
		}

		/// <summary>
		/// Same diameter search and fallback as the beam-to-beam bolt presize, but with the moment
		/// end-plate check. The lever distance and bolt counts are computed once from the incoming
		/// pattern, before the loop.
		/// </summary>
		private eJointStatus presizeBolts4ColumnFlange_BeamSituation (JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_ProblemsFound;

			int iNumberBoldsPerLine = (int) Utils.getJointParameter (m_joint, "NoLinesGr1", 2);
			double dfBoldDiameter = m_dfBoltDiameter;
			string sBoltStandard = (string) Utils.getJointParameter (m_joint, "BoltsStandard", Utils.getDefaultSTR ("C401_Norm"));
			string sBoltGarnitur = (string) Utils.getJointParameter (m_joint, "BoltsSet", Utils.getDefaultSTR ("C401_Garnitur"));
			string sBoltMaterial = (string) Utils.getJointParameter (m_joint, "BoltsMaterial", Utils.getDefaultSTR ("C401_Material"));
			bool bFound = true;
			double [] adfMaterialThickness = new double [2];
			adfMaterialThickness[0] = m_dfPlateThickness; 
			adfMaterialThickness[1] = m_dfPlateThickness;

			double dfBeamWidth = ((IBeam) Joint.InputObjects[nSide]).getProfType ().getGeometricalData (eProfCommonData.cDnominalWidth);
			double dfBoltFlangeDist;
			int iNumberOfMomentCapableBolts, iNumberOfShearCapableBolts;
			computeBoltData4ColumnFlange_BeamSituation (BoltPattern, out dfBoltFlangeDist, out iNumberOfMomentCapableBolts, out iNumberOfShearCapableBolts);

			JointDesignReport LocalReport = new JointDesignReport (new UnitsManager (m_joint.Units));
			LocalReport.Name = Prompts.Instance ["CurrentReport"];
			while (status != eJointStatus.JointStatus_OK && bFound != false)
			{
				getBoltPattern (out BoltPattern, false);
				LocalReport.AddChapter (Prompts.Instance ["JCheck_BoltChecking"]);
				LocalReport.ConnectionCapacity.resetValues ();
				BoltStrengthCheck_MomentEndPlate BoltCheckingObj = new BoltStrengthCheck_MomentEndPlate (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, BoltPattern, adfMaterialThickness, dfBoltFlangeDist, iNumberOfMomentCapableBolts, iNumberOfShearCapableBolts, m_dfBoltFlangeDist, false);
				BoltCheckingObj.BoltStandard = (string) Utils.getJointParameter (m_joint, "BoltsStandard", Utils.getDefaultSTR ("C401_Norm"));
				BoltCheckingObj.SecBeamWidth = dfBeamWidth;
				status = BoltCheckingObj.Check (m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;

				if (status != eJointStatus.JointStatus_OK)
				{
					double dfTempBoldDiameter = m_dfBoltDiameter;
					BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter (sBoltStandard, sBoltGarnitur, sBoltMaterial, dfTempBoldDiameter, out bFound); 
					m_joint.SetJointParam (BoltPattern.BoltDiameter, "BoltsDiameter");
					m_dfBoltDiameter = BoltPattern.BoltDiameter;
				}
			}

			if (status != eJointStatus.JointStatus_OK)
			{
				m_joint.SetJointParam (dfBoldDiameter, "BoltsDiameter");
				m_dfBoltDiameter = dfBoldDiameter;
				m_joint.SetJointParam (iNumberBoldsPerLine, "NoLinesGr1");
				BoltPattern.BoltDiameter = m_dfBoltDiameter;
				getBoltPattern (out BoltPattern, false);
				LocalReport.AddChapter (Prompts.Instance ["JCheck_BoltChecking"]);
				LocalReport.ConnectionCapacity.resetValues ();
				BoltStrengthCheck_MomentEndPlate BoltCheckingObj = new BoltStrengthCheck_MomentEndPlate (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, BoltPattern, adfMaterialThickness, dfBoltFlangeDist, iNumberOfMomentCapableBolts, iNumberOfShearCapableBolts, m_dfBoltFlangeDist, false);
				BoltCheckingObj.BoltStandard = (string) Utils.getJointParameter (m_joint, "BoltsStandard", Utils.getDefaultSTR ("C401_Norm"));
				BoltCheckingObj.SecBeamWidth = dfBeamWidth;
				status = BoltCheckingObj.Check (m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}
			else
			{
				m_dfBoltDiameter = BoltPattern.BoltDiameter;
				m_joint.SetJointParam (m_dfBoltDiameter, "BoltsDiameter");
			} 

			Report.ConnectionCapacity.setNecessaryValuesFrom (LocalReport.ConnectionCapacity);
			Report.AddChapter (Prompts.Instance["JCheck_BoltChecking"]);
			Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];
			return status;
		}

		/// <summary>
		/// Same thickness stepping, 10-attempt cap and redo rule as the beam-to-beam plate presize.
		/// Here the load is the flange force and the side's bending length is applied.
		/// </summary>
		private eJointStatus presizePlate4ColumnFlange_BeamSituation (JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			double dfOriginalPlateThickness = m_dfPlateThickness;
			double dfPlateWeldLength;
			IProfType BeamProfType;
			Material PlateMaterial;

			// Computed once, because the flange force does not depend on plate thickness.
			double dfPlateForce = computePlateForcesColumnFlange_BeamSituation (nSide, nTorsorsIndex);
			if (nSide == 0)
			{
				PlateMaterial = m_PlateMaterial0;
				BeamProfType = ((IBeam) Joint.InputObjects[1]).getProfType ();
				dfPlateWeldLength = getMainBeamFaceThickness (1, 0);
			}
			else
			{
				PlateMaterial = m_PlateMaterial1;
				BeamProfType = ((IBeam) Joint.InputObjects[0]).getProfType ();
				dfPlateWeldLength = getMainBeamFaceThickness (0, 1);
			}
			double dfBeamWidth = BeamProfType.getGeometricalData (eProfCommonData.cDnominalDepth);

			JointDesignReport LocalReport = new JointDesignReport (new UnitsManager (m_joint.Units));
			LocalReport.Name = Prompts.Instance ["CurrentReport"];
			for (int i = 0 ; status != eJointStatus.JointStatus_OK && i < 10 ; i ++)			// Do this until the situation is correct
			{
				LocalReport.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
				LocalReport.ConnectionCapacity.resetValues ();
				EndPlateStrengthCheck PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfPlateWeldLength, m_dfPlateHeight, m_dfPlateWidth, PlateMaterial, dfBeamWidth);
				PlateCheckObj.ColumnSituation = true;
				if	(nSide == 0)
					PlateCheckObj.PlateBendingLength = m_dfPlateBendingLength0;
				else
					PlateCheckObj.PlateBendingLength = m_dfPlateBendingLength1;
				status = PlateCheckObj.Check (dfPlateForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
				if (status != eJointStatus.JointStatus_OK)
				{
					if (m_DesignSystem == DesignSystem.Metric)
						m_dfPlateThickness += 1;
					else
						m_dfPlateThickness += 1.5875;
				}
			}
			if (status != eJointStatus.JointStatus_OK)
			{
				m_joint.SetJointParam (dfOriginalPlateThickness, "PlateThickness");
				m_dfPlateThickness = dfOriginalPlateThickness;
				LocalReport.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
				LocalReport.ConnectionCapacity.resetValues ();
				EndPlateStrengthCheck PlateCheckObj = new EndPlateStrengthCheck (new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dfPlateWeldLength, m_dfPlateHeight, m_dfPlateWidth, PlateMaterial, dfBeamWidth);
				PlateCheckObj.ColumnSituation = true;
				if	(nSide == 0)
					PlateCheckObj.PlateBendingLength = m_dfPlateBendingLength0;
				else
					PlateCheckObj.PlateBendingLength = m_dfPlateBendingLength1;
				status = PlateCheckObj.Check (dfPlateForce) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}
			else
			{
				m_joint.SetJointParam (m_dfPlateThickness, "PlateThickness");
				if (!Utils.Equals (m_dfPlateThickness, dfOriginalPlateThickness))
					m_bRedoAllChecking = true;
			}
			
			Report.ConnectionCapacity.setNecessaryValuesFrom (LocalReport.ConnectionCapacity);
			Report.AddChapter (Prompts.Instance["JCheck_PlateChecking"]);
			Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];
			return status;

		}
		
		/// <summary>
		/// Presizes only the web weld or only the flange weld, by the same 10-attempt stepping. The
		/// starting estimate uses projected V. On failure only the parameter of the weld being
		/// sized is restored.
		/// </summary>
		private eJointStatus presizeWeld4ColumnFlange_BeamSituation (JointDesignReport Report, bool bCheckWeldOnWeb, int nSide, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.JointStatus_NotAvailable;

			double dfWeldThickness;
			double dfWeldThicknessAtWeb = (double) Utils.getJointParameter (m_joint, "WeldThickAtWeb", Utils.getDefaultDBL ("C800_Thickness"));
			double dfWeldThicknessAtFlange = (double) Utils.getJointParameter (m_joint, "WeldThickAtFlange", Utils.getDefaultDBL ("C800_Thickness"));
			double dfOriginalWeldThicknessAtWeb = dfWeldThicknessAtWeb;
			double dfOriginalWeldThicknessAtFlange = dfWeldThicknessAtFlange;

			// Despite its name, this holds the flange force used as the weld load.
			dfWeldThickness = computePlateForcesColumnFlange_BeamSituation (nSide, nTorsorsIndex);
			double dfWeldLengthOnFlange, dfWeldLengthOnWeb;
			getWeldLengths4Presize (out dfWeldLengthOnFlange, out dfWeldLengthOnWeb, nSide);

			int iNumberOfWeldAreasPerBeam = 1;
			double [] adfThicknesses = new double [2] {0, 0};
			double [] adfMinVerificationsUtimateStress = new double [2] {0, 0};
			adfThicknesses[0] = m_dfPlateThickness;
			if (bCheckWeldOnWeb)
			{
				adfThicknesses[1] = ((IBeam) Joint.InputObjects[nSide]).getProfType ().getGeometricalData (eProfCommonData.cDweb);
				if (nSide == 0)
				{
					adfMinVerificationsUtimateStress[0] = m_PlateMaterial0.Fu;
					adfMinVerificationsUtimateStress[1] = m_BeamMaterial0.Fu;
				}
				else
				{
					adfMinVerificationsUtimateStress[0] = m_PlateMaterial1.Fu;
					adfMinVerificationsUtimateStress[1] = m_BeamMaterial1.Fu;
				}
			}
			else
			{
				adfThicknesses[1] = ((IBeam) Joint.InputObjects[nSide]).getProfType ().getGeometricalData (eProfCommonData.cTflange); 
				if (nSide == 0)
				{
					adfMinVerificationsUtimateStress[0] = m_PlateMaterial0.Fu;
					adfMinVerificationsUtimateStress[1] = m_BeamMaterial0.Fu;
				}
				else
				{
					adfMinVerificationsUtimateStress[0] = m_PlateMaterial1.Fu;
					adfMinVerificationsUtimateStress[1] = m_BeamMaterial1.Fu;
				}
			}

			double dfWeldSize = 0;
			double dfSafetyWeldSize;
			if (m_NAStandard == NAStandard.LRFD)
			{
				dfSafetyWeldSize = 0.75;
				dfWeldSize = m_dfV_proj[nTorsorsIndex] / (dfSafetyWeldSize * iNumberOfWeldAreasPerBeam * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dfWeldLengthOnWeb);
			}
			else
			{
				double m_dfWeldSafetyFactor = 2.0;
				dfWeldSize = m_dfV_proj[nTorsorsIndex] / (iNumberOfWeldAreasPerBeam * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dfWeldLengthOnWeb / m_dfWeldSafetyFactor);
			}
			if (dfWeldThicknessAtWeb < dfWeldSize)
				dfWeldThicknessAtWeb = dfWeldSize;
			if (dfWeldThicknessAtFlange < dfWeldSize)
				dfWeldThicknessAtFlange = dfWeldSize;

			int iNumberOfIterations = 0;
			JointDesignReport LocalReport = new JointDesignReport (new UnitsManager (m_joint.Units));
			LocalReport.Name = Prompts.Instance ["CurrentReport"];
			for ( ; status != eJointStatus.JointStatus_OK && iNumberOfIterations < 10 ; iNumberOfIterations ++)
			{
				LocalReport.ConnectionCapacity.resetValues (); 
				WeldStrengthCheck WeldChecking;
				if (bCheckWeldOnWeb)
				{
					LocalReport.AddChapter (Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
					WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfWeldThicknessAtWeb, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, adfMinVerificationsUtimateStress, true);
				}
				else
				{
					LocalReport.AddChapter (Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
					WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dfWeldLengthOnFlange, dfWeldThicknessAtFlange, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, adfMinVerificationsUtimateStress, true);
				}
				WeldChecking.doCheckMaxWeldSize = false;
				WeldChecking.StrengthCheck1Obj = true;
				WeldChecking.ColumnFlangeSituation = true;
				status = WeldChecking.Check (dfWeldThickness) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;

				if (status != eJointStatus.JointStatus_OK)
				{
					if (!bCheckWeldOnWeb)
					{
						if (m_DesignSystem == DesignSystem.Metric)
							dfWeldThicknessAtFlange += 1;
						else
							dfWeldThicknessAtFlange += 1.5875;
					}
					else
					{
						if (m_DesignSystem == DesignSystem.Metric)
							dfWeldThicknessAtWeb += 1.0;
						else
							dfWeldThicknessAtWeb += 1.5875;
					}
				}
			}
			if (status != eJointStatus.JointStatus_OK)
			{
				if (bCheckWeldOnWeb)
				{
					m_joint.SetJointParam (dfOriginalWeldThicknessAtWeb, "WeldThickAtWeb");
				}
				else
				{
					m_joint.SetJointParam (dfOriginalWeldThicknessAtFlange, "WeldThickAtFlange");
				}
				LocalReport.ConnectionCapacity.resetValues ();
				LocalReport.AddChapter (Prompts.Instance["JCheck_WeldChecking"]);
				WeldStrengthCheck WeldChecking;
				if (bCheckWeldOnWeb)
				{
					LocalReport.AddChapter (Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
					WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfOriginalWeldThicknessAtWeb, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, adfMinVerificationsUtimateStress, true);
				}
				else
				{
					LocalReport.AddChapter (Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
					WeldChecking = new WeldStrengthCheck (NAJoints.FrontPlateSplice, new UnitsManager (m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dfWeldLengthOnFlange, dfOriginalWeldThicknessAtFlange, m_dfFEXX, iNumberOfWeldAreasPerBeam, adfThicknesses, adfMinVerificationsUtimateStress, true);
				}
				WeldChecking.doCheckMaxWeldSize = false;
				WeldChecking.StrengthCheck1Obj = true;
				WeldChecking.ColumnFlangeSituation = true;
				status = WeldChecking.Check (dfWeldThickness) == 0 ? eJointStatus.JointStatus_OK : eJointStatus.JointStatus_ProblemsFound;
			}
			else
			{
				if (bCheckWeldOnWeb)
				{
					m_joint.SetJointParam (dfWeldThicknessAtWeb, "WeldThickAtWeb");
				}
				else
				{
					m_joint.SetJointParam (dfWeldThicknessAtFlange, "WeldThickAtFlange");
				}
			}

			Report.ConnectionCapacity.setNecessaryValuesFrom (LocalReport.ConnectionCapacity);
			if (bCheckWeldOnWeb)
			{
				Report.AddChapter (Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
			}
			else
			{
				Report.AddChapter (Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
			}
			Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];
			return status;
		}
	
		private double computePlateForcesColumnFlange_BeamSituation (int nIndex, int nTorsorsIndex)
		{
			double dfForce = 0;
			double dfWebThickness = (double) ((IBeam) Joint.InputObjects[nIndex]).getProfType ().getGeometricalData (eProfCommonData.cDnominalDepth);
			double dfFlangeThickness = (double) ((IBeam) Joint.InputObjects[nIndex]).getProfType ().getGeometricalData (eProfCommonData.cTflange); 
			double dfDepth = computeBeamHeightAccordingToPlateDir (nIndex);
			double dfTmax = dfFlangeThickness * (dfDepth / dfWebThickness);
			double dfLevelArm = 0;
			string sBeamType = Utils.getBeamType ((IBeam) Joint.InputObjects[nIndex]);
			if (sBeamType != "T" && sBeamType != "W")
				dfLevelArm = dfDepth - (2 * (dfTmax / 2));
			else
				dfLevelArm = dfDepth - (dfTmax / 2);
			
			dfForce = (m_dfM[nTorsorsIndex] * 1000) / dfLevelArm + (m_dfP_proj[nTorsorsIndex] / 2);
			return dfForce;
		}

		/// <summary>
		/// Marks the column-flange situation when bolt rows do not fit within beam 0's height. That
		/// is when the row span, or the span plus the first-row distance, exceeds the height, or
		/// the first-row distance is negative. Example: height 300, first row 40, span 280 gives
		/// 320 &gt; 300. The flag is then set with m_dfBoltFlangeDist = min(40, |300 − 280|/2) =
		/// 10.
		/// </summary>
		void computeJointSituation ()
		{
			m_bColumnFlange_BeamSituation = false;
			RectangularBoltPattern BoltPattern;
			getBoltPattern (out BoltPattern, false);
			double dfBoltDiameter = Utils.getDefaultDBL ("C401_Diameter");
			double dfMainBeamDepth = (double) ((IBeam) Joint.InputObjects[0]).getProfType ().getGeometricalData (eProfCommonData.cDnominalDepth);
			// Edge distance equal to three default bolt diameters, rounded up to a unit-dependent
			// step. It is the fallback for the start distances.
			double dfHeadWidth = Utils.roundValueUp (3 * dfBoltDiameter, Utils.getUnitDependentValue (m_joint, 5, 6.35));
			double dfPlateWidth = dfMainBeamDepth - 2 * dfHeadWidth;

			// Get gauge A
			int nDistBetwBoltLineAndHole = (int) Utils.getJointParameter (m_joint, "DistToPrevBolt", 1);				// 0 = from edge; 1 = previous hole
			int iIsGaugeConcentric = (int) Utils.getJointParameter (m_joint, "CenterGr1", 0);
			int iNumberBoldsPerRowGr1 = (int) Utils.getJointParameter (m_joint, "NoLinesGr1", 2);
			int iNumberBoldsPerRowGr2 = (int) Utils.getJointParameter (m_joint, "NoLinesGr2", 0);
			int iNumberBoldsPerRowGr3 = (int) Utils.getJointParameter (m_joint, "NoLinesGr3", 0);
			double dfVerticalDistFromEdgetoFirstRowGr1 = (double) Utils.getJointParameter (m_joint, "VertStartDistGr1", dfHeadWidth);
			double dfVerticalDistFromEdgetoFirstRowGr2 = (double) Utils.getJointParameter (m_joint, "VertStartDistGr2", dfHeadWidth);
			double dfVerticalDistFromEdgetoFirstRowGr3 = (double) Utils.getJointParameter (m_joint, "VertStartDistGr3", dfHeadWidth);
			double dfVerticalDistBetweenBolts = (double) Utils.getJointParameter (m_joint, "VertIntermDistGr1", dfPlateWidth);
			double dfBeamDepth = computeBeamHeightAccordingToPlateDir (0);

			// With a concentric gauge, the first-row distance becomes the height minus the group 1
			// row span. Example: height 300, 3 rows at 80 gives 300 − 160 = 140.
			if (iIsGaugeConcentric == 1 && iNumberBoldsPerRowGr1 != 0)
				dfVerticalDistFromEdgetoFirstRowGr1 = dfBeamDepth - (iNumberBoldsPerRowGr1 - 1) * dfVerticalDistBetweenBolts;

			double dfDistFromEdgetoFirstRow = 0;
			if (nDistBetwBoltLineAndHole == 1)
			{
				if (iNumberBoldsPerRowGr1 != 0)
					dfDistFromEdgetoFirstRow = dfVerticalDistFromEdgetoFirstRowGr1;
				else if (iNumberBoldsPerRowGr2 != 0)
					dfDistFromEdgetoFirstRow = dfVerticalDistFromEdgetoFirstRowGr2;
				else
					dfDistFromEdgetoFirstRow = dfVerticalDistFromEdgetoFirstRowGr3;
			}
			else
			{
				// Starts from Double.MaxValue so that Min keeps the start distance of the first
				// group that has rows.
				dfDistFromEdgetoFirstRow = Double.MaxValue;
				if (iNumberBoldsPerRowGr1 != 0)
					dfDistFromEdgetoFirstRow = System.Math.Min	(dfVerticalDistFromEdgetoFirstRowGr1, dfDistFromEdgetoFirstRow);
				else if (iNumberBoldsPerRowGr2 != 0)
					dfDistFromEdgetoFirstRow = System.Math.Min (dfVerticalDistFromEdgetoFirstRowGr2, dfDistFromEdgetoFirstRow);
				else if (iNumberBoldsPerRowGr3 != 0)
					dfDistFromEdgetoFirstRow = System.Math.Min (dfVerticalDistFromEdgetoFirstRowGr3, dfDistFromEdgetoFirstRow);
			}

			// Get Intermediate Vertical distances
			double dfSumOfIntermediateVerticalDist = 0;
			// Skips the first and last entries, which are edge distances, leaving only the spans
			// between consecutive rows.
			for (int i = 1 ; i < BoltPattern.IntermedDistRows.Length - 1 ; i ++)
				dfSumOfIntermediateVerticalDist += BoltPattern.IntermedDistRows[i];

			// Compute column flange situation
			if ((dfSumOfIntermediateVerticalDist > dfBeamDepth ) ||
				(dfSumOfIntermediateVerticalDist + dfDistFromEdgetoFirstRow > dfBeamDepth ) ||
				(dfDistFromEdgetoFirstRow < 0))
			{
				m_dfBoltFlangeDist = System.Math.Min (System.Math.Abs (dfDistFromEdgetoFirstRow), System.Math.Abs ((dfBeamDepth - dfSumOfIntermediateVerticalDist) / 2));
				m_bColumnFlange_BeamSituation = true;
			}
		}
 
		#endregion
		#region Methods - Utils

		/// <summary>
		/// Builds the bolt pattern from joint parameters and current fields. Rows are the sum of
		/// the three groups, and columns are twice NoBoltsPerSide. IntermedDistRows holds the top
		/// edge distance, the row spacings and the remaining distance to the far edge. It reads
		/// m_dfPlateHeight, m_dfBoltDiameter and m_dfHoleTolerance, and can reset m_dfPlateWidth
		/// through computePlateWidth4Presize.
		/// </summary>
		private void getBoltPattern (out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows)
		{
			double dfBoltDiameter = m_dfBoltDiameter;
			double dfBoltDefaultDiameter = Utils.getDefaultDBL ("C401_Diameter");
			double dfMainBeamDepth = (double) ((IBeam) Joint.InputObjects[0]).getProfType().getGeometricalData (eProfCommonData.cDnominalDepth);
			double dfMainBeamWidth = (double) ((IBeam) Joint.InputObjects[0]).getProfType().getGeometricalData (eProfCommonData.cDnominalWidth);
			double dfHeadWidth = Utils.roundValueUp (3 * dfBoltDefaultDiameter, Utils.getUnitDependentValue (m_joint, 5.0, 6.35));
			double dfPlateWidth = dfMainBeamDepth - 2 * dfHeadWidth;
			// Lower bound of 40 on the fallback spacing for shallow beams.
			if (dfPlateWidth < 40)
				dfPlateWidth = 40;

			int iNumberBoldsPerRowGr1 = (int) Utils.getJointParameter (m_joint, "NoLinesGr1", 2);
			int iNumberBoldsPerRowGr2 = (int) Utils.getJointParameter (m_joint, "NoLinesGr2", 0);
			int iNumberBoldsPerRowGr3 = (int) Utils.getJointParameter (m_joint, "NoLinesGr3", 0);
			double dfVerticalDistFromEdgetoFirstRowGr1 = (double) Utils.getJointParameter (m_joint, "VertStartDistGr1", dfHeadWidth);
			double dfVerticalDistFromEdgetoFirstRowGr2 = (double) Utils.getJointParameter (m_joint, "VertStartDistGr2", dfHeadWidth);
			double dfVerticalDistFromEdgetoFirstRowGr3 = (double) Utils.getJointParameter (m_joint, "VertStartDistGr3", dfHeadWidth);
			double dfVerticalDistBetweenBoltsGr1 = (double) Utils.getJointParameter (m_joint, "VertIntermDistGr1", dfPlateWidth);
			double dfVerticalDistBetweenBoltsGr2 = (double) Utils.getJointParameter (m_joint, "VertIntermDistGr2", dfPlateWidth);
			double dfVerticalDistBetweenBoltsGr3 = (double) Utils.getJointParameter (m_joint, "VertIntermDistGr3", dfPlateWidth);
			// Bolts per side are counted across both sides of the gauge, so 1 gives 2 columns.
			int nNumberOfBoltsPerSide = 2 * (int) Utils.getJointParameter (m_joint, "NoBoltsPerSide", 1);
			int nDistBetwBoltLineAndHole = (int) Utils.getJointParameter (m_joint, "DistToPrevBolt", 1);				// 0 = from edge; 1 = previous hole
			int iIsGaugeConcentric = (int) Utils.getJointParameter (m_joint, "CenterGr1", 0);
			int iMeasurePointFromBolt = (int) Utils.getJointParameter (m_joint, "BoltDistFrom", 0);						// 0 = top; 1 = bottom 
			double dfGaugeDist = (double) Utils.getJointParameter (m_joint, "GaugeDist", 120.0);	
			double dfHorizIntermDist = (double) Utils.getJointParameter (m_joint, "HorizIntermDist", 50.0);						

			// Plate geometry
			int iPlateType = (int) Utils.getJointParameter (m_joint, "PlateType", 0);						// 0 = standard, 1 -> aligned with beam, 2 = bolt centered, 3 = mainBeam centered
			double projTop = (double) Utils.getJointParameter (m_joint, "ProjTop", 15.0);
			double projBottom = (double) Utils.getJointParameter (m_joint, "ProjBottom", 15.0);
			double projLeft = (double) Utils.getJointParameter (m_joint, "ProjLeft", 15.0);
			double projRight = (double) Utils.getJointParameter (m_joint, "ProjRight", 15.0);

			BoltPattern = new RectangularBoltPattern (m_DesignSystem, iNumberBoldsPerRowGr1 + iNumberBoldsPerRowGr2 + iNumberBoldsPerRowGr3, nNumberOfBoltsPerSide, dfBoltDiameter, 2, true, false);

			// Plate width computation should be treated before this code !
			
			int nIndex = 0;
			double[] adfVertIntermDist = new double[20];
			// The first branch places rows by chained spacings. It is used when distances run from
			// the previous hole, or when every group is empty.
			if (nDistBetwBoltLineAndHole == 1 || (iNumberBoldsPerRowGr1 == 0 && iNumberBoldsPerRowGr2 == 0 && iNumberBoldsPerRowGr3 == 0))
			{
				double dfLengthForDiv = (iNumberBoldsPerRowGr1 - 1) * dfVerticalDistBetweenBoltsGr1;
				if (iIsGaugeConcentric == 0 && iNumberBoldsPerRowGr1 > 0)
				{
					if (iMeasurePointFromBolt == 0)
						adfVertIntermDist[nIndex ++] = dfVerticalDistFromEdgetoFirstRowGr1 + projTop;
					else
						adfVertIntermDist[nIndex ++] = dfVerticalDistFromEdgetoFirstRowGr1 + projBottom;
				}
				else if (iNumberBoldsPerRowGr1 > 0)
				{
					// Centres group 1 within the plate height minus the projections. Example:
					// height 330, projections 15 and 15, 3 rows at 80 gives (330 − 30 − 160)/2 +
					// 15 = 85.
					if (iMeasurePointFromBolt == 0)
						adfVertIntermDist[nIndex ++] = ((m_dfPlateHeight - projTop - projBottom - dfLengthForDiv) / 2) + projTop;
					else
						adfVertIntermDist[nIndex ++] = ((m_dfPlateHeight - projTop - projBottom - dfLengthForDiv) / 2) + projBottom;
				}
				for (int i = 0 ; i < iNumberBoldsPerRowGr1 - 1 ; i ++)
					adfVertIntermDist[nIndex ++] = dfVerticalDistBetweenBoltsGr1;
				
				if (iNumberBoldsPerRowGr2 > 0)
				{
					// Each group's start distance is used as the spacing from the previous row.
					adfVertIntermDist[nIndex ++] = dfVerticalDistFromEdgetoFirstRowGr2;
					for (int i = 0 ; i < iNumberBoldsPerRowGr2 - 1 ; i ++)
						adfVertIntermDist[nIndex ++] = dfVerticalDistBetweenBoltsGr2;
				}

				if (iNumberBoldsPerRowGr3 > 0)
				{
					adfVertIntermDist[nIndex ++] = dfVerticalDistFromEdgetoFirstRowGr3;
					for (int i = 0 ; i < iNumberBoldsPerRowGr3 - 1 ; i ++)
						adfVertIntermDist[nIndex ++] = dfVerticalDistBetweenBoltsGr3;
				}

				// Compute the remaining dist between the first hole and the end edge
				dfLengthForDiv = 0;
				for (int i = 0 ; i < nIndex ; i ++)
					dfLengthForDiv += adfVertIntermDist[i];

                // The last entry closes the height. Example: 85, 80 and 80 sum to 245, so 330 −
                // 245 = 85.
                adfVertIntermDist[nIndex++] = m_dfPlateHeight - dfLengthForDiv;
			}
			else
			{
				// Measures after holes
				double [] adfTemp = new double[30];
				// Unused slots hold MaxValue, so after sorting they fall to the end and only the
				// first nIndex positions are used.
				for (int i = 0 ; i < 30 ; i ++)
					adfTemp[i] = Double.MaxValue;
				double dfLengthSum = 0;
				double dfLengthForDiv = (iNumberBoldsPerRowGr1 - 1) * dfVerticalDistBetweenBoltsGr1;
				if (iIsGaugeConcentric == 0 && iNumberBoldsPerRowGr1 > 0)
				{
					if (iMeasurePointFromBolt == 0)
						adfTemp[nIndex ++] = dfVerticalDistFromEdgetoFirstRowGr1 + projTop;
					else
						adfTemp[nIndex ++] = dfVerticalDistFromEdgetoFirstRowGr1 + projBottom;
					dfLengthSum = adfTemp[0];
				}
				else if (iNumberBoldsPerRowGr1 > 0)
				{
					if (iMeasurePointFromBolt == 0)
						adfTemp[nIndex ++] = ((m_dfPlateHeight - projTop - projBottom - dfLengthForDiv) / 2) + projTop;
					else
						adfTemp[nIndex ++] = ((m_dfPlateHeight - projTop - projBottom - dfLengthForDiv) / 2) + projBottom;
					dfLengthSum = adfTemp[0];
				}
				for (int i = 0 ; i < iNumberBoldsPerRowGr1 - 1 ; i ++)
				{
					adfTemp[nIndex ++] = dfVerticalDistBetweenBoltsGr1 + dfLengthSum;
					dfLengthSum += dfVerticalDistBetweenBoltsGr1;
				}

				if (iNumberBoldsPerRowGr2 > 0)
				{
					// Groups 2 and 3 are placed from the top edge plus the top projection,
					// independent of group 1. The sort below can therefore interleave rows from
					// different groups.
					adfTemp[nIndex ++] = dfVerticalDistFromEdgetoFirstRowGr2 + projTop;
					dfLengthSum = dfVerticalDistFromEdgetoFirstRowGr2 + projTop;
					for (int i = 0 ; i < iNumberBoldsPerRowGr2 - 1 ; i ++)
					{
						adfTemp[nIndex ++] = dfVerticalDistBetweenBoltsGr2 + dfLengthSum;
						dfLengthSum += dfVerticalDistBetweenBoltsGr2;
					}
				}
				
				if (iNumberBoldsPerRowGr3 > 0)
				{
					adfTemp[nIndex ++] = dfVerticalDistFromEdgetoFirstRowGr3 + projTop;
					dfLengthSum = dfVerticalDistFromEdgetoFirstRowGr3 + projTop;
					for (int i = 0 ; i < iNumberBoldsPerRowGr3 - 1 ; i ++)
					{
						adfTemp[nIndex ++] = dfVerticalDistBetweenBoltsGr3 + dfLengthSum;
						dfLengthSum += dfVerticalDistBetweenBoltsGr3;
					}
				}

				// Ordering the vector to found the first interdistance
				Array.Sort (adfTemp);
				adfVertIntermDist[0] = adfTemp[0]; // the first distance
				// Turns the sorted absolute positions into spacings. Example: positions 55, 115
				// and 135 give 55, 60 and 20, then the plate height minus 135.
				for (int i = 1 ; i < nIndex ; i ++)
					adfVertIntermDist[i] = adfTemp[i] - adfTemp[i - 1];
				
				// Compute the remaining dist between the first hole and the end edge
				adfVertIntermDist[nIndex] = m_dfPlateHeight - adfTemp[nIndex - 1];
				nIndex ++;	// because of the first interdistance
			}
			for(int i = 0 ; i < nIndex ; i ++)
				BoltPattern.IntermedDistRows[i] = adfVertIntermDist[i];
			// Measuring from the bottom reverses the whole array, so index 0 becomes the bottom
			// edge distance.
			if (iMeasurePointFromBolt == 1)
				Array.Reverse (BoltPattern.IntermedDistRows, 0, BoltPattern.IntermedDistRows.Length);

			// Width covered by bolts: the gauge plus the inner spacings on both sides. Example:
			// NoBoltsPerSide 2, gauge 120, spacing 50 gives 120 + 2·1·50 = 220.
			double dfBoltsTotalWidth = dfGaugeDist + 2 * (nNumberOfBoltsPerSide / 2 - 1) * dfHorizIntermDist;
			double dfLeftHorizEdgeDist;
			double dfRightHorizEdgeDist;
			// Plate type 1 takes its edge distances from beam 0's width plus the side projections.
			// Every other type centres the bolts in m_dfPlateWidth.
			if (iPlateType != 1)
			{
				computePlateWidth4Presize ();
				dfLeftHorizEdgeDist = (m_dfPlateWidth - dfBoltsTotalWidth) / 2;
				dfRightHorizEdgeDist = dfLeftHorizEdgeDist;
			}
			else
			{
				dfLeftHorizEdgeDist = ((dfMainBeamWidth - dfBoltsTotalWidth) / 2) + projLeft;
				dfRightHorizEdgeDist = ((dfMainBeamWidth - dfBoltsTotalWidth) / 2) + projRight;
			}

			BoltPattern.ehL = dfLeftHorizEdgeDist;
			BoltPattern.ehR = dfRightHorizEdgeDist;

			int iIndex = 0;
			// Columns run left edge, inner spacings, gauge, inner spacings, right edge. Example
			// with 4 columns: ehL, 50, 120, 50, ehR.
			BoltPattern.IntermedDistCols[iIndex ++] = dfLeftHorizEdgeDist;
			for (int i = 1 ; i < nNumberOfBoltsPerSide / 2 ; i ++)
				BoltPattern.IntermedDistCols[iIndex ++] = dfHorizIntermDist;
			BoltPattern.IntermedDistCols[iIndex ++] = dfGaugeDist;
			for (int i = 1 ; i < nNumberOfBoltsPerSide / 2 ; i ++)
				BoltPattern.IntermedDistCols[iIndex ++] = dfHorizIntermDist;
			BoltPattern.IntermedDistCols[iIndex ++] = dfRightHorizEdgeDist;

			for (int i = 0 ; i < 2 ; i ++)
			{
				// Round holes of bolt diameter plus tolerance, with no offset, for both hole
				// entries.
				BoltPattern.Hole.HorizLength[i] = dfBoltDiameter + m_dfHoleTolerance;
				BoltPattern.Hole.VertLength[i] = dfBoltDiameter + m_dfHoleTolerance;
				BoltPattern.Hole.HorizOffset[i] = 0;
				BoltPattern.Hole.VertOffset[i] = 0;
			}
		}

		/// <summary>
		/// Splits the rows into a moment group and a shear group at their centroid. Example: 4 rows
		/// at 80 sit at 0, 80, 160 and 240, so the centroid is 120. The top 2 rows (centroid 40)
		/// carry moment and the bottom 2 (centroid 40 from the bottom) carry shear. The distance
		/// between centroids is 240 − 40 − 40 = 160, and both counts are multiplied by bolts per
		/// row.
		/// </summary>
		private void computeBoltData4ColumnFlange_BeamSituation (RectangularBoltPattern BoltPattern, out double dfDistBtwWeightCenters, out int nNumberOfMomentCapableBolts, out int nNumberOfShearCapableBolts)
		{
			dfDistBtwWeightCenters = 0;
			nNumberOfMomentCapableBolts = 0;
			nNumberOfShearCapableBolts = 0;
			double [] adfVertIntermDist = new double[20];

			// Get Intermediate Vertical distances for bolts
			int nNumberOfIntermedDist = BoltPattern.IntermedDistRows.Length - 1;
			double dfSumOfIntermediateVerticalDist = 0;
			for (int i = 1 ; i < BoltPattern.IntermedDistRows.Length - 1 ; i ++)
			{
				adfVertIntermDist [i - 1] = BoltPattern.IntermedDistRows[i];
				dfSumOfIntermediateVerticalDist += BoltPattern.IntermedDistRows[i];
			}

			// Compute the weight center
			double dfWCenter = 0;
			double dfRowDist = 0;
			// Adds up each row's position measured from the first row, which sits at 0. Dividing
			// by the row count then gives the centroid.
			for (int i = 0 ; i < nNumberOfIntermedDist - 1 ; i ++)
			{
				dfWCenter += adfVertIntermDist[i] + dfRowDist;
				dfRowDist += adfVertIntermDist[i];
			}
			dfWCenter /= nNumberOfIntermedDist;

			// Compute the line from where the bolt pattern cannot be capable of transmitting moment and compute the weight center forces (from both up and down)
			double dfLowerForceSum = 0;
			double dfUpperForceSum = 0;
			bool bSeparateRows = false;
			dfRowDist = 0;
			for (int i = 0 ; i < nNumberOfIntermedDist - 1 ; i ++)
			{
				dfUpperForceSum = dfLowerForceSum;
				dfLowerForceSum += adfVertIntermDist[i] + dfRowDist;
				dfRowDist += adfVertIntermDist[i];

				// A row exactly at the centroid belongs to neither group. Example: 3 rows at 80
				// give centroid 80, so 1 moment row, 1 shear row, and the middle row is left out.
				if (dfRowDist > dfWCenter || Utils.Equals (dfRowDist, dfWCenter))
				{
					dfLowerForceSum = dfUpperForceSum;		// Because the line from where the bolt pattern cannot be capable of transmitting moment is the line above the weight center
					nNumberOfMomentCapableBolts = i + 1;
					if (Utils.Equals (dfRowDist, dfWCenter))
						bSeparateRows = true;
					break;
				}
			}
			if (nNumberOfMomentCapableBolts > 0)
				dfLowerForceSum /= nNumberOfMomentCapableBolts;

			double dfUpperForceSum2 = 0;
			dfRowDist = 0;
			nNumberOfShearCapableBolts = nNumberOfIntermedDist - nNumberOfMomentCapableBolts;
			if (bSeparateRows)
				nNumberOfShearCapableBolts = nNumberOfShearCapableBolts - 1;
			// Walks up from the last row, adding positions measured from the bottom row to find
			// the shear group's centroid.
			for (int i = nNumberOfIntermedDist - 2 ; i >= nNumberOfIntermedDist - nNumberOfShearCapableBolts ; i --)
			{
				dfUpperForceSum2 += adfVertIntermDist[i] + dfRowDist;
				dfRowDist += adfVertIntermDist[i];
			}
			dfUpperForceSum2 /= nNumberOfShearCapableBolts;

			// Compute distance between weight centers
			dfDistBtwWeightCenters = dfSumOfIntermediateVerticalDist - dfLowerForceSum - dfUpperForceSum2;

			// Multiply numbers of bolts with the number of bolts on the column side
			int nNumberOfBoltsPerSide = (int) Utils.getJointParameter (m_joint, "NoBoltsPerSide", 1) * 2;
			// Row counts become bolt counts: 2 × NoBoltsPerSide per row.
			nNumberOfMomentCapableBolts = nNumberOfMomentCapableBolts * nNumberOfBoltsPerSide;
			nNumberOfShearCapableBolts = nNumberOfShearCapableBolts * nNumberOfBoltsPerSide;
		}

		/// <summary>
		/// Finds the first row spacing that is larger than the remaining projection distance; 0 if
		/// none is found. The top scan runs only for a non-negative moment, and the bottom scan
		/// always runs. When both find one, the bottom value is returned. For side 1, dfP reduces
		/// the references by half the height difference of the two beams.
		/// </summary>
		private double getPlateBendingLength (RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
		{
			double dfPlateBendingLength = 0;
			double dfMainBeamDepth = computeBeamHeightAccordingToPlateDir (0);
			double dfSecBeamDepth = computeBeamHeightAccordingToPlateDir (1);
			double dfP = 0;
			bool bIsCompressed = true;

			if (nSide != 0 && !Utils.Equals (dfMainBeamDepth, dfSecBeamDepth))
				dfP = (dfMainBeamDepth - dfSecBeamDepth) / 2;
			if (m_dfM[nTorsorsIndex] < 0)
				bIsCompressed = false;

 			if (bIsCompressed)
			{
				// Starts from the top edge distance. After each spacing it fails to exceed, the
				// reference is reduced by that spacing. Example: spacings 55, 80, 80, 55 with
				// ProjTop 15 give 55 at once.
				double dfUpLength = BoltPattern.IntermedDistRows[0];		// Exclude the first bolt pattern distance
				double dfReference = (double) Utils.getJointParameter (m_joint, "ProjTop", 15.0) - dfP; 
				// from the first distance to bottom
				for (int i = 1 ; i < BoltPattern.IntermedDistRows.Length - 1 ; i ++)			// Exclude the last bolt pattern distance
				{
					if (dfUpLength > dfReference)
					{
						dfPlateBendingLength = dfUpLength;
						break;
					}
					dfReference = dfReference - dfUpLength; 
					dfUpLength = BoltPattern.IntermedDistRows[i];
				}
			}

			// from the last distance to first
			double dfDownLength = BoltPattern.IntermedDistRows[BoltPattern.IntermedDistRows.Length - 1];
			double dfReference2 = (double) Utils.getJointParameter (m_joint, "ProjBottom", 15.0) - dfP;
			for (int i = BoltPattern.IntermedDistRows.Length - 2 ; i > 1 ; i --)
			{
				if (dfDownLength > dfReference2)
				{
					dfPlateBendingLength = dfDownLength;
					break;
				}
				dfReference2 = dfReference2 - dfDownLength; 
				dfDownLength = BoltPattern.IntermedDistRows[i];
			}

			return dfPlateBendingLength;
		}

		private void getWeldLengths4Presize (out double dfWeldLengthOnFlange, out double dfWeldLengthOnWeb, int nSide)
		{
			dfWeldLengthOnFlange = 0;
			dfWeldLengthOnWeb = 0;
			IBeam beam = (IBeam) Joint.InputObjects[nSide];

			double dfTdepth = (double) beam.getProfType ().getGeometricalData (eProfCommonData.cDweb);
			double dfTflange = (double) beam.getProfType ().getGeometricalData (eProfCommonData.cTflange);
			double dfHeight = computeBeamHeightAccordingToPlateDir (nSide);
			double dfBflange = (double) beam.getProfType ().getGeometricalData (eProfCommonData.cBflange);
			double dfProjTop = (double) Utils.getJointParameter (m_joint, "ProjTop", 15.0);
			double dfProjBottom = (double) Utils.getJointParameter (m_joint, "ProjBottom", 15.0);
			double dfProjLeft = (double) Utils.getJointParameter (m_joint, "ProjLeft", 15.0);
			double dfProjRigth = (double) Utils.getJointParameter (m_joint, "ProjRight", 15.0);

			string sBeamType = Utils.getBeamType (beam);

			// Verify if the secondary beams' axis are in the same straight line (to avoid the calculus of the weld for the T profile beams)
			bool bAreTheBeamsDirectionsOnTheSameLine = true;
			// For "T" profiles, the body is intersected with a line along the beam's mid Z axis.
			// The hit points are sorted along global Z and along that axis; if both orders start
			// at the same point, the flag is cleared. If the geometry call throws, the fallback
			// clears it when the axis is more than 90° from global Z.
			if (sBeamType == "T")
			{
				IVector3d beamAXZAxis = beam.PhysicalCSMid.ZAxis;
				IPoint3d beamAXOrigin = beam.PhysicalCSMid.Origin;

				Vector3d Vz = new Vector3dClass ();
				Line3d Lz = new Line3dClass (); 
			
				Vz.Create (0, 0, 1);
				try
				{
					IAstModeler beamGeomModeler2D = beam.getAstModeler (eBodyContext.cBCPhysical);
					Lz.CreateFromVectorAndPoint (beamAXOrigin, beamAXZAxis);
					IPoint3dArray Inter = beamGeomModeler2D.intersectWithLine (Lz);
					Utils.SortPoints (ref Inter, Vz);

					if (Inter.Count != 0)
					{
						IPoint3d p1 = Inter[0];
						Utils.SortPoints (ref Inter, beamAXZAxis);
						IPoint3d p2 = Inter[0];
						if (p1.DistanceTo (p2) < 1e-6)
							bAreTheBeamsDirectionsOnTheSameLine = false;	
					}
				}
				catch (Exception)
				{
					if (System.Math.Abs (beamAXZAxis.GetAngle (Vz)) > Math.PI / 2)
						bAreTheBeamsDirectionsOnTheSameLine = false;
				} 
			}
			
			// The full-profile lengths apply to I, U, T and C shapes when both projections
			// qualify. Otherwise the web length runs from the top projection down the plate
			// height.
			if ((sBeamType == "I" || sBeamType == "U" || sBeamType == "T" || sBeamType == "C") && 
				(dfProjTop > -1e-6 || System.Math.Abs (dfProjTop) < dfTflange) && 
				(dfProjBottom > -1e-6 || (sBeamType != "T" || bAreTheBeamsDirectionsOnTheSameLine) && System.Math.Abs (dfProjBottom) < dfTflange))
			{
				if (sBeamType != "T")
					dfWeldLengthOnWeb += (dfHeight - 2 * dfTflange);
				else
					dfWeldLengthOnWeb += (dfHeight - dfTflange);

				if (sBeamType != "T" || (sBeamType == "T" && bAreTheBeamsDirectionsOnTheSameLine))
					dfWeldLengthOnFlange += (2 * dfBflange - dfTdepth + 2 * dfTflange);

				if (sBeamType != "T" || (sBeamType == "T" && !bAreTheBeamsDirectionsOnTheSameLine))
					dfWeldLengthOnFlange += (2 * dfBflange - dfTdepth + 2 * dfTflange);
			}
			else
			{
				if (sBeamType != "T" || (sBeamType == "T" && bAreTheBeamsDirectionsOnTheSameLine))
					dfWeldLengthOnWeb += (m_dfPlateHeight - System.Math.Abs (dfProjTop) - dfTflange);
				else
					dfWeldLengthOnWeb += (m_dfPlateHeight - System.Math.Abs (dfProjTop));
 
				if (sBeamType != "T" || (sBeamType == "T" && bAreTheBeamsDirectionsOnTheSameLine))
					dfWeldLengthOnFlange += (2 * dfBflange - dfTdepth + 2 * dfTflange);
			}

			// In the column-flange situation, the flange length is one flange run regardless of
			// the branches above.
			if (m_bColumnFlange_BeamSituation)
				dfWeldLengthOnFlange = 2 * dfBflange - dfTdepth + 2 * dfTflange;

			dfWeldLengthOnWeb *= 2;
		}
		
		/// <summary>
		/// Loads everything the checks read. It takes configuration defaults and per-joint
		/// overrides, sets the standard, thread condition, report format and unit system, and
		/// computes forces per load case and their projected values. It then sets materials, plate
		/// size, hole tolerance, plate thickness and bolt diameter. Every check and presize path
		/// calls it first.
		/// </summary>
		private void setDefaultValues (bool bUsedForChecking, out bool bShowLoadCaseName)
		{
			string sWeldElectrode;
			int nNAStandard;
			int nNoColdFormedMethod;
			
			int nMomentCapacity;
			Utils.getConfigurationData (out sWeldElectrode, out nNAStandard, out m_nDefaultUniformLoad, out nNoColdFormedMethod, out nMomentCapacity, out m_nBoltCheckMethod);
			nNAStandard = (int) Utils.getJointNSAModuleSpecificData (m_joint, this, "DefaultNAStandard", nNAStandard);
			m_nDefaultUniformLoad = (int) Utils.getJointNSAModuleSpecificData (m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
			nNoColdFormedMethod = (int) Utils.getJointNSAModuleSpecificData (m_joint, this, "UFLType", nNoColdFormedMethod);
			sWeldElectrode = (string) Utils.getJointNSAModuleSpecificData (m_joint, this, "WeldElectrode", sWeldElectrode);
			int nBoltCondition = (int) Utils.getJointNSAModuleSpecificData (m_joint, this, "BoltThreadCondition", 0);
			m_nBoltCheckMethod = 0;
			int nReportFormat = (int) Utils.getJointNSAModuleSpecificData (m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
			
			if (nBoltCondition == 0)
				m_BoltThreadCondition = eBoltThreadCondition.N;
			else
				m_BoltThreadCondition = eBoltThreadCondition.X;
			if (nNAStandard == 0)
				m_NAStandard = NAStandard.LRFD;
			else
				m_NAStandard = NAStandard.ASD;

			if (nReportFormat == 0)
				m_DetailedReportFormat = eDetailedReportFormat.RTF;
			else
				m_DetailedReportFormat = eDetailedReportFormat.HTML;
			
			m_DesignSystem = DesignSystem.Metric;
			// The joint's own unit system replaces the metric default.
			Utils.getDesignSystem (m_joint, ref m_DesignSystem);
			m_dfFEXX = Utils.getFEXXValue (sWeldElectrode);

			// Uniform Values
			double [] adfMaxMSd = new double [2] {0, 0};
			double [] adfMaxPSd = new double [2] {0, 0};
			double [] adfMaxVSd = new double [2] {0, 0};
			Utils.computeTheEfforts (m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, ref adfMaxMSd[0], ref adfMaxPSd[0], ref adfMaxVSd[0], 1);
			// default "Automatic Values" should be set to "true" if detailed torsors are false
			int nAutomaticValues = m_joint.UseDetailedTorsors ? 0 : 1;
			// "Automatic Values" should be checked only if detailed torsors are false
			nAutomaticValues = (int) Utils.getJointNSAModuleSpecificData (m_joint, this, "AutomaticValues", nAutomaticValues);
			// Called twice with the beams in both orders. The first results are saved in locals,
			// and the second stay in the fields. Automatic mode compares the two sets.
			Utils.getBeamUniformLoadEffort ((IStraightBeam) Joint.InputObjects[0], (IStraightBeam) Joint.InputObjects[1], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out m_dfMPlastic, out m_dfMElastic);
			double dfVR1 = m_dfVR;
			double dfTRPlastic1 = m_dfTRPlastic;
			double dfTRElastic1 = m_dfTRElastic;
			double dfMPlastic1 = m_dfMPlastic;
			double dfMElastic1 = m_dfMElastic;
			Utils.getBeamUniformLoadEffort ((IStraightBeam) Joint.InputObjects[1], (IStraightBeam) Joint.InputObjects[0], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out m_dfMPlastic, out m_dfMElastic);

			bool bForcesNotAcceptable = false;
			if (nAutomaticValues == 1)
			{
				bShowLoadCaseName = false;
				// Fresh arrays leave P at 0 in automatic mode, so axial checks are skipped and
				// bolts are treated as shear-only.
				m_dfV = new double [1];
				m_dfP = new double [1];
				m_dfM = new double [1];
				m_sCaseName = new string[1];
				// RES (0) uses the shear capacity. Otherwise the no-cold-formed method picks
				// plastic (0) or elastic capacities. The smaller of the two beams' values wins.
				// Example: 50 against 60 gives V 50 and marks the first call's capacity as
				// smaller, so its moment is used.
				if (m_nDefaultUniformLoad == 0)
				{
					m_dfV[0] = System.Math.Min (m_dfVR, dfVR1);
					bForcesNotAcceptable = dfVR1 < m_dfVR;
				}
				else if (nNoColdFormedMethod == 0)
				{
					m_dfV[0] = System.Math.Min (m_dfTRPlastic, dfTRPlastic1);
					bForcesNotAcceptable =  dfTRPlastic1 < m_dfTRPlastic;
				}
				else
				{
					m_dfV[0] = System.Math.Min (m_dfTRElastic, dfTRElastic1);
					bForcesNotAcceptable = dfTRElastic1 < m_dfTRElastic;
				}
				if (nMomentCapacity == 0)
				{
					if (bForcesNotAcceptable)
						m_dfM[0] = dfMPlastic1;
					else
						m_dfM[0] = m_dfMPlastic;
				}
				else
				{
					if (bForcesNotAcceptable)
						m_dfM[0] = dfMElastic1;
					else
						m_dfM[0] = m_dfMElastic;
				}
			}
			else
			{
				bShowLoadCaseName = true;
				// Real load cases supply M, P, V and names. A single case whose name starts with
				// "SimpleMax" still hides case names in the report.
				Utils.computeTheEfforts (m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out m_dfM, out m_dfP, out m_dfV, out m_sCaseName, 1);
				if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith ("SimpleMax"))
					bShowLoadCaseName = false;
			}

			ICS3d csBeams;
			computeCSBoltsAndPlates (out csBeams);
			// Sized to the case count, so each case gets projected V and P through the plate's
			// coordinate system.
			m_dfV_proj = new double [m_sCaseName.Length];
			m_dfP_proj = new double [m_sCaseName.Length];
			for (int i = 0 ; i < m_sCaseName.Length ; i ++)
			{
				Utils.getCombinedForcesDataForFrontPlSplice ((IBeam) Joint.InputObjects[0], (IBeam) Joint.InputObjects[1], csBeams, m_dfV[i], m_dfP[i], out m_dfV_proj[i], out m_dfP_proj[i]);
			}

            m_BeamMaterial0 = new Material (((IEqualPartObject) Joint.InputObjects[0]).Material.ToString ());
            m_BeamMaterial1 = new Material (((IEqualPartObject) Joint.InputObjects[1]).Material.ToString ());
			
			if (bUsedForChecking)
			{
				// Falls back to "ASTMA36" for any end plate not found by role name. The search
				// stops once both are found.
				string sPlateMaterial1 = "ASTMA36";
				string sPlateMaterial2 = "ASTMA36";
				int nJunctionOK = 0;
				for (int i = 0 ; i < Joint.CreatedObjects.Count ; i ++)
				{
					if (Joint.CreatedObjects[i].RoleObject.Name.ToString () == "Endplate#1")
					{
						sPlateMaterial1 = ((IEqualPartObject) Joint.CreatedObjects[i]).Material.ToString ();
						nJunctionOK ++;
					}
					else if (Joint.CreatedObjects[i].RoleObject.Name.ToString () == "Endplate#2")
					{
						sPlateMaterial2 = ((IEqualPartObject) Joint.CreatedObjects[i]).Material.ToString ();
						nJunctionOK ++;
					}
					if (nJunctionOK == 2)
						break;
				}
				m_PlateMaterial0 = new Material (sPlateMaterial1);
				m_PlateMaterial1 = new Material (sPlateMaterial2);
			}
			else
			{
				m_PlateMaterial0 = new Material (Utils.getDefaultSTR ("C300_Material"));
				m_PlateMaterial1 = new Material (Utils.getDefaultSTR ("C300_Material"));
			}

			// Plate height and width must be set before the first getBoltPattern call, which reads
			// both.
			computePlateHeight4Presize();
			computePlateWidth4Presize ();
			m_dfHoleTolerance = (double) Utils.getDefaultDBL ("C401_HoleTolerance");
			m_dfPlateThickness = (double) Utils.getJointParameter (m_joint, "PlateThickness", Utils.getDefaultDBL ("C300_Thickness"));
			m_dfBoltDiameter = (double) Utils.getJointParameter (m_joint, "BoltsDiameter", Utils.getDefaultDBL ("C401_Diameter"));

		}
		/// <summary>
		/// Tells the joint to use the bolt standard, material, set and diameter from the situation
		/// parameters.
		/// </summary>
		private void setSituationPresizeValues ()
		{
			Utils.useSituationParameter (m_joint, "BoltsStandard");
			Utils.useSituationParameter (m_joint, "BoltsMaterial");
			Utils.useSituationParameter (m_joint, "BoltsSet");
			Utils.useSituationParameter (m_joint, "BoltsDiameter");
		}

		/// <summary>
		/// Looks up starting values for the shallower beam's mapped nominal depth. On success it
		/// stores the diameter and head width, resets CenterGr1 and BoltDistFrom, and sets
		/// NoLinesGr1 to the database rows minus groups 2 and 3 when that is positive. Example: 5
		/// rows, Gr2 2, Gr3 0 gives NoLinesGr1 3.
		/// </summary>
		private void SetPresizeValues (out RectangularBoltPattern BoltPattern)
		{
			double dfBoltsDiameterValue = 0;

			double dfBeamDepth1 = ((IBeam) Joint.InputObjects[0]).getProfType().getGeometricalData (eProfCommonData.cDnominalDepth);
			double dfBeamDepth2 = ((IBeam) Joint.InputObjects[1]).getProfType().getGeometricalData (eProfCommonData.cDnominalDepth);
			int iDatabaseResult = 0;
			if (dfBeamDepth2 < dfBeamDepth1)
			{
				dfBeamDepth1 = Utils.getMappedNominalDepth ((IBeam) Joint.InputObjects[1], m_DesignSystem);
			}
			else
			{
				dfBeamDepth1 = Utils.getMappedNominalDepth ((IBeam) Joint.InputObjects[0], m_DesignSystem);
			}
			double dfHeadWidth;
			bool bResult = DbUtils.getGeneralPresizeValues (dfBeamDepth1, out dfBoltsDiameterValue, out iDatabaseResult, out dfHeadWidth);
			if (bResult)
			{
				m_joint.SetJointParam (dfBoltsDiameterValue, "BoltsDiameter");
				m_joint.SetJointParam (dfHeadWidth, "VertStartDistGr1");
				m_joint.SetJointParam (0, "CenterGr1");
				m_joint.SetJointParam (0, "BoltDistFrom");

				m_dfBoltDiameter = dfBoltsDiameterValue;
				int iNumberBoldsPerRowGr2 = (int) Utils.getJointParameter (m_joint, "NoLinesGr2", 0);
				int iNumberBoldsPerRowGr3 = (int) Utils.getJointParameter (m_joint, "NoLinesGr3", 0);
				if (iDatabaseResult > (iNumberBoldsPerRowGr2 + iNumberBoldsPerRowGr3))
					m_joint.SetJointParam (iDatabaseResult - iNumberBoldsPerRowGr2 - iNumberBoldsPerRowGr3, "NoLinesGr1");
			}
			setSituationPresizeValues ();
			// Re-read after the situation parameters are applied, so the pattern below uses the
			// diameter actually in force.
			m_dfBoltDiameter = (double) Utils.getJointParameter (m_joint, "BoltsDiameter", m_dfBoltDiameter);
			getBoltPattern (out BoltPattern, false);
			computePlateHeight4Presize ();
		}

		/// <summary>
		/// Plate type 0 takes "PlateHeight", which defaults to the depth plus 30. Other types use
		/// beam 0's measured height plus the top and bottom projections.
		/// </summary>
		private void computePlateHeight4Presize ()
		{
			int iPlateType = (int) Utils.getJointParameter (m_joint, "PlateType", 0);					// 0 = standard, 1 -> aligned with beam, 2 = bolt centered, 3 = mainBeam centered
			double dfBeamHeightBasedOnCS = (double) ((IBeam) Joint.InputObjects[0]).getProfType().getGeometricalData (eProfCommonData.cDnominalDepth);
			double dfPlateHeight = (double) Utils.getJointParameter (m_joint, "PlateHeight", dfBeamHeightBasedOnCS + 30);

			double projTop = (double) Utils.getJointParameter (m_joint, "ProjTop", 15.0);
			double projBottom = (double) Utils.getJointParameter (m_joint, "ProjBottom", 15.0);

			if (iPlateType == 0)
				m_dfPlateHeight = dfPlateHeight;
			else
			{
				dfBeamHeightBasedOnCS = computeBeamHeightAccordingToPlateDir (0);
				m_dfPlateHeight = dfBeamHeightBasedOnCS + projTop + projBottom;
			}
		}

		/// <summary>
		/// Builds the plate's coordinate system at beam 1's mitre-cut origin. The normal is the cut
		/// Z axis, or beam 1's direction when the beams are parallel in a vertical plane and
		/// Orientation is not 1. Z is the normal crossed with beam 2's axis, and Y is the normal
		/// crossed with Z. An optional correction angle then rotates the system. The out value is
		/// that system with X and Z exchanged.
		/// </summary>
		private void computeCSBoltsAndPlates (out ICS3d csMainPlate1)
		{
			IBeam beam1 = (IBeam) Joint.InputObjects[0];
			IBeam beam2 = (IBeam) Joint.InputObjects[1];
			
			IPoint3d i1 = beam1.PhysicalCSStart.Origin;
			IPoint3d j1 = beam1.PhysicalCSEnd.Origin;
			IPoint3d i2 = beam2.PhysicalCSStart.Origin;
			IPoint3d j2 = beam2.PhysicalCSEnd.Origin;
			IVector3d Vx1 = new Vector3dClass ();
			IVector3d Vy1 = new Vector3dClass ();
			IPoint3d tempPoint = new Point3dClass ();

			// Both helper vectors start as global Z. tempPlane is the horizontal plane through the
			// origin, used to flatten beam 1's end points.
			Vx1.Create (0, 0, 1);
			Vy1.Create (0, 0, 1);
			tempPoint.Create (0, 0, 0);
			IPlane tempPlane = new planeClass ();
			tempPlane.CreateFromPointAndNormal (tempPoint, Vx1);

			// Compute only direction of the Vx1 vector
			ICS3d cs1 = null, cs2 = null, templateCS = null;
			eBeamEnd EndBeam11 = 0, EndBeam22 = 0; 

			beam1.getCutMiterCS (0, beam2, ref cs1, ref templateCS, ref EndBeam11, ref EndBeam22);
			beam2.getCutMiterCS (0, beam1, ref cs2, ref templateCS, ref EndBeam11, ref EndBeam22);
			tempPoint = cs1.Origin;
			IVector3d csXAxisBeam1 = cs1.ZAxis;
			IPoint3d beam11 = new Point3dClass ();
			IPoint3d beam12 = new Point3dClass ();
			beam11.setFrom (i1);
			beam12.setFrom (j1);
			beam11.orthoProject (tempPlane);
			beam12.orthoProject (tempPlane);
			// Both vectors point from beam 1's far end toward the end at the cut. Vx1 is the
			// horizontal projection and Vy1 the full 3D direction.
			if (EndBeam11 == eBeamEnd.cBE_Start)
			{
				Vx1 = beam11.Subtract (beam12);
				Vy1 = i1.Subtract (j1);
			}
			else
			{
				Vx1 = beam12.Subtract (beam11);
				Vy1 = j1.Subtract (i1);
			}
			bool bColinearBeams;
			bool bIsInOXYPlane;
			getBeamsPositions (out bColinearBeams, out bIsInOXYPlane);

			
			// if the direction is not OZ
			bool bAreParrallelBeamsInsideXAZPlane = Vy1.IsCodirectionalWith (Vx1);
			// Repeats the test with Vx1 reversed and then restores it. The flag therefore means
			// parallel in either sense.
			if (!bAreParrallelBeamsInsideXAZPlane)
			{
				Vx1.Multiply (-1);
				bAreParrallelBeamsInsideXAZPlane = Vy1.IsCodirectionalWith (Vx1);
				Vx1.Multiply (-1);
			}
			IVector3d tempVector;
            IVector3d beamZCsXAz = beam2.PhysicalCSMid.ZAxis;

			bool bAreParrallelBeamsInsideXAZPlane2 = beamZCsXAz.IsCodirectionalWith (Vx1);
			if (!bAreParrallelBeamsInsideXAZPlane2)
			{
				Vx1.Multiply (-1);
				bAreParrallelBeamsInsideXAZPlane2 = beamZCsXAz.IsCodirectionalWith (Vx1);
				Vx1.Multiply (-1);
			}
			// Orientation defaults to 1 here, which selects the cut's Z axis as the normal.
			int iOrientation = (int) Utils.getJointParameter (m_joint, "Orientation", 1); 
			if (iOrientation == 1 || bIsInOXYPlane || bColinearBeams)
				tempVector = cs1.ZAxis;
			else if (bAreParrallelBeamsInsideXAZPlane ||  bAreParrallelBeamsInsideXAZPlane2)
				tempVector = Vy1;
			else
				tempVector = csXAxisBeam1;
			
			IPlane plane = new planeClass ();
			plane.CreateFromPointAndNormal (tempPoint, tempVector);

			// Beam 2's axis is taken pointing away from the end at the cut.
			if (EndBeam22 == eBeamEnd.cBE_Start)
				csXAxisBeam1 = j2.Subtract (i2);
			else
				csXAxisBeam1 = i2.Subtract (j2);

            if (bColinearBeams)
            {
                csXAxisBeam1 = beam1.PhysicalCSMid.YAxis;
                // the same orientation of plate with the other plate
                if (!bAreParrallelBeamsInsideXAZPlane && csXAxisBeam1.IsCodirectionalWith (Vx1))
                    csXAxisBeam1.Multiply (-1);
            }
            
            IVector3d csZAxisBeam1 = tempVector.CrossProduct (csXAxisBeam1);

			// The case when the beams' axes are collinear
			double d = csZAxisBeam1.Length;
			// A zero cross product means the normal and axis are parallel. Beam 1's mid Y axis (its
			// width) is then used, so that Z comes out as the plate's height.
			if (Utils.Equals (d, 0))
			{
				csXAxisBeam1 = beam1.PhysicalCSMid.YAxis;
				// the same orientation of plate with the other plate
				if (!bAreParrallelBeamsInsideXAZPlane && csXAxisBeam1.IsCodirectionalWith (Vx1))
					csXAxisBeam1.Multiply (-1);
				csZAxisBeam1 = tempVector.CrossProduct (csXAxisBeam1);
			}

			IVector3d csYAxisBeam1 = tempVector.CrossProduct (csZAxisBeam1);
			// Where the width stood in for X above, X is the plate's normal (the mitre's), as the
			// second beam's axis is otherwise.
			if (bColinearBeams || Utils.Equals (d, 0))
				csXAxisBeam1 = tempVector;
			IVector3d csXAxisBeam2 = csZAxisBeam1;
			IVector3d csZAxisBeam2 = (IVector3d) csYAxisBeam1.Clone ();
			csZAxisBeam2.Multiply (-1);
			ICS3d csPlateBeam1 = new CS3dClass ();
			ICS3d csPlateBeam2 = new CS3dClass ();

			csPlateBeam1.Origin = tempPoint;
			csPlateBeam1.XAxis = (IVector3d) csXAxisBeam1.Clone ();
			csPlateBeam1.YAxis = (IVector3d) csYAxisBeam1.Clone ();
			csPlateBeam1.ZAxis = (IVector3d) csZAxisBeam1.Clone ();

			csPlateBeam2.Origin = tempPoint;
			csPlateBeam2.XAxis = (IVector3d) csXAxisBeam2.Clone ();
			csPlateBeam2.YAxis = (IVector3d) csYAxisBeam1.Clone ();
			csPlateBeam2.ZAxis = (IVector3d) csZAxisBeam2.Clone ();
			
			ICS3d csXAxisBeam1ToProject = new CS3dClass ();
			ICS3d csXAxisBeam2ToProject = new CS3dClass ();
			ICS3d csMainPlate2;
			
			csXAxisBeam1ToProject.setFrom (csPlateBeam1);
			csXAxisBeam2ToProject.setFrom (csPlateBeam2);

			// The angle is stored in degrees and rotated in radians, in opposite senses for the
			// two plates. Example: 90 becomes π/2 and −π/2.
			double dfChangeCorrectionAngle = (double) Utils.getJointParameter (m_joint, "CorrectionAngle", 0.0); 
			if (!Utils.Equals (dfChangeCorrectionAngle, 0))
			{
				csXAxisBeam1ToProject.RotateCSAroundY ((dfChangeCorrectionAngle * Math.PI) / 180);
				csXAxisBeam2ToProject.RotateCSAroundY ((-dfChangeCorrectionAngle * Math.PI) / 180);
			}
			IVector3d cs1XAxis = csXAxisBeam1ToProject.XAxis;
			IVector3d cs1YAxis = csXAxisBeam1ToProject.YAxis;
			IVector3d cs1ZAxis = csXAxisBeam1ToProject.ZAxis;
			
			csMainPlate1 = new CS3dClass ();
			csMainPlate1.XAxis = (IVector3d) cs1ZAxis.Clone ();
			csMainPlate1.YAxis = (IVector3d) cs1YAxis.Clone ();
			csMainPlate1.ZAxis = (IVector3d) cs1XAxis.Clone ();
			csMainPlate1.Origin = tempPoint;

			IVector3d cs2XAxis = csXAxisBeam2ToProject.XAxis;
			IVector3d cs2YAxis = csXAxisBeam2ToProject.YAxis;
			IVector3d cs2ZAxis = csXAxisBeam2ToProject.ZAxis;
			csMainPlate2 = new CS3dClass ();

			csMainPlate2.XAxis = (IVector3d) cs2ZAxis.Clone ();
			csMainPlate2.YAxis = (IVector3d) cs2YAxis.Clone ();
			csMainPlate2.ZAxis = (IVector3d) cs2XAxis.Clone ();

			ICS3d csMain1 = new CS3dClass ();
			ICS3d csMain2 = new CS3dClass ();

			csMain1.setFrom (csPlateBeam1);
			csMain2.setFrom (csPlateBeam2);

			IVector3d csPlate1XAxis = csMainPlate1.XAxis;
			IVector3d csPlate1YAxis = csMainPlate1.YAxis;
			IVector3d csPlate1ZAxis = csMainPlate1.ZAxis;

			IVector3d csPlate2XAxis = csMainPlate2.XAxis;
			IVector3d csPlate2YAxis = csMainPlate2.YAxis;
			IVector3d csPlate2ZAxis = csMainPlate2.ZAxis;

			csPlate2ZAxis.Multiply (-1);

			csMain1.XAxis = csPlate2YAxis;
			csMain1.YAxis = csPlate2ZAxis;
			csMain1.ZAxis = csPlate2XAxis;
			csMain2.XAxis = csPlate1ZAxis;
			csMain2.YAxis = csPlate1YAxis;
			csMain2.ZAxis = csPlate1XAxis;
		}

		/// <summary>
		/// Returns the direction used as the plane normal by computeBeamHeightAccordingToPlateDir.
		/// That is the cut Z axis, or else the horizontal projection of the indexed beam's
		/// start-to-end direction. Orientation defaults to 0 here.
		/// </summary>
		private void computeCS (out IVector3d ZAxisToProject, int index)
		{
			IBeam beam1 = (IBeam) Joint.InputObjects[0];
			IBeam beam2 = (IBeam) Joint.InputObjects[1];
			IBeam beamMain = (IBeam) Joint.InputObjects[index];
			IPoint3d i = beamMain.PhysicalCSStart.Origin;
			IPoint3d j = beamMain.PhysicalCSEnd.Origin;
			IVector3d Vx1 = new Vector3dClass ();
			IPoint3d tempPoint = new Point3dClass ();

			Vx1.Create (0, 0, 1);
			tempPoint.Create (0, 0, 0);
			IPlane tempPlane = new planeClass ();
			tempPlane.CreateFromPointAndNormal (tempPoint, Vx1);

			// Compute only direction of the Vx1 vector
			ICS3d cs1 = null, cs2 = null, templateCS = null;
			eBeamEnd EndBeam11 = 0, EndBeam22 = 0; 

			beam1.getCutMiterCS (0, beam2, ref cs1, ref templateCS, ref EndBeam11, ref EndBeam22);
			beam2.getCutMiterCS (0, beam1, ref cs2, ref templateCS, ref EndBeam11, ref EndBeam22);

			int iOrientation = (int) Utils.getJointParameter (m_joint, "Orientation", 0); 
			bool bColinearBeams;
			bool bIsInOXYPlane;
			getBeamsPositions (out bColinearBeams, out bIsInOXYPlane);

			if (1 == iOrientation || bIsInOXYPlane || bColinearBeams)
			{
				ZAxisToProject = cs1.ZAxis;
			}
			else
			{
				IPoint3d beam11 = new Point3dClass ();
				IPoint3d beam12 = new Point3dClass ();
				beam11.setFrom (i);
				beam12.setFrom (j);
				beam11.orthoProject (tempPlane);
				beam12.orthoProject (tempPlane);
				ZAxisToProject = beam11.Subtract (beam12);
			}
		}

		/// <summary>
		/// Collinear means the two mid X axes are parallel. The plane test projects all four beam
		/// end points onto global XY along Z. It is true only when all four projection distances
		/// are exactly equal.
		/// </summary>
		void getBeamsPositions (out bool colinearBeams, out bool isInOXYPlane)
		{
			IBeam beam1 = (IBeam) Joint.InputObjects[0];
			IBeam beam2 = (IBeam) Joint.InputObjects[1];
			IVector3d beam1XAxis = beam1.PhysicalCSMid.XAxis;
			IVector3d beam2XAxis = beam2.PhysicalCSMid.XAxis;
			colinearBeams = false;

			colinearBeams = beam1XAxis.IsParallelWith (beam2XAxis);
			
			IPoint3d p1 = new Point3dClass ();
			IPoint3d p2 = new Point3dClass ();
			IPoint3d p3 = new Point3dClass ();

			p1.Create (0, 0, 0);
			p2.Create (1, 0, 0);
			p3.Create (0, 1, 0);
			IPlane XOYPlane = new planeClass ();
			XOYPlane.CreateFromPoints (p1, p2, p3);

			IVector3d VZ = new Vector3dClass ();
			VZ.z = 1;

			IPoint3d b11 = beam1.PhysicalCSStart.Origin;       
            IPoint3d b11New = beam1.PhysicalCSStart.Origin;
			IPoint3d b12 = beam1.PhysicalCSEnd.Origin;
            IPoint3d b12New = beam1.PhysicalCSEnd.Origin;
            IPoint3d b21 = beam2.PhysicalCSStart.Origin;
            IPoint3d b21New = beam2.PhysicalCSStart.Origin;
			IPoint3d b22 = beam2.PhysicalCSEnd.Origin;
            IPoint3d b22New = beam2.PhysicalCSEnd.Origin;

			b11.Project (XOYPlane, VZ); b12.Project (XOYPlane, VZ);
			b21.Project (XOYPlane, VZ); b22.Project (XOYPlane, VZ);

            double firstBeamsLength = b11.Subtract (b11New).Length;
            double secondBeamsLength = b12.Subtract (b12New).Length;
            double thirdBeamsLength = b21.Subtract (b21New).Length;
            double fourthBeamsLength = b22.Subtract (b22New).Length;

			isInOXYPlane = false;
            if (firstBeamsLength == secondBeamsLength && secondBeamsLength == thirdBeamsLength && thirdBeamsLength == fourthBeamsLength)
				isInOXYPlane = true;
		}
		
		/// <summary>
		/// Types 0, 2 and 3 take "PlateWidth", which defaults to the width plus 30. Any other type
		/// uses beam 0's nominal width plus the left and right projections.
		/// </summary>
		private void computePlateWidth4Presize ()
		{
			int iPlateType = (int) Utils.getJointParameter (m_joint, "PlateType", 0);					// 0 = standard, 1 -> aligned with beam, 2 = bolt centered, 3 = mainBeam centered
			double dfBeamWidthBasedOnCS = (double) ((IBeam) Joint.InputObjects[0]).getProfType().getGeometricalData (eProfCommonData.cDnominalWidth);
			double dfPlateWidth = (double) Utils.getJointParameter (m_joint, "PlateWidth", dfBeamWidthBasedOnCS + 30);
			double projLeft = (double) Utils.getJointParameter (m_joint, "ProjLeft", 15.0);
			double projRight = (double) Utils.getJointParameter (m_joint, "ProjRight", 15.0);

			switch (iPlateType)
			{
				case 0:
				case 2:
				case 3:
					m_dfPlateWidth = dfPlateWidth;
					break;
				default:			// Beam centered
					m_dfPlateWidth = dfBeamWidthBasedOnCS + projLeft + projRight;
					break;
			}
		}

		/// <summary>
		/// Starts from the nominal depth. It then measures the body along the beam's Z axis
		/// projected onto the plate plane, using the distance between the first and last hit
		/// points. If the geometry call throws, it divides the nominal depth by the cosine of the X
		/// axis's tilt instead. Example: cosine 0.8 turns 300 into 375.
		/// </summary>
		private double computeBeamHeightAccordingToPlateDir (int nIndex)
		{
			IBeam Beam = (IBeam) Joint.InputObjects[nIndex];
			double dfBeamHeight = (double) Beam.getProfType().getGeometricalData (eProfCommonData.cDnominalDepth);
			IPoint3d tempPoint = Beam.PhysicalCSMid.Origin;

			IVector3d VZ;
			computeCS (out VZ, nIndex);

			IPlane tempPlane = new planeClass ();
			tempPlane.CreateFromPointAndNormal (tempPoint, VZ);
			IVector3d csZAxisBeam1 = Beam.PhysicalCSMid.ZAxis;
			csZAxisBeam1.Project (tempPlane);

			try
			{
				IAstModeler GeomModeler3D = Beam.getAstModeler (eBodyContext.cBCPhysical);
				Line3dClass Lc = new Line3dClass ();
				Lc.CreateFromVectorAndPoint (tempPoint, csZAxisBeam1);
				IPoint3dArray Pick = GeomModeler3D.intersectWithLine (Lc);
				if (Pick.Count > 1)
					dfBeamHeight = (double) Pick[0].DistanceTo (Pick[Pick.Count - 1]);
			}
			catch (Exception)
			{
				IPlane tempPlaneOXZ = new planeClass ();
				tempPlaneOXZ.CreateFromPointAndNormal (tempPoint, csZAxisBeam1);
				IVector3d VWeb = Beam.PhysicalCSMid.XAxis;
				VWeb.Project (tempPlaneOXZ);
				double dfCos = System.Math.Cos (VWeb.GetAngle (Beam.PhysicalCSMid.XAxis));
				if (dfCos > 1e-6)
					dfBeamHeight *= (1 / dfCos);
			}

			return dfBeamHeight;
		}
		
		/// <summary>
		/// For side 1 with a different height, the offset is 0, the full height difference, or half
		/// of it. That depends on the beams' system offsets, or on whether the cut origin lies on
		/// beam 1's axis. The result is that offset plus either half the plate overhang (type 0) or
		/// the top projection. Example: plate 330, depth 300 gives 15 plus the offset.
		/// </summary>
		private double getBoltRowsStartDistOffset2Beam (int nSide)
		{
			double dfResult = 0;
			double dfOffset2Beam = 0;

			double dfMainBeamHeight = computeBeamHeightAccordingToPlateDir (0);
			double dfBeam2Height = computeBeamHeightAccordingToPlateDir (1);

			if (nSide == 1 && !Utils.Equals (dfBeam2Height, dfMainBeamHeight))
			{
				IVector3d VZ = ((IBeam) Joint.InputObjects[0]).GetCurrentSys2Phys3dOffset ();
				IVector3d VZSec = ((IBeam) Joint.InputObjects[1]).GetCurrentSys2Phys3dOffset ();

				if (!Utils.Equals (VZ.Length, 0) || !Utils.Equals (VZSec.Length, 0))
				{
					if (VZ.z < 0 || VZSec.z < 0)
					{
						dfOffset2Beam = 0;
					}
					else
					{
						dfOffset2Beam = dfMainBeamHeight - dfBeam2Height;
					}
				}
				else
				{
					IBeam beam1 = (IBeam) Joint.InputObjects[0];
					IBeam beam2 = (IBeam) Joint.InputObjects[1];

					ICS3d cs1 = null, templateCS = null;
					eBeamEnd EndBeam11 = 0, EndBeam22 = 0; 
					beam2.getCutMiterCS (0, beam1, ref cs1, ref templateCS, ref EndBeam11, ref EndBeam22);

					IPoint3d Nr = cs1.Origin;
					IVector3d Vb1axisGravity = beam1.getSysCSMid ().XAxis;
					IPoint3d Or = beam1.getSysCSMid ().Origin;
					IVector3d Vs = new Vector3dClass ();
					Vs = Nr.Subtract (Or);
					
					if (Vs.IsParallelTo (Vb1axisGravity, 1e-3))
					{
						dfOffset2Beam = (dfMainBeamHeight - dfBeam2Height) / 2;
					}
					else
					{
						VZ = beam1.PhysicalCSMid.Origin.Subtract (beam2.PhysicalCSMid.Origin);
						if (VZ.z < 0)
						{
							dfOffset2Beam = 0;
						}
						else
						{
							dfOffset2Beam = dfMainBeamHeight - dfBeam2Height;
						}
					}
				}
			}

			double dfProjTop = (double) Utils.getJointParameter (m_joint, "ProjTop", 15.0);
			int iPlateType = (int) Utils.getJointParameter (m_joint, "PlateType", 0);					// 0 = standard, 1 -> aligned with beam, 2 = bolt centered, 3 = mainBeam centered
			double dfBeamHeightBasedOnCS = (double) ((IBeam) Joint.InputObjects[0]).getProfType().getGeometricalData (eProfCommonData.cDnominalDepth);
			double dfPlateHeight = (double) Utils.getJointParameter (m_joint, "PlateHeight", dfBeamHeightBasedOnCS + 30);

			if (iPlateType == 0)
				dfResult = (dfPlateHeight - dfBeamHeightBasedOnCS) / 2 + dfOffset2Beam;
			else
				dfResult = dfProjTop + dfOffset2Beam;
			
			return dfResult;
		}
		
		/// <summary>
		/// Returns the cDweb value when the main beam's thickness is aligned with the direction,
		/// and the flange thickness otherwise.
		/// </summary>
		private double getMainBeamFaceThickness (int mainBeamIndex, int secBeamIndex)
		{
			bool bThicknessIsDirectionAligned;
			Utils.isMainBeamRotated ((IBeam) Joint.InputObjects[mainBeamIndex], (IBeam) Joint.InputObjects[secBeamIndex], out bThicknessIsDirectionAligned, true);

			if (bThicknessIsDirectionAligned)
				return ((IBeam) Joint.InputObjects[mainBeamIndex]).getProfType().getGeometricalData (eProfCommonData.cDweb);
			else 
				return ((IBeam) Joint.InputObjects[mainBeamIndex]).getProfType().getGeometricalData (eProfCommonData.cTflange);		
		}

		/// <summary>
		/// Writes one gauge type's plate thickness, gauge, bolts per side and inner spacing into
		/// the joint. The row count it receives is not stored.
		/// </summary>
		private void setGaugeValues (int nGaugeType)
		{
			int iNoBoltsPerSide;
			int iNoLines;
			double dfPlateThickness;
			double dfGaugeDist;
			double dfHorizIntermDist;

			Utils.GetGaugeValues4EndPlateJoints (nGaugeType, out dfPlateThickness, out iNoLines, out dfGaugeDist, out iNoBoltsPerSide, out dfHorizIntermDist);

			m_joint.SetJointParam (dfPlateThickness, "PlateThickness");
			m_joint.SetJointParam (dfGaugeDist, "GaugeDist");
			m_joint.SetJointParam (iNoBoltsPerSide, "NoBoltsPerSide");
			m_joint.SetJointParam (dfHorizIntermDist, "HorizIntermDist");
		}

		/// <summary>
		/// Tests whether the required horizontal edge distance, 1.75 × diameter rounded up to a
		/// unit step, fits. It fails only when that exceeds the larger of the two edge distances.
		/// Example, metric: 24 gives 42, rounded to 45, which is over an edge of 40, so the next
		/// gauge type is tried.
		/// </summary>
		private bool verifySituation4Presize ()
		{
			bool bRetVal = true;
			double dfBoltDefaultDiameter = Utils.getDefaultDBL ("C401_Diameter");
			double dfBeamHeight = (double) ((IBeam) Joint.InputObjects[0]).getProfType().getGeometricalData (eProfCommonData.cDnominalWidth);
			m_dfBoltDiameter = (double) Utils.getJointParameter (m_joint, "BoltsDiameter", Utils.getDefaultDBL ("C401_Diameter"));
			int nNoBoltsPerSide = (int) Utils.getJointParameter (m_joint, "NoBoltsPerSide", 1);
			double dfGaugeDist = (double) Utils.getJointParameter (m_joint, "GaugeDist", 120.0);
			double dfHorizIntermDist = (double) Utils.getJointParameter (m_joint, "HorizIntermDist", 50.0);
			double bNoBoltsPerSideProd = 2 * (nNoBoltsPerSide - 1) * dfHorizIntermDist;
			bNoBoltsPerSideProd += dfGaugeDist;

			// Plate geometry
			double dfLeftHorizEdgeDist, dfRightHorizEdgeDist;
			int iPlateType = (int) Utils.getJointParameter (m_joint, "PlateType", 0);						// 0 = standard, 1 -> aligned with beam, 2 = bolt centered, 3 = mainBeam centered
			double dfPlateWidth = (double) Utils.getJointParameter (m_joint, "PlateWidth", dfBeamHeight + 30);
			switch (iPlateType)
			{
				case 0:
				case 2:
				case 3:
					dfLeftHorizEdgeDist = (dfPlateWidth - bNoBoltsPerSideProd) / 2;
					dfRightHorizEdgeDist =  dfLeftHorizEdgeDist;
					break;
				default:			// Beam centered
					dfLeftHorizEdgeDist = (dfBeamHeight - bNoBoltsPerSideProd) / 2 + (double) Utils.getJointParameter (m_joint, "ProjLeft", 15.0);
					dfRightHorizEdgeDist = (dfBeamHeight - bNoBoltsPerSideProd) / 2 + (double) Utils.getJointParameter (m_joint, "ProjRight", 15.0);		
					break;
			}
			double dfTempEdgeDist = m_DesignSystem == DesignSystem.Metric ? Utils.roundValueUp (1.75 * m_dfBoltDiameter, 5) : Utils.roundValueUp (1.75 * m_dfBoltDiameter, 3.175);
			if (dfTempEdgeDist > System.Math.Max (dfLeftHorizEdgeDist, dfRightHorizEdgeDist) &&
				!Utils.Equals (System.Math.Max (dfLeftHorizEdgeDist, dfRightHorizEdgeDist), dfTempEdgeDist))
				bRetVal = false;

			return bRetVal;
		}
		
		private void setInputBeamData (JointDesignReport Report)
		{
			// Creates the formatter GenericString returns. The standard chapter added here is
			// chapter 0, where setConnectionCappacity later adds its section.
			m_UnitFormattableString = new UnitFormattableString (new UnitsManager (m_joint.Units));

			// Standard
			if (m_NAStandard == NAStandard.LRFD)
				Report.AddChapter (Prompts.Instance["Standard_LRFD"]);
			else
				Report.AddChapter (Prompts.Instance["Standard_ASD"]);

			// First beam info
			string bRunName = "";
			string assemblyID = "";
			assemblyID = Utils.GetAstID (m_joint, (IBeam) Joint.InputObjects[0]);
			bRunName = ((IBeam) Joint.InputObjects[0]).getProfType ().getRunname ();
			Report.AddSection (GenericString.Format (Prompts.Instance["SecondaryBeam1"], bRunName, assemblyID, m_BeamMaterial0.MaterialRunName));

			// Sec beam info
			assemblyID = Utils.GetAstID (m_joint, (IBeam) Joint.InputObjects[1]);	
			bRunName = ((IBeam) Joint.InputObjects[1]).getProfType().getRunname ();
			Report.AddSection (GenericString.Format (Prompts.Instance["SecondaryBeam2"], bRunName, assemblyID, m_BeamMaterial1.MaterialRunName));
		}

		/// <summary>
		/// Adds a capacity section to chapter 0 and lists maximum P and V, each only when positive
		/// and not near zero.
		/// </summary>
		private void setConnectionCappacity (JointDesignReport Report)
		{
			Report.Chapter[0].AddSection (Prompts.Instance["ConnectionCapacity_Title"]);
			if (Report.ConnectionCapacity.MaxP > 0 && !Utils.Equals (Report.ConnectionCapacity.MaxP, 0))
			{
				string sChapterNameForMaxP = GenericString.Format (Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);																	   
				Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph (sChapterNameForMaxP, ParagraphStatus.jrStatusOk);
			}
			if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals (Report.ConnectionCapacity.MaxV, 0))
			{
				string sChapterNameForMaxV = GenericString.Format (Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);					
				Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph (sChapterNameForMaxV, ParagraphStatus.jrStatusOk);
			}
		}

		#endregion
		#region Methods - Picture

		/// <summary>
		/// Reads the splice bitmap from a resource module and saves it beside the report, as JPEG
		/// for RTF and BMP otherwise. It then adds only the file name, the last path segment, as
		/// the report picture.
		/// </summary>
		private void AddJointPicture (JointDesignReport Report)
		{
			IntPtr hInst = LoadLibraryEx ("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
			Bitmap bmp = Bitmap.FromResource (hInst, "FRONTSPLICE");

			string path = m_joint.GetModuleOutputFileName (this);
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
			{
				path += ".jpg";
				bmp.Save (path, System.Drawing.Imaging.ImageFormat.Jpeg);
			}
			else
			{
				path += ".bmp";
				bmp.Save (path, System.Drawing.Imaging.ImageFormat.Bmp);
			}
	
			string sImageName = "";
			string[] sSplit = path.Split (new char []{'\\'});
			if (sSplit.Length - 1 > -1)
				sImageName = sSplit[sSplit.Length - 1];
			if (sImageName != null)
				Report.AddPicture (sImageName);

			FreeLibrary (hInst);
		}

		#endregion
	}
}
