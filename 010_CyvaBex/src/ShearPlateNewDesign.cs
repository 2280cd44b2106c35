using System;
using System.Data.Odbc;
using DotNetRoots;
using AstDocReport;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;


namespace CyvaBex
{
	/// <summary>
	/// This class defines the ShearPlateNewDesign Joint;
	/// it implements INodeStressAppModule.
	/// <P>
	/// INodeStressAppModule has all the expected entries for the Joint generation.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.Runtime.InteropServices.Guid("A8D92F38-1870-4679-9181-89D84A34F8C7")]
	public class ShearPlateNewDesign : INodeStressAppModule,INodeStressAppAutoConnection
	{
		#region INodeStressAppModule Members
		private UnitFormattableString	m_UnitFormattableString;
		private	StressModuleJoint			m_joint;
		private	NAStandardDlg			m_pSettingsPage; // Standard is Settings page (used during the creation of new joint)
		private	TorsorsDlg  m_pTorsorsPage; // User page used when user asks for effort editing : (Menu Joint Loading Cases)
		private	SimpleTorsorsDlg  m_SimpleTorsorsPage; // User page used when effort editing : by clicking "edit loading cases" in CBooboo Dialog box
		private	NAStandard				m_NAStandard;
		private	DesignSystem			m_DesignSystem;
		private	eBoltThreadCondition	m_BoltThreadCondition;
		private eDetailedReportFormat   m_DetailedReportFormat;
		private int						m_nBoltCheckMethod;
		private double					m_dfTRPlastic;
		private double					m_dfTRElastic;
		private double					m_dfVR;
		private	string[]				m_sCaseName;
		private	double[]				m_dfV;   // Shear force
		private	double[]				m_dfP;   // Axial force
		private double[]				m_dfP_proj;   // Axial force called projected
		private double[]				m_dfV_proj;   // Shear forcecalled projected
		private double					m_dfTopCopeLength;
		private double					m_dfTopCopeDepth;
		private double					m_dfBottomCopeLength;
		private double					m_dfBottomCopeDepth;
		private double					m_dfSecBeamMinHeight;
		private double					m_dfPlateHeightAtMainFace;
		private double					m_dfFEXX;
		private	Material				m_MainBeamMaterial;
		private	Material				m_SecBeamMaterial;
		private	Material				m_PlateMaterial;
		private int						m_nRecalculateSimpleMaxTorsor;
		private	int						m_nDefaultUniformLoad;
		private	double					m_dfHoleTolerance;
		private	double					m_dfPlateThickness;
		private	double					m_dfBoltDiameter;
		private	bool					m_bRedoAllChecking;

		/// <summary>
		/// Starts with one load case and metric LRFD defaults; setDefaultValues replaces the force
		/// arrays and standards before any check or presize.
		/// </summary>
		public ShearPlateNewDesign()
		{
			m_dfTopCopeLength				= 0.0;
			m_dfTopCopeDepth				= 0.0;
			m_dfBottomCopeLength			= 0.0;
			m_dfBottomCopeDepth				= 0.0;
			// Only a starting value. CheckJoint and SetPresizeValues recompute it as profile
			// height minus both cope depths.
			m_dfSecBeamMinHeight			= 200;
			// Only a starting value. It is rebuilt from the bolt pattern rows and then corrected
			// by computePlateHeightAtMainFace before any weld check.
			m_dfPlateHeightAtMainFace		= 150.0;
			// 413.685 MPa is 60 ksi at 6.89475 MPa per ksi. setDefaultValues replaces it with the
			// value for the configured electrode.
			m_dfFEXX						= 413.685; // Transformation d'une valeur en ksi en MPa
			m_DesignSystem					= DesignSystem.Metric;
			m_NAStandard					= NAStandard.LRFD;
			m_DetailedReportFormat			= eDetailedReportFormat.RTF;
			m_nBoltCheckMethod				= 0;
			m_nRecalculateSimpleMaxTorsor	= 0;
			m_dfV							= new double [1];
			m_dfP							= new double [1];
			m_dfP_proj						= new double [1];
			m_dfV_proj						= new double [1];
			m_sCaseName						= new string [1];
			m_nDefaultUniformLoad			= 0;
			m_BoltThreadCondition			=  eBoltThreadCondition.N;
			m_dfHoleTolerance				= 0.0;
			m_dfPlateThickness				= 10.0;
			m_dfBoltDiameter				= 16.0;
		}


		public StressModuleJoint Joint 
		{
			get {return m_joint;}
			set {m_joint = value;}
		}
		/// <summary>
		/// Return the name (shown on Joint Menu) of the "INodeStressAppModule" object.
		/// </summary>

		public string ModuleName { get { return "NA Design"; } }


		/// <summary>
		/// Return the code value of the used standard
		/// </summary>
		public string Standard
		{ 
			get {  return "Standard";}
			set {} 
		}

		/// <summary>
		/// returns FALSE if the module is not able to generate a design
		/// or the connection design (detail engineering for connections)
		/// is not available. Otherwise return TRUE
		/// </summary>
		public bool DesignEngineAvailable() { return true; }

		/// <summary>
		/// This method is used to create connection plates if corresponding option is enabled.
		/// </summary>
		public eJointStatus ExportJoint()
		{ 
			// Export is declared unavailable in GetProcessingModes, so this entry always reports
			// an error.
			return eJointStatus.JOINT_ERROR; 
		} 

		/// <summary>
		/// Destroys the user pages displayed into the module settings
		/// </summary>
		public void FreeUserPages() 
		{ 
			if ( m_pSettingsPage != null )
			{
				m_pSettingsPage.Dispose();m_pSettingsPage  = null; 
			}
			if ( m_pTorsorsPage != null ) 
			{
				m_pTorsorsPage.Dispose();m_pTorsorsPage  = null; 
			}
		}

		/// <summary>
		/// Destroys the user pages displayed into the CBoo boo dialog box
		/// </summary>
		public void FreeUserTorsorsPage() 
		{  
			if (m_SimpleTorsorsPage != null) {m_SimpleTorsorsPage.Dispose(); m_SimpleTorsorsPage  = null; }
		}

		public bool GetFeatureName(ref string FeatureName) 
		{
			FeatureName = "JOINT_DESIGN_NA";
			return true;
		}


		public void InvalidFeature(int reserved)
		{}


		public string GetExportName()
		{ 
			return "";
		}


		public string GetImportName()
		{ 
			return "";
		}


