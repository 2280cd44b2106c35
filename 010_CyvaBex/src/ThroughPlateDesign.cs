/*
 * Checks and presizes a bolted plate connection between a main beam (input 0) and two secondary
 * beams (inputs 1 and 2) for a steel joint host, and writes a short text report plus an RTF or
 * HTML detailed report. CheckJoint and PresizeJoint both load configuration, derive cope sizes and
 * per-case forces, then run bolt, plate, beam, coped-web, weld and (under positive axial load)
 * axial checks for each paired load case and each side; any failing check marks the joint as an
 * error. The checks share state through fields: setDefaultValues reloads materials, plate
 * thickness and bolt diameter for each side, and the current side's forces are copied into m_dfV,
 * m_dfP and their projections before that side's checks. Presizing seeds parameters from a
 * database table, grows the bolt diameter, plate thickness and weld size until the checks pass,
 * writes them back to the joint, and repeats the whole pass when the plate thickness changed.
 */
using System;
using System.Data;
using System.Data.Odbc;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = AstSTEELAUTOMATIONLib.eProfCommonData;

namespace CyvaBex
{
	/// <summary>
	/// Made visible to COM under a fixed GUID and implements both the module interface and the
	/// auto-connection interface, whose only member here is RecalculateSimpleMaxTorsor.
	/// </summary>
	[ComVisible(true)]
	[Guid("22947300-3CCE-4618-8EB1-75A297DC423D")]
	public class ThroughPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
	{
		/// <summary>
		/// Host joint set through the Joint property. Every check reads the input objects (index 0
		/// main beam, 1 and 2 the two secondary sides), the parameters and the output file name
		/// from it, so it must be set before CheckJoint or PresizeJoint runs.
		/// </summary>
		private StressModuleJoint		m_joint;
		/// <summary>
		/// Starts with zero copes and forces, RTF reports and a minimum height of 200 per side. The
		/// per-case arrays get length 1, so any loop bounded by the case-name arrays sees valid
		/// arrays before computeForcesValues replaces them with the real case data.
		/// </summary>
		public ThroughPlateDesign()
		{
			m_nRecalculateSimpleMaxTorsor = 0;
			m_dfTopCopeLength1 = 0.0;
			m_dfTopCopeDepth1 = 0.0;
			m_dfBottomCopeLength1 = 0.0;
			m_dfBottomCopeDepth1 = 0.0;
			m_DetailedReportFormat = eDetailedReportFormat.RTF;
			m_dfTopCopeLength2 = 0.0;
			m_dfTopCopeDepth2 = 0.0;
			m_dfBottomCopeLength2 = 0.0;
			m_dfBottomCopeDepth2 = 0.0;
			m_dfSecBeam1MinHeight = 200;
			m_dfSecBeam2MinHeight = 200;
			m_dfV_proj = 0.0;
			m_dfP_proj = 0.0;
			m_nBoltCheckMethod = 0;
			m_dfP = 0.0;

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
		}

		/// <summary>
		/// Empty finalizer; the dialog pages are released only through FreeUserPages and
		/// FreeUserTorsorsPage.
		/// </summary>
		~ThroughPlateDesign()
		{
		}

		#region INodeStressAppModule members
		//-----------------------------------------------------------------------------
		public StressModuleJoint Joint 
		{
			get {
					return m_joint;
				} 
			set {
					m_joint = value;
				}
		}
        //-----------------------------------------------------------------------------
        public string ModuleName
        {
            get
            {
                return "NA Design";
            }
        }
		//-----------------------------------------------------------------------------
		public string Standard 
		{
			get {
					return "Standard"; 
				}
			// The setter discards the value, so Standard always reads back the same constant text.
			set {
				}
		}
		//-----------------------------------------------------------------------------
		public bool DesignEngineAvailable()
		{
			return true;
		}			
		//------------------------------------------------
		public eJointStatus ExportJoint()
		{
			return eJointStatus.eJntStatus_Nothing;
		}
		//------------------------------------------------
		public void FreeUserPages()
		{
			// Disposes the pages created by GetUserPages and GetUserSettingsPages and clears the
			// references, so a repeated call does nothing.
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
		//------------------------------------------------
		public void FreeUserTorsorsPage()
		{
			// Releases the page created by GetUserTorsorsPage the same way; a null field is
			// skipped.
			if(m_SimpleTorsorsPage != null)
			{
				m_SimpleTorsorsPage.Dispose();
				m_SimpleTorsorsPage = null;
			}
		}
		//------------------------------------------------
		public bool GetFeatureName(ref string FeatureName)
		{
			FeatureName = "JOINT_DESIGN_NA";
			return true;
		}
		//------------------------------------------------
		public void InvalidFeature(int reserved)
		{
		}
		//------------------------------------------------
		public string GetExportName()
		{
			return ""; // this macro will not be used in export mode
		}
		//------------------------------------------------
		public string GetImportName()
		{
			return ""; // this macro will not be used in import mode
		}
		//------------------------------------------------
		public string GetLastReportFilename(bool bQuickReportFilename)
		{
			// The quick report is the short .txt file that CheckJoint and PresizeJoint always
			// write next to the detailed report.
			if(bQuickReportFilename)
			{
				return m_joint.GetModuleOutputFileName(this).ToString()+".txt";
			}
			
			// ReportFormat 0 means RTF and any other value means HTML, the same mapping
			// computeForcesValues uses. As a side effect the chosen format is stored in
			// m_DetailedReportFormat, which the check and presize runs read again before writing.
			int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
			if(0 == nReportFormat)
			{
				m_DetailedReportFormat = eDetailedReportFormat.RTF;
				return m_joint.GetModuleOutputFileName(this).ToString()+".rtf";
			}
			else
			{
				m_DetailedReportFormat = eDetailedReportFormat.HTML;
				return m_joint.GetModuleOutputFileName(this).ToString()+".html";
			}
		}
		//------------------------------------------------
		public void GetProcessingModes(out bool bCheckAvailable,
									   out bool bPresizeAvailable,	
									   out bool bImportAvailable,
									   out bool bExportAvailable,
									   out bool bUseLoadCasesAvailable)
		{
			bCheckAvailable			= true;
			bPresizeAvailable		= true; 
			bImportAvailable		= false;
			bExportAvailable		= false;
			// Load cases are offered only when the module data AutomaticValues is 0;
			// computeForcesValues treats the value 1 as a single automatic reaction for side 1
			// instead of loading cases.
			bUseLoadCasesAvailable	= (0 == (int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues"));
		}
		//------------------------------------------------
		public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
		{
			
			// Each call creates a new dialog bound to this module and hands its window handle,
			// narrowed to a 32-bit int, to the host as the page.
			m_pTorsorsPage				= new TorsorsDlg(false);
			m_pTorsorsPage.setJoint(this);
			RulePage pAdd				= m_joint.CreateRulePage();

			pAdd.title					= 88136;
			pAdd.hWnd					= m_pTorsorsPage.Handle.ToInt32(); 
			pagesRet.Add(pAdd);
		}

		//------------------------------------------------
		public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
		{
			// The sheet prompt and the page title use the same prompt id.
			pPropSheetData.SheetPrompt	= 88140;
			m_pSettingsPage				= new NAStandardDlg(false);
			m_pSettingsPage.setJoint(this);

			RulePage pAdd				= m_joint.CreateRulePage();

			pAdd.title					= 88140;
			pAdd.hWnd					= m_pSettingsPage.Handle.ToInt32();
			pagesSettingsRet.Add(pAdd);
		}
		//------------------------------------------------
		public void GetUserTorsorsPage(RulePage pageRet)
		{
			// Only the handle is filled in on the page the host supplies; no title is set here.
			m_SimpleTorsorsPage			= new SimpleTorsorsDlg(false);
			m_SimpleTorsorsPage.setJoint(this);
			
			pageRet.hWnd				= m_SimpleTorsorsPage.Handle.ToInt32();
		}

		//------------------------------------------------
		public eJointStatus ImportJoint()
		{
			return eJointStatus.eJntStatus_Nothing; // this macro will not be used in import mode so don't handle this
		}
		//------------------------------------------------
		public eJointStatus CheckJoint()
		{
			// The result stays Nothing when the joint does not have exactly three input objects.
			// Otherwise it becomes Ok and turns into Error as soon as any single check fails, but
			// the remaining checks still run so the report is complete.
			eJointStatus nError		= eJointStatus.eJntStatus_Nothing;
			if(m_joint.InputObjects.Count != 3)
			{
				return nError;
			}

			// Configuration (standard, design system, thread condition, weld strength) must be
			// loaded before setInputBeamData, which prints LRFD or ASD from m_NAStandard.
			setConfigurationData();

			JointDesignReport	Report = new JointDesignReport(new UnitsManager(m_joint.Units));
			Report.Name = Prompts.Instance["ThroughPlate_ReportTitle"];		
			// setInputBeamData also creates the formatter behind GenericString, so it has to run
			// before any GenericString.Format call below.
			setInputBeamData(Report);
			try
			{
				// Cope sizes are measured from the model geometry. If any geometry call throws,
				// both sides fall back to the parameter-based estimate, even when side 1 already
				// succeeded.
				computeCopeData(ref m_dfTopCopeLength1, ref m_dfBottomCopeLength1, ref m_dfTopCopeDepth1, ref m_dfBottomCopeDepth1, 1);
				computeCopeData(ref m_dfTopCopeLength2, ref m_dfBottomCopeLength2, ref m_dfTopCopeDepth2, ref m_dfBottomCopeDepth2, 2);
			}
			catch(System.Exception)
			{
				computeCopeData4Presize(1);
				computeCopeData4Presize(2);
			}

			bool			bShowLoadCaseName;
			// Fills the per-side force arrays and their projections, and decides whether chapter
			// headings are shown for each load case.
			computeForcesValues(out bShowLoadCaseName);

			// setDefaultValues reloads the shared fields (materials, plate thickness, bolt
			// diameter) for one side. It runs before each getBoltPattern because the pattern reads
			// m_dfBoltDiameter.
			setDefaultValues(true, 1);
			
			RectangularBoltPattern		BoltPattern1;
			getBoltPattern(out BoltPattern1, false, 1);

			setDefaultValues(true, 2);
			
			RectangularBoltPattern		BoltPattern2;
			getBoltPattern(out BoltPattern2, false, 2);

			// With named load cases the profile checks are written once up front; otherwise they
			// are repeated inside each case below.
			if(bShowLoadCaseName)
			{
				Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
				setDefaultValues(true, 1);
				checkSecondaryBeamProfile(Report, 1, true);
				setDefaultValues(true, 2);
				checkSecondaryBeamProfile(Report, 2, true);
			}

			nError = eJointStatus.eJntStatus_Ok;
			// Cases are paired by index between the two sides. When the arrays differ in length,
			// the extra cases of the longer side are not checked; for example, 3 cases on side 1
			// and 2 on side 2 give two iterations.
			for(int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
			{
				if(bShowLoadCaseName)
				{
					string sCaseName = m_sCaseName1[i];
					// A case name shared by both sides is shown once; different names are joined,
					// so LC1 and LC2 become LC1-LC2.
					if(m_sCaseName1[i] != m_sCaseName2[i])
					{
						sCaseName += "-" + m_sCaseName2[i];
					}
					Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], sCaseName));
				}
				
				Report.AddChapter(Prompts.Instance["RIGHT_BeamCheck_Title"]);
				// The per-side values are copied into the scalar fields that every check method
				// reads, so this copy must come before the checks for that side.
				setDefaultValues(true, 1);
				m_dfV = m_dfV1[i];
				m_dfP = m_dfP1[i];
				m_dfV_proj = m_dfV1_proj[i];
				m_dfP_proj = m_dfP1_proj[i];

				if(false == bShowLoadCaseName)
				{
					Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
					checkSecondaryBeamProfile(Report, 1, false);
				}
				
				if(checkBolts(Report, BoltPattern1, 1) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(checkPlate(Report, BoltPattern1, 1) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(checkBeam(Report, BoltPattern1, 1) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(checkCopedBeamWebStrength(Report, 1) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(checkWeld(Report, BoltPattern1, 1) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				// The axial check runs only for a projected axial force that is positive beyond
				// tolerance; zero or compression skips it.
				if(m_dfP_proj > 0.0 && false == Utils.Equals(m_dfP_proj, 0.0) && checkAxialLoad(Report, BoltPattern1, 1) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				
				Report.AddChapter(Prompts.Instance["LEFT_BeamCheck_Title"]);
				// Side 2 repeats the same sequence with its own shared values, bolt pattern and
				// force entries.
				setDefaultValues(true, 2);
				m_dfV = m_dfV2[i];
				m_dfP = m_dfP2[i];
				m_dfV_proj = m_dfV2_proj[i];
				m_dfP_proj = m_dfP2_proj[i];

				if(false == bShowLoadCaseName)
				{
					Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
					checkSecondaryBeamProfile(Report, 2, false);
				}
				
				if(checkBolts(Report, BoltPattern2, 2) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(checkPlate(Report, BoltPattern2, 2) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(checkBeam(Report, BoltPattern2, 2) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(checkCopedBeamWebStrength(Report, 2) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(checkWeld(Report, BoltPattern2, 2) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
				if(m_dfP_proj > 0.0 && false == Utils.Equals(m_dfP_proj, 0.0) && checkAxialLoad(Report, BoltPattern2, 2) == eJointStatus.eJntStatus_Error)
				{
					nError = eJointStatus.eJntStatus_Error;
				}
			}
		
			// Capacity values collected in the report are passed to the joint and then summarized
			// in the first chapter.
			Utils.SetParametersConnectionCapacity(m_joint, this, Report);

			setConnectionCappacity(Report);

            // The short text report is always written. The detailed report is RTF or HTML,
            // depending on the format read in computeForcesValues, and uses the same base file
            // name.
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this).ToString() + ".txt");
			if(eDetailedReportFormat.RTF == m_DetailedReportFormat)
			{
				Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this).ToString() + ".rtf");
			}
			else
			{
			    Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this).ToString() + ".html");
			}

			return nError;
		}
		//------------------------------------------------
		public eJointStatus PresizeJoint()
		{
			// Unlike CheckJoint, presizing writes new parameter values (plate thickness, bolt
			// diameter, rows, set-out, weld size) into the joint before and during the checks.
			eJointStatus nError			= eJointStatus.eJntStatus_Nothing; 
			if(m_joint.InputObjects.Count != 3)
			{
				return nError;
			}

			setConfigurationData();
           
			RectangularBoltPattern	BoltPattern1;
			// SetPresizeValues seeds each side from the table lookup and writes the resulting
			// parameters. The loop below rebuilds the pattern from the joint parameters for every
			// side and pass.
			SetPresizeValues(out BoltPattern1, 1);

			RectangularBoltPattern	BoltPattern2;
			SetPresizeValues(out BoltPattern2, 2);

			bool					bShowLoadCaseName;
			computeForcesValues(out bShowLoadCaseName);

			m_bRedoAllChecking = true;
			// The whole report is rebuilt while presizePlate reports a changed plate thickness.
			// For example, if the thickness grows from 10 to 12, the flag is set; on the next pass
			// setDefaultValues reads 12 back from the joint, the first plate attempt passes, the
			// flag stays false and the loop ends.
			while(m_bRedoAllChecking)
			{
				JointDesignReport	Report = new JointDesignReport(new UnitsManager(m_joint.Units));
				Report.Name = Prompts.Instance["ThroughPlate_ReportTitle"];
				setInputBeamData(Report);
				if(bShowLoadCaseName)
				{
					Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
					checkSecondaryBeamProfile(Report, 1, true);
					checkSecondaryBeamProfile(Report, 2, true);
				}

				// Cleared before the sides run, so only a thickness change in this pass requests
				// another pass.
				m_bRedoAllChecking = false;

				nError = eJointStatus.eJntStatus_Ok;
				for(int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
				{
					if(bShowLoadCaseName)
					{
						string sCaseName = m_sCaseName1[i];
						if(m_sCaseName1[i] != m_sCaseName2[i])
						{
							sCaseName += "-" + m_sCaseName2[i];
						}
						Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], sCaseName));
					}

					for(int nSide = 1; nSide < 3; nSide++)
					{
						RectangularBoltPattern	BoltPattern;
						if(nSide == 1)
						{
							Report.AddChapter(Prompts.Instance["RIGHT_BeamCheck_Title"]);
							getBoltPattern(out BoltPattern, false, nSide);
							m_dfV = m_dfV1[i];
							m_dfP = m_dfP1[i];
							m_dfV_proj = m_dfV1_proj[i];
							m_dfP_proj = m_dfP1_proj[i];
						}
						else
						{
							Report.AddChapter(Prompts.Instance["LEFT_BeamCheck_Title"]);
							getBoltPattern(out BoltPattern, false, nSide);
							m_dfV = m_dfV2[i];
							m_dfP = m_dfP2[i];
							m_dfV_proj = m_dfV2_proj[i];
							m_dfP_proj = m_dfP2_proj[i];
						}

						// In presize mode the plate material comes from the default setting, not
						// from the created plate. This runs after getBoltPattern, but presizeBolts
						// rebuilds the pattern with the reloaded diameter before it checks.
						setDefaultValues(false, nSide);
						
						if(false == bShowLoadCaseName)
						{
							Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
							checkSecondaryBeamProfile(Report, nSide, false);
						}
						
						// The pattern is passed by reference, so the plate, beam and axial checks
						// below use the pattern with the diameter presizeBolts settled on.
						if(presizeBolts(Report, ref BoltPattern, nSide) == eJointStatus.eJntStatus_Error)
						{
							nError = eJointStatus.eJntStatus_Error;
						}

						// Recomputed after the bolt step because row parameters in the joint may
						// have been written; presizeWeld reads the resulting plate heights.
						computePlateHeightAtMainFace4Presize();

						if(presizePlate(Report, BoltPattern, nSide) == eJointStatus.eJntStatus_Error)
						{
							nError = eJointStatus.eJntStatus_Error;
						}
						if(checkBeam(Report, BoltPattern, nSide) == eJointStatus.eJntStatus_Error)
						{
							nError = eJointStatus.eJntStatus_Error;
						}
						if(checkCopedBeamWebStrength(Report, nSide) == eJointStatus.eJntStatus_Error)
						{
							nError = eJointStatus.eJntStatus_Error;
						}
						if(presizeWeld(Report, nSide) == eJointStatus.eJntStatus_Error)
						{
							nError = eJointStatus.eJntStatus_Error;
						}
						if(m_dfP_proj > 0.0 && false == Utils.Equals(m_dfP_proj, 0.0) && checkAxialLoad(Report, BoltPattern, nSide) == eJointStatus.eJntStatus_Error)
						{
							nError = eJointStatus.eJntStatus_Error;
						}
					}
				}

				Utils.SetParametersConnectionCapacity(m_joint, this, Report);

				setConnectionCappacity(Report);

				Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this).ToString() + ".txt");
				if(eDetailedReportFormat.RTF == m_DetailedReportFormat)
				{
					Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this).ToString() + ".rtf");
				}
				else
				{
					Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this).ToString() + ".html");
				}
			}

