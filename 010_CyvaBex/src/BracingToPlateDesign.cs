/*
 * Runs design checks for a bracing-to-gusset-plate connection as a COM-visible module, exposed
 * through INodeStressAppModule and INodeStressAppAutoConnection. Joint must be set before any
 * method that touches m_joint is called. CheckJoint and PresizeJoint both read the filler data and
 * derive the brace bolt pattern. They then compute per-load-case gusset edge forces into the m_d*
 * arrays and, for each load case, run the brace checks followed by column-side and base-plate-side
 * checks chosen by nConnectionAtMember1 and nConnectionAtMember2. Every check writes into one
 * shared JointDesignReport and returns a status that is OR-ed into the result; the report is then
 * written as a short text file plus a detailed RTF or HTML file. PresizeJoint repeats its whole
 * pass while m_bRedoAllChecking is true, carrying the adjusted filler data and bolt patterns
 * forward.
 */
using System; 
using System.Runtime;

using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = DSCPROFILESACCESSCOMLib.eProfCommonData;
using AstSTEELAUTOMATIONLib;
using INodeStressAppModule = AstSTEELAUTOMATIONLib.INodeStressAppModule;


namespace CyvaBex
{
	[Guid("FCD2BD22-B039-4495-8BF6-45C3D01521C0")]
	[ComVisible(true)]
	public partial class BracingToPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
	{
		/// <summary>
		/// Used through GenericString to format loading-case chapter titles in CheckJoint and
		/// PresizeJoint.
		/// </summary>
		private UnitFormattableString m_UnitFormattableString;
		private StressModuleJoint m_joint;
		/// <summary>
		/// Dialog pages are kept in fields so FreeUserPages and FreeUserTorsorsPage can dispose
		/// them after the host has shown them.
		/// </summary>
		private NAStandardDlg m_pSettingsPage;
		private TorsorsDlg m_pTorsorsPage;
		private SimpleTorsorsDlg m_SimpleTorsorsPage;
		private NAStandard m_NAStandard;
		private DesignSystem m_DesignSystem;
		private eBoltThreadCondition m_BoltThreadCondition;
		/// <summary>
		/// Picks which detailed report generator runs at the end of CheckJoint and PresizeJoint;
		/// GetLastReportFilename also rewrites it from the joint's ReportFormat setting.
		/// </summary>
		private eDetailedReportFormat m_DetailedReportFormat;
		private int m_nBoltCheckMethod;
		
		/// <summary>
		/// Loop flag for PresizeJoint: a pass is repeated while this is true after the pass
		/// finishes.
		/// </summary>
		private bool m_bRedoAllChecking;
		private double m_dfTRPlastic;
		private double m_dfTRElastic;
		private double m_dfVR;
		/// <summary>
		/// Load case names; their count sets how many times the check loops run, and the same index
		/// nI reads every per-case array below.
		/// </summary>
		private string[] m_sCaseName;
		/// <summary>
		/// Per-load-case force values; m_dfP[nI] must be positive and nonzero before any axial load
		/// check runs.
		/// </summary>
		private double[] m_dfV;
		private double[] m_dfP;
		private double[] m_dVc;
		/// <summary>
		/// Gusset edge forces per load case, replaced as a whole by ComputeGussetEdgeForce through
		/// out parameters. The c arrays feed column-side checks (m_dHc is the force passed to the
		/// axial checks at the column), and the b arrays feed base-plate-side checks (m_dHb).
		/// </summary>
		private double[] m_dHc;
		private double[] m_dVb;
		private double[] m_dHb;
		private double[] m_dMc;
		private double[] m_dMb;

		private Material m_ColumnMaterial;
		private Material m_DiagonalMaterial;
		private Material m_BasePlateMaterial;
		private Material m_PlateMaterial;
		private Material m_AngleMaterial;

		private int m_nRecalculateSimpleMaxTorsor;
		private int m_nDefaultUniformLoad;

		private double m_dGussetHeight;
		private double m_dGussetWidth;
		private double m_dfFEXX;
		
		/// <summary>
		/// Sets defaults: metric units, LRFD, thread condition N, RTF detailed report and no gusset
		/// size.
		/// </summary>
		public BracingToPlateDesign()
		{
			m_dfFEXX = 413.685;
			m_DesignSystem = DesignSystem.Metric;
			m_NAStandard = NAStandard.LRFD;
			m_BoltThreadCondition = eBoltThreadCondition.N;
			m_DetailedReportFormat = eDetailedReportFormat.RTF;
			m_nBoltCheckMethod = 0;
			m_dGussetHeight = 0;
			m_dGussetWidth = 0;
			// Each per-case array starts with one slot so it can be indexed before real load cases
			// replace it.
			m_sCaseName = new string[1];
			m_dfV = new double[1];
			m_dfP = new double[1];
			m_dVc = new double[1];
			m_dHc = new double[1];
			m_dVb = new double[1];
			m_dHb = new double[1];
			m_dMc = new double[1];
			m_dMb = new double[1];

			// Starts true, but PresizeJoint clears it before its first pass, so only later changes
			// decide whether a pass repeats.
			m_bRedoAllChecking = true;
		}