		/// <summary>
		///  Return the name of the last printout file created by the "INodeStressAppModule" object or an empty string if bQuickReportFilename is false
		/// </summary>
		public string GetLastReportFilename( bool bQuickReportFilename)
		{
			if ( bQuickReportFilename )
				return m_joint.GetModuleOutputFileName(this) + ".txt";
			else
			{
				// In fact it is not Report Name that is set but report Type : HTML or RTF
				int value = (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
				if ( value == (int)eDetailedReportFormat.RTF)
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
		/// Return when the check and the fit are allowed and the used of loadings cases
		/// </summary>
		public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable,out bool bExportAvailable,out bool bUseLoadCasesAvailable)
		{
			bCheckAvailable			= true;
			bPresizeAvailable		= true;
			bImportAvailable		= false;
			bExportAvailable		= false;
			// Load cases can be edited only when automatic values are off. A value of 0 means the
			// forces come from loading cases rather than from the uniform load.
			bUseLoadCasesAvailable  = (int)Joint.GetJointNSAModuleSpecificData( this, "AutomaticValues") == 0;
		}

		/// <summary>
		/// Return the configured pages used to display advanced joint design parameters, according to the joint standard selected by the user ...
		/// </summary>
		/// <param name="pagesRet">Array of user pages used for joint initialization.</param>
		/// <param name="pPropSheetData"></param>
		public void GetUserPages(RulePageArray pagesRet,PropertySheetData pPropSheetData)
		{
			m_pTorsorsPage = new TorsorsDlg(false); 
			m_pTorsorsPage.setJoint(this);
			// The page handle is handed to the host as an int, so the dialog must stay alive until
			// FreeUserPages disposes it.
			RulePage objPage = m_joint.CreateRulePage();
			objPage.title			= 88136;
			objPage.hWnd			= (int)m_pTorsorsPage.Handle;
			pagesRet.Add(objPage);
		}

		/// <summary>
		///  Get Settings user pages  (user pages used to define settings values, ...)
		/// </summary>
		/// <param name="pagesSettingsRet">Array of user pages used for joint initialization.</param>
		/// <param name="pPropSheetData"></param>
		public void GetUserSettingsPages(RulePageArray pagesSettingsRet,PropertySheetData pPropSheetData)
		{
			pPropSheetData.SheetPrompt	= 88140;
			m_pSettingsPage				= new NAStandardDlg(false); 
			m_pSettingsPage.setJoint(this);
			RulePage objPage			= m_joint.CreateRulePage();
			objPage.title				= 88140;
			objPage.hWnd				= (int)m_pSettingsPage.Handle;
			pagesSettingsRet.Add(objPage);
		}

		/// <summary>
		/// Gets the User Page to display the simple torsors.
		/// </summary>
		/// <param name="pageRet"></param>
		public void GetUserTorsorsPage(RulePage pageRet)
		{
			m_SimpleTorsorsPage = new SimpleTorsorsDlg(false); 
			m_SimpleTorsorsPage.setJoint(this);
			pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
		}

		/// <summary>
		/// This method is used to read joint data stored in a database.
		/// </summary>
		public eJointStatus ImportJoint() 
		{
			// Import is declared unavailable in GetProcessingModes, so this entry always reports
			// an error.
			return eJointStatus.JOINT_ERROR ;
		}

		/// <summary>
		/// Checks the consistency of the joint using the selected design code and constraints.
		/// </summary>
		public eJointStatus CheckJoint() 
		{
			eJointStatus status = eJointStatus.JOINT_ERROR;
			// The rest of the check indexes InputObjects[0] as the main beam and [1] as the
			// secondary beam. Any other count is rejected before those casts.
			if( m_joint.InputObjects.Count !=2)
				return status;
			status = eJointStatus.JOINT_OK; 

			bool showLoadCases;
			// This must run first. It fills the force arrays, materials, standard, plate thickness
			// and bolt diameter that every check below reads.
			setDefaultValues(true, out showLoadCases); 

			JointDesignReport Report		= new JointDesignReport(new UnitsManager(m_joint.Units));
			Report.Name						= Prompts.Instance["ShearPlate_ReportTitle"];
			setInputBeamData(Report);
			RectangularBoltPattern BoltPattern;

			// The bolt pattern is built before computeCopeData, so its holes use m_dfBoltDiameter
			// and the hole tolerance set by setDefaultValues.
			getBoltPattern(out BoltPattern,false);

			// Section specific code to check the profile of the secondary beam
			Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
			checkSecondaryBeamProfile(Report);
			// Storing the height of the plate at face of main beam - needed for the weld check on main profile
			// This height is the same than the one used to create the plate - see if needed PlateBeforeTaskLaunch for more details.
			m_dfPlateHeightAtMainFace	= BoltPattern.IntermedDistRows[0];
			for (int i = 1 ; i <BoltPattern.IntermedDistRows.Length ; i++)
			{
				m_dfPlateHeightAtMainFace += BoltPattern.IntermedDistRows[i];
			}
			// Specific code : computing cope depth and length
			computeCopeData();
			// Specific code : computing plate height at face of main profile(the height is the one used to create the plate - see if needed PlateBeforeTaskLaunch for more details)
 			computePlateHeightAtMainFace(true);
			//  Storing the height of the sec beam - used to see if it exceeds the boltin point or not
			double dfTmp = ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData(	eProfCommonData.PCD_HEIGHT);
			// This is the web depth left after both copes. For example, 400 - 30 - 20 gives 350.
			// The beam check and the centred bolt offset use it.
			m_dfSecBeamMinHeight = dfTmp - m_dfTopCopeDepth - m_dfBottomCopeDepth;

			// Performing the checks - each check returns a		eJointStatus but in the same time too a document that contains checking result that will be used to inform the user about the problems in the connection

			int debut_boulon = (int)Utils.getJointParameter( m_joint, "HorizNoBolts", 2);
			int ligne_gr1 = (int)Utils.getJointParameter( m_joint, "Gr1NoLines", 2);
			int ligne_gr2 = (int)Utils.getJointParameter( m_joint, "Gr2NoLines", 0);
			int debut_cordon = (int)Utils.getJointParameter( m_joint, "WeldLocationToSecBeam", 0);

			// There is one pass per load case. Any failing check turns the overall status into a
			// warning, and only an early return gives an error.
			for (int i = 0 ; i < m_sCaseName.Length ; i++)
			{
				if (showLoadCases )
					Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"],m_sCaseName[i]));
				// If the user didn't define bolts in the connection or didn't put any line in the bolth pattern, we shouldn't launch the plates strengrth for bolts (for shear and bearing)
				if (debut_boulon != (int)eBinaryOption.Disable  && (ligne_gr1+ligne_gr2) != 0 && checkBolts(Report,BoltPattern, i) == eJointStatus.JOINT_WARNING)
					status = eJointStatus.JOINT_WARNING;
				if (checkPlate(Report, BoltPattern, i) == eJointStatus.JOINT_WARNING)
					status = eJointStatus.JOINT_WARNING;
				if (checkBeam(Report, BoltPattern, i) == eJointStatus.JOINT_WARNING)
					status = eJointStatus.JOINT_WARNING;
				if (checkCopedBeamWebStrength(Report, i) == eJointStatus.JOINT_WARNING)
					status = eJointStatus.JOINT_WARNING;
				if (checkWeldOnMain(Report, i) == eJointStatus.JOINT_WARNING)
					status = eJointStatus.JOINT_WARNING;
				if ( debut_cordon != (int)eBinaryOption.Disable && checkWeldOnSecondary(Report, i) == eJointStatus.JOINT_WARNING)
					status = eJointStatus.JOINT_WARNING;
				// If axial load exists we check the axial load for the connection 
				if (m_dfP_proj[i] > 0 && !Utils.Equals(m_dfP_proj[i] ,0) &&  debut_boulon != (int)eBinaryOption.Disable && (ligne_gr1+ligne_gr2) != 0 && checkAxialLoad(Report,BoltPattern, i) == eJointStatus.JOINT_WARNING)
					 status = eJointStatus.JOINT_WARNING;
			} //for

			// Store connection capacity within object
			Utils.SetParametersConnectionCapacity(m_joint, this, Report);

			// Now, set connection capacity within document
			setConnectionCappacity(Report);

			// Generate quick RTF Report
			Report.GenerateShortReport( m_joint.GetModuleOutputFileName(this) + ".txt");

			// The format comes from setDefaultValues, and GetLastReportFilename computes the same
			// extension so the host finds this file.
			if( m_DetailedReportFormat == eDetailedReportFormat.RTF)			
				// Generate detailed RTF Report
				Report.GenerateDetailedRTFReport( m_joint.GetModuleOutputFileName(this) + ".rtf");
			else
				// Generate detailed HTML Report
				Report.GenerateDetailedReport( m_joint.GetModuleOutputFileName(this) + ".html");
								
			return status;
		}

		/// <summary>
		/// Presizes the connection using the selected design code and constraints.
		/// </summary>
		public eJointStatus PresizeJoint()
		{	eJointStatus	status = eJointStatus.JOINT_ERROR;

			if( m_joint.InputObjects.Count !=2)
				return status;

			status = eJointStatus.JOINT_OK;

			bool bShowLoadCaseName;
			setDefaultValues(false, out bShowLoadCaseName);

			RectangularBoltPattern BoltPattern;
			// Writes table-based plate thickness, bolt diameter and row count into the joint
			// parameters before the loop reads them back.
			SetPresizeValues(out BoltPattern);
				
			//Redesign the connection if something is wrong concerning the size of plate 
			m_bRedoAllChecking				= false;

			int	AreThereSecondaryWelds = (int)Utils.getJointParameter(m_joint, "WeldLocationToSecBeam" , 0);
			// presizePlate raises m_bRedoAllChecking when it changes the thickness. Every check is
			// then rerun against the new plate with a fresh report, so the final report reflects
			// the last sizing.
			do // Manage redesign of all connection due to modification of plate thickness
			{
				// Reset at the top of each pass. Only a new thickness change during this pass can
				// force another pass.
				m_bRedoAllChecking = false;

				// A new report for each pass. Otherwise chapters from the previous sizing would
				// accumulate.
				JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
				Report.Name					= Prompts.Instance["ShearPlate_ReportTitle"];
				status = eJointStatus.JOINT_OK;
				setInputBeamData(Report);
				Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
				checkSecondaryBeamProfile(Report);

				int debut_boulon	= (int)Utils.getJointParameter( m_joint, "HorizNoBolts", 2);
				int ligne_gr1		= (int)Utils.getJointParameter( m_joint, "Gr1NoLines", 2);
				int ligne_gr2		= (int)Utils.getJointParameter( m_joint, "Gr2NoLines", 0);

				for (int i = 0 ; i < m_sCaseName.Length ; i++)
				{
					if (bShowLoadCaseName)
						Report.AddChapter(GenericString.Format( Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

					if (debut_boulon != (int)eBinaryOption.Disable && (ligne_gr1+ligne_gr2) != 0 && presizeBolts(Report, ref BoltPattern, i) == eJointStatus.JOINT_WARNING)
						status = eJointStatus.JOINT_WARNING;

					if (presizePlate(Report, BoltPattern, i) == eJointStatus.JOINT_WARNING)
						status = eJointStatus.JOINT_WARNING;

					if (checkBeam(Report, BoltPattern, i) == eJointStatus.JOINT_WARNING)
						status = eJointStatus.JOINT_WARNING;

					if (checkCopedBeamWebStrength(Report, i) == eJointStatus.JOINT_WARNING)
						status = eJointStatus.JOINT_WARNING;

					if (presizeWeldOnMain(Report, i) == eJointStatus.JOINT_WARNING)
						status = eJointStatus.JOINT_WARNING;

					// This tests for a nonzero value, while CheckJoint compares with
					// eBinaryOption.Disable. Both treat 0 as no weld to the secondary beam.
					if (AreThereSecondaryWelds != 0 && presizeWeldOnSecondary(Report, i) == eJointStatus.JOINT_WARNING)
						status = eJointStatus.JOINT_WARNING;

					// If axial load exists we check the axial load for the connection 
					if (m_dfP_proj[i] >0 && !Utils.Equals(m_dfP_proj[i] ,0) && debut_boulon != (int)eBinaryOption.Disable && (ligne_gr1+ligne_gr2) != 0 && checkAxialLoad(Report,BoltPattern, i) == eJointStatus.JOINT_WARNING)
						status = eJointStatus.JOINT_WARNING;
				} //for

				// Store connection capacity within object
				Utils.SetParametersConnectionCapacity(m_joint, this, Report);

				// Now, set connection capacity within document
				setConnectionCappacity( Report );

				// Generate RTF Report
				Report.GenerateShortReport( m_joint.GetModuleOutputFileName(this) + ".txt");
				// Generate or quick RTF HTML Report
				if( m_DetailedReportFormat == eDetailedReportFormat.RTF)			
					// Generate detailed RTF Report
					Report.GenerateDetailedRTFReport( m_joint.GetModuleOutputFileName(this) + ".rtf");
				else
					// Generate detailed HTML Report
					Report.GenerateDetailedReport( m_joint.GetModuleOutputFileName(this) + ".html");
			} while (m_bRedoAllChecking);

			return status;
		}

		/// <summary>
		/// Display the design dialogbox
		/// </summary>
		public void ShowAutoConnectionSituationPages(bool bReadOnly)
		{
			ShearPlateNewParametersDlg dlg	= new ShearPlateNewParametersDlg();
			dlg.setJoint(this, bReadOnly );
			dlg.ShowDialog();	
		}

		/// <summary>
		/// Get the value which indicates if the maximum torsor should be recalculated or not.
		/// When changing the beams, this value should be 1 forcing the maximum torsor recomputing, then when moving to a new tab, do not recalculate torsors if these ones have been already recalculated.
		/// Note that recomputing is useless when we are using the detailled torsors
		/// </summary>
		public int RecalculateSimpleMaxTorsor
		{
			get { return m_nRecalculateSimpleMaxTorsor; }
			set	{ m_nRecalculateSimpleMaxTorsor = value;}
		}

		#endregion

		#region Set parameters

		/// <summary>
		/// Get the preliminary values of the parameters necessary for the creation of the connection and the checking of strength
		/// </summary>
		/// <returns>A bool that is true if we find a corresponding configuration in the table</returns>
		private bool getGeneralPresizeValues(double dBeamHeight, ref double dGeneralBoltDiam, ref double dGeneralPlateThick ,ref  int nGeneralNoRows, ref double dTopOfSteelToFirstHole) 
		{
			// To properly use the settings table, we need to match the beam profile height with the profile height in table
			// Actually, we can not turn around the problem by sending a query to select values for a value superior or equal to 
			// the beam profile height, because the user input is initialised to zero and the query for this value gives back the maximum value of the table
			// Note : we don't need to use the column configuration of the table and ignore the column "section" -> only one row selected

			bool	RetournData = false;
													
			string	subTable = "AISC_SettingsForShearPlate";
			string	sSQLQuerry =	"SELECT "						+ 
										subTable + 
										".BoltDiameter, "			+ 
										subTable + 
										".Thickness, "				+ 
										subTable + 
										".NumberOfRows, "			+ 
										subTable + 
										".TopOfSteelToFirstHole "	+ 
									" FROM " + subTable		+ 
									" WHERE "					+ 
										subTable				+ 
									".NominalDepth >= ?";

			// The connection is disposed in finally. Any ODBC failure is swallowed, so the method
			// returns false and the caller keeps its current values.
			OdbcConnection m_cn = new OdbcConnection(DataSources.getDBConnectionString( DSCROOTSCOMLib.eDSN.eConnectionDesignDSN ));

			try	
			{
				OdbcCommand objCmd = new OdbcCommand(sSQLQuerry, m_cn);
				// ODBC uses positional '?' markers, so only the order of parameters matters, not
				// the name given here.
				objCmd.Parameters.AddWithValue("NominalDepth", dBeamHeight);
				m_cn.Open();
				OdbcDataReader dr = objCmd.ExecuteReader();

				// Reads the first returned row only. With no row, the ref arguments stay unchanged
				// and false is returned.
				while( dr.Read() )
				{
					dGeneralBoltDiam		= dr.GetDouble(0);
					dGeneralPlateThick		= dr.GetDouble(1);
					nGeneralNoRows			= dr.GetInt32(2);
					dTopOfSteelToFirstHole	= dr.GetDouble(3);
					RetournData				= true;
					break;
				}
				dr.Close();
			}
			catch(Exception ){ }
			finally{if (m_cn != null) m_cn.Dispose();}
			return RetournData;
		}

		/// <summary>
		///  Set the initial values of the different dimensions of the connection to begin the creation of the design
		/// </summary>
		private void SetPresizeValues(out RectangularBoltPattern BoltPattern)
		{
			double				dfGeneralBoltDiam = 0.0;
			double				dfGeneralPlateThick = 0.0;
			int					nGeneralNoRows=0;
			double				dTopOfSteelToFirstHole = 0.0;
			

			// Launch of a query on a table that contains preliminary values of the parameters necessary for the creation of the connection and the checking of strength
			double dfBeamHeight	 =((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_HEIGHT);
			// The lookup uses the nominal depth for the design system, not the physical height
			// read just above. The physical height is still used for the minimum section height.
			double dfLocalHeight = Utils.getMappedNominalDepth((Beam)(m_joint.InputObjects[1]),m_DesignSystem);
			if( getGeneralPresizeValues(dfLocalHeight, ref dfGeneralBoltDiam, ref dfGeneralPlateThick, ref nGeneralNoRows, ref dTopOfSteelToFirstHole) )
			{
				// The following parameters should be processed in this order
				m_joint.SetJointParam( dfGeneralPlateThick, "PlateThickness");
				m_dfPlateThickness			= dfGeneralPlateThick;
				m_joint.SetJointParam( dfGeneralBoltDiam, "BoltsDiameter");
				m_dfBoltDiameter			= dfGeneralBoltDiam;

				double dVertStart = (double)Utils.getJointParameter( m_joint, "Gr1VertStartDist", Utils.getUnitDependentValue( m_joint, 50.0, 50.8)); // Gr1VertStartDist
				m_joint.SetJointParam( 0,  "VertLayout");
				// Set-out is the table's top-of-steel-to-first-hole distance minus the start
				// distance. For example, 76.2 - 50.8 gives 25.4.
				m_joint.SetJointParam( dTopOfSteelToFirstHole - dVertStart , "VertSetOutDist");

				// Redo the setting again for V-Set Out distance, because vertical layout changed
				int nRowsGroup2	= (int)Utils.getJointParameter( m_joint, "Gr2NoLines", 0);
				// Group 1 takes whatever rows group 2 does not already hold, so the total matches
				// the table. For example, 5 table rows with 2 in group 2 leaves 3.
				m_joint.SetJointParam( (int)(nGeneralNoRows - nRowsGroup2), "Gr1NoLines");
			}

			// Set user's value for IN situation (user input bolts and weld size) - Out situation (user input correspond to column for parameters)
			setSituationPresizeValues();

			// Reread because setSituationPresizeValues may have replaced the diameter written from
			// the table.
			m_dfBoltDiameter		= (double)Utils.getJointParameter(m_joint, "BoltsDiameter",	m_dfBoltDiameter);
						
			computeCopeData();
			m_dfSecBeamMinHeight = dfBeamHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth;

			getBoltPattern(out BoltPattern, false);

			// Storing the height of the plate at face of main beam - needed for the weld check on main profile
			// This height is the same than the one used to create the plate - see if needed PlateBeforeTaskLaunch for more details
			m_dfPlateHeightAtMainFace	= BoltPattern.IntermedDistRows[0];
			for (int i = 1 ; i <BoltPattern.IntermedDistRows.Length ; i++)
			{
				m_dfPlateHeightAtMainFace += BoltPattern.IntermedDistRows[i];
			}
			// Specific code : computing plate height at face of main profile(the height is the one used to create the plate - see if needed PlateBeforeTaskLaunch for more details)
			computePlateHeightAtMainFace(false);
		}

		/// <summary>
		/// Method to compute the height of the plate at the face of the primary beam
		/// </summary>
		private void computePlateHeightAtMainFace(bool bUsedForCheck)
		{
			// If the plate has no holes or welds we don't need to compute the height at the face of primary beam
			int debut_boulon	= (int)Utils.getJointParameter( m_joint, "HorizNoBolts", 2);
			int ligne_gr1		= (int)Utils.getJointParameter( m_joint, "Gr1NoLines", 2);
			int ligne_gr2		= (int)Utils.getJointParameter( m_joint, "Gr2NoLines", 0);
			int noChamfers		= (int)Utils.getJointParameter( m_joint, "NoChamfers", 0);
			// Without bolts, the plate height comes from the weld length parameter. The plate-type
			// formulas below still adjust or replace it.
			if (debut_boulon ==  (int)eBinaryOption.Disable || (ligne_gr1+ligne_gr2) == 0)
			{
				m_dfPlateHeightAtMainFace = (double)Utils.getJointParameter( m_joint, "WeldLengthIfNoBolts", 100.0);
			}
			// Height of primary beam 
			double dPrimBeamHeight = ((Beam)(m_joint.InputObjects[0])).getProfType().getGeometricalData( eProfCommonData.PCD_HEIGHT);
			// Flange thickness of primary beam
			double dPrimFlangeThickness = ((Beam)(m_joint.InputObjects[0])).getProfType().getGeometricalData( eProfCommonData.PCD_FLANGE_THICK);

			// For corner size of plate set as "Thickness of web of primary beam", we need parameters to compute height at face of main beam
			double	dCornerSize			= (double)Utils.getJointParameter( m_joint, "CornerSize",(double)	Utils.getUnitDependentValue( m_joint, 10.0, 12.7)); // 12.7mm = 0.5in
			double	dVertSetOutDist		= (double)Utils.getJointParameter( m_joint, "VertSetOutDist",(double)	Utils.getUnitDependentValue( m_joint, 30.0, 25.4)); 
			double	dVertStartDist		= (double)Utils.getJointParameter( m_joint, "Gr1VertStartDist",(double)	Utils.getUnitDependentValue( m_joint, 50.0, 50.8)); 
			int		iPlateType			= (int)Utils.getJointParameter    ( m_joint, "PlateType", 0);
			int		iPlateLayout		= (int)Utils.getJointParameter    ( m_joint, "VertLayout", 0); 
			int		iPlatePugging		= (int)Utils.getJointParameter    ( m_joint, "PlateCornerFinish", 3);
			// Corner finish 0 uses the main beam root radius as the corner size instead of the
			// CornerSize parameter.
			if ( iPlatePugging == 0)
				dCornerSize = ((Beam)(m_joint.InputObjects[0])).getProfType().getGeometricalData( eProfCommonData.PCD_ROOT_RADIUS);


			if( bUsedForCheck)
			{
				switch (iPlateType) 
				{
					// Plated
					case 1 :
						switch (iPlateLayout) 
						{
							// Group held by fillet weld
							case 0 :
								// Fillet-weld layout: height plus set-out, minus the flange and
								// chamfer corners. For example, 200 + 30 - (12 + 1·10) gives 208.
								m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace + dVertSetOutDist - (dPrimFlangeThickness + noChamfers * dCornerSize);
								break;
							// Group framed flush in-line
							case 1 :
								m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace - dVertStartDist + dVertSetOutDist - (dPrimFlangeThickness + noChamfers * dCornerSize);
								break;
							// Group centered on beam
							case 2 :
								// Centred layout: half the bolt height plus half the main beam
								// height, minus the flange and corners. For example, 200/2 + 400/2
								// - 22 gives 278.
								m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace/2 + dPrimBeamHeight/2 -  (dPrimFlangeThickness + noChamfers * dCornerSize);
								break;
							default:
								break;
						}
						break;
					// Outside
					case 2 :
						switch (iPlateLayout) 
						{
							// Group held by fillet weld
							case 0 :
								m_dfPlateHeightAtMainFace = -dVertSetOutDist + dPrimBeamHeight -  (dPrimFlangeThickness + noChamfers * dCornerSize);
								break;
							// Group framed flush in-line
							case 1 :
								m_dfPlateHeightAtMainFace = dVertStartDist - dVertSetOutDist + dPrimBeamHeight - (dPrimFlangeThickness + noChamfers * dCornerSize);
								break;
							// Group centered on beam
							case 2 :
								m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace/2 + dPrimBeamHeight/2 - (dPrimFlangeThickness + noChamfers * dCornerSize);
								break;
							default:
								break;
						}
						break;
					// Between Column Flanges
					case 3 :
						// Between flanges, the full clear web height is available. For example,
						// 400 - 2·12 - 1·10 gives 366.
						m_dfPlateHeightAtMainFace = dPrimBeamHeight - 2 * dPrimFlangeThickness - noChamfers * dCornerSize;
						break;
						// Flange to web
					case 4 :
						m_dfPlateHeightAtMainFace = dPrimBeamHeight - 2 * dPrimFlangeThickness - noChamfers * dCornerSize;
						break;
					default :
						break;
				}
			}
			else
			{
				switch (iPlateType) 
				{
					// Plated
					case 1 :
						switch (iPlateLayout) 
						{
							// Group held by fillet weld
							case 0 :
								m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace + dVertSetOutDist - (dPrimFlangeThickness + dCornerSize);
								break;
							// Group framed flush in-line
							case 1 :
								m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace - dVertStartDist + dVertSetOutDist - (dPrimFlangeThickness + dCornerSize);
								break;
							// Group centered on beam
							case 2 :
								m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace/2 + dPrimBeamHeight/2 - (dPrimFlangeThickness + dCornerSize);
								break;
							default:
								break;
						}
						break;
					// Outside
					case 2 :
						switch (iPlateLayout) 
						{
							// Group held by fillet weld
							case 0 :
								m_dfPlateHeightAtMainFace = -dVertSetOutDist + dPrimBeamHeight - (dPrimFlangeThickness + dCornerSize);
								break;
							// Group framed flush in-line
							case 1 :
								m_dfPlateHeightAtMainFace = dVertStartDist - dVertSetOutDist + dPrimBeamHeight - (dPrimFlangeThickness + dCornerSize);
								break;
							// Group centered on beam
							case 2 :
								m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace/2 + dPrimBeamHeight/2 - (dPrimFlangeThickness + dCornerSize);
								break;
							default:
								break;
						}
						break;
					// Between Column Flanges
					case 3 :
						// Both flanges and both corners are removed. For example, 400 - 2·(12 +
						// 10) gives 356.
						m_dfPlateHeightAtMainFace = dPrimBeamHeight - 2 * (dPrimFlangeThickness + dCornerSize);
						break;
					// Flange to web
					case 4 :
						m_dfPlateHeightAtMainFace = dPrimBeamHeight - 2 * (dPrimFlangeThickness + dCornerSize);
						break;
					default :
						break;
				}
			}			
		}
		#endregion

		#region Used for checking
		/// <summary>
		///  Check the required axial load
		/// </summary>
		private eJointStatus checkAxialLoad( JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorIndex) {
			string			boltsStandard = (string)Utils.getJointParameter( m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			eJointStatus	status	= eJointStatus.JOINT_ERROR;
			double			dfSecWebThickness	= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			AxialLoadCheck Check	= new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, 
													BoltPattern, 
													BoltPattern, 
													m_DesignSystem, 
													m_dfPlateThickness, 
													m_PlateMaterial , 
													boltsStandard, 
													dfSecWebThickness);
			Check.PryingCheck				= false;
			Check.ObjectStrengthOnAxialLoad	= true;
			Check.ObjectIsPlate				= true;
			// ChangeSide above 1 means plates on both sides, so two identical connection objects
			// share the load.
			Check.NumberOfIdenticalConnObjs	= (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ?2:1;
			// The check returns 0 when it passes. Any other code is reported as a warning, not an
			// error.
			status							= (int)Check.Check(m_dfP_proj[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			return status;
		}


		/// <summary>
		/// Check the welds on the primary beam
		/// </summary>
		private eJointStatus checkWeldOnMain(JointDesignReport Report, int nTorsorIndex)
		{	
			eJointStatus	status				= eJointStatus.JOINT_ERROR;
			double			dfWeldThickness		= (double)Utils.getJointParameter(m_joint, "WeldThickMainWeb", Utils.getDefaultDBL("C800_Thickness"));
			double			dfWeldLength		= m_dfPlateHeightAtMainFace;
			int				iWeldTNumber		= 1;
			int index = -1;
			double[] dTh = new double[2];
			double[] dMatFu= new double[2];
			dTh[0] = m_dfPlateThickness;
			dTh[1] = ((Beam)(m_joint.InputObjects[0])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			dMatFu[0] = m_PlateMaterial.Fu;
			dMatFu[1] = m_MainBeamMaterial.Fu;
			
			// Weld to main beam

			for (int i=0;i<m_joint.CreatedObjects.Count;i++)
			{
				// These role names identify the welds to the main beam. Only the first match is
				// examined.
				if ( m_joint.CreatedObjects[i].RoleObject.Name.ToString() =="Weld#10" || m_joint.CreatedObjects[i].RoleObject.Name.ToString() =="Weld#12" ||
					m_joint.CreatedObjects[i].RoleObject.Name.ToString() =="Weld#13")
				{
					index=((Weld)(m_joint.CreatedObjects[i])).IsCombiWelding();
					break;
				}
			}
			if (index!= -1)
			{
				// Combined welding counts two weld throats, which doubles the weld capacity in the
				// check.
				iWeldTNumber = 2;
			}

			Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
			WeldStrengthCheck Check	= new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), Report, 
														m_NAStandard, 
														m_DesignSystem, 
														dfWeldLength,
														dfWeldThickness, 
														m_dfFEXX, 
														iWeldTNumber, 
														dTh,
													    dMatFu,
														false);
			Check.NumberOfIdenticalConnObjs	= (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ? 2 : 1;
			Check.doCheckMaxWeldSize		= false;

			// The weld takes the resultant of shear and axial force. For example, V=30 and P=40
			// give 50.
			status = (int)Check.Check(Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex]))) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;

			return status;
		}

		/// <summary>
		/// checkWeldOnMain must be launch before this method
		/// </summary>
		private eJointStatus presizeWeldOnMain(JointDesignReport Report, int nTorsorIndex)
		{
			eJointStatus	status				= eJointStatus.JOINT_ERROR;
			double			dfWeldThickness		= (double)Utils.getJointParameter(m_joint, "WeldThickMainWeb", Utils.getDefaultDBL("C800_Thickness"));
			double			dfWeldThicknessInit	= dfWeldThickness;
			double			dfWeldLength		= m_dfPlateHeightAtMainFace;
			int				iWeldTNumber		= 1;
			double[]			dTh				= new double [2];
			double[]			dMatFu				= new double [2];
			dTh[0]								= m_dfPlateThickness;
			dTh[1]								= ((Beam)(m_joint.InputObjects[0])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			dMatFu[0]							= m_PlateMaterial.Fu;
			dMatFu[1]							= m_MainBeamMaterial.Fu;

			double dfA = 0.0;
			
			if( m_NAStandard == NAStandard.LRFD)
			{	
				// Coefficient for resistance factor represents Phi for LRFD 2.Fn
				double dCoeff		= 0.75;
				dfA					= Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex])) / (dCoeff * iWeldTNumber * .6 * m_dfFEXX * Math.Cos( Math.PI / 4.0) * dfWeldLength);
			}
			else 
			{
				// Coefficient for safety factor for ASD 1.Fn
				double dCoeff		= 2.00;
				dfA					= (Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex]))) / (iWeldTNumber * .6 * m_dfFEXX * Math.Cos( Math.PI / 4.0) * dfWeldLength / dCoeff);
			}

			// A computed size only raises the current weld. It never lowers a larger size already
			// set.
			if (dfWeldThickness < dfA)
			{ dfWeldThickness = dfA; }

			int			nIterationNumber			= 0;
			// To make sure that we don't have an infinite iteration, we set the limit to 10 times
			const int	MAX_ITERATION_NO			= 10;
			JointDesignReport ReportIntermediate	= new JointDesignReport(new UnitsManager(m_joint.Units));
			ReportIntermediate.Name					= Prompts.Instance["CurrentReport"];
			// Up to 10 attempts, each on a reset intermediate report. Each failure grows the weld
			// by 1 mm in metric or 1/16 in otherwise.
			while (status !=  eJointStatus.JOINT_OK && nIterationNumber < MAX_ITERATION_NO)
			{
				ReportIntermediate.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
				ReportIntermediate.ConnectionCapacity.resetValues();
				WeldStrengthCheck Check				= new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), ReportIntermediate, 
														m_NAStandard, 
														m_DesignSystem, 
														dfWeldLength,
														dfWeldThickness, 
														m_dfFEXX, 
														iWeldTNumber, 
														dTh,
														dMatFu,
														false);