			return nError;
		}
		//------------------------------------------------
		public void ShowAutoConnectionSituationPages(bool bReadOnly)
		{
			// Blocks until the parameters dialog is closed; the read-only flag is handed to the
			// dialog together with this module.
			ThroughPlateParametersDlg	ParamsDlg	= new ThroughPlateParametersDlg();
			ParamsDlg.setJoint(this, bReadOnly);
			ParamsDlg.ShowDialog();
		}
		#endregion

		#region INodeStressAppAutoConnection members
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
	
		#region Private members
		/// <summary>
		/// Pages handed to the host by window handle; they are kept here until the Free methods
		/// dispose them.
		/// </summary>
		private TorsorsDlg				m_pTorsorsPage;
		private NAStandardDlg			m_pSettingsPage;
		private SimpleTorsorsDlg		m_SimpleTorsorsPage;
		private int						m_nRecalculateSimpleMaxTorsor;
		private NAStandard				m_NAStandard;
		private DesignSystem			m_DesignSystem;
		private eBoltThreadCondition	m_BoltThreadCondition;
		private	eDetailedReportFormat	m_DetailedReportFormat;
		/// <summary>
		/// Read from configuration and optionally overridden by module data; passed unchanged to
		/// every bolt check as UseElasticMethod.
		/// </summary>
		private int						m_nBoltCheckMethod;
		/// <summary>
		/// Uniform-load reactions filled by getBeamUniformLoadEffort; computeForcesValues
		/// overwrites them for side 2 after side 1 has used them.
		/// </summary>
		private double					m_dfTRPlastic;
		private double					m_dfTRElastic;
		private double					m_dfVR;
		/// <summary>
		/// Shear and axial force of the side being checked, copied from the per-case arrays before
		/// each side's checks; m_dfV_proj and m_dfP_proj are the matching values from
		/// getCombinedForcesDataAtMain.
		/// </summary>
		private double					m_dfV;
		private double					m_dfP;
		private double					m_dfV_proj;
		private double					m_dfP_proj;
		/// <summary>
		/// Per-case arrays aligned by index: case i on side 1 uses m_sCaseName1[i], m_dfV1[i],
		/// m_dfP1[i] and the two side-1 projections, and side 2 works the same way.
		/// </summary>
		private string[]				m_sCaseName1;
		private string[]				m_sCaseName2;
		private double[]				m_dfV1;
		private double[]				m_dfP1;
		private double[]				m_dfV2;
		private double[]				m_dfP2;
		private double[]				m_dfV1_proj;
		private double[]				m_dfP1_proj;
		private double[]				m_dfV2_proj;
		private double[]				m_dfP2_proj;
		/// <summary>
		/// Weld metal strength derived from the configured electrode through Utils.getFEXXValue.
		/// </summary>
		private double					m_dfFEXX;

		private Material				m_MainBeamMaterial;
		private Material				m_SecBeam1Material;
		private Material				m_SecBeam2Material;
		private Material				m_PlateMaterial;
		private int						m_nDefaultUniformLoad;
		private double					m_dfHoleTolerance;
		/// <summary>
		/// Shared by both sides; setDefaultValues reloads it from the PlateThickness parameter for
		/// each side, and presizePlate increases it.
		/// </summary>
		private double					m_dfPlateThickness;
		private double					m_dfBoltDiameter;
		private double					m_dfSecBeam1MinHeight;
		private double					m_dfSecBeam2MinHeight;
		/// <summary>
		/// Plate height at the main beam face for each side; checkWeld and presizeWeld use it as
		/// the weld length input.
		/// </summary>
		private double					m_dfPlateHeightAtMainFace1;
		private double					m_dfPlateHeightAtMainFace2;
		/// <summary>
		/// Cope sizes per side, either measured by computeCopeData or estimated by
		/// computeCopeData4Presize; a zero value means no cope on that edge.
		/// </summary>
		private double					m_dfTopCopeLength1;
		private double					m_dfTopCopeDepth1;
		private double					m_dfBottomCopeLength1;
		private double					m_dfBottomCopeDepth1;
		private double					m_dfTopCopeLength2;
		private double					m_dfTopCopeDepth2;
		private double					m_dfBottomCopeLength2;
		private double					m_dfBottomCopeDepth2;
		/// <summary>
		/// Set by presizePlate when it changed the plate thickness; it drives the outer loop of
		/// PresizeJoint.
		/// </summary>
		private bool					m_bRedoAllChecking;

		private UnitFormattableString	m_UnitFormattableString;
		/// <summary>
		/// Valid only after setInputBeamData has created m_UnitFormattableString.
		/// </summary>
		private UnitFormattableString	GenericString
		{
			get
			{
				return m_UnitFormattableString;
			}
		}
				
		/// <summary>
		/// Checks the bolt group of one side, with the plate as the first connected part and the
		/// secondary beam web as the second. The load angle comes from
		/// getCombinedForcesAngleAtSecondary, and the alignment flag is chosen from BoltsAlignment1
		/// or BoltsAlignment2.
		/// </summary>
		private eJointStatus checkBolts(
			JointDesignReport				Report,
			RectangularBoltPattern			BoltPattern,
			int								nSide)
		{
			eJointStatus	bRes;
			double[]		dfSigmaUa = new double[2];
			double[]		dfSigmaUb = new double[2];

			dfSigmaUb[0] = m_dfPlateThickness;
			dfSigmaUb[1] = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness);
			dfSigmaUa[0] = m_PlateMaterial.Fu;//der niedrigere Wert sollte der letzte sein
			double  dfAngle = 0.0;		
			if(nSide == 1)
			{
				dfSigmaUa[1] = m_SecBeam1Material.Fu;
				int nBoltsAlignment1 = (int)Utils.getJointParameter(m_joint, "BoltsAlignment1", 0);
				if(nBoltsAlignment1 == 0)
				{
					Utils.getCombinedForcesAngleAtSecondary ((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], false, m_dfP, m_dfV, out dfAngle);
				}
				else
				{
					Utils.getCombinedForcesAngleAtSecondary ((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], true, m_dfP, m_dfV, out dfAngle);
				}

			}
			else
			{
				dfSigmaUa[1] = m_SecBeam2Material.Fu;
				int nBoltsAlignment2 = (int)Utils.getJointParameter(m_joint, "BoltsAlignment2", 0);
				// When SameForOtherSide1 is 1, side 2 takes the alignment of side 1, so both sides
				// share one layout choice.
				int nSameForOtherSide1 = (int)Utils.getJointParameter(m_joint, "SameForOtherSide1", 1);
				if(nSameForOtherSide1 == 1)
				{
					nBoltsAlignment2 = (int)Utils.getJointParameter(m_joint, "BoltsAlignment1", 0);
				}
				if(nBoltsAlignment2 == 0)
				{
					Utils.getCombinedForcesAngleAtSecondary ((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[2], false, m_dfP, m_dfV, out dfAngle);
				}
				else
				{
					Utils.getCombinedForcesAngleAtSecondary ((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[2], true, m_dfP, m_dfV, out dfAngle);
				}
			}
			// A ChangeSide value above 1 means two identical connected parts; the bolt, plate,
			// weld and axial checks then receive 2, otherwise 1.
			int nConnectedParts = (int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1 ? 2 : 1;

			Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
			BoltStrengthCheck c = new BoltStrengthCheck(NAJoints.ThroughPlate, new UnitsManager(m_joint.Units), 
														Report, m_NAStandard, m_DesignSystem,
														BoltPattern, dfSigmaUa, dfSigmaUb, false, dfAngle);
			// Vertical offsets are given for the plate (index 0, none) and the secondary beam
			// (index 1, from set-out and top cope depth). The beam's horizontal offset is the
			// negative cut-back, so a CutBack1 of 10 gives -10.
			c.BoltVerticalTopOffset[0] = 0.0;
			c.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToSecBeam(BoltPattern, nSide);

			c.BoltHorizontalLeftOffset[0] = 0.0;
			c.BoltHorizontalLeftOffset[1] = (nSide == 1) ? -(double)Utils.getJointParameter(m_joint, "CutBack1", 10.0) :
														   -(double)Utils.getJointParameter(m_joint, "CutBack2", 10.0);
			c.UseElasticMethod = m_nBoltCheckMethod;
            c.ThreadCondition = m_BoltThreadCondition;
            c.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			c.NumberOfIdenticalConnObjs = nConnectedParts;

			// A zero or negative axial force is treated as pure shear.
			if(m_dfP < 0.0 || Utils.Equals(m_dfP, 0.0))
			{
				c.OnlyShearForceExists = true;
			}

			// The first argument is the resultant of V and P; for example, V = 60 and P = 25 give
			// 65. A check result of 0 maps to Ok and any other value maps to Error.
			bRes = ((int)c.Check(Math.Sqrt(m_dfV * m_dfV + m_dfP * m_dfP), m_dfP_proj, m_dfV_proj, m_dfV) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;

			return bRes;
		}
		//---------------------------------------------------------------------------
		private eJointStatus checkPlate(
			JointDesignReport				Report,
			RectangularBoltPattern			BoltPattern,
			int								nSide)
		{
            eJointStatus bRes = eJointStatus.eJntStatus_Nothing;
            
            // The value passed in the beam-height argument of PlateStrengthCheck is read from the
            // web thickness of the secondary profile. dDist is the sum of every entry of
            // IntermedDistRows, including the group starts and the end distance that
            // getBoltPattern writes.
            double dSecBeamHeight = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness);
			double dDist = 0.0;
			for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
			{
				dDist += BoltPattern.IntermedDistRows[i];
			}

			Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
			PlateStrengthCheck c = new PlateStrengthCheck(
													new UnitsManager(m_joint.Units), Report, 
													m_NAStandard, BoltPattern, m_DesignSystem,
													m_dfPlateThickness, dSecBeamHeight, 
													dDist, m_PlateMaterial);
			int nConnectedParts = (int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1 ? 2 : 1;
			c.NumberOfIdenticalConnObjs = nConnectedParts;

			// Only the projected shear is checked for the plate.
			bRes = ((int)(c.Check(m_dfV_proj)) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;

			return bRes;
		}
		//---------------------------------------------------------------------------
		private eJointStatus checkBeam(
			JointDesignReport				Report,
			RectangularBoltPattern			BoltPattern,
			int								nSide)
		{
			// Builds the beam strength check with the side's minimum height and material. That
			// height comes from the geometry in computeCopeData or from SetPresizeValues, and
			// otherwise stays at the constructor's 200.
			eJointStatus bRes	= eJointStatus.eJntStatus_Nothing;
			double dThickness	= m_dfPlateThickness;
			double dBeamHeight	= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness);

			BeamStrengthCheck c;
			Report.AddChapter(Prompts.Instance["JCheck_BeamChecking"]);

			if(nSide == 1)
			{
				c = new BeamStrengthCheck(NAJoints.ThroughPlate, new UnitsManager(m_joint.Units), 
												Report, m_NAStandard,
												BoltPattern, m_DesignSystem, 
												dBeamHeight, dThickness, 
												m_dfSecBeam1MinHeight, m_SecBeam1Material, true);
				c.BoltHorizontalLeftOffset = -(double)Utils.getJointParameter(m_joint, "CutBack1", 10.0);
			}
			else
			{
				c = new BeamStrengthCheck(NAJoints.ThroughPlate, new UnitsManager(m_joint.Units), 
												Report, m_NAStandard, 
												BoltPattern, m_DesignSystem, 
												dBeamHeight, dThickness,
												m_dfSecBeam2MinHeight, m_SecBeam2Material, true);
				c.BoltHorizontalLeftOffset = -(double)Utils.getJointParameter(m_joint, "CutBack2", 10.0);
			}
			// Uses the same vertical offset as the bolt check, so both checks see the rows at the
			// same position.
			c.BoltVerticalTopOffset = getBoltRowsStartDistOffsetToSecBeam(BoltPattern, nSide);

			bRes = ((int)c.Check(m_dfV_proj) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;

			return bRes;
		}
		//---------------------------------------------------------------------------
		private eJointStatus checkCopedBeamWebStrength(
			JointDesignReport				Report,
			int								nSide)
		{
			// Reads the cope switches TopCopeTS and TopCopeBS for the side. A value above 1 forces
			// that cope to zero in the shared fields before the test, which also affects later
			// users of those fields.
			eJointStatus	bRes			= eJointStatus.eJntStatus_Nothing;
			string			sBeamMaterial;
			double			dCutBack;
			int				nTopCopeTS;
			int				nBottomCopeBS;

			if(nSide == 1)
			{
				sBeamMaterial	= m_SecBeam1Material.MaterialName;
				dCutBack		= (double)Utils.getJointParameter(m_joint, "CutBack1", 10.0);
				nTopCopeTS		= (int)Utils.getJointParameter(m_joint, "TopCopeTS1", 0);
				nBottomCopeBS	= (int)Utils.getJointParameter(m_joint, "TopCopeBS1", 0);
			}
			else
			{
				sBeamMaterial	= m_SecBeam2Material.MaterialName;
				dCutBack		= (double)Utils.getJointParameter(m_joint, "CutBack2", 10.0);
				nTopCopeTS		= (int)Utils.getJointParameter(m_joint, "TopCopeTS2", 0);
				nBottomCopeBS	= (int)Utils.getJointParameter(m_joint, "TopCopeBS2", 0);
			}
			// The value in dFlangeThickness is read as the profile's nominal depth.
			double dFlangeThickness	= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_NominalDepth); 
			double dWebThickness	= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness);
			
			if(nBottomCopeBS > 1)
			{
				if(nSide == 1)
				{
					m_dfBottomCopeDepth1	= 0.0;
					m_dfBottomCopeLength1	= 0.0;
				}
				else
				{
					m_dfBottomCopeDepth2	= 0.0;
					m_dfBottomCopeLength2	= 0.0;
				}
			}
			if(nTopCopeTS > 1)
			{
				if(nSide == 1)
				{
					m_dfTopCopeDepth1		= 0.0;
					m_dfTopCopeLength1		= 0.0;
				}
				else
				{
					m_dfTopCopeDepth2		= 0.0;
					m_dfTopCopeLength2		= 0.0;
				}
			}
			// Returns Ok without adding a report chapter when neither edge has a cope, meaning
			// each edge is either switched off or has a non-positive depth or length. For example,
			// a top depth of 0 and a bottom length of 0 skip the check.
			if(nSide == 1)
			{
				if((nTopCopeTS > 1) ||
					(m_dfTopCopeDepth1 < 0.0 || Utils.Equals(m_dfTopCopeDepth1, 0.0) ||
					 m_dfTopCopeLength1 < 0.0 || Utils.Equals(m_dfTopCopeLength1, 0.0)))
				{
					if((nBottomCopeBS > 1) ||
						(m_dfBottomCopeDepth1 < 0.0 || Utils.Equals(m_dfBottomCopeDepth1, 0.0) ||
						 m_dfBottomCopeLength1 < 0.0 || Utils.Equals(m_dfBottomCopeLength1, 0.0)))
					{
						return eJointStatus.eJntStatus_Ok;
					}
				}
			}
			if(nSide == 2)
			{
				if((nTopCopeTS > 1) ||
					(m_dfTopCopeDepth2 < 0.0 || Utils.Equals(m_dfTopCopeDepth2, 0.0) ||
					 m_dfTopCopeLength2 < 0.0 || Utils.Equals(m_dfTopCopeLength2, 0.0)))
				{
					if((nBottomCopeBS > 1) ||
						(m_dfBottomCopeDepth2 < 0.0 || Utils.Equals(m_dfBottomCopeDepth2, 0.0) ||
						 m_dfBottomCopeLength2 < 0.0 || Utils.Equals(m_dfBottomCopeLength2, 0.0)))
					{
						return eJointStatus.eJntStatus_Ok;
					}
				}
			}
			
			Report.AddChapter(Prompts.Instance["JCheck_CopedBeamWebStrengthChecking"]);
			CopedBeamWebStrengthCheck c;
			
			if(nSide == 1)
			{
				c = new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units), 
                    Report, m_NAStandard, sBeamMaterial, dCutBack,
					m_dfTopCopeLength1, m_dfBottomCopeLength1,
					m_dfTopCopeDepth1, m_dfBottomCopeDepth1,
                    dFlangeThickness, dWebThickness);
				// The net section modulus is computed from the cope depths of the same side.
				c.Snet = Utils.getSectionModulus((IBeam)m_joint.InputObjects[1], m_dfTopCopeDepth1, m_dfBottomCopeDepth1);
			}
			else
			{
				c = new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units), 
                    Report, m_NAStandard,sBeamMaterial, dCutBack, 
					m_dfTopCopeLength2, m_dfBottomCopeLength2,
					m_dfTopCopeDepth2, m_dfBottomCopeDepth2,
                    dFlangeThickness, dWebThickness);
				c.Snet = Utils.getSectionModulus((IBeam)m_joint.InputObjects[2], m_dfTopCopeDepth2, m_dfBottomCopeDepth2);
			}

			bRes = ((int)c.Check(m_dfV_proj) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;

			return bRes;
		}
		//---------------------------------------------------------------------------
		private eJointStatus checkWeld(
			JointDesignReport				Report,
			RectangularBoltPattern			BoltPattern,
			int								nSide)
		{
			// The weld size comes from ThicknessAtMain, and the weld length comes from this side's
			// plate height at the main face.
			eJointStatus	bRes = eJointStatus.eJntStatus_Nothing;
			double			dWeldSize = (double)Utils.getJointParameter(m_joint, "ThicknessAtMain", Utils.getDefaultDBL("C800_Thickness"));
			double			dBeamHeight;
			
			if(nSide == 1)
			{
				dBeamHeight = m_dfPlateHeightAtMainFace1;
			}
			else
			{
				dBeamHeight = m_dfPlateHeightAtMainFace2;
			}
			
			int				n = 1;	
			int				nCombiSiteWelding = -1;
			double[]		dfSigmaUa = new double[2];
			double[]		dfSigmaUb = new double[2];

			dfSigmaUb[0] = m_dfPlateThickness;
			dfSigmaUb[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness); //--- web thickness
			dfSigmaUa[0] = m_PlateMaterial.Fu;
			dfSigmaUa[1] = m_MainBeamMaterial.Fu;
			
			// Searches the created objects for the first weld with role Weld#11 or Weld#21. If one
			// is found and reports a combi value other than -1, two weld lines are used (n = 2);
			// otherwise one.
			for(int i = 0; i < m_joint.CreatedObjects.Count; i++)
			{
				if(m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld#11" ||
				   m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld#21")
				{
					nCombiSiteWelding = ((IWeld)(m_joint.CreatedObjects[i])).IsCombiWelding();
					break;
				}
			}
			
			if(nCombiSiteWelding != -1)
			{
				n = 2;
			}

			Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
			WeldStrengthCheck c = new WeldStrengthCheck(NAJoints.ThroughPlate, new UnitsManager(m_joint.Units),
														Report, m_NAStandard, m_DesignSystem,
														dBeamHeight, dWeldSize, m_dfFEXX, n, dfSigmaUb, dfSigmaUa, true);
			int nConnectedParts = (int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1 ? 2 : 1;
			c.NumberOfIdenticalConnObjs = nConnectedParts;
			// The maximum weld size is not checked.
			c.doCheckMaxWeldSize = false;

			// Checked against the unprojected resultant, as in checkBolts.
			bRes = ((int)c.Check(Math.Sqrt(m_dfV * m_dfV + m_dfP * m_dfP)) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;

			return bRes;
		}
		//---------------------------------------------------------------------------
		private eJointStatus checkAxialLoad(
			JointDesignReport				Report,
			RectangularBoltPattern			BoltPattern,
			int								nSide)
		{
			// The same pattern is passed to both pattern arguments; prying is switched off and the
			// plate is the object checked. It is called only for a positive projected axial force.
			eJointStatus bRes = eJointStatus.eJntStatus_Nothing;
			double dSecBeamWebThickness = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness); 

			string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			AxialLoadCheck c = new AxialLoadCheck(	new UnitsManager(m_joint.Units), Report, m_NAStandard, 
												BoltPattern, BoltPattern, 
												m_DesignSystem, 
												m_dfPlateThickness, m_PlateMaterial, sBoltStandard, dSecBeamWebThickness);
			
			c.PryingCheck = false;
			c.ObjectStrengthOnAxialLoad = true;
			c.ObjectIsPlate = true;
			int nConnectedParts = (int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1 ? 2 : 1;
			c.NumberOfIdenticalConnObjs = nConnectedParts;

			bRes = ((int)c.Check(m_dfP_proj) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;

			return bRes;
		}
		//---------------------------------------------------------------------------
		private eJointStatus presizeBolts(
			JointDesignReport				Report,
			ref RectangularBoltPattern		BoltPattern,
			int								nSide)
		{
			// Starts at Error so the search loop runs at least once.
			eJointStatus	bRes			= eJointStatus.eJntStatus_Error;
			string			sBoltStandard	= (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			string			sBoltSet		= (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
			string			sBoltMaterial	= (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
			double			dAngle			= 0.0;
			// The original diameter and row count are kept so a failed search can be rolled back.
			double			dOrigBoltDiameter	= m_dfBoltDiameter;
			int				nOrigNrRows;
			double[]		dfSigmaUa = new double[2];
			double[]		dfSigmaUb = new double[2];

			dfSigmaUb[0] = m_dfPlateThickness;
			dfSigmaUb[1] = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness);
			dfSigmaUa[0] = m_PlateMaterial.Fu;
			if(nSide == 1)
			{
				nOrigNrRows = (int)Utils.getJointParameter(m_joint, "Gr1Lines1", 2);
				dfSigmaUa[1] = m_SecBeam1Material.Fu;
				int nBoltsAlignment1 = (int)Utils.getJointParameter(m_joint, "BoltsAlignment1", 0);
				if(nBoltsAlignment1 == 0)
				{
					Utils.getCombinedForcesAngleAtSecondary ((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], false, m_dfP, m_dfV, out dAngle);
				}
				else
				{
					Utils.getCombinedForcesAngleAtSecondary ((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], true, m_dfP, m_dfV, out dAngle);
				}
			}
			else
			{
				nOrigNrRows = (int)Utils.getJointParameter(m_joint, "Gr1Lines2", 2);
				dfSigmaUa[1] = m_SecBeam2Material.Fu;
				int nBoltsAlignment2 = (int)Utils.getJointParameter(m_joint, "BoltsAlignment2", 0);
				int nSameForOtherSide1 = (int)Utils.getJointParameter(m_joint, "SameForOtherSide1", 1);
				if(nSameForOtherSide1 == 1)
				{
					nBoltsAlignment2 = (int)Utils.getJointParameter(m_joint, "BoltsAlignment1", 0);
				}
				if(nBoltsAlignment2 == 0)
				{
					Utils.getCombinedForcesAngleAtSecondary ((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[2], false, m_dfP, m_dfV, out dAngle);
				}
				else
				{
					Utils.getCombinedForcesAngleAtSecondary ((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[2], true, m_dfP, m_dfV, out dAngle);
				}

			}
			int nConnectedParts = (int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1 ? 2 : 1;
			bool bDiameterIsOk = true;
			// Attempts are written to a scratch report; only its last chapter and its capacity
			// values reach the caller's report at the end.
			JointDesignReport	BoltsCheckReport = new JointDesignReport(new UnitsManager(m_joint.Units));
			BoltsCheckReport.Name = Prompts.Instance["CurrentReport"];
			// Tries the current diameter, then each next available size, until one passes or
			// getNextAvailableBoltDiameter reports no further size. For example, if 16 fails and
			// 20 passes, the loop ends with 20 stored in the joint.
			while(bRes != eJointStatus.eJntStatus_Ok && bDiameterIsOk != false)
			{
				// Rebuilt on every attempt because getBoltPattern reads m_dfBoltDiameter, which
				// the previous failed attempt advanced.
				getBoltPattern(out BoltPattern, false, nSide);
				BoltsCheckReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
				// Capacity values are reset so only the final attempt's values are carried over.
				BoltsCheckReport.ConnectionCapacity.resetValues();
				BoltStrengthCheck c = new BoltStrengthCheck(NAJoints.ThroughPlate, new UnitsManager(m_joint.Units), 
															BoltsCheckReport, m_NAStandard, m_DesignSystem, 
															BoltPattern, dfSigmaUa, dfSigmaUb, false, dAngle);

				// Marks the check as presizing rather than checking.
				c.UsedForChecking = false;
				c.BoltVerticalTopOffset[0] = 0.0;
				c.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToSecBeam(BoltPattern, nSide);
				
				c.BoltHorizontalLeftOffset[0] = 0.0;
				if(nSide == 1)
				{
					c.BoltHorizontalLeftOffset[1] = -(double)Utils.getJointParameter(m_joint, "CutBack1", 10.0);
				}
				else
				{
					c.BoltHorizontalLeftOffset[1] = -(double)Utils.getJointParameter(m_joint, "CutBack2", 10.0);
				}
                c.ThreadCondition = m_BoltThreadCondition;
				c.BoltStandard = sBoltStandard;
				c.NumberOfIdenticalConnObjs = nConnectedParts;
				c.UseElasticMethod = m_nBoltCheckMethod;

				if(m_dfP < 0.0 || Utils.Equals(m_dfP, 0.0))
				{
					c.OnlyShearForceExists = true;
				}
				bRes = ((int)c.Check(Math.Sqrt(m_dfV * m_dfV + m_dfP * m_dfP), m_dfP_proj, m_dfV_proj, m_dfV) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;

				if(bRes != eJointStatus.eJntStatus_Ok)
				{
                    double dActualDiameter = m_dfBoltDiameter;
                    // The next size is written to the joint and to the field at once, so the next
                    // getBoltPattern picks it up.
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, dActualDiameter, out bDiameterIsOk);

                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
				}
			}
			// On failure the original diameter and rows are written back and checked once more, so
			// the report shows the failing result for the user's values, not for the largest size
			// tried.
			if(bRes != eJointStatus.eJntStatus_Ok)
			{
				m_joint.SetJointParam(dOrigBoltDiameter, "BoltsDiameter");
				m_dfBoltDiameter = dOrigBoltDiameter;
				if(nSide == 1)
				{
					m_joint.SetJointParam(nOrigNrRows, "Gr1Lines1");
				}
				else
				{
					m_joint.SetJointParam(nOrigNrRows, "Gr1Lines2");
				}
				BoltPattern.BoltDiameter = m_dfBoltDiameter;
				getBoltPattern(out BoltPattern, false, nSide);
				BoltsCheckReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
				BoltsCheckReport.ConnectionCapacity.resetValues();
				BoltStrengthCheck c = new BoltStrengthCheck(NAJoints.ThroughPlate, new UnitsManager(m_joint.Units), 
															BoltsCheckReport, m_NAStandard,  m_DesignSystem,
															BoltPattern, dfSigmaUa, dfSigmaUb, false, dAngle);
				c.UsedForChecking = false;
				c.BoltVerticalTopOffset[0] = 0.0;
				c.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToSecBeam(BoltPattern, nSide);
				c.BoltHorizontalLeftOffset[0] = 0.0;
                if (nSide == 1)
                {
                    c.BoltHorizontalLeftOffset[1] = -(double)Utils.getJointParameter(m_joint, "CutBack1", 10.0);
                }
                else
                {
                    c.BoltHorizontalLeftOffset[1] = -(double)Utils.getJointParameter(m_joint, "CutBack2", 10.0);
                }
				c.ThreadCondition = m_BoltThreadCondition;
				c.BoltStandard = sBoltStandard;
				c.NumberOfIdenticalConnObjs = nConnectedParts;
				c.UseElasticMethod = m_nBoltCheckMethod;

				if(m_dfP < 0.0 || Utils.Equals(m_dfP, 0.0))
				{
					c.OnlyShearForceExists = true;
				}
				bRes = ((int)c.Check(Math.Sqrt(m_dfV * m_dfV + m_dfP * m_dfP), m_dfP_proj, m_dfV_proj, m_dfV) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;
			}
			else
			{
				// On success the passing diameter is stored in both the field and the joint.
				m_dfBoltDiameter = BoltPattern.BoltDiameter;
				m_joint.SetJointParam(m_dfBoltDiameter, "BoltsDiameter");
			}
			Report.ConnectionCapacity.setNecessaryValuesFrom(BoltsCheckReport.ConnectionCapacity);
			Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
			// Replaces the empty chapter just added with the scratch report's last chapter.
			Report.Chapter[Report.Chapter.Length - 1] = BoltsCheckReport.Chapter[BoltsCheckReport.Chapter.Length - 1];
			return bRes;
		}
		//---------------------------------------------------------------------------
		private eJointStatus presizePlate(
			JointDesignReport				Report,
			RectangularBoltPattern			BoltPattern,
			int								nSide)
		{
			eJointStatus	bRes			= eJointStatus.eJntStatus_Nothing;
			
            double dThickness = m_dfPlateThickness;

			// As in checkPlate, the secondary profile's web thickness fills the height argument,
			// and dDist sums every row-spacing entry.
			double dSecBeamHeight = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness);
			double dDist = 0.0;
			for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
			{
				dDist += BoltPattern.IntermedDistRows[i];
			}
			
			JointDesignReport	PlateCheckReport = new JointDesignReport(new UnitsManager(m_joint.Units));
			PlateCheckReport.Name = Prompts.Instance["CurrentReport"];
			// Up to 10 attempts, adding 1 to the thickness in metric after each failure. For
			// example, starting at 10, failures at 10 and 11 and a pass at 12 store 12 and request
			// another full pass.
			for(int i = 0; bRes != eJointStatus.eJntStatus_Ok && i < 10; i++)
			{
				PlateCheckReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
				PlateCheckReport.ConnectionCapacity.resetValues();
				PlateStrengthCheck c = new PlateStrengthCheck(
														new UnitsManager(m_joint.Units), PlateCheckReport, 
                                                        m_NAStandard, BoltPattern, 
                                                        m_DesignSystem, m_dfPlateThickness, dSecBeamHeight, 
														dDist, m_PlateMaterial);

				bRes = ((int)(c.Check(m_dfV_proj)) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;
				if(bRes != eJointStatus.eJntStatus_Ok)
				{
					if(m_DesignSystem == DesignSystem.Metric)
					{
						m_dfPlateThickness = m_dfPlateThickness + 1.0;
					}
					else
					{
						m_dfPlateThickness = m_dfPlateThickness + 1.5875; // increment by 1/16"
					}
				}
			}
			// After 10 failures the original thickness is written back and checked once, which
			// produces the reported failure.
			if(bRes != eJointStatus.eJntStatus_Ok)
			{
                m_joint.SetJointParam(dThickness, "PlateThickness");
                m_dfPlateThickness = dThickness;
               
				PlateCheckReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
				PlateCheckReport.ConnectionCapacity.resetValues();
				PlateStrengthCheck c = new PlateStrengthCheck(
														new UnitsManager(m_joint.Units), PlateCheckReport, 
                                                        m_NAStandard, BoltPattern, m_DesignSystem,
														m_dfPlateThickness, dSecBeamHeight, 
														dDist, m_PlateMaterial);
				bRes = ((int)(c.Check(m_dfV_proj)) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;
			}
			else
			{
				m_joint.SetJointParam(m_dfPlateThickness, "PlateThickness");
				// Checks run earlier in this pass used the old thickness (the bolt check takes it
				// as one of its connected parts), so a change makes PresizeJoint rerun everything.
				if(!Utils.Equals(m_dfPlateThickness, dThickness))
				{
					m_bRedoAllChecking = true;
				}
			}
			Report.ConnectionCapacity.setNecessaryValuesFrom(PlateCheckReport.ConnectionCapacity);
			Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
			Report.Chapter[Report.Chapter.Length - 1] = PlateCheckReport.Chapter[PlateCheckReport.Chapter.Length - 1];
			return bRes;
		}
		//---------------------------------------------------------------------------
		private eJointStatus presizeWeld(
			JointDesignReport				Report,
			int								nSide)
		{
			eJointStatus	bRes = eJointStatus.eJntStatus_Nothing;
			double			dWeldSize	= (double)Utils.getJointParameter(m_joint, "ThicknessAtMain", Utils.getDefaultDBL("C800_Thickness"));
			double			dOrigWeldSize = dWeldSize;
			double			dBeamHeight;
			
			if(nSide == 1)
			{
				dBeamHeight = m_dfPlateHeightAtMainFace1;
			}
			else
			{
				dBeamHeight = m_dfPlateHeightAtMainFace2;
			}

			int				n = 1;	
            double[]		dfSigmaUa = new double[2];
			double[]		dfSigmaUb = new double[2];

            dfSigmaUb[0] = m_dfPlateThickness;
			dfSigmaUb[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness);
			dfSigmaUa[0] = m_PlateMaterial.Fu;
			dfSigmaUa[1] = m_MainBeamMaterial.Fu;

			// The starting size never falls below the stored ThicknessAtMain; the size derived
			// from the force can only raise it.
			double dSizeFromForce = 0.0;
			if(m_NAStandard == NAStandard.ASD)
			{
				double	dOmega	= 2.0;
				// Starting weld size taken from the resultant force, with the ASD safety factor
				// 2.0 dividing the capacity. For example, V=30 and P=40 give a resultant of 50,
				// which is then divided by n·0.6·FEXX·cos(45°)·height/2.
				dSizeFromForce	= Math.Sqrt(m_dfV * m_dfV + m_dfP * m_dfP) / (n * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dBeamHeight / dOmega);
			}
			else
			{
 				double	dPhi	= 0.75; // capacity factor
				// Same formula as ASD, except that the factor 0.75 multiplies the capacity instead
				// of 2.0 dividing it.
				dSizeFromForce	= Math.Sqrt(m_dfV * m_dfV + m_dfP * m_dfP) / (dPhi * n * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dBeamHeight);
			}
			if(dWeldSize < dSizeFromForce)
			{
				dWeldSize = dSizeFromForce;
			}
			
			JointDesignReport	WeldCheckReport = new JointDesignReport(new UnitsManager(m_joint.Units));
			WeldCheckReport.Name = Prompts.Instance["CurrentReport"];
			// Up to 10 attempts raise the size by 1 in metric after each failure. The weld size
			// lives only in the joint parameter, not in a field.
			for(int i = 0; bRes != eJointStatus.eJntStatus_Ok && i < 10; i++)
			{
				WeldCheckReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
				WeldCheckReport.ConnectionCapacity.resetValues();
				WeldStrengthCheck c = new WeldStrengthCheck(NAJoints.ThroughPlate, new UnitsManager(m_joint.Units),
															WeldCheckReport, m_NAStandard, m_DesignSystem,
															dBeamHeight, dWeldSize, m_dfFEXX, n, dfSigmaUb, dfSigmaUa, true);
				int nConnectedParts = (int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1 ? 2 : 1;
				c.NumberOfIdenticalConnObjs = nConnectedParts;
				c.doCheckMaxWeldSize = false;

				bRes = ((int)c.Check(Math.Sqrt(m_dfV * m_dfV + m_dfP * m_dfP)) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;
				if(bRes != eJointStatus.eJntStatus_Ok)
				{
					if(m_DesignSystem == DesignSystem.Metric)
					{
						dWeldSize = dWeldSize + 1;
					}
					else
					{
						dWeldSize = dWeldSize + 1.5875; // increment by 1/16"
					}
				}
			}
			// After 10 failures the original size is written back and checked once for the report.
			if(bRes != eJointStatus.eJntStatus_Ok)
			{
				m_joint.SetJointParam(dOrigWeldSize, "ThicknessAtMain");

				WeldCheckReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
				WeldCheckReport.ConnectionCapacity.resetValues();
				WeldStrengthCheck c = new WeldStrengthCheck(NAJoints.ThroughPlate, new UnitsManager(m_joint.Units),
															WeldCheckReport, m_NAStandard, m_DesignSystem,
															dBeamHeight, dOrigWeldSize, m_dfFEXX, n, dfSigmaUb, dfSigmaUa, true);
				int nConnectedParts = (int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1 ? 2 : 1;
				c.NumberOfIdenticalConnObjs = nConnectedParts;
				c.doCheckMaxWeldSize = false;

				bRes = ((int)c.Check(Math.Sqrt(m_dfV * m_dfV + m_dfP * m_dfP)) == 0) ? eJointStatus.eJntStatus_Ok : eJointStatus.eJntStatus_Error;
			}
			else
			{
				m_joint.SetJointParam(dWeldSize, "ThicknessAtMain");
			}
			Report.ConnectionCapacity.setNecessaryValuesFrom(WeldCheckReport.ConnectionCapacity);
			Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
			Report.Chapter[Report.Chapter.Length - 1] = WeldCheckReport.Chapter[WeldCheckReport.Chapter.Length - 1];
			return bRes;
		}
		//---------------------------------------------------------------------------
		private void checkSecondaryBeamProfile(
			JointDesignReport				Report,
			int								nSide,
			bool							bShowBeamSide)
		{
			// The profile check receives the profile's flange width and flange thickness as its
			// two radius arguments. Beam side 0 hides the side number, which is shown only in
			// named-load-case mode.
			double dFlangeRadius = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_FlangeWidth);
			double dWebRadius	= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_FlangeThickness);
			ProfileStrengthCheck	ProfileCheck = new ProfileStrengthCheck(new UnitsManager(m_joint.Units), Report,
                dFlangeRadius, dWebRadius);

            ProfileCheck.BeamSide = bShowBeamSide ? nSide : 0;
            ProfileCheck.Check();
		}

        //---------------------------------------------------------------------------
        private void computeCopeData(	    
			ref double						dTopCopeLength,
			ref double						dBottomCopeLength,
			ref double						dTopCopeDepth,
			ref double						dBottomCopeDepth,
			int								nSide)
		{
			// Measures the actual copes of secondary side nSide against the main beam from the
			// model solids and writes the lengths and depths through the ref arguments. Values
			// keep what the caller passed where no intersection is found. COM exceptions are not
			// caught here, which makes CheckJoint fall back to the parameter estimate.
			IBeam			theMidBeam = (IBeam)m_joint.InputObjects[0];
			IBeam			theConBeam = (IBeam)m_joint.InputObjects[nSide];

			ICS3d			csTopOuter = null, csTopInner = null;
			eBeamEnd		beEndTop = default(eBeamEnd), beEndBot = default(eBeamEnd);
			ICS3d			csConShorteningCut;
			DSCGEOMCOMLib.plane		planeShortening		= new DSCGEOMCOMLib.planeClass();
			DSCGEOMCOMLib.plane		planeParallel		= new DSCGEOMCOMLib.planeClass();
			DSCGEOMCOMLib.plane		planeTop			= new DSCGEOMCOMLib.planeClass();
			AstSTEELAUTOMATIONLib.IVector3d		normShortening, normTop;
			AstSTEELAUTOMATIONLib.IVector3d		normParallel		= theConBeam.PhysicalCSStart.XAxis;
            
			normTop = theConBeam.PhysicalCSStart.XAxis;
			normShortening = theConBeam.PhysicalCSStart.XAxis;
			csConShorteningCut = theConBeam.PhysicalCSStart;

			// Returns which end of the connected beam faces the main beam (beEndTop); only the end
			// values are used below.
			theConBeam.getCutOuterCS(true, theMidBeam, ref csTopOuter, ref csTopInner, ref beEndTop, ref beEndBot, true);

			// find theConBeam shortening feature
			for(int i = 0; i < theConBeam.getFeatures().Count; i++) 
			{
				// Among the shortening features, the one on the end facing the main beam supplies
				// the cut plane. If several match, the last one wins; with none, the beam's start
				// system is used.
				if((int)theConBeam.getFeatures()[i].Type == 206)  // FeatBeamShortening
				{
					eBeamEnd	be = ((IBeamShortening)theConBeam.getFeatures()[i]).BeamEnd;
                    if(be == beEndTop)
					{
						normShortening = ((IBeamShortening)theConBeam.getFeatures()[i]).Normal;
						csConShorteningCut = ((IBeamShortening)theConBeam.getFeatures()[i]).cs;
					}
				}
			}
			// When the facing end is the end rather than the start, the parallel and top
			// directions are reversed.
			if(beEndTop == eBeamEnd.AstBeamEndEnd)
			{
				normParallel.Multiply(-1);
				normTop.Multiply(-1);
			}
			
			IPoint3d poOnPlane;
			poOnPlane = csConShorteningCut.Origin;
			// The origin is moved 0.001 along the reversed normal, so the plane lies just off the
			// cut face; the scaled vector also serves as the plane normal.
			normShortening.Multiply(-0.001);
			poOnPlane.Add(normShortening);

			planeShortening.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)poOnPlane, (DSCGEOMCOMLib.Vector3d)normShortening);
			planeParallel.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)theConBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)theConBeam.PhysicalCSMid.XAxis);
			planeTop.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)theConBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)theConBeam.PhysicalCSMid.ZAxis);

			IPoint3d poFlange = theConBeam.PhysicalCSMid.Origin;
			string	sType = Utils.getBeamType(theConBeam);
			AstSTEELAUTOMATIONLib.IVector3d	vZ = null;
			// For W, C and U profiles the flange line starts at the top-flange left-bottom
			// reference axis point; other types use the beam's mid origin.
			if(sType == "W" || sType == "C" || sType == "U")
			{
				theConBeam.getRefAxisWCS(eProfRefAxis.AST_REFAXIS_TF_LEFT_BOTTOM, ref poFlange, ref vZ);
			}
			poFlange.Project((AstSTEELAUTOMATIONLib.IPlane)planeShortening, normParallel);
            
			DSCGEOMCOMLib.Line3d	line	= new DSCGEOMCOMLib.Line3dClass();
			DSCGEOMCOMLib.Line3d	hole	= new DSCGEOMCOMLib.Line3dClass();
			AstSTEELAUTOMATIONLib.IVector3d vec	= theConBeam.PhysicalCSMid.ZAxis;
			vec.Project((AstSTEELAUTOMATIONLib.IPlane)planeShortening);
			
			// Both lines run along the beam's Z axis projected into the cut plane: one through the
			// flange point, the other through the beam's mid origin.
			line.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)poFlange, (DSCGEOMCOMLib.Vector3d)vec);
			hole.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)theConBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)vec);

			IAstModeler pFlangeModeler = (IAstModeler)theConBeam.getAstModeler(eBodyContext.AstTotalBody);
			// The second modeler adds the additional bodies; the two enum values are summed as
			// ints to combine them.
			IAstModeler pFullModeler = (IAstModeler)theConBeam.getAstModeler((eBodyContext)(int)eBodyContext.AstTotalBody + (int)eBodyContext.AstWithAdditionals);
            
			// The top and bottom depths below come from the distances between the extreme points
			// of these two intersection sets.
			IPoint3dArray	pPoints = pFlangeModeler.intersectWithLine((AstSTEELAUTOMATIONLib.ILine3d)hole);
			IPoint3dArray	pLines = pFullModeler.intersectWithLine((AstSTEELAUTOMATIONLib.ILine3d)line);
			AstSTEELAUTOMATIONLib.IVector3d		vecFlange;

			for(int i = 0; i < pPoints.Count; i++)
			{
				pPoints[i].Project((AstSTEELAUTOMATIONLib.IPlane)planeShortening, normParallel);
			}

			// Depths are measured only when both sets have hits. The minimum height is the
			// distance between the first and last flange-line hits in the order returned, taken
			// before sorting.
			if((pLines.Count > 0) && (pPoints.Count > 0))
			{
				if(nSide == 1)
				{
					m_dfSecBeam1MinHeight = pLines[0].DistanceTo(pLines[pLines.Count - 1]);
				}
				else
				{
					m_dfSecBeam2MinHeight = pLines[0].DistanceTo(pLines[pLines.Count - 1]);
				}
				
				// Both sets are sorted along the mid Z axis, so index 0 is one extreme and Count-1
				// the other. Each depth is the gap between matching extremes, projected on the
				// plane normal to the beam axis.
				Utils.SortPoints(ref pLines, vecFlange = theConBeam.PhysicalCSMid.ZAxis);
				Utils.SortPoints(ref pPoints, vecFlange);
				
				vecFlange = pPoints[0].Subtract(pLines[0]);
				vecFlange.Project((AstSTEELAUTOMATIONLib.IPlane)planeParallel);
                				
				dTopCopeDepth = vecFlange.Length;
				vecFlange = pPoints[pPoints.Count - 1].Subtract(pLines[pLines.Count - 1]);
				vecFlange.Project((AstSTEELAUTOMATIONLib.IPlane)planeParallel);
				dBottomCopeDepth = vecFlange.Length;
			}
			if(pPoints.Count > 0)
			{
				// From each extreme centre-line point, a line along the beam axis is intersected
				// with the full body. The first hit after sorting gives the cope length, projected
				// onto the plane normal to Z.
				hole.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)pPoints[0], (DSCGEOMCOMLib.Vector3d)normParallel);
				IPoint3dArray	pLines1;
				pLines1 = pFullModeler.intersectWithLine((AstSTEELAUTOMATIONLib.ILine3d)hole);
				
				if(pLines1.Count > 0)
				{
					Utils.SortPoints(ref pLines1, normParallel);
					vecFlange = pLines1[0].Subtract(pPoints[0]);
					vecFlange.Project((AstSTEELAUTOMATIONLib.IPlane)planeTop);
   			    	dTopCopeLength = vecFlange.Length;
				}
				hole.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)pPoints[pPoints.Count - 1 ], (DSCGEOMCOMLib.Vector3d)normParallel);
				IPoint3dArray	p2Lines1;
				p2Lines1 = pFullModeler.intersectWithLine((AstSTEELAUTOMATIONLib.ILine3d)hole);
				if(p2Lines1.Count > 0)
				{
					Utils.SortPoints(ref p2Lines1, normParallel);
					vecFlange = p2Lines1[0].Subtract(pPoints[pPoints.Count - 1]);
					vecFlange.Project((AstSTEELAUTOMATIONLib.IPlane)planeTop);
   			    	dBottomCopeLength = vecFlange.Length;
				}
			}

			// Refreshes both plate heights at the main face; these depend only on joint
			// parameters, not on the measured copes.
			computePlateHeightAtMainFace4Presize();
		}

		//---------------------------------------------------------------------------
		private void getBoltPattern(
			out RectangularBoltPattern	BoltPattern,
			bool						bIncreaseNumberOfRows,
			int							nSide)
		{
			double	dfBoltDiameter				= m_dfBoltDiameter;
			// Two different keys select shared values. SameForOtherSide1 covers layout, plate
			// length, alignment, stagger and column spacing; SameOtherSide1 covers set-out, plate
			// height, row groups and the vertical end distance. With either key at 1, side 2 reads
			// side 1's keys for that block.
			int		nSameAsForOtherSide			= (int)Utils.getJointParameter(m_joint, "SameOtherSide1", 1);
			int		nSameForOtherSide1			= (int)Utils.getJointParameter(m_joint, "SameForOtherSide1", 1);

			int					nLayout;
			double				dPlateLength;
			int					nBoltsAlignment;
			int					nBoltStagger;
			double				dHorizEndDist;
			int					nNumberOfCols;
			double				dInt;
			double				dHorizEndDistEnd;

			if(nSide == 1 || nSameForOtherSide1 == 1)
			{
				nLayout = (int)Utils.getJointParameter(m_joint, "Layout1", 0);
				dPlateLength = (double)Utils.getJointParameter(m_joint, "PlateLength1", 0.0);
				nBoltsAlignment = (int)Utils.getJointParameter(m_joint, "BoltsAlignment1", 0);
				nBoltStagger = (int)Utils.getJointParameter(m_joint, "BoltStagger1", 0);
				dHorizEndDist = (double)Utils.getJointParameter(m_joint, "EdgeDistance1", Utils.getDefaultDBL("C0_Pattern_Wx"));
				nNumberOfCols = (int)Utils.getJointParameter(m_joint, "NumberOfBolts1", 2);
				dInt = (double)Utils.getJointParameter(m_joint, "IntermediateDistance1", Utils.getDefaultDBL("C0_Pattern_Dx"));
				dHorizEndDistEnd = (double)Utils.getJointParameter(m_joint, "EdgeDistanceEnd1", Utils.getDefaultDBL("C0_Pattern_Wx"));
			}
			else
			{
				nLayout = (int)Utils.getJointParameter(m_joint, "Layout2", 0);
				dPlateLength = (double)Utils.getJointParameter(m_joint, "PlateLength2", 0.0);
				nBoltsAlignment = (int)Utils.getJointParameter(m_joint, "BoltsAlignment2", 0);
				nBoltStagger = (int)Utils.getJointParameter(m_joint, "BoltStagger2", 0);
				dHorizEndDist = (double)Utils.getJointParameter(m_joint, "EdgeDistance2", Utils.getDefaultDBL("C0_Pattern_Wx"));
				nNumberOfCols = (int)Utils.getJointParameter(m_joint, "NumberOfBolts2", 2);
				dInt = (double)Utils.getJointParameter(m_joint, "IntermediateDistance2", Utils.getDefaultDBL("C0_Pattern_Dx"));
				dHorizEndDistEnd = (double)Utils.getJointParameter(m_joint, "EdgeDistanceEnd2", Utils.getDefaultDBL("C0_Pattern_Wx"));
			}
			
            int					nSetOut;
			double				dSetOutDistance;
            double				dPlateHeight;
			int					nGr1Lines;
			double				dGr1Start;
			double				dGr1IntDist;
			int					nGr2Lines;
			double				dGr2Start;
			double				dGr2IntDist;
			double				dVertEndDist2;

			
			if(nSide == 1 || nSameAsForOtherSide == 1)
			{
				nSetOut = (int)Utils.getJointParameter(m_joint, "SetOut1", 0);
				dSetOutDistance = (double)Utils.getJointParameter(m_joint, "SetOutDistance1", 75.0);
				dPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight1", 0.0);
				nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines1", 2);
				dGr1Start = (double)Utils.getJointParameter(m_joint, "Gr1Start1", 50.0);
				dGr1IntDist = (double)Utils.getJointParameter(m_joint, "Gr1IntDist1", 50.0);
				nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines1", 2);
				dGr2Start = (double)Utils.getJointParameter(m_joint, "Gr2Start1", 50.0);
				dGr2IntDist = (double)Utils.getJointParameter(m_joint, "Gr2IntDist1", 50.0);
				dVertEndDist2 = (double)Utils.getJointParameter(m_joint, "VertEndDist1", Utils.getDefaultDBL("C0_Pattern_Wx"));
			}
			else
			{
				nSetOut = (int)Utils.getJointParameter(m_joint, "SetOut2", 0);
				dSetOutDistance = (double)Utils.getJointParameter(m_joint, "SetOutDistance2", 75.0);
				dPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight2", 0.0);
				nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines2", 2);
				dGr1Start = (double)Utils.getJointParameter(m_joint, "Gr1Start2", 50.0);
				dGr1IntDist = (double)Utils.getJointParameter(m_joint, "Gr1IntDist2", 50.0);
				nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines2", 2);
				dGr2Start = (double)Utils.getJointParameter(m_joint, "Gr2Start2", 50.0);
				dGr2IntDist = (double)Utils.getJointParameter(m_joint, "Gr2IntDist2", 50.0);
				dVertEndDist2 = (double)Utils.getJointParameter(m_joint, "VertEndDist2", Utils.getDefaultDBL("C0_Pattern_Wx"));
			}

			int					nHoles;
			int					nHoleDirection;
			double				dOffset;
			double				dSlotLength;

			// For example, with layout 1 an edge distance of 30 and a CutBack1 of 10 become 40.
			if(nSide == 1)
			{
				if(1 == nLayout)
				{
					double	dCutBack = (double)Utils.getJointParameter(m_joint, "CutBack1", 10.0);
					//-- boltrow from main beam: +cutback
					dHorizEndDist += dCutBack;
				}
				nHoles				= (int)Utils.getJointParameter(m_joint, "SlottedParts1", 0);
				nHoleDirection		= (int)Utils.getJointParameter(m_joint, "SlotDirection1", 0);
				dOffset				= (double)Utils.getJointParameter(m_joint, "SlotOffset1", 0.0);
				dSlotLength			= (double)Utils.getJointParameter(m_joint, "SlotLength1", Utils.getDefaultDBL("C401_Diameter") * 2.0);

				// Adding a row writes the new count straight into the joint; on side 1 with
				// SameOtherSide1 at 1, side 2 gets the same count. Every call shown here passes
				// false.
				if(true == bIncreaseNumberOfRows)
				{
					nGr1Lines++;
					m_joint.SetJointParam(nGr1Lines, "Gr1Lines1");
					if(nSameAsForOtherSide == 1)
					{
						m_joint.SetJointParam(nGr1Lines, "Gr1Lines2");
					}
				}
			}
			else
			{
				if(1 == nLayout)
				{
					double	dCutBack = (double)Utils.getJointParameter(m_joint, "CutBack2", 10.0);
					//-- boltrow from main beam
					dHorizEndDist += dCutBack;
				}
				nHoles				= (int)Utils.getJointParameter(m_joint, "SlottedParts2", 0);
				nHoleDirection		= (int)Utils.getJointParameter(m_joint, "SlotDirection2", 0);
				dOffset				= (double)Utils.getJointParameter(m_joint, "SlotOffset2", 0.0);
				dSlotLength			= (double)Utils.getJointParameter(m_joint, "SlotLength2", Utils.getDefaultDBL("C401_Diameter") * 2.0);

				if(true == bIncreaseNumberOfRows)
				{
					nGr1Lines++;
					m_joint.SetJointParam(nGr1Lines, "Gr1Lines2");
				}
			}

			// Rows are the sum of both groups and columns come from NumberOfBolts; the loop below
			// fills hole data at indices 0 and 1.
			BoltPattern	= new RectangularBoltPattern(m_DesignSystem,
												nGr1Lines + nGr2Lines,
												nNumberOfCols,
												dfBoltDiameter,
												2);
			
			// evT takes the group 1 start; entries 1 to n1-1 hold the group 1 spacing, entry n1
			// the group 2 start, the next n2-1 entries the group 2 spacing, and entry n1+n2 the
			// vertical end distance. With n1 = 3 and n2 = 0, entries 1 and 2 get the spacing and
			// entry 3 the end distance.
			BoltPattern.evT		= dGr1Start; 
			for (int j = 1; j < nGr1Lines; j++)
			{
				BoltPattern.IntermedDistRows[j]		= dGr1IntDist; 
			}

			if(nGr2Lines > 0)
			{
				BoltPattern.IntermedDistRows[nGr1Lines]		= dGr2Start; 
				for (int j = 1; j < nGr2Lines; j++)
				{
					BoltPattern.IntermedDistRows[nGr1Lines + j]		= dGr2IntDist; 
				}
			}
			BoltPattern.IntermedDistRows[nGr1Lines + nGr2Lines]		= dVertEndDist2; 

			// Columns follow the same scheme: ehL is the edge distance (already raised by the
			// cut-back for layout 1), entries 1 to cols-1 hold the spacing, and entry cols holds
			// the far edge distance.
			BoltPattern.ehL		= dHorizEndDist; 
			for (int j = 1; j < nNumberOfCols; j++)
			{
				BoltPattern.IntermedDistCols[j]		= dInt; 
			}
			
			BoltPattern.IntermedDistCols[nNumberOfCols]	= dHorizEndDistEnd; 

			// SlottedParts 2 slots hole set 0, 1 slots set 1, 3 slots both, and other values slot
			// none. SlotDirection 0 makes the slot horizontal with a horizontal offset; any other
			// value makes it vertical with a vertical offset.
			for(int j = 0; j < 2; j++)
			{
				if((j == 0 && (nHoles == 2 || nHoles == 3)) ||
				   (j == 1 && (nHoles == 1 || nHoles == 3)))
				{
					if(nHoleDirection == 0)
					{
						BoltPattern.Hole.HorizLength[j]		= (double)dSlotLength;
						BoltPattern.Hole.VertLength[j]		= (double)dfBoltDiameter + m_dfHoleTolerance;
						BoltPattern.Hole.HorizOffset[j]		= (double)dOffset;
						BoltPattern.Hole.VertOffset[j]		= (double)0.0;
					}
					else
					{
						BoltPattern.Hole.HorizLength[j]		= (double)dfBoltDiameter + m_dfHoleTolerance;
						BoltPattern.Hole.VertLength[j]		= (double)dSlotLength;
						BoltPattern.Hole.HorizOffset[j]		= (double)0.0;
						BoltPattern.Hole.VertOffset[j]		= (double)dOffset;
					}
				}
				else
				{
					// Round holes are the bolt diameter plus the hole tolerance in both
					// directions, for example 20 + 2 = 22.
					BoltPattern.Hole.HorizLength[j]		= (double)dfBoltDiameter + m_dfHoleTolerance;
					BoltPattern.Hole.VertLength[j]		= (double)dfBoltDiameter + m_dfHoleTolerance;
					BoltPattern.Hole.HorizOffset[j]		= (double)0.0;
					BoltPattern.Hole.VertOffset[j]		= (double)0.0;
				}
			}
		}

		//---------------------------------------------------------------------------
		private double getBoltRowsStartDistOffsetToSecBeam(RectangularBoltPattern pBoltPattern, int nSide)
		{
			double			dOffset = 0.0;
			int				nGr1Lines, nSetOut;
			double			dSetOutDist;
			double			dCopeDepth;
            double dWebHeight;

			if(nSide == 1)
			{
				nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines1", 2);
				nSetOut = (int)Utils.getJointParameter(m_joint, "SetOut1", 0);
				dSetOutDist = (double)Utils.getJointParameter(m_joint, "SetOutDistance1", 75.0);
				dCopeDepth = m_dfTopCopeDepth1;
			}
			else
			{
				nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines2", 2);
				nSetOut = (int)Utils.getJointParameter(m_joint, "SetOut2", 0);
				dSetOutDist = (double)Utils.getJointParameter(m_joint, "SetOutDistance2", 75.0);
				dCopeDepth = m_dfTopCopeDepth2;
			}
			// For example, SetOut 0 with a distance of 75 and a 25 top cope gives 50; SetOut 1
			// with 75, an evT of 50 and no cope gives 25.
			switch(nSetOut)
			{
				case 0 : // edge distance to StartX is used
					dOffset = dSetOutDist - dCopeDepth;
					break;
				case 1 : // edge distance to the first hole of group 1 is used
					dOffset = dSetOutDist - pBoltPattern.evT - dCopeDepth;
					break;
				case 2 : // the middle of group 1 is used
                    dWebHeight = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_NominalDepth);
					// Half the nominal depth is reduced by sv times (rows - 1) / 2, by evT and by
					// the cope depth. Any SetOut value other than 0, 1 or 2 returns 0.
					dOffset = dWebHeight / 2.0 - pBoltPattern.sv * (nGr1Lines - 1) / 2.0 - pBoltPattern.evT - dCopeDepth;
					break;
			}

			return dOffset;
		}

		//---------------------------------------------------------------------------
		private	void SetPresizeValues(out RectangularBoltPattern	BoltPattern,
									  int							nSide)
		{
			double				dfBoltDiameter			= 0.0;
			double				dThickness				= 0.0;
			int					nGr1Lines				= 0;
			double				dTopOfSteelToFirstHole	= 0.0;
			double				dNetWebHeight			= 0.0;
			
            dNetWebHeight			= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_NominalDepth);
			// The table lookup is keyed on the mapped nominal depth for the design system. When no
			// row is found or the query fails, the joint parameters keep their current values.
			double	dDim = Utils.getMappedNominalDepth((IBeam)m_joint.InputObjects[nSide], m_DesignSystem);
			if(getGeneralPresizeValues(dDim, 
									  ref dfBoltDiameter, ref dThickness, ref nGr1Lines, ref dTopOfSteelToFirstHole)
			  ) 
			{
				m_joint.SetJointParam(dThickness, "PlateThickness");
				m_dfPlateThickness = dThickness;
				m_joint.SetJointParam(dfBoltDiameter, "BoltsDiameter");
				m_dfBoltDiameter = dfBoltDiameter;

				if(nSide == 1)
				{
					int nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines1", 0);
					if(nGr1Lines > nGr2Lines)
					{
						// Group 1 gets the table's rows minus the rows already in group 2 (read
						// here with default 0): 5 table rows and 2 group-2 rows give 3. If group 2
						// already has as many rows, group 1 is left alone.
						m_joint.SetJointParam((int)(nGr1Lines - nGr2Lines), "Gr1Lines1");
					}
					double dGr1Start = ((double)Utils.getJointParameter(m_joint, "Gr1Start1", 50.0));
					// Set-out switches to mode 0 with distance = table top-of-steel distance minus
					// the group 1 start, for example 90 - 50 = 40.
					m_joint.SetJointParam(0, "SetOut1");
					m_joint.SetJointParam((double)(dTopOfSteelToFirstHole - dGr1Start), "SetOutDistance1");
				}
				else
				{
					int nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines2", 0);
					if(nGr1Lines > nGr2Lines)
					{
						m_joint.SetJointParam((int)(nGr1Lines - nGr2Lines), "Gr1Lines2");
					}
					double dGr1Start = ((double)Utils.getJointParameter(m_joint, "Gr1Start2", 50.0));
					m_joint.SetJointParam(0, "SetOut2");
					m_joint.SetJointParam((double)(dTopOfSteelToFirstHole - dGr1Start), "SetOutDistance2");
				}
			}
					
			// After the situation parameters are applied, the diameter is read back from the
			// joint, so m_dfBoltDiameter matches whatever the joint now holds.
			setSituationPresizeValues();
			m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", m_dfBoltDiameter);
			computeCopeData4Presize(nSide);

			if(nSide == 1)
			{
				// The minimum height is the nominal depth less both estimated copes, for example
				// 400 - 30 - 30 = 340.
				m_dfSecBeam1MinHeight = dNetWebHeight - m_dfTopCopeDepth1 - m_dfBottomCopeDepth1;
			}
			else
			{
				m_dfSecBeam2MinHeight = dNetWebHeight - m_dfTopCopeDepth2 - m_dfBottomCopeDepth2;
			}
			
			getBoltPattern(out BoltPattern, false, nSide);
			if(nSide == 1)
			{
				// The per-side plate height is first set to the sum of all row-spacing entries;
				// computePlateHeightAtMainFace4Presize below then overwrites both sides.
				m_dfPlateHeightAtMainFace1 = BoltPattern.IntermedDistRows[0];
				for (int j = 1; j < BoltPattern.IntermedDistRows.Length; j++)
				{
					m_dfPlateHeightAtMainFace1 = m_dfPlateHeightAtMainFace1 + BoltPattern.IntermedDistRows[j];
				}
			}
			else
			{
				m_dfPlateHeightAtMainFace2 = BoltPattern.IntermedDistRows[0];
				for (int j = 1; j < BoltPattern.IntermedDistRows.Length; j++)
				{
					m_dfPlateHeightAtMainFace2 = m_dfPlateHeightAtMainFace2 + BoltPattern.IntermedDistRows[j];
				}
			}

			computePlateHeightAtMainFace4Presize();
		}

		//---------------------------------------------------------------------------
		private void computePlateHeightAtMainFace4Presize()
		{
			// compute m_dfPlateHeightAtMainFace1, m_dfPlateHeightAtMainFace1 - the height of the plate at main beam for each connection side
			double	dTopOffset1, dBottomOffset1, dTopOffset2, dBottomOffset2, dPlateHeight1, dPlateHeight2;

			computeDistFromPlateToBeamMiddle4Presize(out dTopOffset1, out dBottomOffset1, out dPlateHeight1, 1);
			computeDistFromPlateToBeamMiddle4Presize(out dTopOffset2, out dBottomOffset2, out dPlateHeight2, 2);

			// Both sides get the larger top offset plus the larger bottom offset: tops 100 and 120
			// with bottoms 150 and 130 give 120 + 150 = 270.
			m_dfPlateHeightAtMainFace1 = Math.Max(dTopOffset1, dTopOffset2) +
										 Math.Max(dBottomOffset1, dBottomOffset2);
			m_dfPlateHeightAtMainFace2 = m_dfPlateHeightAtMainFace1;
			
			int		nPlateType = (int)Utils.getJointParameter(m_joint, "PlateType", 0);
			double	dfLeftProjection = (double)Utils.getJointParameter(m_joint, "LeftProjection", 0.0);
			double	dfRightProjection = (double)Utils.getJointParameter(m_joint, "RightProjection", 0.0);

			// For PlateType 1, a negative left projection gives side 1 its own plate height, and a
			// negative right projection does the same for side 2.
			if(nPlateType == 1)
			{
				if(dfLeftProjection < 0.0)
				{
					m_dfPlateHeightAtMainFace1 = dPlateHeight1;
				}
				if(dfRightProjection < 0.0)
				{
					m_dfPlateHeightAtMainFace2 = dPlateHeight2;
				}
			}
		}
		//---------------------------------------------------------------------------
		private void computeDistFromPlateToBeamMiddle4Presize(out double dTopOffset, out double dBottomOffset, out double dPlateHeight, int nSide)
		{
			dTopOffset				= 0.0;
			dBottomOffset			= 0.0;
			double	dNominalDepth	= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_NominalDepth);
			double	dFlangeThickness= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_FlangeThickness); 
			dPlateHeight			= 0.0;
			
			int		nSetOut, nGr1Lines, nGr2Lines;
			double	dSetOutDistance, dGr1Start, dGr1IntDist, dGr2Start, dGr2IntDist, dEndDist;
			// Uses the SameOtherSide1 key, as the row block of getBoltPattern does.
			int		nSameForOtherSide1			= (int)Utils.getJointParameter(m_joint, "SameOtherSide1", 1);
			if(nSide == 1 || nSameForOtherSide1 == 1)
			{
				nSetOut = (int)Utils.getJointParameter(m_joint, "SetOut1", 0);
				dSetOutDistance = (double)Utils.getJointParameter(m_joint, "SetOutDistance1", 75.0);
				nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines1", 2);
				dGr1Start = (double)Utils.getJointParameter(m_joint, "Gr1Start1", 50.0);
				dGr1IntDist = (double)Utils.getJointParameter(m_joint, "Gr1IntDist1", 50.0);
				nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines1", 2);
				dGr2Start = (double)Utils.getJointParameter(m_joint, "Gr2Start1", 50.0);
				dGr2IntDist = (double)Utils.getJointParameter(m_joint, "Gr2IntDist1", 50.0);
				dEndDist = (double)Utils.getJointParameter(m_joint, "VertEndDist1", Utils.getDefaultDBL("C0_Pattern_Wx"));
			}
			else
			{
				nSetOut = (int)Utils.getJointParameter(m_joint, "SetOut2", 0);
				dSetOutDistance = (double)Utils.getJointParameter(m_joint, "SetOutDistance2", 75.0);
				nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines2", 2);
				dGr1Start = (double)Utils.getJointParameter(m_joint, "Gr1Start2", 50.0);
				dGr1IntDist = (double)Utils.getJointParameter(m_joint, "Gr1IntDist2", 50.0);
				nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines2", 2);
				dGr2Start = (double)Utils.getJointParameter(m_joint, "Gr2Start2", 50.0);
				dGr2IntDist = (double)Utils.getJointParameter(m_joint, "Gr2IntDist2", 50.0);
				dEndDist = (double)Utils.getJointParameter(m_joint, "VertEndDist2", Utils.getDefaultDBL("C0_Pattern_Wx"));
			}

			int		nPlateType = (int)Utils.getJointParameter(m_joint, "PlateType", 0);
			double	dfTopProjection = (double)Utils.getJointParameter(m_joint, "TopProjection", 0.0);
			double	dfBottomProjection = (double)Utils.getJointParameter(m_joint, "BottomProjection", 0.0);

			// For example, group 1 with 3 lines, start 50 and spacing 75, no group 2 and an end
			// distance of 40 give 50 + 150 + 40 = 240.
			if(nGr1Lines != 0)
			{
				dPlateHeight += dGr1Start + (nGr1Lines - 1) * dGr1IntDist;
			}
			if(nGr2Lines != 0)
			{
				dPlateHeight += dGr2Start + (nGr2Lines - 1) * dGr2IntDist;
			}
			dPlateHeight += dEndDist;

			// For example, with SetOut 0, a nominal depth of 400 and a set-out distance of 75, the
			// top offset is 200 - 75 = 125, leaving 240 - 125 = 115 below.
			if(nSetOut == 0)  // edge distance to StartX is used
			{
				dTopOffset = dNominalDepth / 2 - dSetOutDistance;
			}
			else if(nSetOut == 1)  // edge distance to the first hole of group 1 is used
			{
				if(nGr1Lines != 0)
				{
					dTopOffset = dNominalDepth / 2 + dGr1Start - dSetOutDistance;
				}
				else
				{
					dTopOffset = dNominalDepth / 2 + dGr2Start - dSetOutDistance;
				}
			}
			else if(nSetOut == 2)  // the middle of group 1 is used
			{
				if(nGr1Lines != 0)
				{
					// The middle of the group lies (rows − 1)/2 spacings below the first hole.
					// With 3 rows the offset is start + 1·spacing.
					dTopOffset = dGr1Start + (nGr1Lines - 1) * dGr1IntDist / 2.0;
				}
				else
				{
					dTopOffset = dGr2Start + (nGr2Lines - 1) * dGr2IntDist / 2.0;
				}
			}
			// The bottom offset is the remainder of the plate height; PlateType 1 then adds the
			// top and bottom projections.
			dBottomOffset = dPlateHeight - dTopOffset;

			if(nPlateType == 1)
			{
				dTopOffset += dfTopProjection;
				dBottomOffset += dfBottomProjection;
			}
		}

		/// <summary>
		/// Measures the angle between global Z and the main beam's X axis; a value within 1e-05 of
		/// zero or of 6.2831854 counts as a column, so an axis pointing straight down does not.
		/// </summary>
		private bool isMainBeamColumn()
		{

			IBeam	theMidBeam = (IBeam)m_joint.InputObjects[0];
			AstSTEELAUTOMATIONLib.IVector3d mainBeamNormal = theMidBeam.PhysicalCSMid.XAxis;
			DSCGEOMCOMLib.Vector3d	gForceVector = new DSCGEOMCOMLib.Vector3dClass();
			gForceVector.Create(0, 0, 1);
			double dAngle = gForceVector.GetAngle((DSCGEOMCOMLib.Vector3d)mainBeamNormal);
			if((dAngle < 1e-05) || (Math.Abs(dAngle - 6.2831854) < 1e-05))
            {
                return true;
            }
			else
			{
				return false;
			}
		}

        //---------------------------------------------------------------------------
        private void computeCopeData4Presize(int nSide)
		{
			// dfSecBeamHeight holds the nominal depth of input 0, the main beam; the depth
			// adjustments below use its difference from the connected beam's depth.
			double				dfSecBeamHeight			= ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.CommonData_NominalDepth);
			double				dfMainBeamTfWidth		= ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.CommonData_FlangeWidth);
			double				dfMainBeamTwThick		= ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.CommonData_WebThickness);
			double				dfMainBeamTfThick		= ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.CommonData_FlangeThickness); 

			double				dCutBack;
			if(nSide == 1)
			{
				dCutBack			= (double)Utils.getJointParameter(m_joint, "CutBack1", 10.0);
			}
			else
			{
				dCutBack			= (double)Utils.getJointParameter(m_joint, "CutBack2", 10.0);
			}

			double				dfConBeamHeight			= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_NominalDepth);
			double				dfConBeamTfThick		= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_FlangeThickness); 
			double				dfConBeamRadius			= ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.CommonData_RootRadius); 

			bool				bIsMainBeamRotated		= false;
			
			Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], 
				(IBeam)m_joint.InputObjects[nSide], out bIsMainBeamRotated, true);

			bool				bIsConBeamRotated		= false;
			Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[nSide],
				(IBeam)m_joint.InputObjects[0], out bIsConBeamRotated, true);

			int					nTopShorteningIsEnabled = 1;
			int					nBottomShorteningIsEnabled = 1;
			
			// A main beam that is a column disables both automatic copes; otherwise
			// Utils.checkIfAutocopeIsEnabled decides for each edge.
			if ((isMainBeamColumn() == true))
            {
                nTopShorteningIsEnabled = 0;
                nBottomShorteningIsEnabled = 0;
            }
            else
            {
                Utils.checkIfAutocopeIsEnabled(ref nTopShorteningIsEnabled, ref nBottomShorteningIsEnabled, 1,
					(IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[nSide]);
            }

			int		nTopCopeTS;
			int		nBottomCopeBS;
            if(nSide == 1)
			{
				// Starts from the side's cope parameters (defaults: length 5, depth 10) and
				// adjusts them to the main beam geometry.
				m_dfTopCopeLength1		    = (double)Utils.getJointParameter(m_joint, "CopeLengthTS1", 5.0);
				m_dfTopCopeDepth1		    = (double)Utils.getJointParameter(m_joint, "CopeDepthTS1", 10.0);
				m_dfBottomCopeLength1	    = (double)Utils.getJointParameter(m_joint, "CopeLengthBS1", 5.0);
				m_dfBottomCopeDepth1	    = (double)Utils.getJointParameter(m_joint, "CopeDepthBS1", 10.0);
				nTopCopeTS			= (int)Utils.getJointParameter(m_joint, "TopCopeTS1", 0);
				nBottomCopeBS		= (int)Utils.getJointParameter(m_joint, "TopCopeBS1", 0);
				int		nCopeSettGapForFlangeTS	= (int)Utils.getJointParameter(m_joint, "CopeSettGapForFlangeTS1", 1);
				int		nCopeSettVerticalGapFlangeTS	= (int)Utils.getJointParameter(m_joint, "CopeSettVerticalGapFlangeTS1", 1);
				int		nCopeSettGapForFlangeBS	= (int)Utils.getJointParameter(m_joint, "CopeSettGapForFlangeBS1", 1);
				int		nCopeSettVerticalGapFlangeBS	= (int)Utils.getJointParameter(m_joint, "CopeSettVerticalGapFlangeBS1", 1);
				switch(nCopeSettGapForFlangeTS)
				{
					case 1: 
						// Mode 1 adds half the flange overhang and removes the cut-back: length 5,
						// flange width 200, web 10 and cut-back 10 give 5 + 95 - 10 = 90. Mode 2
						// subtracts half the web and the cut-back: 5 - 5 - 10 = -10, which is
						// clamped to 0 below.
						m_dfTopCopeLength1 = m_dfTopCopeLength1 + (dfMainBeamTfWidth - dfMainBeamTwThick) / 2 - dCutBack;
						break;
					case 2: // inner face
						m_dfTopCopeLength1 = m_dfTopCopeLength1 - dfMainBeamTwThick / 2 - dCutBack;
						break;
				}
				
				switch(nCopeSettGapForFlangeBS						)
				{
					case 1: 
						m_dfBottomCopeLength1 = m_dfBottomCopeLength1 + (dfMainBeamTfWidth - dfMainBeamTwThick) / 2 - dCutBack;
						break;
					case 2: // inner face
						m_dfBottomCopeLength1 = m_dfBottomCopeLength1 - dfMainBeamTwThick / 2 - dCutBack;
						break;
				}

				double	CopeSettGapForWebTS = 0.0;
				// Vertical mode 0 subtracts half the depth difference, and mode 1 also adds the
				// main flange thickness, with the web gap fixed at 0. Depth 10, depths 500 and 400
				// and a flange of 15 give -40 and -25, both later clamped to 0. Mode 3 sets the
				// length, not the depth.
				switch(nCopeSettVerticalGapFlangeTS)
				{
					case 0: // inner face
						m_dfTopCopeDepth1 = m_dfTopCopeDepth1 - (dfSecBeamHeight - dfConBeamHeight) / 2 - CopeSettGapForWebTS;
						break;
					case 1: // center
						m_dfTopCopeDepth1 = m_dfTopCopeDepth1 - (dfSecBeamHeight - dfConBeamHeight) / 2 + dfMainBeamTfThick - CopeSettGapForWebTS;
						break;
					case 3:
						m_dfTopCopeLength1 = dfConBeamTfThick + dfConBeamRadius;
						break;
				}

				switch(nCopeSettVerticalGapFlangeBS)
				{
					case 0: // inner face
						m_dfBottomCopeDepth1 = m_dfBottomCopeDepth1 - (dfSecBeamHeight - dfConBeamHeight) / 2 - CopeSettGapForWebTS;
						break;
					case 1: // center
						m_dfBottomCopeDepth1 = m_dfBottomCopeDepth1 - (dfSecBeamHeight - dfConBeamHeight) / 2 + dfMainBeamTfThick - CopeSettGapForWebTS;
						break;
					case 3:
						m_dfBottomCopeLength1 = dfConBeamTfThick + dfConBeamRadius;
						break;
				}
				// Negative results mean no cope on that edge and are clamped to 0.
				if(m_dfTopCopeLength1 < 0.0)
				{
					m_dfTopCopeLength1 = 0.0;
				}
				if(m_dfTopCopeDepth1 < 0.0)
				{
					m_dfTopCopeDepth1 = 0.0;
				}
				if(m_dfBottomCopeLength1 < 0.0)
				{
					m_dfBottomCopeLength1 = 0.0;
				}
				if(m_dfBottomCopeDepth1 < 0.0)
				{
					m_dfBottomCopeDepth1 = 0.0;
				}
			}
			else
			{
				// Side 2 applies the same rules with its own keys and fields.
				m_dfTopCopeLength2		= (double)Utils.getJointParameter(m_joint, "CopeLengthTS2", 5.0);
				m_dfTopCopeDepth2		= (double)Utils.getJointParameter(m_joint, "CopeDepthTS2", 10.0);
				m_dfBottomCopeLength2	= (double)Utils.getJointParameter(m_joint, "CopeLengthBS2", 5.0);
				m_dfBottomCopeDepth2	= (double)Utils.getJointParameter(m_joint, "CopeDepthBS2", 10.0);
				nTopCopeTS		= (int)Utils.getJointParameter(m_joint, "TopCopeTS2", 0);
				nBottomCopeBS	= (int)Utils.getJointParameter(m_joint, "TopCopeBS2", 0);
				int		nCopeSettGapForFlangeTS	= (int)Utils.getJointParameter(m_joint, "CopeSettGapForFlangeTS2", 1);
				int		nCopeSettVerticalGapFlangeTS	= (int)Utils.getJointParameter(m_joint, "CopeSettVerticalGapFlangeTS2", 1);
				int		nCopeSettGapForFlangeBS	= (int)Utils.getJointParameter(m_joint, "CopeSettGapForFlangeBS2", 1);
				int		nCopeSettVerticalGapFlangeBS	= (int)Utils.getJointParameter(m_joint, "CopeSettVerticalGapFlangeBS2", 1);
				switch(nCopeSettGapForFlangeTS)
				{
					case 1: 
						m_dfTopCopeLength2 = m_dfTopCopeLength2 + (dfMainBeamTfWidth - dfMainBeamTwThick) / 2 - dCutBack;
						break;
					case 2: // inner face
						m_dfTopCopeLength2 = m_dfTopCopeLength2 - dfMainBeamTwThick / 2 - dCutBack;
						break;
				}
				
				switch(nCopeSettGapForFlangeBS						)
				{
					case 1: 
						m_dfBottomCopeLength2 = m_dfBottomCopeLength2 + (dfMainBeamTfWidth - dfMainBeamTwThick) / 2 - dCutBack;
						break;
					case 2: // inner face
						m_dfBottomCopeLength2 = m_dfBottomCopeLength2 - dfMainBeamTwThick / 2 - dCutBack;
						break;
				}

				double	CopeSettGapForWebTS = 0.0;
				switch(nCopeSettVerticalGapFlangeTS)
				{
					case 0: // inner face
						m_dfTopCopeDepth2 = m_dfTopCopeDepth2 - (dfSecBeamHeight - dfConBeamHeight) / 2 - CopeSettGapForWebTS;
						break;
					case 1: // center
						m_dfTopCopeDepth2 = m_dfTopCopeDepth2 - (dfSecBeamHeight - dfConBeamHeight) / 2 + dfMainBeamTfThick - CopeSettGapForWebTS;
						break;
					case 3:
						m_dfTopCopeLength2 = dfConBeamTfThick + dfConBeamRadius;
						break;
				}

				switch(nCopeSettVerticalGapFlangeBS)
				{
					case 0: // inner face
						m_dfBottomCopeDepth2 = m_dfBottomCopeDepth2 - (dfSecBeamHeight - dfConBeamHeight) / 2 - CopeSettGapForWebTS;
						break;
					case 1: // center
						m_dfBottomCopeDepth2 = m_dfBottomCopeDepth2 - (dfSecBeamHeight - dfConBeamHeight) / 2 + dfMainBeamTfThick - CopeSettGapForWebTS;
						break;
					case 3:
						m_dfBottomCopeLength2 = dfConBeamTfThick + dfConBeamRadius;
						break;
				}
				if(m_dfTopCopeLength2 < 0.0)
				{
					m_dfTopCopeLength2 = 0.0;
				}
				if(m_dfTopCopeDepth2 < 0.0)
				{
					m_dfTopCopeDepth2 = 0.0;
				}
				if(m_dfBottomCopeLength2 < 0.0)
				{
					m_dfBottomCopeLength2 = 0.0;
				}
				if(m_dfBottomCopeDepth2 < 0.0)
				{
					m_dfBottomCopeDepth2 = 0.0;
				}
			}
			
			// swapping cope data
			if(((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam1", 1) == 0) && nSide == 1)
			{
				// Reached when TopDir4CopeIsSameAsZAxisBeam1 is 0 on side 1; top and bottom values
				// trade places after the clamping. Side 2 uses its own flag.
				double		temp;
				temp				= m_dfBottomCopeLength1;
				m_dfBottomCopeLength1	= m_dfTopCopeLength1;
				m_dfTopCopeLength1		= temp;
				temp				= m_dfBottomCopeDepth1;
				m_dfBottomCopeDepth1	= m_dfTopCopeDepth1;
				m_dfTopCopeDepth1		= temp;
			}

			if(((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam2", 1) == 0) && nSide == 2)
			{
				double	temp;
				temp				= m_dfBottomCopeLength2;
				m_dfBottomCopeLength2	= m_dfTopCopeLength2;
				m_dfTopCopeLength2		= temp;
				temp				= m_dfBottomCopeDepth2;
				m_dfBottomCopeDepth2	= m_dfTopCopeDepth2;
				m_dfTopCopeDepth2		= temp;
			}

			//---------------------------set the value to 0
			if((nTopCopeTS > 1) || ((nTopCopeTS == 0) && (nTopShorteningIsEnabled == 0)))
			{
				// An edge is zeroed when its switch is above 1, or when the switch is 0 and the
				// automatic cope for that edge is disabled; a switch value of 1 keeps the computed
				// values.
				if(nSide == 1)
				{
					m_dfTopCopeLength1		= 0.0;
					m_dfTopCopeDepth1		= 0.0;
				}
				else
				{
					m_dfTopCopeLength2		= 0.0;
					m_dfTopCopeDepth2		= 0.0;
				}
			}

			if((nBottomCopeBS > 1) || ((nBottomCopeBS == 0) && (nBottomShorteningIsEnabled == 0)))
			{
				if(nSide == 1)
				{
					m_dfBottomCopeLength1	= 0.0;
					m_dfBottomCopeDepth1	= 0.0;
				}
				else
				{
					m_dfBottomCopeLength2	= 0.0;
					m_dfBottomCopeDepth2	= 0.0;
				}
			}
		}
		//---------------------------------------------------------------------------
		private	bool getGeneralPresizeValues(
			double						dBeamHeight,
			ref double					dGeneralBoltDiam,
			ref double					dGeneralPlateThick,
			ref int						nGeneralNoRows,
			ref double					dTopOfSteelToFirstHole)
		{
			// Returns true only when a row was read; on a failure before that, the ref values keep
			// what the caller passed.
			bool		bRes = false;
			string table = "AISC_SettingsForShearPlate";
			// The depth is bound as an ODBC positional parameter (?); only the table name is built
			// into the text.
			string queueText = "SELECT " + table + ".BoltDiameter, " + 
												   table + ".Thickness, " + 
												   table + ".NumberOfRows, " + 
												   table + ".TopOfSteelToFirstHole " + 
									   " FROM " + table + 
									   " WHERE " + table + ".NominalDepth >= ?";
			
			DSCROOTSCOMLib.eDSN dsn = DSCROOTSCOMLib.eDSN.eDSN_NA_DataSource;
			// The connection string is looked up for the NA data source enum value.
			string strDB = DotNetRoots.DataSources.getDBConnectionString(dsn);
			OdbcConnection	sqlConnection	= new OdbcConnection(strDB);
			try
			{
				OdbcCommand	sqlCommand	= new OdbcCommand(queueText, sqlConnection);
				sqlCommand.Parameters.AddWithValue("@NominalDepth", dBeamHeight);
			
				sqlConnection.Open();
				OdbcDataReader dataReader = sqlCommand.ExecuteReader();
				// Takes the first row the reader returns among rows whose NominalDepth is at least
				// the given value; with no ORDER BY, which qualifying row comes first is up to the
				// database.
				while (dataReader.Read())
				{
					dGeneralBoltDiam		= dataReader.GetDouble(0);
					dGeneralPlateThick		= dataReader.GetDouble(1);
					nGeneralNoRows			= dataReader.GetInt32(2);
					dTopOfSteelToFirstHole	= dataReader.GetDouble(3);
				
					bRes					= true;
					break;
				}
				dataReader.Close();
			}
			catch(System.Exception)
			{
			}
			finally
			{
				// The connection is disposed in every case; the reader is closed only on the
				// normal path.
				if(sqlConnection != null) sqlConnection.Dispose();
			}
			return bRes;
		}
		//---------------------------------------------------------------------------
		private void setDefaultValues(bool bUsedForChecking, int nSide)
		{
			// The materials of all three beams are rebuilt on every call, so the fields follow the
			// current model.
			m_MainBeamMaterial		= new Material(((EqualPartObject)m_joint.InputObjects[0]).Material.ToString());
			m_SecBeam1Material		= new Material(((EqualPartObject)m_joint.InputObjects[1]).Material.ToString());
			m_SecBeam2Material		= new Material(((EqualPartObject)m_joint.InputObjects[2]).Material.ToString());
			if(bUsedForChecking)
			{
				// In checking mode the plate material comes from the created object with role
				// LugPlate#1, falling back to the default plate material when none exists.
				string sPlateMaterial = Utils.getDefaultSTR("C300_Material");

				for(int i = 0; i < m_joint.CreatedObjects.Count; i++)
				{
					if(m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "LugPlate#1")
					{
						sPlateMaterial = ((EqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
						break;
					}
				}
				m_PlateMaterial		= new Material(sPlateMaterial);
			}
			else
			{
				m_PlateMaterial		= new Material(Utils.getDefaultSTR("C300_Material"));
			}

			m_dfHoleTolerance				= (double)Utils.getDefaultDBL("C401_HoleTolerance");
			// The thickness falls back to the configured default when the joint has no
			// PlateThickness. Reloading here discards in-memory changes, which is why the presize
			// steps write their results to the joint.
			m_dfPlateThickness				= (double)Utils.getDefaultDBL("C300_Thickness");
			m_dfPlateThickness				= (double)Utils.getJointParameter(m_joint, "PlateThickness", m_dfPlateThickness);
			m_dfBoltDiameter				= (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));

		}

		//---------------------------------------------------------------------------
		private void computeForcesValues(out bool bShowLoadCaseName)
		{
			string		sWeldElectrode;
			int			nNAStandard = 0, nReactionType, 
						nPlasticUFLReaction;
            int         nThreadCondition;
			
			
			// Global configuration supplies defaults, each overridden by the module-specific data
			// stored on the joint.
			Utils.getConfigurationData(out sWeldElectrode, out nNAStandard, out m_nDefaultUniformLoad, out nReactionType, out nPlasticUFLReaction, out m_nBoltCheckMethod);

			nNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nNAStandard);
			m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
			nReactionType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nReactionType); 
			sWeldElectrode = (string)(Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sWeldElectrode));
			nThreadCondition = (int)(Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0));
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
			int	nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
			// Thread condition 0 means N and other values X; standard 0 means LRFD and others ASD;
			// report format 0 means RTF and others HTML.
			if(0 == nThreadCondition)
			{
				m_BoltThreadCondition = eBoltThreadCondition.N;
			}
			else
			{
				m_BoltThreadCondition = eBoltThreadCondition.X;
			}
			
			if (0 == nNAStandard)
			{
				m_NAStandard = NAStandard.LRFD;
			}
			else
			{
				m_NAStandard = NAStandard.ASD;
			}
			if (0 == nReportFormat)
			{
				m_DetailedReportFormat = eDetailedReportFormat.RTF;
			}
			else
			{
				m_DetailedReportFormat = eDetailedReportFormat.HTML;
			}

			// Metric is the default unless Utils.getDesignSystem changes it from the joint.
			m_DesignSystem = DesignSystem.Metric;
			Utils.getDesignSystem(m_joint, ref m_DesignSystem);
			
			m_dfFEXX = Utils.getFEXXValue(sWeldElectrode);

			// AutomaticValues defaults to 1 when the joint does not use detailed torsors, and
			// module data can override it. The value 1 uses one automatic reaction; any other
			// value uses the loading cases.
			int nSimpleMaxTorsor = 0;
			if(!m_joint.UseDetailedTorsors)
			{
				nSimpleMaxTorsor = 1;
			}
			nSimpleMaxTorsor = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nSimpleMaxTorsor);
			double	dInternalForceMS;
			double	dInternalForceIS;
			// Uniform-load reactions for the main beam with side 1; the fields are refreshed for
			// side 2 further down.
			Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out dInternalForceMS, out dInternalForceIS);
			switch(nSimpleMaxTorsor)
			{
				case 1:
				{	
					bShowLoadCaseName				= false;
					m_sCaseName1					= new string[1];
					m_dfV1							= new double[1];
					m_dfP1							= new double[1];
					m_dfV1_proj						= new double[1];
					m_dfP1_proj						= new double[1];
					// DefaultUniformLoad 0 takes the uniform-load reaction; otherwise UFLType 0
					// picks the plastic reaction and other values the elastic one. The axial force
					// stays 0 from the new array.
					if(m_nDefaultUniformLoad == 0)		// uniform load
					{
					           
						m_dfV1[0]		= m_dfVR;
						
					}
					else if (nReactionType == 0)
					{
						m_dfV1[0]		= m_dfTRPlastic;
					}
					else
					{
						m_dfV1[0]		= m_dfTRElastic;
					}
					break;
				}
				default:
				{
					bShowLoadCaseName				= true;
					double[]	dfMom;
					// Efforts for side 1 come from the joint's loading cases, and the moments are
					// discarded. The projection arrays are sized to the case count.
					Utils.computeTheEfforts(this.Joint, (IJointLoadingCases)((StressModuleJoint)m_joint).GetJointNSAModuleLoadingCases(this), ((StressModuleJoint)m_joint).UseDetailedTorsors, out dfMom, out m_dfP1, out m_dfV1, out m_sCaseName1, 1);
					m_dfP1_proj						= new double[m_sCaseName1.Length];
					m_dfV1_proj						= new double[m_sCaseName1.Length];

					// A single case whose name starts with SimpleMax is reported without case
					// headings.
					if(m_sCaseName1.Length == 1 && m_sCaseName1[0].StartsWith("SimpleMax"))
					{
						bShowLoadCaseName			= false;
					}
					break;
				}
			}
			// Side 2 repeats the selection with AutomaticValues2. Because it assigns
			// bShowLoadCaseName again, the returned flag reflects side 2's choice.
			nSimpleMaxTorsor = 0;
			if(!m_joint.UseDetailedTorsors)
			{
				nSimpleMaxTorsor = 1;
			}
			nSimpleMaxTorsor = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues2", nSimpleMaxTorsor);
			Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[2], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out dInternalForceMS, out dInternalForceIS);
			switch(nSimpleMaxTorsor)
			{
				case 1:
				{	
					bShowLoadCaseName				= false;
					m_sCaseName2					= new string[1];
					m_dfV2							= new double[1];
					m_dfP2							= new double[1];
					m_dfV2_proj						= new double[1];
					m_dfP2_proj						= new double[1];

					if(m_nDefaultUniformLoad == 0)		// uniform load
					{
						m_dfV2[0]		= m_dfVR;
						
					}
					else if (nReactionType == 0)
					{
						m_dfV2[0]		= m_dfTRPlastic;
					}
					else
					{
						m_dfV2[0]		= m_dfTRElastic;
					}
					break;
				}
				default:
				{
					bShowLoadCaseName				= true;
					double[]	dfMom;
					Utils.computeTheEfforts(this.Joint, (IJointLoadingCases)((StressModuleJoint)m_joint).GetJointNSAModuleLoadingCases(this), ((StressModuleJoint)m_joint).UseDetailedTorsors, out dfMom, out m_dfP2, out m_dfV2, out m_sCaseName2, 2);
					m_dfP2_proj						= new double[m_sCaseName2.Length];
					m_dfV2_proj						= new double[m_sCaseName2.Length];
					if(m_sCaseName2.Length == 1 && m_sCaseName2[0].StartsWith("SimpleMax"))
					{
						bShowLoadCaseName			= false;
					}
					break;
				}
			}
			// For each paired case, the forces of both sides are projected together at the main
			// beam. Cases beyond the shorter side get no projection and stay 0.
			for(int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
			{
				double	dfMom1;
				double	dfMom2;
				Utils.getCombinedForcesDataAtMain((IBeam)m_joint.InputObjects[0], 
					(IBeam)m_joint.InputObjects[1], (IBeam)m_joint.InputObjects[2],
					m_dfP1[i], m_dfV1[i], m_dfP2[i], m_dfV2[i],
					out m_dfP1_proj[i], out m_dfV1_proj[i], out m_dfP2_proj[i], out m_dfV2_proj[i],
					out dfMom1, out dfMom2);
			}

			// The current-side scalar forces are cleared; the checking loops set them for each
			// case and side.
			m_dfP							= 0.0;
			m_dfV							= 0.0;
			m_dfP_proj						= 0.0;
			m_dfV_proj						= 0.0;

		}
		//---------------------------------------------------------------------------
		private	void setConfigurationData()
		{
			string		sWeldElectrode;
			int			nNAStandard, nReactionType, nPlasticUFLReaction;
            int nThreadCondition;
			
			// Same configuration loading as at the start of computeForcesValues, without the
			// report format. It runs first in CheckJoint and PresizeJoint, so the standard and
			// design system are known before any report text or table lookup.
			Utils.getConfigurationData(out sWeldElectrode, out nNAStandard, out m_nDefaultUniformLoad, out nReactionType, out nPlasticUFLReaction, out m_nBoltCheckMethod);

			nNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nNAStandard);
			m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
			nReactionType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nReactionType); 
			sWeldElectrode = (string)(Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sWeldElectrode));
			nThreadCondition = (int)(Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0));
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
			if(0 == nThreadCondition)
			{
				m_BoltThreadCondition = eBoltThreadCondition.N;
			}
			else
			{
				m_BoltThreadCondition = eBoltThreadCondition.X;
			}
			
			if (0 == nNAStandard)
			{
				m_NAStandard = NAStandard.LRFD;
			}
			else
			{
				m_NAStandard = NAStandard.ASD;
			}
			
			m_DesignSystem = DesignSystem.Metric;
			Utils.getDesignSystem(m_joint, ref m_DesignSystem);
			
			m_dfFEXX = Utils.getFEXXValue(sWeldElectrode);
			
		}

		//---------------------------------------------------------------------------
		private	void setSituationPresizeValues()
		{
			// Applies the situation value for each listed joint parameter through
			// Utils.useSituationParameter; only SetPresizeValues calls this.
			Utils.useSituationParameter(m_joint, "BoltsStandard");
			Utils.useSituationParameter(m_joint, "BoltsMaterial");
			Utils.useSituationParameter(m_joint, "BoltsSet");
			Utils.useSituationParameter(m_joint, "BoltsDiameter");
			Utils.useSituationParameter(m_joint, "ChangeSide");
			Utils.useSituationParameter(m_joint, "PlateType");
			Utils.useSituationParameter(m_joint, "CutBack1");
			Utils.useSituationParameter(m_joint, "CutBack2");
		}

		//---------------------------------------------------------------------------
		private void setInputBeamData(JointDesignReport Report)
		{
            // Creates the formatter behind GenericString; each call replaces it, so it follows the
            // joint's current units.
            m_UnitFormattableString	= new UnitFormattableString(new UnitsManager(m_joint.Units));
			if(m_NAStandard == NAStandard.LRFD)
			{
				Report.AddChapter(Prompts.Instance["Standard_LRFD"]);			
			}
			else
			{
				Report.AddChapter(Prompts.Instance["Standard_ASD"]);
			}
			string sName = "";
			string sID = "";

			// Adds one section for each beam with its profile name, id and material name, main
			// beam first.
			Material	mMaterialMid = new Material(((EqualPartObject)(m_joint.InputObjects[0])).Material.ToString());
			Material	mMaterialSide1 = new Material(((EqualPartObject)(m_joint.InputObjects[1])).Material.ToString());
			Material	mMaterialSide2 = new Material(((EqualPartObject)(m_joint.InputObjects[2])).Material.ToString());
			sID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
			sName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
			
			Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], sName, sID, mMaterialMid.MaterialRunName)); 
			sID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
			sName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
			Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam1"], sName, sID, mMaterialSide1.MaterialRunName));
		
			sID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[2]);
			sName = ((IBeam)m_joint.InputObjects[2]).getProfType().getRunname();
			Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam2"], sName, sID, mMaterialSide2.MaterialRunName));
		}
		//---------------------------------------------------------------------------
		private	void setConnectionCappacity(JointDesignReport Report)
		{
			// Appends a capacity section to the first chapter, which setInputBeamData created with
			// the standard name. Maximum axial and shear lines are written only when positive
			// beyond tolerance, each naming the chapter that produced the value.
			Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
			string sMaxPString;
			string sMaxVString;
			if(Report.ConnectionCapacity.MaxP > 0.0 && false == Utils.Equals(Report.ConnectionCapacity.MaxP, 0.0))
			{
				sMaxPString = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
				Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sMaxPString, AstDocReport.ParagraphStatus.ePrnStatus_Normal);
			}
			if(Report.ConnectionCapacity.MaxV > 0.0 && false == Utils.Equals(Report.ConnectionCapacity.MaxV, 0.0))
			{
				sMaxVString = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
				Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sMaxVString, AstDocReport.ParagraphStatus.ePrnStatus_Normal);
			}
		}
		#endregion
	}
}
