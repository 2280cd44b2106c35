/*
 * Checks a triple-gusset bracing joint for a host application, which reaches this COM-visible
 * class through its module interfaces. The host sets Joint, builds the torsor, settings and simple
 * torsor pages through the Get*Pages methods and disposes them through the Free* methods, then
 * calls CheckJoint. CheckJoint reads the joint data, builds bolt patterns and weld geometry for
 * the three diagonals, and checks each load case. For each case it checks the bolts or welds, the
 * bracing and the gusset of every diagonal, then the gusset-to-column connection. The private
 * check methods share the per-case force arrays, the materials and m_dGussetLengthAtColumn, and
 * each returns a status that CheckJoint merges before writing the reports.
 */
using System;
using System.Drawing.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;


using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = AstSTEELAUTOMATIONLib.eProfCommonData;

namespace EC3JointDesign
{
	[Guid("44BFA191-7AFC-41c6-8DC6-70BC13027813")]
	[ComVisible(true)]
	public partial class TripleGussetDesign: INodeStressAppModule, INodeStressAppModuleExtension
	{
		private UnitFormattableString m_UnitFormattableString;

		/// <summary>
		/// Metric unless changed; it goes to every bolt pattern and strength check built here.
		/// </summary>
		private DesignSystem			m_DesignSystem;
		private TorsorsDlg2				m_TorsorsPage;
		private SimpleTorsorsDlg		m_SimpleTorsorsPage;
		private SettingsDlg				m_SettingsPage;
		/// <summary>
		/// Passed to the column bolt strength check as its thread condition.
		/// </summary>
		private eBoltThreadCondition	m_BoltThreadCondition;
		/// <summary>
		/// GetLastReportFilename writes this from the stored report format, and CheckJoint reads it
		/// to choose between RTF and HTML. If that method was never called, the RTF value set in
		/// the constructor stays.
		/// </summary>
		private eDetailedReportFormat	m_DetailedReportFormat;
		/// <summary>
		/// Only stored and returned through RecalculateSimpleMaxTorsor in the code shown.
		/// </summary>
		private int						m_nRecalculateSimpleMaxTorsor;
		/// <summary>
		/// Column, diagonal and plate materials. The checks read their Fu and also pass them as the
		/// weld materials.
		/// </summary>
		private Material				m_ColumnMaterial;
		private Material				m_DiagonalMaterial;
		private Material				m_PlateMaterial;
		/// <summary>
		/// Set in CheckJoint to the distance between the two gusset edge points at the column,
		/// minus projections 5 and 6. For example, 600 − 20 − 30 = 550. Both weld checks at the
		/// column read it, so CheckJoint must set it before those checks run.
		/// </summary>
		private double					m_dGussetLengthAtColumn;
		private double					m_dDiag1HeightAtGusset;
		private double					m_dDiag2HeightAtGusset;
		private double					m_dDiag3HeightAtGusset;
		/// <summary>
		/// Arrays filled in parallel and indexed by load case. CheckJoint loops over
		/// m_sCaseName.Length, so each force array must be at least that long.
		/// </summary>
		private string[]				m_sCaseName;
		private double[]				m_dfN1;
		private double[]				m_dfN2;
		private double[]				m_dfN3;
		/// <summary>
		/// Column moment, axial and shear forces for each case. The bolt check passes them signed,
		/// and the weld and shear checks pass their absolute values.
		/// </summary>
		private double[]				m_dfMc;
		private double[]				m_dfNc;
		private double[]				m_dfVc;

		/// <summary>
		/// Each per-case array gets one element, so with no further data a check covers a single
		/// case with zero forces and a null case name.
		/// </summary>
		public TripleGussetDesign()
		{
            m_DesignSystem					= DesignSystem.Metric;
            m_nRecalculateSimpleMaxTorsor	= 0;
            m_BoltThreadCondition			= eBoltThreadCondition.Threaded;
            m_DetailedReportFormat			= eDetailedReportFormat.RTF;
			m_dGussetLengthAtColumn			= 0;
			m_dDiag1HeightAtGusset			= 0;
			m_dDiag2HeightAtGusset			= 0;
			m_dDiag3HeightAtGusset			= 0;

            m_dfMc = new double[1];
            m_dfNc = new double[1];
            m_dfVc = new double[1];

            m_dfN1 = new double[1];
            m_dfN2 = new double[1];
            m_dfN3 = new double[1];
            m_sCaseName = new string[1];
        }
		~TripleGussetDesign()
		{

		}