				Check.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ? 2 : 1;
				Check.doCheckMaxWeldSize			= false;
				status								= (int)Check.Check(Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex]))) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
				nIterationNumber++;
				if( status != eJointStatus.JOINT_OK)
				{
					if( m_DesignSystem == DesignSystem.Metric)
						dfWeldThickness ++;
					else
						dfWeldThickness += 1.0/16.0 * 25.4;
				}
			}
			// If no size passed within 10 tries, the original thickness is restored and rechecked,
			// so the report shows the failure at the user's size.
			if( status != eJointStatus.JOINT_OK)
			{
				m_joint.SetJointParam(dfWeldThicknessInit, "WeldThickMainWeb");
				ReportIntermediate.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
				ReportIntermediate.ConnectionCapacity.resetValues();
				WeldStrengthCheck CheckInitial		= new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), ReportIntermediate, 
														m_NAStandard, 
														m_DesignSystem, 
														dfWeldLength,
														dfWeldThicknessInit, 
														m_dfFEXX, 
														iWeldTNumber, 
														dTh,
														dMatFu,
														false);
				CheckInitial.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ? 2 : 1;
				CheckInitial.doCheckMaxWeldSize			= false;
				status								= (int)CheckInitial.Check(Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex]))) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			}
			else
				m_joint.SetJointParam(dfWeldThickness, "WeldThickMainWeb");

			// Only the last intermediate chapter is copied into Report. A placeholder chapter is
			// added first so that the last slot can be replaced.
			Report.ConnectionCapacity.setNecessaryValuesFrom(ReportIntermediate.ConnectionCapacity);

			Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
			// Change last chapter of report, because chapter is added into report each loop
			Report.Chapter[Report.Chapter.Length-1] = ReportIntermediate.Chapter[ReportIntermediate.Chapter.Length-1];
			return status;			
		}

		/// <summary>
		/// Check the welds on the secondary beam
		/// </summary>
		private eJointStatus checkWeldOnSecondary(JointDesignReport Report, int nTorsorIndex)
		{	
			eJointStatus	status				= eJointStatus.JOINT_ERROR;
			double			dfWeldThickness		= (double)Utils.getJointParameter(m_joint, "WeldThickAtSecBeam", Utils.getDefaultDBL("C800_Thickness"));
			// The secondary weld length is always the weld length parameter, even when bolts
			// exist.
			double			dfWeldLength		= (double)Utils.getJointParameter(m_joint, "WeldLengthIfNoBolts", 100.0);
			int				iWeldTNumber		= 1;
			int index = -1;
			double[]			dTh = new double [2];
			double[] dMatFu= new double[2];
			dTh[0] = m_dfPlateThickness;
			dTh[1] = ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			dMatFu[0] = m_PlateMaterial.Fu;
			dMatFu[1] = m_SecBeamMaterial.Fu;
			
			for (int i=0;i<m_joint.CreatedObjects.Count;i++)
			{
				if ( m_joint.CreatedObjects[i].RoleObject.Name.ToString() =="Weld#11" )
				{
					index=((Weld)(m_joint.CreatedObjects[i])).IsCombiWelding();
					break;
				}
			}
			if (index!= -1)
			{
				iWeldTNumber = 2;
			}
			
			// Weld to sec beam
			// Supplemental parameter for welds
			bool bWeldDoubleSides = false;
			// With plates on both sides, the secondary weld is checked as double-sided and the
			// load is shared between two objects.
			int nChangeSide = (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ? 2 : 1;
			if( nChangeSide == 2) 
				bWeldDoubleSides = true;
			Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
			WeldStrengthCheck Check	= new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), Report, 
				m_NAStandard, 
				m_DesignSystem, 
				dfWeldLength,
				dfWeldThickness, 
				m_dfFEXX, 
				iWeldTNumber, 
				dTh ,
				dMatFu, 
				bWeldDoubleSides);
			Check.NumberOfIdenticalConnObjs = nChangeSide;

			status = (int)Check.Check(Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex]))) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;

			return status;
		}

		/// <summary>
		/// checkWeldOnSecondary must be launch before this method
		/// </summary>
		private eJointStatus presizeWeldOnSecondary(JointDesignReport Report, int nTorsorIndex)
		{
			eJointStatus	status				= eJointStatus.JOINT_ERROR;
			// Same sizing loop as the main weld, but it reads and writes WeldThickAtSecBeam.
			double			dfWeldThickness		= (double)Utils.getJointParameter(m_joint, "WeldThickAtSecBeam", Utils.getDefaultDBL("C800_Thickness"));
			double			dfWeldThicknessInit	= dfWeldThickness;
			double			dfWeldLength		= (double)Utils.getJointParameter(m_joint, "WeldLengthIfNoBolts", 100.0);
			int				iWeldTNumber		= 1;
			double[]			dTh				= new double [2];
			double[]			dMatFu				= new double [2];
			dTh[0]								= m_dfPlateThickness;
			dTh[1]								= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			dMatFu[0]							= m_PlateMaterial.Fu;
			dMatFu[1]							= m_SecBeamMaterial.Fu;


			double dfA = 0.0;
			if( m_NAStandard == NAStandard.LRFD)
			{	
				// Coefficient for resistance factor represents Phi for LRFD 2.Fn
				double dCoeff		= 0.75;
				dfA					= Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex])) / (dCoeff * iWeldTNumber * .6 * m_dfFEXX * Math.Cos( Math.PI / 4.0) * dfWeldLength);
			}
			else 
			{
				// Coefficient for safety factor for ASD 1.Fn
				double dCoeff		= 2.00;
				dfA					= Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex])) / (iWeldTNumber * .6 * m_dfFEXX * Math.Cos( Math.PI / 4.0) * dfWeldLength / dCoeff);
			}

			if (dfWeldThickness < dfA)
			{ dfWeldThickness = dfA; }

			int			nIterationNumber			= 0;
			// To make sure that we don't have an infinite iteration, we set the limit to 10 times
			const int	MAX_ITERATION_NO			= 10;
			
			// Supplemental parameter for welds
			bool bWeldDoubleSides = false;
			int nChangeSide = (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ? 2 : 1;
			if( nChangeSide == 2) 
				bWeldDoubleSides = true;
			JointDesignReport ReportIntermediate	= new JointDesignReport(new UnitsManager(m_joint.Units));
			ReportIntermediate.Name					= Prompts.Instance["CurrentReport"];
			while (status !=  eJointStatus.JOINT_OK && nIterationNumber < MAX_ITERATION_NO)
			{
				ReportIntermediate.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
				ReportIntermediate.ConnectionCapacity.resetValues();
				WeldStrengthCheck Check				= new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), ReportIntermediate, 
														m_NAStandard, 
														m_DesignSystem, 
														dfWeldLength,
														dfWeldThickness, 
														m_dfFEXX, 
														iWeldTNumber, 
														dTh,
														dMatFu, 
														bWeldDoubleSides);
				Check.NumberOfIdenticalConnObjs = nChangeSide;

				status								= (int)Check.Check(Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex]))) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
				nIterationNumber++;
				if( status != eJointStatus.JOINT_OK)
				{
					if( m_DesignSystem == DesignSystem.Metric)
						dfWeldThickness ++;
					else
						dfWeldThickness += 1.0/16.0 * 25.4;
				}
			}
			if( status != eJointStatus.JOINT_OK)
			{
				m_joint.SetJointParam(dfWeldThicknessInit, "WeldThickAtSecBeam");
				ReportIntermediate.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
				ReportIntermediate.ConnectionCapacity.resetValues();
				WeldStrengthCheck CheckInitial		= new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), ReportIntermediate, 
														m_NAStandard, 
														m_DesignSystem, 
														dfWeldLength,
														dfWeldThicknessInit, 
														m_dfFEXX, 
														iWeldTNumber, 
														dTh,
														dMatFu, 
														bWeldDoubleSides);
				CheckInitial.NumberOfIdenticalConnObjs = nChangeSide;
				status								= (int)CheckInitial.Check(Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex]))) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			}
			else
				m_joint.SetJointParam(dfWeldThickness, "WeldThickAtSecBeam");

			Report.ConnectionCapacity.setNecessaryValuesFrom(ReportIntermediate.ConnectionCapacity);

			Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
			// Change last chapter of report, because chapter is added into report each loop
			Report.Chapter[Report.Chapter.Length-1] = ReportIntermediate.Chapter[ReportIntermediate.Chapter.Length-1];
			return status;			
		}
		/// <summary>
		/// Check the strength of the secondary beam
		/// </summary>
		private eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorIndex)
		{
			eJointStatus	status			= eJointStatus.JOINT_ERROR;
			double			dfWl			= m_dfPlateThickness;
			double			dfWb			= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);

			Report.AddChapter(Prompts.Instance["JCheck_BeamChecking"]);
			BeamStrengthCheck Check			= new BeamStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, 
												BoltPattern, 
												m_DesignSystem, 
												dfWb,
												dfWl,
												m_dfSecBeamMinHeight,
												m_SecBeamMaterial, true);

			// Set offsets of bolt pattern from main profile; also used to check if bolts are located on cope surface
			Check.BoltVerticalTopOffset	 = getBoltRowsStartDistOffsetToSecBeam( BoltPattern );	// Vertical offset
			// Negative because the check measures from the top-left corner of the bolt pattern,
			// which lies beyond the gap from the main face.
			Check.BoltHorizontalLeftOffset = -getDistBtwSecBeamAndMainFace( );					// Horizontal offset : negative because defined by indexes that use top left corner of bolt pattern
			// The beam is checked against the shear projected into the plane of the two beams, not
			// the raw shear.
			status							= (int)Check.Check(m_dfV_proj[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			return status;
		}

		/// <summary>
		/// Checking the strength at the level of the cope on the secondary profile 
		/// </summary>
		private eJointStatus checkCopedBeamWebStrength(JointDesignReport Report, int nTorsorIndex)
		{
			eJointStatus	status			= eJointStatus.JOINT_ERROR;
			string			matName			= m_SecBeamMaterial.MaterialName.ToString();
			double			dfGap			= getDistBtwSecBeamAndMainFace();
			double			dfHeight		= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_HEIGHT);
			double			dfTw			= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			bool bCheckTopCope				= true, bCheckBottomCope = true;
			int nTopCope					= (int)Utils.getJointParameter(m_joint, "TopCope", 0);
			int nBottomCope					= (int)Utils.getJointParameter(m_joint, "BottomCope", 0);
			// Cope is undefined : validation is ok
			if(	nTopCope > 1 )
			{
				m_dfTopCopeDepth			= 0.0;
				m_dfTopCopeLength			= 0.0;
			}
			// Cope is undefined : validation is ok
			if( nBottomCope > 1 )
			{
				m_dfBottomCopeDepth			= 0.0;
				m_dfBottomCopeLength		= 0.0;
			}
			// Top cope is undifined or depth or length are less or equal 0
			if ( nTopCope > 1 || m_dfTopCopeDepth<=0 || Utils.Equals(m_dfTopCopeDepth,0.0) ||m_dfTopCopeLength<=0 || Utils.Equals(m_dfTopCopeLength,0.0))
				bCheckTopCope = false;

			// Bottom cope is undifined or depth or length are less or equal 0
			if ( nBottomCope > 1 || m_dfBottomCopeDepth<=0 || Utils.Equals(m_dfBottomCopeDepth,0.0) ||m_dfBottomCopeLength<=0 || Utils.Equals(m_dfBottomCopeLength,0.0))
				bCheckBottomCope = false;

			// If both top and bottom are undefined don't launch the check
			if (bCheckTopCope == false && bCheckBottomCope == false)
				return eJointStatus.JOINT_OK;
			
			Report.AddChapter(Prompts.Instance["JCheck_CopedBeamWebStrengthChecking"]);
			CopedBeamWebStrengthCheck Check	= new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, 
															matName, 
															dfGap, 
															m_dfTopCopeLength,
															m_dfBottomCopeLength,
															m_dfTopCopeDepth,
															m_dfBottomCopeDepth,
															dfHeight,
															dfTw);
			// The net section modulus depends on both cope depths and is supplied after
			// construction.
			Check.Snet = Utils.getSectionModulus((Beam)(m_joint.InputObjects[1]), m_dfTopCopeDepth, m_dfBottomCopeDepth);
			status = (int)Check.Check(m_dfV_proj[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			return status;
		}

		/// <summary>
		/// Check the strength of the plate (shear and bearing)
		/// </summary>
		private eJointStatus checkPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorIndex)
		{
			eJointStatus	status			= eJointStatus.JOINT_ERROR;
			double			dfH				= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			double			dfLength		= 0;
			int debut_boulon=(int)Utils.getJointParameter( m_joint, "HorizNoBolts", 2);
			int ligne_gr1=(int)Utils.getJointParameter( m_joint, "Gr1NoLines", 2);
			int ligne_gr2=(int)Utils.getJointParameter( m_joint, "Gr2NoLines", 0);
			// With no bolts, the weld length stands in for the plate length in the shear check.
			if (debut_boulon ==  (int)eBinaryOption.Disable || (ligne_gr1+ligne_gr2) == 0)
			{
				dfLength = (double)Utils.getJointParameter( m_joint, "WeldLengthIfNoBolts", 100.0);
			}
			else
			{
				// The plate length is the full run of rows, including the start and end distances.
				for (int i = 0 ; i <BoltPattern.IntermedDistRows.Length ; i++)
				{
					dfLength += BoltPattern.IntermedDistRows[i];
				}
			}
			Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
			PlateStrengthCheck Check		= new PlateStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, 
												BoltPattern, 
												m_DesignSystem, 
												m_dfPlateThickness,
												dfH,
												dfLength,
												m_PlateMaterial);
			// When the plate is doubled, two identical plates share the load.
			Check.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ?2:1;
			status							= (int)Check.Check(m_dfV_proj[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			return status;
		}

		/// <summary>
		/// checkPlate() must be launch before this method
		/// </summary>
		private eJointStatus presizePlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorIndex)
		{
			eJointStatus	status				= eJointStatus.JOINT_ERROR;
			double			dfPlateThick		= m_dfPlateThickness;
			double			dfH					= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			double			dfLength			= 0;
			int debut_boulon=(int)Utils.getJointParameter( m_joint, "HorizNoBolts", 2);
			int ligne_gr1=(int)Utils.getJointParameter( m_joint, "Gr1NoLines", 2);
			int ligne_gr2=(int)Utils.getJointParameter( m_joint, "Gr2NoLines", 0);
			if (debut_boulon ==  (int)eBinaryOption.Disable || (ligne_gr1+ligne_gr2) == 0)
			{
				dfLength = (double)Utils.getJointParameter( m_joint, "WeldLengthIfNoBolts", 100.0);
			}
			else
			{
				for (int i = 0 ; i <BoltPattern.IntermedDistRows.Length ; i++)
				{
					dfLength += BoltPattern.IntermedDistRows[i];
				}
			}
			int				iIterationNumber	= 0;
			// To make sure that we don't have an infinite iteration, we set the limit to 10 times
			const int		MAX_ITERATION_NO	= 10;


			JointDesignReport ReportIntermediate= new JointDesignReport(new UnitsManager(m_joint.Units));
			ReportIntermediate.Name				= Prompts.Instance["CurrentReport"];

			// m_dfPlateThickness itself is grown in this loop. It is either kept or restored
			// below, and every later check reads it.
			while (status !=  eJointStatus.JOINT_OK && iIterationNumber < MAX_ITERATION_NO)
			{
				ReportIntermediate.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
				ReportIntermediate.ConnectionCapacity.resetValues();
				PlateStrengthCheck Check		= new PlateStrengthCheck(new UnitsManager(m_joint.Units), ReportIntermediate, m_NAStandard, 
					BoltPattern, 
					m_DesignSystem, 
					m_dfPlateThickness,
					dfH,
					dfLength,
					m_PlateMaterial);
				Check.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ?2:1;
				status							= (int)Check.Check(m_dfV_proj[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
				iIterationNumber++;
				if( status != eJointStatus.JOINT_OK)
				{
					if( m_DesignSystem == DesignSystem.Metric)
						m_dfPlateThickness ++;
					else
						m_dfPlateThickness += 1.0/16.0 * 25.4;
				}
			}
			if( status != eJointStatus.JOINT_OK)
			{
				// On failure the original thickness is restored, both in the joint and in the
				// field, so later checks and the report see the user's value.
				m_joint.SetJointParam(dfPlateThick, "PlateThickness");
				m_dfPlateThickness						= dfPlateThick;
				ReportIntermediate.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
				ReportIntermediate.ConnectionCapacity.resetValues();
				PlateStrengthCheck CheckInitial		= new PlateStrengthCheck(new UnitsManager(m_joint.Units), ReportIntermediate, m_NAStandard, 
					BoltPattern, 
					m_DesignSystem,
					m_dfPlateThickness,
					dfH,
					dfLength,
					m_PlateMaterial);
				CheckInitial.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ?2:1;
				status = (int)CheckInitial.Check(m_dfV_proj[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			}
			else
			{
				m_joint.SetJointParam(m_dfPlateThickness, "PlateThickness");
				// If the thickness has changed, the whole connection has to be checked again
				if ( !Utils.Equals (m_dfPlateThickness ,dfPlateThick))
				{
					m_bRedoAllChecking = true;
				}
			}

			Report.ConnectionCapacity.setNecessaryValuesFrom(ReportIntermediate.ConnectionCapacity);

			Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
			// Change last chapter of report, because chapter is added into report each loop
			Report.Chapter[Report.Chapter.Length-1] = ReportIntermediate.Chapter[ReportIntermediate.Chapter.Length-1];
			return status;			
		}


		/// <summary> 
		/// Check the bolt pattern but will not change any bolt characteristic
		/// </summary>
		private eJointStatus checkBolts(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorIndex)
		{
			eJointStatus	status;
			double[]		fuw	= new double [2];
			double[]		tw	= new double [2];
			tw[0]				= m_dfPlateThickness;
			tw[1]				= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			fuw[0]				= m_PlateMaterial.Fu;
			fuw[1]				= m_SecBeamMaterial.Fu;

			// Bolt pattern index 1 is the secondary web, so its offsets place the holes relative
			// to that web.
			int ChangeSide		= (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) >1 ? 2:1;

			// Compute angle between direction of strongest vectors of efforts (shear or shear+axial load)and axial direction : the angle is positive
			// when shear is at topflange direction
			double dAngleInRad	= 0.0;
			int localIndex		= (int)Utils.getJointParameter(m_joint, "BoltsAlignment" , 0);
			// BoltsAlignment 0 asks for the force angle without the alternative orientation flag.
			// Any nonzero value sets it.
			if (localIndex == 0)
				Utils.getCombinedForcesAngleAtSecondary ((Beam)(m_joint.InputObjects[0]), (Beam)(m_joint.InputObjects[1]),false, m_dfP[nTorsorIndex], m_dfV[nTorsorIndex], out dAngleInRad);
			else
				Utils.getCombinedForcesAngleAtSecondary ((Beam)(m_joint.InputObjects[0]), (Beam)(m_joint.InputObjects[1]), true,  m_dfP[nTorsorIndex], m_dfV[nTorsorIndex], out dAngleInRad);

			Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
			BoltStrengthCheck Check			= new BoltStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, 
												BoltPattern, 
												fuw, 
												tw, false, dAngleInRad );
			Check.BoltVerticalTopOffset[0]	= 0;
			Check.BoltVerticalTopOffset[1]	= getBoltRowsStartDistOffsetToSecBeam( BoltPattern ); // Vertical offset for bolt pattern should be in second material
			Check.BoltHorizontalLeftOffset[0] = 0;
			Check.BoltHorizontalLeftOffset[1] = -getDistBtwSecBeamAndMainFace(); // Horizontal offset for bolt pattern should be in second material
			Check.ThreadCondition			= m_BoltThreadCondition;
			Check.BoltStandard				= (string)Utils.getJointParameter(m_joint, "BoltsStandard" , Utils.getDefaultSTR("C401_Norm"));
			Check.NumberOfIdenticalConnObjs	= ChangeSide;
			Check.UseElasticMethod			= m_nBoltCheckMethod;
			// Zero or compressive axial force makes the check consider shear only.
			if ( m_dfP[nTorsorIndex] < 0 || Utils.Equals(m_dfP[nTorsorIndex], 0.0))
				Check.OnlyShearForceExists		= true;

			// The arguments are the resultant, projected axial, projected shear and raw shear.
			// Passing V=30 and P=40 gives a resultant of 50.
			status							= (int)Check.Check(Math.Sqrt((m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex]) + (m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex])), m_dfP_proj[nTorsorIndex], m_dfV_proj[nTorsorIndex], m_dfV[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			return status;
		}

		/// <summary>
		/// checkBolts() must be launch before this method
		/// </summary>
		private eJointStatus presizeBolts(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorIndex)
		{
			eJointStatus				status				= eJointStatus.JOINT_WARNING;
			double[]					fuw					= new double [2];
			double[]					tw					= new double [2];
			// Despite its name, this stores the group 1 row count so it can be restored if sizing
			// fails.
			int							iDebut_Boulon		= (int)Utils.getJointParameter(m_joint, "Gr1NoLines", 2);

			// Parameters for Out situation : user does not input bolts and weld size
			double						dfBoltDiameterInit	= m_dfBoltDiameter;
			int							localIndex			= (int)Utils.getJointParameter(m_joint, "BoltsAlignment" , 0);
			string						boltTypeStandard	= (string)Utils.getJointParameter(m_joint, "BoltsStandard" , Utils.getDefaultSTR("C401_Norm"));
			string						boltTypeSet			= (string)Utils.getJointParameter(m_joint, "BoltsSet" , Utils.getDefaultSTR("C401_Garnitur"));
			string						boltTypeMaterial	= (string)Utils.getJointParameter(m_joint, "BoltsMaterial" , Utils.getDefaultSTR("C401_Material"));

			tw[0]				= m_dfPlateThickness;
			tw[1]				= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WEB_THICK);
			fuw[0]				= m_PlateMaterial.Fu;
			fuw[1]				= m_SecBeamMaterial.Fu;

			int ChangeSide		= (int)Utils.getJointParameter(m_joint, "ChangeSide" , 0) > 1 ? 2 : 1;


			// Checking the boltsdiameter value within the table
			bool				bRet				= true;
			// Compute angle between direction of strongest vectors of efforts (shear or shear+axial load)and axial direction : the angle is positive
			// when shear is at topflange direction
			double				dAngleInRad			= 0.0;
			if (localIndex == 0)
				Utils.getCombinedForcesAngleAtSecondary( (Beam)(m_joint.InputObjects[0]), (Beam)(m_joint.InputObjects[1]),false,  m_dfP[nTorsorIndex],m_dfV[nTorsorIndex], out dAngleInRad );
			else
				Utils.getCombinedForcesAngleAtSecondary( (Beam)(m_joint.InputObjects[0]), (Beam)(m_joint.InputObjects[1]), true,  m_dfP[nTorsorIndex],m_dfV[nTorsorIndex], out dAngleInRad );

			double dApparentAxialForce	= Math.Sqrt(m_dfV[nTorsorIndex] * m_dfV[nTorsorIndex] + m_dfP[nTorsorIndex] * m_dfP[nTorsorIndex]);


			JointDesignReport ReportIntermediate = new JointDesignReport(new UnitsManager(m_joint.Units));
			ReportIntermediate.Name				 = Prompts.Instance["CurrentReport"];
				// The loop ends on a pass or when getNextAvailableBoltDiameter reports that no
				// larger size exists. There is no fixed iteration cap.
				while (status !=  eJointStatus.JOINT_OK && bRet != false)
			{
				// The pattern is rebuilt every pass from m_dfBoltDiameter, so the new diameter
				// changes the holes and the default edge distances.
				getBoltPattern(out BoltPattern, false);
				ReportIntermediate.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
				ReportIntermediate.ConnectionCapacity.resetValues();
				BoltStrengthCheck Check			= new BoltStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), ReportIntermediate, m_NAStandard, m_DesignSystem, 
					BoltPattern, 
					fuw, 
					tw, false, dAngleInRad );
				Check.UsedForChecking			= false;
				Check.BoltVerticalTopOffset[0]	= 0;
				Check.BoltVerticalTopOffset[1]	= getBoltRowsStartDistOffsetToSecBeam( BoltPattern ); 
				Check.BoltHorizontalLeftOffset[0] = 0;
				Check.BoltHorizontalLeftOffset[1] = -getDistBtwSecBeamAndMainFace(); 
				Check.ThreadCondition			= m_BoltThreadCondition;
				Check.BoltStandard				= boltTypeStandard;
				Check.NumberOfIdenticalConnObjs	= ChangeSide;
				Check.UseElasticMethod			= m_nBoltCheckMethod;
				if ( m_dfP[nTorsorIndex] < 0 || Utils.Equals(m_dfP[nTorsorIndex], 0.0))
					Check.OnlyShearForceExists		= true;

				status							= (int)Check.Check(dApparentAxialForce,
					m_dfP_proj[nTorsorIndex],
					m_dfV_proj[nTorsorIndex],
					m_dfV[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
				
				if ( status != eJointStatus.JOINT_OK)
				{
					double dOldBoltsDiam		= m_dfBoltDiameter;

 					// Moves to the next catalogued diameter for this standard, set and material.
 					// The joint parameter and the field are updated together.
 					BoltPattern.BoltDiameter	= (double)Utils.getNextAvailableBoltDiameter(boltTypeStandard, boltTypeSet, boltTypeMaterial, dOldBoltsDiam, out bRet);
					m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
					m_dfBoltDiameter			= BoltPattern.BoltDiameter;
				}
			}
			// When no diameter passes, the original diameter and row count are restored and
			// rechecked to produce the final report.
			if( status != eJointStatus.JOINT_OK) 
			{
				m_joint.SetJointParam(dfBoltDiameterInit, "BoltsDiameter");
				m_dfBoltDiameter			= dfBoltDiameterInit;
				m_joint.SetJointParam(iDebut_Boulon, "Gr1NoLines");
				BoltPattern.BoltDiameter	= m_dfBoltDiameter;
				getBoltPattern(out BoltPattern, false);

			    ReportIntermediate.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
				ReportIntermediate.ConnectionCapacity.resetValues();
				BoltStrengthCheck CheckInitial	= new BoltStrengthCheck(NAJoints.ShearPlate, new UnitsManager(m_joint.Units), ReportIntermediate, m_NAStandard, m_DesignSystem, 
					BoltPattern, 
					fuw, 
					tw, false, dAngleInRad );
				CheckInitial.UsedForChecking			= false;
				// Vertical offset for bolt pattern should be in second material
				CheckInitial.BoltVerticalTopOffset[0]	= 0;
				CheckInitial.BoltVerticalTopOffset[1]	= getBoltRowsStartDistOffsetToSecBeam( BoltPattern ); 
				// Horizontal offset for bolt pattern should be in second material
				CheckInitial.BoltHorizontalLeftOffset[0] = 0;
				CheckInitial.BoltHorizontalLeftOffset[1] = -getDistBtwSecBeamAndMainFace();  
				CheckInitial.ThreadCondition				= m_BoltThreadCondition;
				CheckInitial.BoltStandard					= boltTypeStandard;
				CheckInitial.NumberOfIdenticalConnObjs		= ChangeSide;
				CheckInitial.UseElasticMethod				= m_nBoltCheckMethod;
				if ( m_dfP[nTorsorIndex] < 0 || Utils.Equals(m_dfP[nTorsorIndex], 0.0))
					CheckInitial.OnlyShearForceExists		= true;

				status										= (int)CheckInitial.Check(dApparentAxialForce, m_dfP_proj[nTorsorIndex], m_dfV_proj[nTorsorIndex], m_dfV[nTorsorIndex]) == 0 ? eJointStatus.JOINT_OK : eJointStatus.JOINT_WARNING;
			}
			else
			{
				m_dfBoltDiameter							= BoltPattern.BoltDiameter;
				m_joint.SetJointParam(m_dfBoltDiameter, "BoltsDiameter");				
			}
			Report.ConnectionCapacity.setNecessaryValuesFrom ( ReportIntermediate.ConnectionCapacity);
			Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
			// Change last chapter of report, because chapter is added into report each loop
			Report.Chapter[Report.Chapter.Length-1] = ReportIntermediate.Chapter[ReportIntermediate.Chapter.Length-1];
			return status;			
		}



		/// <summary>
		/// Return the distance between the beginning of the bolth pattern and the beggining of the second beam.
		/// Must be taked into account as an offset in the verification of the plate and the bolts checking.
		/// The method is different according to the different configurations (different cases of group held by fillet weld, group framed flush in-line...).
		/// For each case some particular distances are taken into account.
		/// </summary>
		/// <param name="BoltPattern">The bolt pattern used in the design</param>
		private double getBoltRowsStartDistOffsetToSecBeam( RectangularBoltPattern BoltPattern )
		{
			double dfVertOffset				= 0;			// Vertical offset that will be returned by the method
			int nGr1Lines					= (int)Utils.getJointParameter(m_joint, "Gr1NoLines", 2);
			double dfGr1VertStartDist		= (double)Utils.getJointParameter(m_joint, "Gr1VertStartDist", 50.0);

			// These parameters can have different values according to the choice of the configuration in the NA Design (layout parameter)
			int iGr1VertLayout				= (int)Utils.getJointParameter(m_joint, "VertLayout" , 0);
			double dfVertSetoutDist			= (double)Utils.getJointParameter(m_joint, "VertSetOutDist", Utils.getUnitDependentValue( m_joint, 30.0,  25.4));

			int localIndex					= (int)Utils.getJointParameter(m_joint, "BoltsAlignment" , 0);

			int size						= (int)Utils.getJointParameter(m_joint, "PlateDimensions" , 0);

			switch (iGr1VertLayout)
			{
				// Group held by fillet weld
				case 0 :
					// In the case group is held by fillet weld, we consider as offset the vertical distance between Secondary Beam's end and end of the connection
					dfVertOffset = dfVertSetoutDist - m_dfTopCopeDepth;
					break;
				// Group framed flush in-line
				case 1 :
					// In the case group is framed flush in-line, we consider as offset the vertical distance between Secondary Beam's end and end of the connection
					dfVertOffset = dfVertSetoutDist - 0 - m_dfTopCopeDepth;	
					break;
				// Group centered on beam
				case 2:
					// In the case group is centered on beam, we consider as offset the width of secondary beam divided by the 2 - (the width of the diamond(second line) + the sum of the lengths of holes in the first line ) / 2
					// Because the bolt pattern is centered in the middle of the connection
					dfVertOffset = m_dfSecBeamMinHeight / 2 - (BoltPattern.sv * (nGr1Lines - 1 ) / 2 + BoltPattern.evT) - m_dfTopCopeDepth;
					break;
				default:
					break;
			}

			// PlateDimensions 0 replaces the layout offset with one measured from the actual model
			// geometry, allowing for skewed beams.
			if ( size== 0)
			{
				double slopeAngle				= 1;  //the case when beams are perpendicular
				AstSTEELAUTOMATIONLib.IBeam		mainBeam, secBeam;
				bool							bIsRotated;
				AstSTEELAUTOMATIONLib.IVector3d vMainBeamXAxis;
				mainBeam					= (AstSTEELAUTOMATIONLib.IBeam)(m_joint.InputObjects[0]);
				secBeam						= (AstSTEELAUTOMATIONLib.IBeam)(m_joint.InputObjects[1]);
				Utils.isMainBeamRotated		(mainBeam, secBeam, out bIsRotated, true);
				vMainBeamXAxis				= secBeam.PhysicalCSMid.XAxis;
				if (bIsRotated)
					slopeAngle = mainBeam.PhysicalCSMid.YAxis.GetAngle(vMainBeamXAxis);
				else
					slopeAngle = mainBeam.PhysicalCSMid.ZAxis.GetAngle(vMainBeamXAxis);

				double dDistMainAndSecBeam		= getDistBtwSecBeamAndMainFace();
				double	tangenta					= Math.Abs(Math.Tan(slopeAngle));
				double	sinusa					= Math.Abs(Math.Cos(slopeAngle));
				// Add effect of top cope, if exists
				dDistMainAndSecBeam				= dDistMainAndSecBeam + m_dfTopCopeLength;
				// A cosine near zero would make the division blow up, so 1 is used instead.
				if (sinusa < 1.0E-6)
				{ sinusa = 1.0; }
				// Default value 
				double	dfMin					= 0.0;
				// Max cope depth is the cope from the size
				double	dfMax					= m_dfTopCopeDepth;
				if (iGr1VertLayout == 0)
				{
					// The vertical distance to the first hole grows with the skew. For example,
					// 50·tan(0.2) + 30/cos(0.2) gives about 40.7.
					dfMin						= dDistMainAndSecBeam * tangenta + (dfVertSetoutDist) /sinusa;
				}
				else
				{
					dfMin						= dDistMainAndSecBeam * tangenta + (dfVertSetoutDist - dfGr1VertStartDist)/sinusa;
				}
				AstSTEELAUTOMATIONLib.ICS3d		secCutCS	= null;
				AstSTEELAUTOMATIONLib.ICS3d		mainCutCS	= null;
				AstSTEELAUTOMATIONLib.eBeamEnd	secCutEnd	= default(AstSTEELAUTOMATIONLib.eBeamEnd);
				AstSTEELAUTOMATIONLib.eBeamEnd	mainCutEnd	= default(AstSTEELAUTOMATIONLib.eBeamEnd);

				secBeam.getCutOuterCS(true, mainBeam, ref secCutCS, ref mainCutCS, ref secCutEnd, ref mainCutEnd, true);

				// Using the normals compute the depth of the cope relative to the
				AstSTEELAUTOMATIONLib.IPlane	projMainPlane	= (AstSTEELAUTOMATIONLib.IPlane)new planeClass ();
				AstSTEELAUTOMATIONLib.IPlane	projSectPlane	= (AstSTEELAUTOMATIONLib.IPlane)new planeClass ();



				AstSTEELAUTOMATIONLib.IPoint3d	bm_pt			= mainBeam.PhysicalCSMid.Origin;
				AstSTEELAUTOMATIONLib.IVector3d bm_1			= secCutCS.ZAxis;
				AstSTEELAUTOMATIONLib.IVector3d bm_2			= mainBeam.PhysicalCSMid.YAxis;

				// Ensure bm_2 is +ve in direction
				if (bm_2.IsCodirectionalWithTol(bm_1, 0.1))
				{ bm_2.Multiply(-1); }
				bm_2.Normalize();
				bm_2.Multiply(dDistMainAndSecBeam + (double)mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_WEB_THICK) * 0.5);
				bm_pt.Add(bm_2);

				// create plane from point or origin
				// and normal of beam on which pline lies
				projMainPlane.CreateFromPointAndNormal(bm_pt, bm_2);

				AstSTEELAUTOMATIONLib.ILine3d	averageBeamLine	= (AstSTEELAUTOMATIONLib.ILine3d)new Line3dClass ();
				AstSTEELAUTOMATIONLib.IVector3d averageDir       = mainBeam.PhysicalCSMid.ZAxis;
				AstSTEELAUTOMATIONLib.IVector3d vdummyU; getDirection4Top(mainBeam, secBeam, out vdummyU);
				if ( averageDir.GetAngle( vdummyU) > Math.PI/4.0)
					averageDir.Multiply(-1.0);
				averageBeamLine.CreateFromVectorAndPoint (mainBeam.PhysicalCSMid.Origin,
					averageDir);

				// find intersection point of pline and avg line virtually through
				// beam and also find intersection of main flange and virtual line
				// done in a try catch to prevent exceptions
				try
				{
					// beam intersect
					AstSTEELAUTOMATIONLib.IPoint3dArray		intersectPlinePts;
					intersectPlinePts	= mainBeam.getAstModeler(eBodyContext.astBodyContextPhysical).intersectWithLine(averageBeamLine);
					Utils.SortPoints(ref intersectPlinePts, averageDir);
					if(intersectPlinePts.Count > 0)
					{
						projSectPlane.CreateFromPointAndNormal(intersectPlinePts[0], averageDir);

						// main flange intersect
						AstSTEELAUTOMATIONLib.IPoint3d			mainPt			= (AstSTEELAUTOMATIONLib.IPoint3d)new Point3dClass ();
						AstSTEELAUTOMATIONLib.IAstModeler		mdrCntrl; // Controlling modeler
						switch ((eBinaryOption)Utils.getJointParameter( m_joint, "NoChamfers", (int)eBinaryOption.Disable))
						{
							case eBinaryOption.Disable:
								mainPt	= secBeam.PhysicalCSMid.Origin;
								break;
							case eBinaryOption.Enable:
								mainPt	= secBeam.getProfType().getTopFlangeCentroid(secBeam.PhysicalCSMid);
								break;
						}
						mainPt.orthoProject(projMainPlane);

						mdrCntrl	= secBeam.getAstModeler(eBodyContext.astBodyContextPhysical);

						averageBeamLine.CreateFromVectorAndPoint(mainPt, averageDir);

						intersectPlinePts	= mdrCntrl.intersectWithLine(averageBeamLine);

						Utils.SortPoints(ref intersectPlinePts, averageDir);
						if(intersectPlinePts.Count > 0)
						{
							AstSTEELAUTOMATIONLib.IPoint3d	firstPt		= (AstSTEELAUTOMATIONLib.IPoint3d)new Point3dClass ();
							AstSTEELAUTOMATIONLib.IPoint3d pt1		= (AstSTEELAUTOMATIONLib.IPoint3d)new Point3dClass ();
							firstPt.setFrom(intersectPlinePts[0]);
							pt1.setFrom(intersectPlinePts[0]);
							pt1.Project(projSectPlane, averageDir);
							AstSTEELAUTOMATIONLib.IVector3d direction		= pt1.Subtract(firstPt);
							double angle	= direction.GetAngle(averageDir);
							double distOnSec = 0.0;
							// The sign shows whether the projected point lies along the line
							// direction, so the depth is added or removed.
							if (angle < Math.PI/4)
								distOnSec = -firstPt.DistanceTo(pt1);
							else
								distOnSec = firstPt.DistanceTo(pt1);

							dfMax					= dfMax + distOnSec;
						}
					}
					else
					{
						AstSTEELAUTOMATIONLib.IVector3d	mainDirectionTemp	= (AstSTEELAUTOMATIONLib.IVector3d)new Vector3dClass ();

						mainDirectionTemp.setFrom(averageDir);
						intersectPlinePts				= (AstSTEELAUTOMATIONLib.IPoint3dArray)new Point3dArrayClass ();
						AstSTEELAUTOMATIONLib.IPoint3d	oPt				= mainBeam.PhysicalCSMid.Origin;
						AstSTEELAUTOMATIONLib.IPoint3d	oPt1			= mainBeam.PhysicalCSMid.Origin;


						mainDirectionTemp.Normalize();
						mainDirectionTemp.Multiply(mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_HEIGHT)/2);

						oPt.Add(mainDirectionTemp);

						mainDirectionTemp.Multiply(-1);
						oPt1.Add(mainDirectionTemp);
						intersectPlinePts.Add(oPt); intersectPlinePts.Add(oPt1);

						Utils.SortPoints(ref intersectPlinePts, averageDir);
						projSectPlane.CreateFromPointAndNormal(intersectPlinePts[0], averageDir);

						AstSTEELAUTOMATIONLib.IPoint3d pt		= secBeam.PhysicalCSMid.Origin;

						pt.orthoProject(projMainPlane);
						averageBeamLine.CreateFromVectorAndPoint(pt, averageDir);

						// create the profile outer cs
						// profCS is at the midpoint of profType, with x along the webs and y along the flanges.
						// the webs lie in the xz plane
						// the flanges lie in the xy plane
						AstSTEELAUTOMATIONLib.IPlane	planeCut	= (AstSTEELAUTOMATIONLib.IPlane)new planeClass ();
						AstSTEELAUTOMATIONLib.IVector3d	profDir		= secBeam.PhysicalCSMid.XAxis;
						planeCut.CreateFromPointAndNormal(secBeam.PhysicalCSMid.Origin, profDir);


						// get profile outer AugPolygon at profCS, Basically,  the outer curves of the 2d profile
						AstSTEELAUTOMATIONLib.IProfType pTemp	= secBeam.getProfType();
						AstSTEELAUTOMATIONLib.IAugPolygon3d augTemp	= pTemp.getOuterAugPolygon(true,0.0001,false,false);


						// Placing the pline of the profile perpendicular to the associated web
						// Rotate profile 2D shape by the settings from the UI
						// Matrix transformation :
						//	matSysAsXY2Sys : 
						//		transforms points and vectors from the local xy_polylineplane to the CS coordinate system

						//	physicalCSStart.Matrix3d : 
						//		Converts from the object's vector space to a global Order vector space. The transformation is from object coordinates to global coordinates.
						augTemp.TransformBy(secBeam.getMatSysAsXY2Sys());
						augTemp.TransformBy(secBeam.PhysicalCSStart.Matrix3d);

						// Projecting the augmented polygon in the plane at the middle of Secondary Beam with a normal parallel to primary Beam's Unit vector along its X axis
						augTemp.Project(planeCut, secBeam.PhysicalCSMid.XAxis);
						// Getting the intersection between the augmented polygon and the average line on the secondary beam in the direction of primary Beam's Unit vector along its X axis
						intersectPlinePts	= augTemp.IntersectWithCurve((AstSTEELAUTOMATIONLib.ICurve3d)averageBeamLine);
						// Sort points in an array of points Ascending according to a vector
						Utils.SortPoints(ref intersectPlinePts, averageDir);

						// Same manip than in try
						AstSTEELAUTOMATIONLib.IPoint3d	firstPt		= (AstSTEELAUTOMATIONLib.IPoint3d)new Point3dClass ();
						AstSTEELAUTOMATIONLib.IPoint3d pt1		= (AstSTEELAUTOMATIONLib.IPoint3d)new Point3dClass ();
						firstPt.setFrom(intersectPlinePts[0]);
						pt1.setFrom(intersectPlinePts[0]);
						pt1.Project(projSectPlane, averageDir);
						AstSTEELAUTOMATIONLib.IVector3d direction	= pt1.Subtract(firstPt);
						double angle			= direction.GetAngle(averageDir);

						double distOnSec = 0.0;
						if (angle < Math.PI/4)
							distOnSec = - firstPt.DistanceTo(pt1);
						else
							distOnSec = firstPt.DistanceTo(pt1);
					
						dfMax					= dfMax + distOnSec; 
					}
				}
				catch(Exception)
				{
				}

				// Alignments other than 2 use the absolute gap between the measured depth and the
				// first-hole depth.
				if(localIndex != 2) 
				{	// vertical layout : in one line -> no offset
					dfVertOffset			= Math.Abs(dfMax - dfMin);
				} 
				else
				{
					double	dfGr1DistToPlate	= dfGr1VertStartDist;
					double	dfGr2DistToPlate	= (double)Utils.getJointParameter(m_joint, "Gr2VertStartDist", 50.0);
					double	dfGr1LinesGap		= (double)Utils.getJointParameter(m_joint, "Gr1VertIntermedDist", 100.0);
					int		nGr2Lines			= (int)Utils.getJointParameter(m_joint, "Gr2NoLines", 0);
					double	dfGr2LinesGap		= ((double)Utils.getJointParameter(m_joint, "Gr2VertIntermedDist", 100.0));
					double	dist2Plate			= (dfGr1LinesGap)*(nGr1Lines-1);
					if (nGr2Lines != 0)
						dist2Plate				= dist2Plate + dfGr2DistToPlate + dfGr2LinesGap*(nGr2Lines-1);
					// Half the span of both groups plus the first start distance locates the group
					// centre from the plate top.
					dist2Plate					= dist2Plate/2;
					dist2Plate					= dist2Plate + dfGr1DistToPlate;
					if (Math.Sin(slopeAngle)> 0)
						dist2Plate					= dist2Plate * (1.0/(Math.Sin(Math.PI/2-slopeAngle)));
					double	dist1Beam			= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData(eProfCommonData.PCD_WIDTH)/2;
					if (Math.Sin(slopeAngle)> 0)
						dist1Beam					= dist1Beam * Math.Abs(Math.Sin(Math.PI/2-slopeAngle));

					// We add too the top cope to take into account solution with cope
					double dTopCope				= Math.Abs(m_dfTopCopeLength*Math.Tan((Math.PI-slopeAngle)));
					// The top cope shifts twice the rise over the cope length into the half-width.
					dist1Beam					= dist1Beam + 2*dTopCope;

					dfVertOffset				= Math.Abs(dist1Beam)-(dfMax)-Math.Abs(dist2Plate);
				}
			}

			return dfVertOffset;
		}


		/// <summary>
		/// Check the section of the secondary profile
		/// </summary>
		private void checkSecondaryBeamProfile(JointDesignReport Report)
		{
			double	dFlangeWidth		= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_WIDTH);
			double	dFlangeThickness	= ((Beam)(m_joint.InputObjects[1])).getProfType().getGeometricalData( eProfCommonData.PCD_FLANGE_THICK);

			ProfileStrengthCheck Check		= new ProfileStrengthCheck (new UnitsManager(m_joint.Units), Report, dFlangeWidth, dFlangeThickness);
			Check.Check();
		}







		/// <summary>
		/// Compute and return the boltpattern used for the connection
		/// </summary>
		private void getBoltPattern(out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows)
		{
			double dfDiam					= m_dfBoltDiameter;

			// Default edge distance is 1.5 times the hole diameter. For example, 16 mm bolts with
			// 1 mm tolerance give 1.5·18 = 27.
			double ehL						= (double)Utils.getJointParameter(m_joint, "HorizEdgeDistStart", 1.5 * (dfDiam + 2 * m_dfHoleTolerance)); // default (1.5*d) or as given
			int	nHorizLayout				= (int)Utils.getJointParameter(m_joint, "HorizLayout" , 0);
			// Layout 1 measures the first edge distance from the main face, so the gap to the
			// secondary beam is added.
			if (1 == nHorizLayout)
			{
				double dDistBetweenSecBeamAndMainFace = getDistBtwSecBeamAndMainFace();
				ehL = ehL + dDistBetweenSecBeamAndMainFace;
			}
			int NoCol						= (int)Utils.getJointParameter(m_joint, "HorizNoBolts", 2);
			double sH						= (double)Utils.getJointParameter(m_joint, "HorizIntermedDist", 4.5 * dfDiam); // default value 4.5*d

			int NoRowGr1					= (int)Utils.getJointParameter(m_joint, "Gr1NoLines", 2);
			// Raising the row count also writes it to the joint, so later reads see the new value.
			if (bIncreaseNumberOfRows)
			{
				NoRowGr1++;
				m_joint.SetJointParam(NoRowGr1, "Gr1NoLines");
			}
			double evH						= (double)Utils.getJointParameter(m_joint, "Gr1VertStartDist", 50.0);
			double sv						= (double)Utils.getJointParameter(m_joint, "Gr1VertIntermedDist", 100.0);

			int NoRowGr2					= (int)Utils.getJointParameter(m_joint, "Gr2NoLines", 0);
			double evT						= (double)Utils.getJointParameter(m_joint, "Gr2VertStartDist", 50.0);
			double svT						= (double)Utils.getJointParameter(m_joint, "Gr2VertIntermedDist", 100.0);

			double evB						= (double)Utils.getJointParameter(m_joint, "VertEndDist", 50.0);
			double ehR						= (double)Utils.getJointParameter(m_joint, "HorizEdgeDistEnd", 1.5 * (dfDiam + 2 * m_dfHoleTolerance)); // default (1.5*d) or as given

			//Slotting
			// bSlottedPart ; { Disable = 0, Startends = 1, Heal = 2, Both = 3}
			int nSlottedPart				= (int)Utils.getJointParameter(m_joint, "SlottedPart", 0);	
			// iSlotDirection ; { Horizontal = 0, Vertical = 1 }
			int nSlottedDirection			= (int)Utils.getJointParameter(m_joint, "SlotDirection", 0);
			double dfSlotOffset				= (double)Utils.getJointParameter(m_joint, "SlotOffset", 0.0);
			double dfSlotTotalLength		= (double)Utils.getJointParameter(m_joint, "SlotLength", Utils.getUnitDependentValue( m_joint, 50.0,  50.8));

			if( NoCol != (int)eBinaryOption.Disable  && (NoRowGr1 + NoRowGr2) != 0)
				BoltPattern					= new RectangularBoltPattern( m_DesignSystem, NoRowGr1 + NoRowGr2, NoCol, dfDiam, 2);
			else
			{
				BoltPattern					= new RectangularBoltPattern( m_DesignSystem, (int)eBinaryOption.Disable, (int)eBinaryOption.Disable, dfDiam, 2);
				return;
			}
			// Row slots: index 0 is not set here, and evT in the pattern holds the group 1 start.
			// Slots 1 to NoRowGr1-1 hold the group 1 pitch, then the group 2 start and pitches,
			// and the last slot holds the end distance.
			BoltPattern.evT					= evH;
			for (int j = 1 ; j <NoRowGr1 ; j++)
			{
				BoltPattern.IntermedDistRows[j] = sv;
			}
			if(NoRowGr2>0)
			{
				BoltPattern.IntermedDistRows[NoRowGr1] = evT;
				for (int j = 1 ; j <NoRowGr2 ; j++)
				{
					BoltPattern.IntermedDistRows[NoRowGr1+j] = svT;
				}
			}
			BoltPattern.IntermedDistRows[NoRowGr1+NoRowGr2] = evB;

			BoltPattern.ehL				= ehL;
			for (int j = 1 ; j <NoCol ; j++)
				{BoltPattern.IntermedDistCols[j] = sH;}
			BoltPattern.IntermedDistCols[NoCol] = ehR;

			// j=0 is the plate and j=1 is the secondary web. SlottedPart 2 or 3 slots the plate, 1
			// or 3 slots the web.
			for (int j = 0 ; j < 2 ; j++)
			{
				if( (j==0 && (nSlottedPart == 2 || nSlottedPart == 3)) || (j==1 && (nSlottedPart == 1 || nSlottedPart == 3)) )
				{
					if(nSlottedDirection == 0)
					{
						BoltPattern.Hole.HorizLength[j]		= dfSlotTotalLength;
						// A slot keeps the hole diameter across its width and takes the full slot
						// length along its direction.
						BoltPattern.Hole.VertLength[j]		= dfDiam + m_dfHoleTolerance;
						BoltPattern.Hole.HorizOffset[j]		= dfSlotOffset;
						BoltPattern.Hole.VertOffset[j]		= 0.0;
					}
					else
					{
						BoltPattern.Hole.HorizLength[j]		= dfDiam + m_dfHoleTolerance;
						BoltPattern.Hole.VertLength[j]		= dfSlotTotalLength;
						BoltPattern.Hole.HorizOffset[j]		= 0.0;
						BoltPattern.Hole.VertOffset[j]		= dfSlotOffset;
					}
				}
				else
				{
					BoltPattern.Hole.HorizLength[j]			= dfDiam + m_dfHoleTolerance;
					BoltPattern.Hole.VertLength[j]			= dfDiam + m_dfHoleTolerance;
					BoltPattern.Hole.HorizOffset[j]			= 0.0;
					BoltPattern.Hole.VertOffset[j]			= 0.0;
				}
			}
		}  


		private void getDirection4Top( AstSTEELAUTOMATIONLib.IBeam mainBeam, AstSTEELAUTOMATIONLib.IBeam secBeam, 
										out AstSTEELAUTOMATIONLib.IVector3d vDownUp)
		{
			// Get coordinate system for top of sec beam
			// Z axis points up
			DSCGEOMCOMLib.CS3d astCS;
			Utils.getCoordSystemForTopOfSecondary	( mainBeam, secBeam, out astCS);
			
			// Get IntersectionPoint
			AstSTEELAUTOMATIONLib.IPoint3d		p;
			getIntersectionPoint				( mainBeam, secBeam, out p );
			
			// Get line along secondary
			vDownUp								= (AstSTEELAUTOMATIONLib.IVector3d)((DSCGEOMCOMLib.CS3d)astCS).ZAxis;

			// Ensure plane meaningful work out in same direction as sectBeamLine using rules for projections onto planes/lines
			AstSTEELAUTOMATIONLib.IVector3d vUpDown	= secBeam.getCSAtPoint(p).YAxis;
			AstSTEELAUTOMATIONLib.IPlane dummyPlane	= (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
			dummyPlane.CreateFromPointAndNormal	(p, vUpDown);
			vDownUp.Project						(dummyPlane);
		}


		private void getIntersectionPoint(	AstSTEELAUTOMATIONLib.IBeam mainBeam, 
			AstSTEELAUTOMATIONLib.IBeam secBeam, 
			out AstSTEELAUTOMATIONLib.IPoint3d ptIntersection )
		{
			// Get line along physical CS of main beam
			AstSTEELAUTOMATIONLib.IVector3d	vDownUp			= mainBeam.PhysicalCSMid.XAxis;
			AstSTEELAUTOMATIONLib.IPoint3d	pt				= mainBeam.PhysicalCSMid.Origin;
			AstSTEELAUTOMATIONLib.IPoint3d	pt1				= secBeam.PhysicalCSMid.Origin;

			AstSTEELAUTOMATIONLib.ILine3d mainBeamLine		= (AstSTEELAUTOMATIONLib.ILine3d)new DSCGEOMCOMLib.Line3dClass();
			mainBeamLine.CreateFromVectorAndPoint( pt , vDownUp);

			AstSTEELAUTOMATIONLib.IPoint3dArray		intersectPts		= (AstSTEELAUTOMATIONLib.IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
			AstSTEELAUTOMATIONLib.IAstModeler		mainModeler			= mainBeam.getAstModeler(eBodyContext.astBodyContextPhysical);
			intersectPts										= mainModeler.intersectWithLine(mainBeamLine);

			//Compute a maximum distance cut off and remove points 
			//Cut off is simply the length of the beam plus a safe distance
			double dfBeamLength					= mainBeam.PhysicalCSStart.Origin.Subtract(mainBeam.PhysicalCSEnd.Origin).Length;
			AstSTEELAUTOMATIONLib.IPoint3d	ptEnd1	= mainBeam.PhysicalCSMid.Origin;
			AstSTEELAUTOMATIONLib.IPoint3d	ptEnd2	= mainBeam.PhysicalCSMid.Origin;

			vDownUp								= mainBeam.PhysicalCSMid.XAxis;
			vDownUp.Normalize					();
			vDownUp.Multiply					( dfBeamLength/2 );
			ptEnd1.Add							( vDownUp );

			vDownUp.Multiply					( -1);
			ptEnd2.Add							( vDownUp );

			intersectPts.Add					( ptEnd1 );
			intersectPts.Add					( ptEnd2 );

			// Find the intersection point closest to point on line == secondary beam physicalCS.Origin
			double dfMinDistance				= 0.0;
			int nMinPoint						= 0;
			// Keeps the first of any points that are equally near, because only a strictly smaller
			// distance replaces it.
			for (int nCurCount = 0; nCurCount < intersectPts.Count ; nCurCount++)
			{
				AstSTEELAUTOMATIONLib.IPoint3d pointIntersect	= intersectPts[nCurCount];
				AstSTEELAUTOMATIONLib.IVector3d		distVect	= pt1.Subtract(pointIntersect);
				double  dfLength							= distVect.Length;

				if (nCurCount == 0)
				{
					dfMinDistance							= dfLength;
					nMinPoint								= nCurCount;
				}
				else
				{
					if (dfMinDistance > dfLength)
					{
						dfMinDistance						= dfLength;
						nMinPoint							= nCurCount;
					}
				}
			}


			ptIntersection							= intersectPts[nMinPoint];
		} // getPointIntersectionPointsFirstPoint



		/// <returns> Distance between the secondary beam and the face of the primary beam or flange of column </returns>
		private  double getDistBtwSecBeamAndMainFace()
		{
			double	dfGap				= 0.0;
			// The default cut-back is 10 mm metric or 12.7 mm imperial. The layout below may widen
			// or narrow it.
			dfGap						= (double)Utils.getJointParameter(m_joint, "CutBack",(double)Utils.getUnitDependentValue( m_joint, 10, 12.7));

			AstSTEELAUTOMATIONLib.IBeam mainBeam			=	(AstSTEELAUTOMATIONLib.IBeam)(m_joint.InputObjects[0]);
			AstSTEELAUTOMATIONLib.IBeam secBeam				=	(AstSTEELAUTOMATIONLib.IBeam)(m_joint.InputObjects[1]);
        
			double mainHeight			= mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_HEIGHT);
			double mainWidth			= mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_WIDTH);
			double mainWeb_Tc			= mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_WEB_THICK);

			int iCutBackLayout = (int)Utils.getJointParameter(m_joint, "CutBackLayout" , 1);

			bool			bIsRotated;
			Utils.isMainBeamRotated	(mainBeam, secBeam,out bIsRotated, true);

			switch(iCutBackLayout)
			{
				case 1:
					break;
				// Layout 2 with a rotated main beam adds the flange overhang beside the web. For
				// example, (200 - 10)/2 gives 95.
				case 2:
					if ( bIsRotated)
					{
						dfGap				= dfGap + (mainWidth - mainWeb_Tc) / 2;
					}
					break;
				// Any other layout measures from the beam centre, so half the web, or half the
				// height when the main beam is not rotated, is removed. The result can be
				// negative.
				default:
					if ( bIsRotated)
					{
						dfGap				= dfGap - (mainWeb_Tc) / 2;
					}
					else
					{
						dfGap				= dfGap - (mainHeight) / 2;
					}
					break;
			}
			return dfGap;
		}


		/// <summary>
		/// Compute top and bottom cope depth and length using the properties of primary profile and type of copes - user selected to construct, to fit to Secbeam or undefined - and their sizes
		/// </summary>
		private void computeCopeData()
		{
			// Type of copes
			int				nTopCopeType			= (int)Utils.getJointParameter(m_joint, "TopCope"				, 0);
			int				nBottomCopeType			= (int)Utils.getJointParameter(m_joint, "BottomCope"			, 0);

			AstSTEELAUTOMATIONLib.IBeam mainBeam			=	(AstSTEELAUTOMATIONLib.IBeam)(m_joint.InputObjects[0]);
			AstSTEELAUTOMATIONLib.IBeam secBeam				=	(AstSTEELAUTOMATIONLib.IBeam)(m_joint.InputObjects[1]);
        
			double mainHeight			= mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_HEIGHT);
			double mainWidth			= mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_WIDTH);
			double mainWeb_Tc			= mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_WEB_THICK);
			double mainFlange_Tf		= mainBeam.getProfType().getGeometricalData(eProfCommonData.PCD_FLANGE_THICK);
		
			double dfCutBack			= getDistBtwSecBeamAndMainFace();

			double secHeight			= secBeam.getProfType().getGeometricalData(eProfCommonData.PCD_HEIGHT);
			double secFlange_Tf			= secBeam.getProfType().getGeometricalData(eProfCommonData.PCD_FLANGE_THICK);
			double secRoot_R			= secBeam.getProfType().getGeometricalData(eProfCommonData.PCD_ROOT_RADIUS);



			m_dfTopCopeLength				= (double)Utils.getJointParameter(m_joint, "TopCopeLength" , 5.0);
			m_dfTopCopeDepth				= (double)Utils.getJointParameter(m_joint, "TopCopeDepth"  , 10.0); 
			m_dfBottomCopeLength			= (double)Utils.getJointParameter(m_joint, "BottomCopeLength" , 5.0);
			m_dfBottomCopeDepth				= (double)Utils.getJointParameter(m_joint, "BottomCopeDepth"  , 10.0); 

			int nTopCopeSetting4Length		= (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Length", 1);  // 0 undefined, 1 adjust to centerline, 2 specific value
			int nTopCopeSetting4Depth		= (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Depth", 1);
			int nBottomCopeSetting4Length	= (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Length", 1);  // 0 undefined, 1 adjust to centerline, 2 specific value
			int nBottomCopeSetting4Depth	= (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Depth", 1);
         
			bool			bIsRotated;
			Utils.isMainBeamRotated	(mainBeam, secBeam,out bIsRotated, true);
			bool			bInverted_bIsRotated;
			Utils.isMainBeamRotated	(secBeam, mainBeam, out bInverted_bIsRotated, true);


			double jogDist				= 0.0;

			switch(nTopCopeSetting4Length)
			{
				// Adjust to center line
				case 1:
					// Centreline adjustment: adds the flange overhang less the gap. For example, 5
					// + (200 - 10)/2 - 10 gives 90.
					m_dfTopCopeLength			+= ((mainWidth - mainWeb_Tc) / 2 - dfCutBack);
					break;
				// Distance is a column
				case 2:
					m_dfTopCopeLength			-= (mainWeb_Tc / 2 + dfCutBack);
					break;
			}
			switch(nBottomCopeSetting4Length)
			{
				// Adjust to center line
				case 1:
					m_dfBottomCopeLength		+= ((mainWidth - mainWeb_Tc) / 2 - dfCutBack);
					break;
				// Distance is a column
				case 2:
					m_dfBottomCopeLength		-= (mainWeb_Tc / 2 + dfCutBack);
					break;
			}

			// Depth adjustments apply only when both beams report rotation relative to each other.
			// Setting 3 uses the secondary flange plus its root radius.
			if (bIsRotated && bInverted_bIsRotated)
			{
				switch(nTopCopeSetting4Depth)
				{
					case 0:
						m_dfTopCopeDepth			+= -(mainHeight - secHeight) / 2 - jogDist;
						break;
					case 1:
						m_dfTopCopeDepth			+= -(mainHeight - secHeight) / 2 + mainFlange_Tf - jogDist;
						break;
					// Flange thickness and root radius of Sec beam as cope depth
					case 3:
						m_dfTopCopeDepth			= secFlange_Tf + secRoot_R;
						break;
				}
			}

			if (bIsRotated && bInverted_bIsRotated)
			{
				switch(nBottomCopeSetting4Depth)
				{
					case 0:
						m_dfBottomCopeDepth			+= -(mainHeight - secHeight) / 2 - jogDist;
						break;
					case 1:
						m_dfBottomCopeDepth			+= -(mainHeight - secHeight) / 2 + mainFlange_Tf - jogDist;
						break;
					// Flange thickness and root radius of Sec beam as cope depth
					case 3:
						m_dfBottomCopeDepth			= secFlange_Tf + secRoot_R;
						break;
				}
			}

			// Type 0 clears the cope only in the non-rotated case. Types other than 0 or 1 always
			// clear it.
			if (!bIsRotated || !bInverted_bIsRotated)
			{
				if( nTopCopeType==0 )
				{
					m_dfTopCopeLength			= 0.0;
					m_dfTopCopeDepth			= 0.0;
				}
				if( nBottomCopeType==0 )
				{
					m_dfBottomCopeLength		= 0.0;
					m_dfBottomCopeDepth			= 0.0;
				}
			}
			if( nTopCopeType != 0 && nTopCopeType !=1)
			{
				m_dfTopCopeLength				= 0.0;
				m_dfTopCopeDepth				= 0.0;
			}
			if( nBottomCopeType != 0 && nBottomCopeType !=1)
			{
				m_dfBottomCopeLength			= 0.0;
				m_dfBottomCopeDepth				= 0.0;
			}


			// Security - Length should be greater than Root Radis, or 0.1 is inprecision occurs and no cope will be detected
			if(m_dfTopCopeLength < 0)
				m_dfTopCopeLength			= 0.0;
			
			// Security - Depth should be greater than Flange thickness or 0.1 if inprecision occurs and no cope will be detected
			if(m_dfTopCopeDepth < 0)
				m_dfTopCopeDepth			= 0.0;

			
			// Security - Length should be greater than Root Radis, or 0.1 is inprecision occurs and no cope will be detected
			if(m_dfBottomCopeLength < 0)
				m_dfBottomCopeLength		= 0.0;
			
			// Security - Depth should be greater than Flange thickness or 0.1 if inprecision occurs and no cope will be detected
			if(m_dfBottomCopeDepth < 0)
				m_dfBottomCopeDepth			= 0.0;
		}

		#endregion

		#region General

		private UnitFormattableString GenericString 	{ get { return m_UnitFormattableString; } }

		/// <summary>
		/// Set all general data (design code : SI or US and standard : LRD or ASD,
		/// default values of F class bolts, gravity fixture of welds (for bolts, plates...))
		/// This method is called when the joint is checked or presized.
		/// The user can configure the different data (standard, bolts, welds, settings...) 
		/// at this stage during checking or presizing joint, and the  different values (from configuration or user defined) are stored in properties of joint class.
		/// </summary>
		private void  setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName )
		{
			// Record of the configuration data, until the validation button is pressed
			string sWeldElectrode;
			int		nNAStandard=0;
			int		nMomentType=0;
			int		nMomentTypeSetting=0;

			// Configuration defaults come first. Values stored on the joint then override each
			// one.
			Utils.getConfigurationData ( out sWeldElectrode, out nNAStandard, out m_nDefaultUniformLoad, out nMomentType, out nMomentTypeSetting, out m_nBoltCheckMethod);
			// Specific script C0 for NA values
			nNAStandard					= (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "DefaultNAStandard",	nNAStandard);
			m_nDefaultUniformLoad		= (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "DefaultUniformLoad",	m_nDefaultUniformLoad);
			nMomentType					= (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "UFLType",				nMomentType);
			sWeldElectrode				= (string) Utils.getJointNSAModuleSpecificData( m_joint, this, "WeldElectrode",		sWeldElectrode);
			int nBoltThreadIn				= (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "BoltThreadCondition", 0);
			nMomentTypeSetting				= (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "MomentType", nMomentTypeSetting);
			m_nBoltCheckMethod				= (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);

			int nReportFormat				= (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

			if (nBoltThreadIn == (int)eBinaryOption.Disable)
			{ m_BoltThreadCondition = eBoltThreadCondition.N; }
			else
			{ m_BoltThreadCondition = eBoltThreadCondition.X; }

			// 0 selects LRFD and any other value selects ASD. The same binary rule picks the
			// thread condition and the report format.
			if ( nNAStandard == (int)eBinaryOption.Disable)
			{ m_NAStandard = NAStandard.LRFD; }
			else
			{ m_NAStandard = NAStandard.ASD; }

			if ( nReportFormat == (int)eBinaryOption.Disable)
			{ m_DetailedReportFormat = eDetailedReportFormat.RTF; }
			else
			{ m_DetailedReportFormat = eDetailedReportFormat.HTML; }

			m_DesignSystem				= DesignSystem.Metric;
			Utils.getDesignSystem(m_joint, ref m_DesignSystem);

			m_dfFEXX					= Utils.getFEXXValue( sWeldElectrode );

			// Taking off new parameter for situation parameters : 0 : not situation parameters, 1 : situation parameters
			int nAutoIO1;
			// Detailed torsors default to load cases. Otherwise the simple uniform-load value is
			// used, unless the joint stores its own choice.
			if( ((StressModuleJoint)m_joint).UseDetailedTorsors)
				nAutoIO1				= 0;
			else
				nAutoIO1				= 1;
			nAutoIO1					= (int)Utils.getJointNSAModuleSpecificData( m_joint, this, "AutomaticValues",	nAutoIO1);

			/***********************************************************/
			// Computation of TR from VR
			double dOutMyPlastic, dOutMzPlastic;
			// Uniform-load capacities are always computed, even when the load cases supply the
			// forces.
			Utils.getBeamUniformLoadEffort(	(StraightBeam)(m_joint.InputObjects[0]),
											(StraightBeam)(m_joint.InputObjects[1]),
											m_NAStandard,
											out m_dfTRPlastic,  out m_dfTRElastic, out m_dfVR,
											out dOutMyPlastic, out dOutMzPlastic);
			/***********************************************************/
			// Not "Situation" parameters : we use the user Effort Values
			if ( nAutoIO1 == 1)
			{
				bShowLoadCaseName			=	false;
				m_dfV						=  new double [1];
				m_dfP						=  new double [1];
				m_dfP_proj					=  new double [1];
				m_dfV_proj					=  new double [1];
				m_sCaseName					=  new string [1];
				if (m_nDefaultUniformLoad == (int)eBinaryOption.Disable)
					m_dfV[0] = m_dfVR;
				else
				{
					if ( nMomentType == (int)eBinaryOption.Disable)
						m_dfV[0] = m_dfTRPlastic;
					else
						m_dfV[0] = m_dfTRElastic;
				}
				m_dfP[0]					= 0.0;
			}
			else
			{/***********************************************************/
				// Using situation parameters
				bShowLoadCaseName			= true;
				double [] dMemberForce;
				Utils.computeTheEfforts  (m_joint, m_joint.GetJointNSAModuleLoadingCases(this), ((StressModuleJoint)m_joint).UseDetailedTorsors, out dMemberForce, out m_dfP, out m_dfV, out m_sCaseName, 1 );

				// The projected arrays are sized to the case count, because every check indexes
				// them by case.
				m_dfP_proj					= new double [m_sCaseName.Length];
				m_dfV_proj					= new double [m_sCaseName.Length];
				// A single case named SimpleMax is the automatic maximum, so no case heading is
				// printed.
				if (m_sCaseName.Length ==  1 && m_sCaseName[0].StartsWith ("SimpleMax"))
					bShowLoadCaseName		= false;
			}
			// For the moment we use no cope 
			// Computation of the effort in the plan of the two connected beams.
			for (int i=0;i<m_sCaseName.Length;i++)
			{
				double dfCopedTFShear, dfShearStrength, dfOutValue3, dfOutValue4;
			Utils.getCombinedForcesDataAtMain( (Beam)(m_joint.InputObjects[0]), (Beam)(m_joint.InputObjects[1]), null, m_dfP[i],  m_dfV[i], 0.0, 0.0, out m_dfP_proj[i], out m_dfV_proj[i],
				out dfCopedTFShear, out dfShearStrength, out dfOutValue3, out dfOutValue4);
			}
			// Get material of beams
			m_MainBeamMaterial								= new Material( ((Beam)(m_joint.InputObjects[0])).Material.ToString() );
			m_SecBeamMaterial								= new Material( ((Beam)(m_joint.InputObjects[1])).Material.ToString() );
			// Checking reads the material of the created plate from either lug plate role.
			// Presize, and a joint without plates, use the default plate material.
			if (bUsedForChecking) // On cherche le matériel de la plaque parmi les objets crées de la connection
			{
				string strNameOfMaterial					= Utils.getDefaultSTR("C300_Material");
				int nCount							= m_joint.CreatedObjects.Count;
				for (int i = 0; i < nCount ; i++)
				{
					if ( m_joint.CreatedObjects[i].RoleObject.Name.ToString()=="LugPlate#1" || m_joint.CreatedObjects[i].RoleObject.Name.ToString()=="LugPlate#2")
					{
						strNameOfMaterial		= ((Beam)(m_joint.CreatedObjects[i])).Material.ToString();
						break;
					}
				}
				m_PlateMaterial				= new Material( strNameOfMaterial );
			}
			else
				m_PlateMaterial				= new Material( Utils.getDefaultSTR("C300_Material"));

			// Number of logic data 
			m_dfHoleTolerance				= (double)Utils.getDefaultDBL("C401_HoleTolerance");
			m_dfPlateThickness				= (double)Utils.getDefaultDBL("C300_Thickness");
			// The plate thickness and bolt diameter are reread from the joint, so the values
			// written during presize survive into the next pass.
			m_dfPlateThickness				= (double)Utils.getJointParameter( m_joint, "PlateThickness",  m_dfPlateThickness);
			m_dfBoltDiameter				= (double)Utils.getJointParameter( m_joint, "BoltsDiameter",   Utils.getDefaultDBL("C401_Diameter")); 
		} // setDefaultValues()

		/// <summary>
		/// Set some specific NA parameters value in presize mode (in situation 1, the user will input weld information, and there is no user value for bolts, because the application gets from the table the best definition. In fact this function changes the default values in the column with actual configuration data.
		/// Note : accordingly to 'd' resolution reunion, if the secondary beam is modified in a way that VertEndDist is the only problem, don't adapt it and allow the checking to fail (eventually a warning)
		/// </summary>
		private void setSituationPresizeValues()
		{
			Utils.useSituationParameter(m_joint, "BoltsStandard" );
			Utils.useSituationParameter(m_joint, "BoltsMaterial" );
			Utils.useSituationParameter(m_joint, "BoltsSet" );
			Utils.useSituationParameter(m_joint, "BoltsDiameter" );
			Utils.useSituationParameter(m_joint, "ChangeSide" );
			Utils.useSituationParameter(m_joint, "PlateType" );
			Utils.useSituationParameter(m_joint, "CreateStiffener" );
			Utils.useSituationParameter(m_joint, "CreateColumnStiff");
			Utils.useSituationParameter(m_joint, "CutBack" );
		}

		/// <summary>
		///  Set Report's General Information chapter : File name and material of the main and the secondary beams
		/// </summary>
		private void setInputBeamData(JointDesignReport Report)
		{
			// Recreated here because GenericString formats with the current joint units. Later
			// report text relies on it.
			m_UnitFormattableString	= new UnitFormattableString( new UnitsManager(m_joint.Units));
			string		sDesignCode;
			string		sCC;//Commentaire connection
			
			if (m_NAStandard == NAStandard.LRFD)
			{
				Report.AddChapter			(Prompts.Instance["Standard_LRFD"]);
			}
			else
			{
				Report.AddChapter			(Prompts.Instance["Standard_ASD"]);
			}

			sDesignCode						= "";
			sCC								= "";
			sCC								= Utils.GetAstID(m_joint, (Beam)m_joint.InputObjects[0]);
			sDesignCode						= ((Beam)(m_joint.InputObjects[0])).getProfType().getRunname();
			Report.AddSection				(GenericString.Format( Prompts.Instance["MainBeam"], sDesignCode, sCC, m_MainBeamMaterial.MaterialRunName));

			sDesignCode						= "";
			sCC								= "";
			sCC								= Utils.GetAstID(m_joint, (Beam)m_joint.InputObjects[1]);
			sDesignCode						= ((Beam)(m_joint.InputObjects[1])).getProfType().getRunname();
			Report.AddSection				(GenericString.Format( Prompts.Instance["SecondaryBeam"], sDesignCode , sCC, m_SecBeamMaterial.MaterialRunName));
		} // setInputBeamData()

		/// <summary>
		/// Set report connection capacity
		/// </summary>
		private void setConnectionCappacity( JointDesignReport Report )
		{
			// Capacity goes into the first chapter, the standard chapter added by
			// setInputBeamData. That chapter must already exist.
			Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);

			string sConnectionCapacityMaxP;
			string sConnectionCapacityMaxV;
			// Max P
			if( Report.ConnectionCapacity.MaxP>0 && !Utils.Equals(Report.ConnectionCapacity.MaxP,0) )
			{
				sConnectionCapacityMaxP			= GenericString.Format( Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
				Report.Chapter[0].Section[Report.Chapter[0].Section.Length-1].AddParagraph(sConnectionCapacityMaxP, ParagraphStatus.JOINT_OK);
			}
			// Max V
			if( Report.ConnectionCapacity.MaxV>0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0) )
			{
				sConnectionCapacityMaxV			= GenericString.Format( Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
				Report.Chapter[0].Section[Report.Chapter[0].Section.Length-1].AddParagraph(sConnectionCapacityMaxV, ParagraphStatus.JOINT_OK);
			}
		}

		#endregion

	} // ShearPlateNewDesign()
} // CyvaBex