		~BracingToPlateDesign()
		{
		}

		#region INodeStressAppModule Members

		/// <summary>
		/// Owning joint supplied by the host; report file names, parameters, input objects and rule
		/// pages are all obtained through it.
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
		/// Always reports the design engine as present.
		/// </summary>
		public bool DesignEngineAvailable()
		{
			return true;
		}

		/// <summary>
		/// Export is not offered (GetProcessingModes reports it unavailable), and this returns
		/// UNCOMPUTED without doing any work.
		/// </summary>
		public eJointStatus ExportJoint()
		{
			eJointStatus result = eJointStatus.UNCOMPUTED; 

			return result;
		}

		/// <summary>
		/// Disposes the settings and torsors pages and nulls the fields, so a second call, or a
		/// call before GetUserPages, does nothing.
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
		/// Same dispose-and-null pattern for the simple torsors page created by GetUserTorsorsPage.
		/// </summary>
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
		/// Returns the name of the report file that CheckJoint or PresizeJoint writes, built from
		/// the joint's module output base name plus an extension.
		/// </summary>
		public string GetLastReportFilename(bool bQuickReportFilename)
		{
			if (bQuickReportFilename)
			{
				return m_joint.GetModuleOutputFileName(this) + ".txt";
			}
			else
			{
				// ReportFormat comes from the module-specific joint data, falling back to the
				// global default; 0 means RTF and any other value means HTML.
				int nDetailedReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
				
				if (nDetailedReportFormat == 0)
				{
					// Storing the format here as well keeps the writer chosen at the end of
					// CheckJoint and PresizeJoint in step with the filename returned, provided the
					// setting does not change in between.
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
		/// Check and presize are offered; import and export are not.
		/// </summary>
		public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
		{
			bCheckAvailable = true;
			bPresizeAvailable = true;
			bImportAvailable = false;
			bExportAvailable = false;
			// Load cases are offered only when the AutomaticValues module data is exactly 0; any
			// other value turns them off.
			bUseLoadCasesAvailable = ((int)((AstSTEELAUTOMATIONLib.IStressModuleJoint)Joint).GetJointNSAModuleSpecificData(this, "AutomaticValues") == 0);
		}

		/// <summary>
		/// Builds a new torsors dialog on each call and hands its window handle to the host through
		/// a rule page; the previous instance in m_pTorsorsPage is overwritten, not disposed.
		/// </summary>
		public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
		{
			//add page for forces
			m_pTorsorsPage = new TorsorsDlg(false, false);
			m_pTorsorsPage.setJoint(this);	
			RulePage page1 = m_joint.CreateRulePage();
			page1.title = 88136;
			// The host receives the native handle cast to int, so the dialog must stay alive (held
			// in m_pTorsorsPage) until FreeUserPages disposes it.
			page1.hWnd = (int)(m_pTorsorsPage.Handle);
			pagesRet.Add(page1);
		}

		public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
		{
			// The sheet prompt and the page title use the same prompt id.
			pPropSheetData.SheetPrompt = 88140;
			m_pSettingsPage = new NAStandardDlg(false);
			m_pSettingsPage.setJoint(this);	
			RulePage page1 = m_joint.CreateRulePage();
			page1.title = 88140;
			page1.hWnd = (int)(m_pSettingsPage.Handle);
			pagesSettingsRet.Add(page1);
		}

		/// <summary>
		/// Fills the host-provided page directly instead of adding a new one; the dialog is
		/// released by FreeUserTorsorsPage.
		/// </summary>
		public void GetUserTorsorsPage(RulePage pageRet)
		{
			m_SimpleTorsorsPage = new SimpleTorsorsDlg(false, false);
			m_SimpleTorsorsPage.setJoint(this);	
			pageRet.hWnd = (int)(m_SimpleTorsorsPage.Handle);
		}
		
		public eJointStatus ImportJoint()
		{
			return eJointStatus.UNCOMPUTED;
		}

		/// <summary>
		/// Runs every check once, in a fixed order, and writes the reports. The order is: brace
		/// bolts or welds, then the column side, then the base plate side, for each load case.
		/// </summary>
		public eJointStatus CheckJoint()
		{
			eJointStatus result = eJointStatus.UNCOMPUTED;
			// With fewer than three input objects the joint cannot be checked, so it returns
			// UNCOMPUTED before any report is created or written.
			if (((IAstObjectsArr)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects).Count < 3) 
			{
				return eJointStatus.UNCOMPUTED;
			}
			result = eJointStatus.COMPUTED_OK;  //anything : so that later it does |=
			bool bSectionDetailledForLoadingCase;
			// true selects check-mode defaults (PresizeJoint passes false); the out flag decides
			// whether each load case gets its own chapter heading.
			setDefaultValues(true, out bSectionDetailledForLoadingCase);

			JointDesignReport Report;
			Report = new JointDesignReport(new UnitsManager(m_joint.Units));
			Report.Name = Prompts.Instance["JCheck_BracingToPlate"];

			setInputBeamData(Report);
			
			JointFillerData fillerData = new JointFillerData();
			// fillerData starts empty and is filled from the joint; every later step reads this
			// one instance.
			readFillerData(ref fillerData);
			
			RectangularBoltPattern basicTotalBoltPattern;
			// The brace-to-gusset bolt pattern is derived before the edge forces because
			// ComputeGussetEdgeForce takes it as input.
			getBoltPattern(ref fillerData, out basicTotalBoltPattern, false);
			
			// Replaces all six edge-force arrays; the case loop below indexes them with nI, so
			// each must hold at least as many entries as m_sCaseName.
			ComputeGussetEdgeForce(fillerData, basicTotalBoltPattern, out m_dVc, out m_dHc, out m_dVb, out m_dHb, out m_dMc, out m_dMb);

			int nI;
			{
				for (nI = 0; nI < m_sCaseName.Length; nI++)
				{
					if (bSectionDetailledForLoadingCase)
					{
						Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[nI]));
					}

					// Bolts count as present only when both nv and nh are nonzero. For example, 4
					// rows by 0 columns takes the no-bolt branch.
					if ((basicTotalBoltPattern.nv != 0)&&(basicTotalBoltPattern.nh != 0))
					{
						//there are bolts : do bolted checks
						result |= checkBolts(fillerData, Report, basicTotalBoltPattern, nI);
						result |= checkBraceAndGusset(fillerData, Report, basicTotalBoltPattern, nI);
					}
					else
					{
						//no bolts
						if (fillerData.nWeldLocationDiagonalGusset != 0)
						{
							result |= checkBraceAndGusset(fillerData, Report, basicTotalBoltPattern, nI);
							result |= checkWeldAtBrace(fillerData, Report, basicTotalBoltPattern, nI);
						}
						
					}

					//Check section on column
					if (fillerData.nConnectionAtMember1 == 0)
					{
						//welded on column
						Report.AddChapter(Prompts.Instance["JCheck_WeldOnColumnGusset"]);
						result |= checkWeldOnColumn(fillerData, Report, nI);
					}
					else
					{
						//Bolted or welded to column
						Report.AddChapter(Prompts.Instance["JCheck_ColumnEp"]);

						// Both patterns start empty. BoltPatternOnGussetAtColumn stays empty
						// unless the code is 3 or 5, and the weld checks below receive it that
						// way.
						RectangularBoltPattern BoltPatternOnColumn = new RectangularBoltPattern(m_DesignSystem);
						//null pattern
						RectangularBoltPattern BoltPatternOnGussetAtColumn = new RectangularBoltPattern(m_DesignSystem);
						
						if (fillerData.nConnectionAtMember1 == 2)
						{   
							//plate
							double dGenericDimForPlateOnColumn;
							double dGenericDimForPlateOnMember;
							// For a plate, the bolt pattern and the plate's dimensions on the
							// column and member sides are derived first and then passed straight
							// into the bolt check.
							getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPatternOnColumn, false, out dGenericDimForPlateOnColumn, out dGenericDimForPlateOnMember);
							result |= checkBoltsOnColumn(fillerData, Report, BoltPatternOnColumn, dGenericDimForPlateOnColumn, dGenericDimForPlateOnMember, 0, true, nI);
							result |= checkAngleOrPlateOnColumn(fillerData, Report, BoltPatternOnColumn, false, true, nI);
						}
						else if ((fillerData.nConnectionAtMember1 == 3)||(fillerData.nConnectionAtMember1 == 4))
						{
							//angle
							double dDistVertBetweenAngles, dGenericDimForAngleOnColumn, dGenericDimForAngleOnBeam;
							getBoltPatternOnColumn_AngleConnection(ref fillerData, out BoltPatternOnColumn, false, out dDistVertBetweenAngles, out dGenericDimForAngleOnColumn, out dGenericDimForAngleOnBeam);
							// For angles only the beam-side dimension is passed on; the two
							// leading dimension arguments are 0.
							result |= checkBoltsOnColumn(fillerData, Report, BoltPatternOnColumn, 0, 0, dGenericDimForAngleOnBeam, false, nI);
							result |= checkAngleOrPlateOnColumn(fillerData, Report, BoltPatternOnColumn, false, false, nI);
						}
						else
						{
							result |= checkWeldOnColumn(fillerData, Report, nI);
							// The welded branch checks the weld and then the plate with an empty
							// bolt pattern; the last flag is true only for code 1.
							result |= checkAngleOrPlateOnColumn(fillerData, Report, new RectangularBoltPattern(m_DesignSystem), true, (fillerData.nConnectionAtMember1 == 1), nI);
						}

						// Only codes 3 and 5 put bolts on the gusset side, so only they need this
						// second pattern.
						if ((fillerData.nConnectionAtMember1 == 3)||(fillerData.nConnectionAtMember1 == 5))
						{
							double dDistanceBetweenAnglesOnGuss, dGenericDimForAngleOnGuss, dGenericDimForAngleOnBeam;
							getBoltPatternOnGussetAtColum(ref fillerData, out BoltPatternOnGussetAtColumn, false, out dDistanceBetweenAnglesOnGuss, out dGenericDimForAngleOnGuss, out dGenericDimForAngleOnBeam);
						}

						//Check	axial load for bolted to member plate or for angle	(bolt type)
						if (fillerData.nConnectionAtMember1 > 2)
						{
							//Check	axial load on plate

							bool bAngleForPryingCheck = true;
							bool bAngleForAxialTension = true;
							//on the column side
							if ((fillerData.nConnectionAtMember1 == 5))														
							{
								//no angle on the column gusset
								bAngleForPryingCheck = false;
							}
							if ((fillerData.nConnectionAtMember1 == 4))														
							{
								//no angle on the columnside
								bAngleForAxialTension = false;
							}
							
							// Axial load is checked only when m_dfP is positive and nonzero and
							// the column horizontal edge force m_dHc is nonzero; otherwise this
							// check is skipped and the result is unchanged.
							if( (m_dfP[nI] > 0)&&(!Utils.Equals(m_dfP[nI], 0f))&&(!Utils.Equals(m_dHc[nI], 0f)))
							{
								result |= checkAxialLoadOnAngle(fillerData, Report, BoltPatternOnColumn, BoltPatternOnGussetAtColumn, bAngleForPryingCheck, bAngleForAxialTension, true, nI);	//bAtColumn = true
							}
						}
						else if ((fillerData.nConnectionAtMember1 == 2)&&(m_dfP[nI] > 0)&&(!Utils.Equals(m_dfP[nI], 0f))&&(!Utils.Equals(m_dHc[nI], 0f)))
						{
							result |= checkAxialLoadOnEndPlate(fillerData, Report, BoltPatternOnColumn, true, true, nI);		//bAtColumn = true
						}
						
						Report.AddChapter(Prompts.Instance["JCheck_ColumnGuss"]);
						
						// The gusset chapter uses bolts for codes 3 and 5 and a weld otherwise.
						if ((fillerData.nConnectionAtMember1 == 3)||(fillerData.nConnectionAtMember1 == 5))
						{
							result |= checkBoltsOnGusset(fillerData, Report, BoltPatternOnGussetAtColumn, true, nI);
							result |= checkAngleOrPlateOnColumn(fillerData, Report, BoltPatternOnGussetAtColumn, false, false, nI);
						}
						else
						{
							result |= checkWeldOnGusset(fillerData, Report, BoltPatternOnColumn, true, nI);
							// The flags follow from the code. For code 2 the call gets (false,
							// true), for code 4 (true, false), and for codes 1 or 0 (true, true).
							result |= checkAngleOrPlateOnColumn(fillerData, Report, BoltPatternOnColumn, (fillerData.nConnectionAtMember1 != 2), (fillerData.nConnectionAtMember1 < 3), nI);
						}
					}
					//Check section on base plate
					if (fillerData.nConnectionAtMember2 == 0)
					{
						//welded on base plate
						Report.AddChapter(Prompts.Instance["JCheck_WeldOnBeamBasePlate"]);
						result |= checkWeldOnBasePlate(fillerData, Report, nI);
					}
					else
					{
						//Bolted or welded to base plate
						Report.AddChapter(Prompts.Instance["JCheck_BasePlConnection"]);	
						
						RectangularBoltPattern BoltPatternOnBasePlate = new RectangularBoltPattern(m_DesignSystem);
						RectangularBoltPattern BoltPatternOnGussetAtBasePlate = new RectangularBoltPattern(m_DesignSystem);
						
						if (fillerData.nConnectionAtMember2 == 2)
						{
							//plate
							double dGenericDimForPlateOnMember, dGenericDimForPlateOnBasePlate;
							getBoltPatternOnBasePlate_PlateConnection(ref fillerData, out BoltPatternOnBasePlate, false, out dGenericDimForPlateOnBasePlate, out dGenericDimForPlateOnMember);
							result |= checkBoltsOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, dGenericDimForPlateOnBasePlate, dGenericDimForPlateOnMember, 0, true, nI);
							result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, false, true, nI);
						}
						else if ((fillerData.nConnectionAtMember2 == 3)||(fillerData.nConnectionAtMember2 == 4))
						{
							//angle
							double dDistVertBetweenAngles, dGenericDimForAngleOnBasePlate, dGenericDimForAngleOnBeam;
							getBoltPatternOnBasePlate_AngleConnection(ref fillerData, out BoltPatternOnBasePlate, false, out dDistVertBetweenAngles, out dGenericDimForAngleOnBasePlate, out dGenericDimForAngleOnBeam);		
							// Unlike the column angle case, the vertical distance between angles
							// and the base-plate-side dimension are both passed to the bolt check.
							result |= checkBoltsOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, dDistVertBetweenAngles, dGenericDimForAngleOnBasePlate, dGenericDimForAngleOnBeam, false, nI);
							result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, false, false, nI);
						}
						else
						{
							result |= checkWeldOnBasePlate(fillerData, Report, nI);
							// nConnectionAtMember2 < 3 is true for codes 1 and 2 in this branch,
							// but code 2 never reaches it, so in practice it is true only for code
							// 1.
							result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, true, (fillerData.nConnectionAtMember2 < 3), nI);
						}