		#region _Module Security

		/// <summary>
		/// Win32 imports. LOAD_LIBRARY_AS_DATAFILE is the flag that maps a module for reading its
		/// resources without running its code.
		/// </summary>
		[DllImport("kernel32.dll")]
		private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
		[DllImport("kernel32.dll")]
		private static extern bool FreeLibrary(IntPtr hModule);
		private const int LOAD_LIBRARY_AS_DATAFILE =    2;
		#endregion


		#region _INodeStressAppModule Members

		/// <summary>
		/// Host-supplied joint. Nearly every method here uses m_joint, so the host must set it
		/// before it asks for pages or runs a check.
		/// </summary>
		public AstSTEELAUTOMATIONLib.StressModuleJoint Joint
		{
            get { return m_joint; }
            set { m_joint = value; }
		}

		private AstSTEELAUTOMATIONLib.StressModuleJoint m_joint;

		public string ModuleName
		{
			get { return "EC3 Design"; }
		}

		public string Standard
		{
			get { return "Standard"; }
			set { }
		}

		#region module characteristics

		/// <summary>
		/// Always reports the design engine as available.
		/// </summary>
		public bool DesignEngineAvailable()
		{
			return(true);
		}

		/// <summary>
		/// Returns the zero value of eJointStatus; this module offers no export.
		/// </summary>
		public eJointStatus ExportJoint()
		{
			return default(eJointStatus);
		}

		/// <summary>
		/// Disposes the pages made by GetUserPages and GetUserSettingsPages and clears the fields,
		/// so a second call does nothing.
		/// </summary>
		public void FreeUserPages()
		{
			if (m_SettingsPage != null)
			{
				m_SettingsPage.Dispose();
				m_SettingsPage = null;
			}
			
			if (m_TorsorsPage != null)
			{
				m_TorsorsPage.Dispose();
				m_TorsorsPage = null;
			}
		}

		/// <summary>
		/// Counterpart of GetUserTorsorsPage.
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
			FeatureName ="JOINT_DESIGN_EC3";
			return true;
		}

		public void InvalidFeature(int reserved)
		{
		}

		public string GetExportName()
		{
			return("");
		}

		public string GetImportName()
		{
			return("");
		}

		#region GetLastReportFilename

		/// <summary>
		/// A quick report always uses the .txt name. Otherwise the stored "ReportFormat" value
		/// decides, falling back to the host default: 0 gives .rtf and any other value gives .html.
		/// For example, a stored 1 returns the output name plus ".html" and sets the HTML format
		/// for the next CheckJoint.
		/// </summary>
		public string GetLastReportFilename(bool bQuickReportFilename)
		{
			if (bQuickReportFilename)
			{
				return m_joint.GetModuleOutputFileName(this) + ".txt";
			}
			
			int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint,
				this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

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

		#endregion

		/// <summary>
		/// Only checking and load-case input are offered; presize, import and export are off.
		/// </summary>
		public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable,
			out bool bExportAvailable, out bool bUseLoadCasesAvailable)
		{
			bCheckAvailable			= true;
			bPresizeAvailable		= false;
			bImportAvailable		= false;
			bExportAvailable		= false;
			bUseLoadCasesAvailable	= true;
		}

		/// <summary>
		/// Builds the torsor page, links it back to this module and hands its window handle to the
		/// host inside a rule page. Reading Handle makes the form create its window. The title is
		/// passed as a numeric id.
		/// </summary>
		public void	GetUserPages(AstSTEELAUTOMATIONLib.RulePageArray pagesRet, AstSTEELAUTOMATIONLib.PropertySheetData pPropSheetData)
		{
			m_TorsorsPage = new TorsorsDlg2(false, false);
			m_TorsorsPage.setJoint(this);
			
			AstSTEELAUTOMATIONLib.RulePage TorsorPageInfo = m_joint.CreateRulePage();
			TorsorPageInfo.title = 88136;
			TorsorPageInfo.hWnd  = m_TorsorsPage.Handle.ToInt32();
			pagesRet.Add(TorsorPageInfo);
		}