						if ((fillerData.nConnectionAtMember2 == 3)||(fillerData.nConnectionAtMember2 == 5))
						{
							double dDistanceBetweenAnglesOnGuss, dGenericDimForAngleOnGuss, dGenericDimForAngleOnBeam;
							getBoltPatternOnGussetAtBasePlate(ref fillerData, out BoltPatternOnGussetAtBasePlate, false, out dDistanceBetweenAnglesOnGuss, out dGenericDimForAngleOnGuss, out dGenericDimForAngleOnBeam);
						}

						//Check	axial load for bolted to base plate plate or for angle	(bolt type)
						if (fillerData.nConnectionAtMember2 > 2)
						{
							//Check	axial load on plate
							bool bAngleForPryingCheck = true;
							bool bAngleForAxialTension = true;
							//on the base plate side
							if (fillerData.nConnectionAtMember2 == 5)														
							{
								//no angle on the base plate gusset
								bAngleForPryingCheck = false;
							}
							if (fillerData.nConnectionAtMember2 == 4)														
							{
								//no angle on the base plateside
								bAngleForAxialTension = false;
							}
												
							// Same gate as on the column side, but tested against the base plate
							// horizontal force m_dHb.
							if( (m_dfP[nI] > 0)&&(!Utils.Equals(m_dfP[nI], 0f)) &&(!Utils.Equals(m_dHb[nI], 0f)))
							{
								result |= checkAxialLoadOnAngle(fillerData, Report, BoltPatternOnBasePlate, BoltPatternOnGussetAtBasePlate, bAngleForPryingCheck, bAngleForAxialTension, false, nI);	//bAtColumn = false
							}
						}
						else if ((fillerData.nConnectionAtMember2 == 2)&&(m_dfP[nI] > 0)&&(!Utils.Equals(m_dfP[nI], 0f)) &&(!Utils.Equals(m_dHb[nI], 0f)))
						{
							result |= checkAxialLoadOnEndPlate(fillerData, Report, BoltPatternOnBasePlate, true, false, nI);		//bAtColumn = false
						}

						Report.AddChapter(Prompts.Instance["JCheck_BasePlateGuss"]);

						if ((fillerData.nConnectionAtMember2 == 3)||(fillerData.nConnectionAtMember2 == 5))
						{
							result |= checkBoltsOnGusset(fillerData, Report, BoltPatternOnGussetAtBasePlate, false, nI);
							result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnGussetAtBasePlate, false, false, nI);
						}
						else
						{
							result |= checkWeldOnGusset(fillerData, Report, BoltPatternOnBasePlate, false, nI);
							result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, (fillerData.nConnectionAtMember2 != 2), (fillerData.nConnectionAtMember2 < 3), nI);
						}
					}
				}
			}

			// Capacities are set on the joint from the finished report before any file is written.
			Utils.SetParametersConnectionCapacity(m_joint, this, Report);
			setConnectionCappacity( Report);

			// The short text report is always written; only one of the detailed formats follows,
			// chosen by m_DetailedReportFormat.
			Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
			if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
			{
				Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
			}
			else
			{
				Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
			}
			
			return result;
		}

		/// <summary>
		/// Runs the same sequence as CheckJoint, but replaces bolt and weld checks with presize
		/// calls that take the filler data and patterns by ref so they can change them.
		/// </summary>
		public eJointStatus PresizeJoint()
		{
			eJointStatus result = eJointStatus.UNCOMPUTED;
			if (((IAstObjectsArr)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects).Count < 3) 
			{
				return eJointStatus.UNCOMPUTED;
			}

			bool bSectionDetailledForLoadingCase;
			setDefaultValues(false, out bSectionDetailledForLoadingCase);

			JointFillerData fillerData = new JointFillerData();
			readFillerData(ref fillerData);
			// Presize-specific values are applied to fillerData once, before the loop; every pass
			// reuses that same instance.
			setSituationPresizeValues(ref fillerData);

			RectangularBoltPattern basicTotalBoltPattern;
			
			getBoltPattern(ref fillerData, out basicTotalBoltPattern, false);
			
			// Edge forces are computed once, from the starting bolt pattern, and are not
			// recomputed between passes.
			ComputeGussetEdgeForce(fillerData, basicTotalBoltPattern, out m_dVc, out m_dHc, out m_dVb, out m_dHb, out m_dMc, out m_dMb);


			//loop until presize OK
			m_bRedoAllChecking = false;
			// Each pass builds a new report and reruns every load case. Nothing in this method
			// sets m_bRedoAllChecking back to true, so a repeat happens only when a call inside
			// the pass sets it.
			do
			{
				m_bRedoAllChecking = false;
				// The status is reset each pass, so only the last pass decides the returned
				// result.
				result = eJointStatus.COMPUTED_OK;  //anything : so that later it does |=
			
				JointDesignReport Report;
				Report = new JointDesignReport(new UnitsManager(m_joint.Units));
				Report.Name = Prompts.Instance["JCheck_BracingToPlate"];

				setInputBeamData(Report);

				int nI;
				{
					for (nI = 0; nI < m_sCaseName.Length; nI++)
					{
						if (bSectionDetailledForLoadingCase)
						{
							Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[nI]));
						}

						if ((basicTotalBoltPattern.nv != 0)&&(basicTotalBoltPattern.nh != 0))
						{
							//presize bolts
							result |= presizeBolts(ref fillerData, Report, ref basicTotalBoltPattern, nI);
							result |= checkBraceAndGusset(fillerData, Report, basicTotalBoltPattern, nI);
						}
						else
						{
							//no bolts
							if (fillerData.nWeldLocationDiagonalGusset != 0)
							{
								result |= checkBraceAndGusset(fillerData, Report, basicTotalBoltPattern, nI);
								result |= presizeWeldAtBrace(ref fillerData, Report, basicTotalBoltPattern, nI);
							}
						}

						//Check section on column
						if (fillerData.nConnectionAtMember1 == 0)
						{
							//welded on column
							result |= presizeWeldOnColumn(ref fillerData, Report, false, nI);
						}
						else
						{
							RectangularBoltPattern BoltPatternOnColumn = new RectangularBoltPattern(m_DesignSystem);
							//null pattern
							RectangularBoltPattern BoltPatternOnGussetAtColumn = new RectangularBoltPattern(m_DesignSystem);
						
							if (fillerData.nConnectionAtMember1 == 2)
							{   
								//plate
								double dGenericDimForPlateOnColumn = 0, dGenericDimForPlateOnMember = 0;
								// The plate dimensions start at 0 and are filled by ref during
								// presize before the plate check reads the resulting pattern.
								result |= presizeBoltsOnColumn(ref fillerData, Report, ref BoltPatternOnColumn, ref dGenericDimForPlateOnColumn, ref dGenericDimForPlateOnMember, 0, true, nI);
								result |= checkAngleOrPlateOnColumn(fillerData, Report, BoltPatternOnColumn, false, true, nI);
							}
							else if ((fillerData.nConnectionAtMember1 == 3)||(fillerData.nConnectionAtMember1 == 4))
							{
								//angle
								double dGenericDimForAngleOnColumn = 0, dGenericDimForAngleOnBeam = 0;
								result |= presizeBoltsOnColumn(ref fillerData, Report, ref BoltPatternOnColumn, ref dGenericDimForAngleOnColumn, ref dGenericDimForAngleOnBeam, 0, false, nI);
								result |= checkAngleOrPlateOnColumn(fillerData, Report, BoltPatternOnColumn, false, false, nI);
							}
							else
							{
								//welded to column
								result |= presizeWeldOnColumn(ref fillerData, Report, true, nI);
								result |= checkAngleOrPlateOnColumn(fillerData, Report, new RectangularBoltPattern(m_DesignSystem), true, (fillerData.nConnectionAtMember1 == 1), nI);
							}

							if ((fillerData.nConnectionAtMember1 == 3)||(fillerData.nConnectionAtMember1 == 5))
							{
								double dDistanceBetweenAnglesOnGuss, dGenericDimForAngleOnGuss, dGenericDimForAngleOnBeam;
								// The gusset-side pattern is still derived here, not presized, and
								// presizeBoltsOnGusset may then change it by ref.
								getBoltPatternOnGussetAtColum(ref fillerData, out BoltPatternOnGussetAtColumn, false, out dDistanceBetweenAnglesOnGuss, out dGenericDimForAngleOnGuss, out dGenericDimForAngleOnBeam);
							}

							//Check	axial load for bolted to member plate or for angle	(bolt type)
							if (fillerData.nConnectionAtMember1 > 2)
							{
								//Check	axial load on plate

								bool bAngleForPryingCheck = true;
								bool bAngleForAxialTension = true;
								//on the column side
								if ((fillerData.nConnectionAtMember1 == 5))														
								{
									//no angle on the column gusset
									bAngleForPryingCheck = false;
								}
								if ((fillerData.nConnectionAtMember1 == 4))														
								{
									//no angle on the columnside
									bAngleForAxialTension = false;
								}
							
								// The axial check gate matches CheckJoint and uses the unchanged
								// edge forces.
								if( (m_dfP[nI] > 0)&&(!Utils.Equals(m_dfP[nI], 0f))&&(!Utils.Equals(m_dHc[nI], 0f)))
								{
									result |= checkAxialLoadOnAngle(fillerData, Report, BoltPatternOnColumn, BoltPatternOnGussetAtColumn, bAngleForPryingCheck, bAngleForAxialTension, true, nI);	//bAtColumn = true
								}
							}
							else if ((fillerData.nConnectionAtMember1 == 2)&&(m_dfP[nI] > 0)&&(!Utils.Equals(m_dfP[nI], 0f))&&(!Utils.Equals(m_dHc[nI], 0f)))
							{
								result |= checkAxialLoadOnEndPlate(fillerData, Report, BoltPatternOnColumn, true, true, nI);		//bAtColumn = true
							}

							if ((fillerData.nConnectionAtMember1 == 3)||(fillerData.nConnectionAtMember1 == 5))
							{
								result |= presizeBoltsOnGusset(ref fillerData, Report, ref BoltPatternOnGussetAtColumn, true, nI);
								result |= checkAngleOrPlateOnColumn(fillerData, Report, BoltPatternOnGussetAtColumn, false, false, nI);
							}
							else
							{
								// BoltPatternOnColumn goes by ref, so a presized weld can alter
								// the pattern the following plate check receives.
								result |= presizeWeldOnGusset(ref fillerData, Report, ref BoltPatternOnColumn, true, nI);
								result |= checkAngleOrPlateOnColumn(fillerData, Report, BoltPatternOnColumn, (fillerData.nConnectionAtMember1 != 2), (fillerData.nConnectionAtMember1 < 3), nI);
							}
						}
						//Check section on base plate
						if (fillerData.nConnectionAtMember2 == 0)
						{
							//welded on base plate
							result |= presizeWeldOnBasePlate(ref fillerData, Report, false, nI);
						}
						else
						{
							RectangularBoltPattern BoltPatternOnBasePlate = new RectangularBoltPattern(m_DesignSystem);
							RectangularBoltPattern BoltPatternOnGussetAtBasePlate = new RectangularBoltPattern(m_DesignSystem);
						
							if (fillerData.nConnectionAtMember2 == 2)
							{
								//plate
								double dGenericDimForPlateOnBasePlate = 0, dGenericDimForPlateOnMember = 0;
								// The base-plate presize call takes no separate beam-dimension
								// argument, unlike presizeBoltsOnColumn.
								result |= presizeBoltsOnBasePlate(ref fillerData, Report, ref BoltPatternOnBasePlate, ref dGenericDimForPlateOnBasePlate, ref dGenericDimForPlateOnMember, true, nI);
								result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, false, true, nI);
							}
							else if ((fillerData.nConnectionAtMember2 == 3)||(fillerData.nConnectionAtMember2 == 4))
							{
								//angle
								double dGenericDimForAngleOnBasePlate = 0, dGenericDimForAngleOnBeam = 0;
								result |= presizeBoltsOnBasePlate(ref fillerData, Report, ref BoltPatternOnBasePlate, ref dGenericDimForAngleOnBasePlate, ref dGenericDimForAngleOnBeam, false, nI);
								result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, false, false, nI);
							}
							else
							{
								//welded to base plate
								result |= presizeWeldOnBasePlate(ref fillerData, Report, true, nI);
								result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, true, (fillerData.nConnectionAtMember2 < 3), nI);
							}

							if ((fillerData.nConnectionAtMember2 == 3)||(fillerData.nConnectionAtMember2 == 5))
							{
								double dDistanceBetweenAnglesOnGuss, dGenericDimForAngleOnGuss, dGenericDimForAngleOnBeam;
								getBoltPatternOnGussetAtBasePlate(ref fillerData, out BoltPatternOnGussetAtBasePlate, false, out dDistanceBetweenAnglesOnGuss, out dGenericDimForAngleOnGuss, out dGenericDimForAngleOnBeam);
							}

							//Check	axial load for bolted to base plate plate or for angle	(bolt type)
							if (fillerData.nConnectionAtMember2 > 2)
							{
								//Check	axial load on plate
								bool bAngleForPryingCheck = true;
								bool bAngleForAxialTension = true;
								//on the base plate side
								if (fillerData.nConnectionAtMember2 == 5)														
								{
									//no angle on the base plate gusset
									bAngleForPryingCheck = false;
								}
								if (fillerData.nConnectionAtMember2 == 4)														
								{
									//no angle on the base plateside
									bAngleForAxialTension = false;
								}
												
								if( (m_dfP[nI] > 0)&&(!Utils.Equals(m_dfP[nI], 0f)) &&(!Utils.Equals(m_dHb[nI], 0f)))
								{
									result |= checkAxialLoadOnAngle(fillerData, Report, BoltPatternOnBasePlate, BoltPatternOnGussetAtBasePlate, bAngleForPryingCheck, bAngleForAxialTension, false, nI);	//bAtColumn = false
								}
							}
							else if ((fillerData.nConnectionAtMember2 == 2)&&(m_dfP[nI] > 0)&&(!Utils.Equals(m_dfP[nI], 0f)) &&(!Utils.Equals(m_dHb[nI], 0f)))
							{
								result |= checkAxialLoadOnEndPlate(fillerData, Report, BoltPatternOnBasePlate, true, false, nI);		//bAtColumn = false
							}

							if ((fillerData.nConnectionAtMember2 == 3)||(fillerData.nConnectionAtMember2 == 5))
							{
								result |= presizeBoltsOnGusset(ref fillerData, Report, ref BoltPatternOnGussetAtBasePlate, false, nI);
								result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnGussetAtBasePlate, false, false, nI);
							}
							else
							{
								result |= presizeWeldOnGusset(ref fillerData, Report, ref BoltPatternOnBasePlate, false, nI);
								result |= checkAngleOrPlateOnBasePlate(fillerData, Report, BoltPatternOnBasePlate, (fillerData.nConnectionAtMember2 != 2), (fillerData.nConnectionAtMember2 < 3), nI);
							}
						}
					}
				}

				// Reports are regenerated on every pass, so the files on disk reflect the final
				// pass.
				Utils.SetParametersConnectionCapacity(m_joint, this, Report);
				setConnectionCappacity( Report);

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
			
			return result;
		}

		#endregion

		#region INodeStressAppAutoConnection Members

		/// <summary>
		/// Shows the parameters dialog modally; bReadOnly is passed through to the dialog with the
		/// joint.
		/// </summary>
		public void ShowAutoConnectionSituationPages(bool bReadOnly)
		{
			BracingToPlateParametersDlg dlg = new BracingToPlateParametersDlg();
			dlg.setJoint(this, bReadOnly);
			dlg.ShowDialog();
		}
		#endregion

		private UnitFormattableString GenericString
		{
			get
			{
				return m_UnitFormattableString;
			}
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

		#region overloaded for Joint Design merging!

		/// <summary>
		/// Builds an AxialLoadCheck for an end plate with no secondary bolt pattern. The plate
		/// thickness from the column or base plate side is the generic dimension, and
		/// m_PlateMaterial is the material. A Check return of 0 maps to COMPUTED_OK and any other
		/// value to COMPUTED_NOT_OK.
		/// </summary>
		private eJointStatus checkAxialLoadOnEndPlate(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bPryingCheck, bool bAtColumn, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.UNCOMPUTED;
			
			// The bolt standard is read from the joint parameters, with the global default used
			// when it is not set there.
			string sColumnBoltsSigma0 = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			
			double dGenericDimForPlate;
			
			// bAtColumn picks both the thickness (M1 side when true, M2 side when false) and the
			// edge force passed to Check below.
			dGenericDimForPlate = bAtColumn ? fillerData.dThicknessPWBM1 : fillerData.dThicknessPWBM2;
			
			AxialLoadCheck axialLoadCheckEndPlate = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, null, m_DesignSystem, dGenericDimForPlate, m_PlateMaterial, sColumnBoltsSigma0, fillerData.dGussetThickness);
			axialLoadCheckEndPlate.PryingCheck = bPryingCheck;
			// The plate's own strength under axial load is not checked; only the bolts are, plus
			// prying when bPryingCheck is set.
			axialLoadCheckEndPlate.ObjectStrengthOnAxialLoad = false;
			axialLoadCheckEndPlate.ObjectIsPlate = true;

			axialLoadCheckEndPlate.ShowChapterTitle = false;

			if (bAtColumn)
			{
				status = (axialLoadCheckEndPlate.Check(m_dHc[nTorsorsIndex]) == 0) ? eJointStatus.COMPUTED_OK : eJointStatus.COMPUTED_NOT_OK;
			}
			else
			{
				status = (axialLoadCheckEndPlate.Check(m_dHb[nTorsorsIndex]) == 0) ? eJointStatus.COMPUTED_OK : eJointStatus.COMPUTED_NOT_OK;
			}
			return status;
		}

		/// <summary>
		/// Same pattern as the end-plate check, but for angles. The generic dimension is the
		/// profile area of the angle section on the chosen side, both the main and secondary bolt
		/// patterns are used, and the material is m_AngleMaterial.
		/// </summary>
		private eJointStatus checkAxialLoadOnAngle(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPatternOnMain, RectangularBoltPattern BoltPatternOnSec, bool bPryingCheck, bool bAngleStrengthOnAxialLoad, bool bAtColumn, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.UNCOMPUTED;

			string sColumnBoltsSigma0 = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));

			double dGenericDimForAngle = 0;

			if (bAtColumn)
			{
				// A profile object is created from the section type and size stored in the filler
				// data, and its geometric area is read from it.
				ProfType DSCProfileUtility = new ProfTypeClass();
				DSCProfileUtility.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);
				dGenericDimForAngle = DSCProfileUtility.getGeometricalData(eProfCommonData.PT_geo_Area);
			}
			else
			{
				ProfType DSCProfileUtility = new ProfTypeClass();
				DSCProfileUtility.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M2, fillerData.sSectionSizeC_BB_BW_WB_M2);
				dGenericDimForAngle = DSCProfileUtility.getGeometricalData(eProfCommonData.PT_geo_Area);
			}

			AxialLoadCheck axialLoadCheckAngle = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPatternOnMain, BoltPatternOnSec, m_DesignSystem, dGenericDimForAngle, m_AngleMaterial, sColumnBoltsSigma0, fillerData.dGussetThickness);
			axialLoadCheckAngle.PryingCheck = bPryingCheck;
			axialLoadCheckAngle.ObjectStrengthOnAxialLoad = bAngleStrengthOnAxialLoad;
			axialLoadCheckAngle.ShowChapterTitle = false;

			if (bAtColumn)
			{
				// A stored angle count of 0 means two identical angles share the load; any other
				// value means one. For example, nNumberOfAnglesC_BB_BW_WB_M1 = 0 sets 2.
				axialLoadCheckAngle.NumberOfIdenticalConnObjs = (fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0) ? 2 : 1;
				status = (axialLoadCheckAngle.Check(m_dHc[nTorsorsIndex]) == 0) ? eJointStatus.COMPUTED_OK : eJointStatus.COMPUTED_NOT_OK;
			}
			else
			{
				// The base plate side uses the M2 angle count and the m_dHb force in the same way.
				axialLoadCheckAngle.NumberOfIdenticalConnObjs = (fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0) ? 2 : 1;
				status = (axialLoadCheckAngle.Check(m_dHb[nTorsorsIndex]) == 0) ? eJointStatus.COMPUTED_OK : eJointStatus.COMPUTED_NOT_OK;
			}
			return status;
		}


		#endregion

	}
}