		/// <summary>
		/// The sheet prompt and the page title use the same id. The page is kept in m_SettingsPage
		/// until FreeUserPages disposes it.
		/// </summary>
		public void	GetUserSettingsPages(AstSTEELAUTOMATIONLib.RulePageArray pagesSettingsRet, AstSTEELAUTOMATIONLib.PropertySheetData pPropSheetData)
		{
			pPropSheetData.SheetPrompt = 88140;

			m_SettingsPage = new SettingsDlg();
			m_SettingsPage.setJoint(this);

			AstSTEELAUTOMATIONLib.RulePage SettingsPageInfo = m_joint.CreateRulePage();
			SettingsPageInfo.title = 88140;
			SettingsPageInfo.hWnd  = m_SettingsPage.Handle.ToInt32();
			pagesSettingsRet.Add(SettingsPageInfo);
		}

		/// <summary>
		/// Fills the host's page with the handle of a new simple torsor dialog. FreeUserTorsorsPage
		/// disposes that dialog.
		/// </summary>
		public void	GetUserTorsorsPage(AstSTEELAUTOMATIONLib.RulePage pageRet)
		{
			m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
			m_SimpleTorsorsPage.setJoint(this);
			pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
		}

		public eJointStatus ImportJoint()
		{
			return default(eJointStatus);
		}

		public eJointStatus PresizeJoint() { return default(eJointStatus); }

        /// <summary>
        /// Returns a status made by OR-ing the results of every check, so a failing result from any
        /// check stays in the final value.
        /// </summary>
        public eJointStatus CheckJoint()
        {
            eJointStatus joint_status = default(eJointStatus);
            // With fewer than four input objects, it returns the zero status and writes no report.
            if (m_joint.InputObjects.Count < 4) return joint_status;

            joint_status = eJointStatus.eJointStatus_Checked_OK;

            JointDesignReport JointReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            JointReport.Name = Prompts.Instance["TripleGusset_ReportTitle"];

            bool   bUseLoadCases;
            // Its out value decides whether each load case opens its own report chapter.
            setDefaultValues(true, out bUseLoadCases);

            JointFillerData fillerData = new JointFillerData();
            readFillerData( ref fillerData );
            setInputBeamData(JointReport);
            // The sketch comes from the host's bitmap library; without it the report goes on without the sketch.
            try { AddJointPicture(JointReport); } catch (Exception) { }

            RectangularBoltPattern rectBoltPatternBRs, rectBoltPatternMidBR, rectBoltPatternInvBR;
            // Both need a value before later use. The bolted branch below replaces both through
            // out parameters.
            RectangularBoltPattern rectBoltPatternColumn = new RectangularBoltPattern(m_DesignSystem, 0, 0,
                16, 2);
            RectangularBoltPattern rectBoltPatternEndPlate = new RectangularBoltPattern(m_DesignSystem, 0, 0,
                16, 2);
            // The last argument picks the diagonal: 1 for the first, 2 for the middle and 3 for
            // the inverse bracing.
            getBoltPattern(fillerData, out rectBoltPatternBRs, 1);
            getBoltPattern(fillerData, out rectBoltPatternMidBR, 2);
            getBoltPattern(fillerData, out rectBoltPatternInvBR, 3);
            
            // Point objects that the weld computations fill by reference. They give the gusset
            // edges at the column and the intersection points that the middle bracing needs.
            AstSTEELAUTOMATIONLib.IPoint3d pntCLB		    = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d pntCLB1		= (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d pntCLIntResEx	= (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d pntCLRB		= (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d pntCLIntCol	= (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d pntCLIntRigLim	= (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d pntColFac		= (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d pntColLim1		= (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            double dMidBRLength = 0;
            double[] dDiagPosHeight = new double[3];
            double[]   dDiaglWeldLength     = new double[3];
            double[]   dDiaglWeldThickness  = new double[3];
            double[]   dGussetLength        = new double[3];
            double[]   dGussetheight        = new double[3];

            // The first and third bracings must be computed before the middle one.
            // ComputeWeldData4MidBracing reads points produced by both of them and may update
            // pntCLB and pntCLB1, which the gusset length at the column then uses.
            ComputeWeldData4Bracing(fillerData, rectBoltPatternBRs, 1, ref dDiaglWeldLength[0], 
                ref dDiaglWeldThickness[0], ref dGussetLength[0], ref pntCLB, ref pntCLIntResEx, 
                ref pntCLIntCol, ref pntColFac);
            ComputeWeldData4Bracing(fillerData, rectBoltPatternInvBR, 3, ref dDiaglWeldLength[2], 
                ref dDiaglWeldThickness[2], ref dGussetLength[2], ref pntCLB1, ref pntCLRB, 
                ref pntCLIntRigLim, ref pntColLim1);
            ComputeWeldData4MidBracing(fillerData, pntCLIntResEx, pntCLRB, ref pntCLB, ref pntCLB1, pntColFac,
                pntColLim1, pntCLIntCol, pntCLIntRigLim, ref dMidBRLength, ref dDiaglWeldLength[1], 
                ref dDiaglWeldThickness[1], ref dGussetLength[1], ref dDiagPosHeight, ref dGussetheight);
            
            m_dGussetLengthAtColumn = pntCLB.DistanceTo(pntCLB1) - fillerData.dProjection5 - fillerData.dProjection6;
            
			// Sets the last row spacing of the middle bracing so that all row spacings add up to
			// dMidBRLength. For example, rows [40, 60, x] with a length of 200 give x = 200 − 100
			// = 100. The array must not be empty.
			double	dOffset = 0;
			for (int i = 0; i < rectBoltPatternMidBR.IntermedDistRows.Length - 1; i++) dOffset += rectBoltPatternMidBR.IntermedDistRows[i];
            rectBoltPatternMidBR.IntermedDistRows[rectBoltPatternMidBR.IntermedDistRows.Length - 1] = dMidBRLength - dOffset;
			
            
            // These maxima are filled only by the bolted branch and stay zero when the connection
            // is welded.
            double dMaxTopBoltForColumnMoment = 0;
            double dMaxVrdDirect = 0;
            double dMaxTopBoltForGussetMoment = 0;
            double dMaxVrdDirectForGusset = 0;
            // Double-row types and a bolted end plate need the column and end-plate bolt patterns.
            // The other types need only the weld design forces.
            if( (fillerData.nBGConnectionType == (int)eBoltsGussetColumnConnection.eDoubleRow) ||
                (fillerData.nBGConnectionType == (int)eBoltsGussetColumnConnection.eWeldDoubleRow) ||
                (fillerData.nCreateEndPlatePg9 == (int)eCreateEndPlate.eEndPlateBolted) )
            {
                getBoltPatternOnColumn_BoltedConnection( fillerData, pntCLB, pntCLB1, out rectBoltPatternColumn, out dMaxTopBoltForColumnMoment, out dMaxVrdDirect );
                getBoltPatternOnColumn_EndPlateConnection(fillerData, pntCLB, pntCLB1, out rectBoltPatternEndPlate,
                    out dMaxTopBoltForGussetMoment, out dMaxVrdDirectForGusset);
            }
            else // computing weld design forces at column for weld
            {
                computeForcesForWeldedConnection(fillerData, pntCLB, pntCLB1);
            }
            
            for( int i = 0; i < m_sCaseName.Length; i++ )
            {
                if( bUseLoadCases == true )
                    JointReport.AddChapter( GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i] ));

                // Each diagonal gets a bolt check when its pattern has both nv and nh nonzero.
                // Otherwise it gets a weld check unless its weld location is NOWELD. The bracing
                // and gusset checks always run.
                if ((rectBoltPatternBRs.nv != 0) && (rectBoltPatternBRs.nh != 0))
                    joint_status |= checkBolts(JointReport, rectBoltPatternBRs, 
                        fillerData, i, 1);
                else if (fillerData.nDiagGussetWeldLocation1 != (int)DiagGussetWeldLocation.eLocation_NOWELD)
                    joint_status |= checkWeldOnBracing(JointReport, rectBoltPatternBRs, 
                        fillerData, dDiagPosHeight[0], dGussetheight[0],
                        dDiaglWeldLength[0], dDiaglWeldThickness[0], i, 1);
                joint_status |= checkBracing(JointReport, rectBoltPatternBRs, 
                    fillerData, i, 1);
                joint_status |= checkGusset(JointReport, rectBoltPatternBRs, 
                    fillerData, dDiagPosHeight[0], dGussetheight[0], dGussetLength[0], i, 1);

                if ((rectBoltPatternMidBR.nv != 0) && (rectBoltPatternMidBR.nh != 0))
                    joint_status |= checkBolts(JointReport, rectBoltPatternMidBR, 
                        fillerData, i, 2);
                else if (fillerData.nDiagGussetWeldLocation2 != (int)DiagGussetWeldLocation.eLocation_NOWELD)
                    joint_status |= checkWeldOnBracing(JointReport, rectBoltPatternMidBR, 
                        fillerData, dDiagPosHeight[1], dGussetheight[1],
                        dDiaglWeldLength[1], dDiaglWeldThickness[1], i, 2);
                joint_status |= checkBracing(JointReport, rectBoltPatternMidBR, 
                    fillerData, i, 2);
                joint_status |= checkGusset(JointReport, rectBoltPatternMidBR, 
                    fillerData, dDiagPosHeight[1], dGussetheight[1], dGussetLength[1], i, 2);

                if ((rectBoltPatternInvBR.nv != 0) && (rectBoltPatternInvBR.nh != 0))
                    joint_status |= checkBolts(JointReport, rectBoltPatternInvBR, 
                        fillerData, i, 3);
                else if (fillerData.nDiagGussetWeldLocation3 != (int)DiagGussetWeldLocation.eLocation_NOWELD)
                    joint_status |= checkWeldOnBracing(JointReport, rectBoltPatternInvBR, 
                        fillerData, dDiagPosHeight[2], dGussetheight[2],
                        dDiaglWeldLength[2], dDiaglWeldThickness[2], i, 3);
                joint_status |= checkBracing(JointReport, rectBoltPatternInvBR, 
                    fillerData, i, 3);
                joint_status |= checkGusset(JointReport, rectBoltPatternInvBR, 
                    fillerData, dDiagPosHeight[2], dGussetheight[2], dGussetLength[2], i, 3);
                
                // Exactly one gusset-to-column check runs: a bolted end plate, a welded end plate,
                // or column bolts when the connection type is past eWeldSingleRow.
                if( fillerData.nCreateEndPlatePg9 == (int)eCreateEndPlate.eEndPlateBolted )
                {
                    JointReport.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_EP"] );
                    addColumnForcesValues(JointReport, i);

                    joint_status |= checkBoltsOnEndPlate(JointReport, rectBoltPatternEndPlate, 
                        fillerData, dMaxTopBoltForGussetMoment, dMaxVrdDirectForGusset, i);
                    joint_status |= checkEndPlate(JointReport, rectBoltPatternEndPlate, 
                        fillerData, i);
                }
                else if( fillerData.nCreateEndPlatePg9 == (int)eCreateEndPlate.eEndPlateWeld )
                {
                    JointReport.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_EPWeld"] );
                    addColumnForcesValues(JointReport, i);

                    joint_status |= checkWeldOnEndPlate(JointReport, fillerData, i);
                }
                else if( fillerData.nBGConnectionType > (int)eBoltsGussetColumnConnection.eWeldSingleRow )
                {
                    JointReport.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_Bolted"] );
                    addColumnForcesValues(JointReport, i);

                    joint_status |= checkBoltsOnColumn(JointReport, rectBoltPatternColumn, 
                        fillerData, dMaxTopBoltForColumnMoment, dMaxVrdDirect, i);
                    joint_status |= checkGussetAtColumn(JointReport, rectBoltPatternColumn, 
                        fillerData, i);
                }
                
                // This test stands apart from the chain above, so a welded connection type adds
                // the gusset weld check to whatever the chain ran.
                if( (fillerData.nBGConnectionType == (int)eBoltsGussetColumnConnection.eWeldSingleRow) ||
                    (fillerData.nBGConnectionType == (int)eBoltsGussetColumnConnection.eWeldDoubleRow) )
                {
                    joint_status |= checkWeldOnGusset(JointReport, fillerData, i);
                }
                
                
            }
            // After all cases, the short text report is always written. The detailed report
            // follows the format chosen in GetLastReportFilename.
            Utils.SetParametersConnectionCapacity(m_joint, this, JointReport);
            JointReport.SetSupportMathMl(true);
            JointReport.SetSupportGreekLetters(true);
			JointReport.GenerateShortReport(m_joint.GetModuleOutputFileName(this)+ ".txt");
            if( m_DetailedReportFormat == eDetailedReportFormat.RTF )
				JointReport.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
			else
				JointReport.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            return joint_status;
        }
		public int RecalculateSimpleMaxTorsor 
		{
			set{m_nRecalculateSimpleMaxTorsor	= value;}
			get{return m_nRecalculateSimpleMaxTorsor;}
		}

        /// <summary>
        /// Replaces the host's array with the names of the joint parameters this module reads.
        /// </summary>
        public void GetUsedParameters(ref System.Array pUsedParams)
        {
            string[] values2  =
				{
					"PlateThickness",
					"Dist2Diag1",
					"Dist2Diag2",
					"Dist2Diag3",
					"Shape",
					"GussetPlCentered",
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
					"DistBtwBoltsAcross",
					"DistGussetBoltAcross",
					"CreateEndPlatePg9",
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
					"Stiffener"
				} ;
            pUsedParams = values2;

        }

		#endregion

		#endregion

		#region Joint Check
		/// <summary>
		/// Checks the gusset-to-column bolts. The plate thickness and the web thickness of input
		/// object 0 are paired index by index with the plate and column Fu. The first bolt row is
		/// offset 0 and the second row is offset dLeftOffset, which CheckJoint passes as the
		/// maximum top bolt for the column moment. The case's signed Mc, Nc and Vc are checked, and
		/// a zero return from Check means OK while any other value gives Checked_Multiple.
		/// </summary>
		private eJointStatus checkBoltsOnColumn(JointDesignReport Report,
			RectangularBoltPattern BoltPattern,
			JointFillerData fillerData,
			double dLeftOffset, double dRightOffset,
			int nTorsorsIndex)
		{
			
			eJointStatus Joint_Status =  eJointStatus.eJointStatus_Checked_OK;
			double[] thicknessArray	= new double[2];
			double[] fuArray	= new double[2];
			double	dFirstBoltIntermedDist = 0;

			for( int i = 0; i < BoltPattern.IntermedDistRows.Length; i++ )
				dFirstBoltIntermedDist += BoltPattern.IntermedDistRows[i];
				
			thicknessArray[0]	= fillerData.dPlateThickness;
			thicknessArray[1]	= ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WEB_THICK);
			fuArray[0]			= m_PlateMaterial.Fu;
			fuArray[1]			= m_ColumnMaterial.Fu;
			
			BoltStrengthCheck FirstConnectionBoltStrengthCheck = new BoltStrengthCheck(
				EC3Joints.TripleGusset, 
				new UnitsManager(m_joint.Units), 
				Report, m_DesignSystem, BoltPattern, thicknessArray, fuArray);
			FirstConnectionBoltStrengthCheck.BoltHorizontalLeftOffset[
				(int)BoltStrengthCheck.eBoltHorizontalOffset.eFirstRow] = 0;
			
            FirstConnectionBoltStrengthCheck.BoltHorizontalLeftOffset[
                (int)BoltStrengthCheck.eBoltHorizontalOffset.eSecondRow] = dLeftOffset;

			FirstConnectionBoltStrengthCheck.ThreadCondition	= m_BoltThreadCondition;
			FirstConnectionBoltStrengthCheck.BoltStandard		= fillerData.sBGBoltsStandard;
            FirstConnectionBoltStrengthCheck.BoltMaterial		= fillerData.sBGBoltsMaterial;
			FirstConnectionBoltStrengthCheck.NumberOfIdenticalConnObjs = 1;
			FirstConnectionBoltStrengthCheck.BoltsOnBothSidesOfTheColumn = ( fillerData.nCreateBoltsInside == (int)eCreateBoltsInside.eyes );
            FirstConnectionBoltStrengthCheck.BoltPositionForGussetJoints = (int)eBoltPositionForGussetJoints.ePositionChecking_UnDetached;
            Joint_Status = ( FirstConnectionBoltStrengthCheck.Check(
                m_dfMc[nTorsorsIndex], m_dfNc[nTorsorsIndex], m_dfVc[nTorsorsIndex]) == 0 ) ? 
				eJointStatus.eJointStatus_Checked_OK : eJointStatus.eJointStatus_Checked_Multiple;

			
			return Joint_Status;
		}

        /// <summary>
        /// Checks the gusset for shear at the column in two steps. The first uses |Nc| against the
        /// summed column spacings. The second sets ObjectHeight to the summed row spacings and
        /// checks |Vc| off the main direction. The two results are OR-ed together.
        /// </summary>
        private eJointStatus checkGussetAtColumn(JointDesignReport Report,
                RectangularBoltPattern BoltPattern,
                JointFillerData fillerData,
                int nTorsorsIndex)
        {
            ShearVerification ESRShearVerification;
            eJointStatus Joint_Status;
            
            double dFirstBoltIntermedDist = 0;
            double dFirstRowIntermedDist = 0;
            for( int i = 0; i < BoltPattern.IntermedDistRows.Length; i++ )
                dFirstBoltIntermedDist += BoltPattern.IntermedDistRows[i];
            for( int i = 0; i < BoltPattern.IntermedDistCols.Length; i++ )
                dFirstRowIntermedDist += BoltPattern.IntermedDistCols[i];
            
            ESRShearVerification = new ShearVerification(
                EC3Joints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, dFirstRowIntermedDist,
                fillerData.dPlateThickness, m_PlateMaterial);
            ESRShearVerification.NumberOfIdenticalConnObjs = 1;
            
            ESRShearVerification.ShearCheckingOnMain	= true;
            Joint_Status = (ESRShearVerification.CheckOnOtherDir(
                Math.Abs(m_dfNc[nTorsorsIndex])) == 0) ? 
                eJointStatus.eJointStatus_Checked_OK : eJointStatus.eJointStatus_Checked_Multiple;
                
			ESRShearVerification.ObjectHeight = dFirstBoltIntermedDist;
            ESRShearVerification.ShearCheckingOnMain	= false;
            Joint_Status |= (ESRShearVerification.Check(
                Math.Abs(m_dfVc[nTorsorsIndex])) == 0) ? 
                eJointStatus.eJointStatus_Checked_OK : eJointStatus.eJointStatus_Checked_Multiple;
                

            return Joint_Status;
        }

        /// <summary>
        /// Checks the gusset-to-column weld with two seams along m_dGussetLengthAtColumn at throat
        /// dBeamGussetWeldTh, using the absolute values of the case forces.
        /// </summary>
        private eJointStatus checkWeldOnGusset(JointDesignReport Report,
            JointFillerData fillerData,
            int nTorsorsIndex)
        {
            WeldStrengthCheck FirstConnectionWeldStrengthCheck;
            eJointStatus Joint_Status = eJointStatus.eJointStatus_Checked_OK;
            int nWeldSeams = 2;
            Material[] material = new Material[2];
            // With no end plate the weld joins the gusset to the column material; otherwise it
            // joins the plate. The horizontal weld position is reversed in the same way.
            if( fillerData.nCreateEndPlatePg9 == (int)eCreateEndPlate.eNoEndPlate )
                material[0] = m_ColumnMaterial;
            else
                material[0] = m_PlateMaterial;
            material[1] = m_PlateMaterial;
            

            FirstConnectionWeldStrengthCheck = new WeldStrengthCheck(
                EC3Joints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                fillerData.dBeamGussetWeldTh, m_dGussetLengthAtColumn,
                material);
            FirstConnectionWeldStrengthCheck.WeldPosition = (fillerData.nCreateEndPlatePg9 == (int)eCreateEndPlate.eNoEndPlate) ? 
                (int)WeldStrengthCheck.eWeldPosition.eHorizontalPosition : (int)WeldStrengthCheck.eWeldPosition.eInverseHorizontalPosition;
            FirstConnectionWeldStrengthCheck.NumberOfWeldSeams = nWeldSeams;
            
            Joint_Status = (FirstConnectionWeldStrengthCheck.Check(
                Math.Abs(m_dfMc[nTorsorsIndex]),
                Math.Abs(m_dfNc[nTorsorsIndex]), Math.Abs(m_dfVc[nTorsorsIndex])) == 0) ?
                eJointStatus.eJointStatus_Checked_OK : eJointStatus.eJointStatus_Checked_Multiple;
            return Joint_Status;
        }

        /// <summary>
        /// Checks the end-plate weld. One main seam runs across the end plate, and two extra seams
        /// of the same throat run along the gusset. Each layout value selects its length: 0 takes
        /// the full length, 1 takes the given size, and any other value applies the offsets.
        /// </summary>
        private eJointStatus checkWeldOnEndPlate(JointDesignReport Report,
            JointFillerData fillerData,
            int nTorsorsIndex)
        {
            WeldStrengthCheck FirstConnectionWeldStrengthCheck;
            eJointStatus Joint_Status = eJointStatus.eJointStatus_Checked_OK;
            
            double dWeldLengthEndPlate = 0;
            double dWeldLengthGussetAtColumn = 0;
            // Height example: with m_dGussetLengthAtColumn 550 and offsets 10 and 15, layout 2
            // gives 575.
            if( fillerData.nHeightLayoutPg9 == 0 )
                dWeldLengthGussetAtColumn = m_dGussetLengthAtColumn;
            else if( fillerData.nHeightLayoutPg9 == 1 )
                dWeldLengthGussetAtColumn = fillerData.dHeightPg9;
            else
                dWeldLengthGussetAtColumn = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;

            double dEndPlateWidth = 0;
            bool bRotation;
            // If the column is rotated relative to input object 1, its profile height stands in
            // for its width across the end plate.
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotation, true);
            if( !bRotation )
                dEndPlateWidth	= ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WIDTH);
            else
                dEndPlateWidth	= ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_HEIGHT);
            // Width example: a width of 300 with offsets 20 and 30 under layout 2 gives a weld
            // length of 250.
            if( fillerData.nWidthLayoutPg9 == 0 )
                dWeldLengthEndPlate = dEndPlateWidth;
            else if( fillerData.nWidthLayoutPg9 == 1 )
                dWeldLengthEndPlate = fillerData.dWidthPg9;
            else
                dWeldLengthEndPlate= dEndPlateWidth - fillerData.dWidthOffset1Pg9 - fillerData.dWidthOffset2Pg9;
                
            Material[] material = new Material[2];
            material[0] = m_ColumnMaterial;
            material[1] = m_PlateMaterial;
            
        

            FirstConnectionWeldStrengthCheck = new WeldStrengthCheck(
                EC3Joints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
                fillerData.dBeamGussetWeldTh, dWeldLengthEndPlate,
                material);
            FirstConnectionWeldStrengthCheck.MomentFlangeCase = true;
            FirstConnectionWeldStrengthCheck.NumberOfIdenticalConnObjs = 1;
            FirstConnectionWeldStrengthCheck.NumberOfWeldSeams = 1;

            FirstConnectionWeldStrengthCheck.NumberOfWeldSeamsAdditional = 2;
            FirstConnectionWeldStrengthCheck.WeldThicknessAdditional = fillerData.dBeamGussetWeldTh;
            FirstConnectionWeldStrengthCheck.WeldLengthAdditional = dWeldLengthGussetAtColumn;
            // All four section dimensions passed to the weld check are the plate thickness.
            FirstConnectionWeldStrengthCheck.BeamData.dHeight = fillerData.dPlateThickness;
            FirstConnectionWeldStrengthCheck.BeamData.dFlange = fillerData.dPlateThickness;
            FirstConnectionWeldStrengthCheck.BeamData.dWeb = fillerData.dPlateThickness;
            FirstConnectionWeldStrengthCheck.BeamData.dWidth = fillerData.dPlateThickness;
            FirstConnectionWeldStrengthCheck.WeldPosition = 3;

            Joint_Status = (FirstConnectionWeldStrengthCheck.Check(
                Math.Abs(m_dfMc[nTorsorsIndex]),
                Math.Abs(m_dfNc[nTorsorsIndex]), Math.Abs(m_dfVc[nTorsorsIndex])) == 0) ?
                eJointStatus.eJointStatus_Checked_OK : eJointStatus.eJointStatus_Checked_Multiple;
            return Joint_Status;
        }
        /// <summary>
        /// Checks the end plate for shear from |Vc|, using the sum of the pattern's row spacings as
        /// its length. It returns OK when Check returns 0.
        /// </summary>
        private eJointStatus checkEndPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern,
			JointFillerData fillerData, int nTorsorsIndex)
		{
			ShearVerification ESRShearVerification;
        
			eJointStatus Joint_Status;

			double dFirstBoltIntermedDist = 0;
			for( int i = 0; i < BoltPattern.IntermedDistRows.Length; i++ )
				dFirstBoltIntermedDist += BoltPattern.IntermedDistRows[i];

			ESRShearVerification = new ShearVerification(
				EC3Joints.TripleGusset, new UnitsManager(m_joint.Units), Report,m_DesignSystem, BoltPattern, dFirstBoltIntermedDist,
				fillerData.dPlateThickness, m_PlateMaterial);
			ESRShearVerification.NumberOfIdenticalConnObjs = 1;
        
			ESRShearVerification.ShearCheckingOnMain	= true;
			Joint_Status = (ESRShearVerification.Check(
				Math.Abs(m_dfVc[nTorsorsIndex])) == 0) ? 
				eJointStatus.eJointStatus_Checked_OK : eJointStatus.eJointStatus_Checked_Multiple;
				
			return Joint_Status;
		}
		
		#endregion
    }
}
