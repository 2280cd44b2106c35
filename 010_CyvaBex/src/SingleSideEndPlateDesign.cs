/*
 * Sizes and checks a single-sided end plate joint between a secondary beam and a main beam or
 * column, for the host's steel-modelling automation interface, under the LRFD or ASD standard. The
 * host calls CheckJoint or PresizeJoint. Each first calls computeJointSituation, which fills
 * m_dfBoltFlangeDist through computeBoltData4ColumnFlange_BeamSituation and chooses the
 * beam-to-beam path or the column-flange path. Each path loads settings and load cases into shared
 * fields through setDefaultValues, builds a RectangularBoltPattern from joint parameters, and runs
 * bolt, plate, weld and other checks once per load case before writing a short text report and a
 * detailed RTF or HTML report. The presize variants grow bolt diameter, plate thickness and weld
 * size step by step, write the passing values back as joint parameters, and run every case again
 * while m_bRedoAllChecking is set. Most helpers read and write member fields instead of returning
 * values, so the order in which they are called matters.
 */
using System;
 using System.Windows.Forms;
 using AstSTEELAUTOMATIONLib;
 using System.Runtime.InteropServices;
 using AstDocReport;
using Vector3d = DSCGEOMCOMLib.Vector3d;
using Vector3dClass = DSCGEOMCOMLib.Vector3dClass;
using Point3d = DSCGEOMCOMLib.Point3d;
using Point3dClass = DSCGEOMCOMLib.Point3dClass;
using Point3dArrayClass = DSCGEOMCOMLib.Point3dArrayClass;
using Line3d = DSCGEOMCOMLib.Line3d;
using Line3dClass = DSCGEOMCOMLib.Line3dClass;
using plane = DSCGEOMCOMLib.plane;
using planeClass = DSCGEOMCOMLib.planeClass;
using CS3dClass = DSCGEOMCOMLib.CS3dClass;
using Constants = CyvaBex.CheckState;

namespace CyvaBex
{
	/// <summary>
	/// The class is exposed to COM with a fixed class identifier and implements both the
	/// design-module and the auto-connection interfaces. All working data lives in the fields below
	/// and persists between host calls, so a check or presize run starts from whatever an earlier
	/// run or dialog left there until setDefaultValues reloads it.
	/// </summary>
	[Guid("40440161-6E9E-471c-807B-0626AB310204")]
	[ComVisible(true)]
	public class SingleSideEndPlateDesign:INodeStressAppModule,INodeStressAppAutoConnection
	{
		// Member variables
        private UnitFormattableString		m_UnitFormattableString;
        /// <summary>
        /// The joint being designed. Methods read InputObjects[0] as the main beam or column and
        /// InputObjects[1] as the secondary beam, so it must be assigned through the Joint property
        /// before the host calls any check, presize or page member.
        /// </summary>
        private StressModuleJoint			m_joint=null;
        /// <summary>
        /// Dialogs created by GetUserSettingsPages and GetUserPages. FreeUserPages disposes both
        /// and resets them to null, so calling it twice does nothing the second time.
        /// </summary>
        private NAStandardDlg				m_pSettingsPage;
        private TorsorsDlg					m_pTorsorsPage;
        /// <summary>
        /// Created by GetUserTorsorsPage and freed separately by FreeUserTorsorsPage.
        /// </summary>
        private SimpleTorsorsDlg			m_SimpleTorsorsPage;
        /// <summary>
        /// Set in setDefaultValues from DefaultNAStandard: 0 gives LRFD and any other value ASD. It
        /// chooses the phi form or the safety-factor form of the weld presize divider and the
        /// standard chapter that setInputBeamData writes.
        /// </summary>
        private NAStandard					m_NAStandard;
        /// <summary>
        /// Metric until setDefaultValues asks Utils.getDesignSystem. In the presize loops it sets
        /// the step size: 1 mm for metric, and 1/16 inch (1.5875 mm) otherwise.
        /// </summary>
        private DesignSystem				m_DesignSystem;
        /// <summary>
        /// Set to N when BoltThreadCondition is 0 and to X for any other value, then handed to the
        /// shear bolt checks.
        /// </summary>
        private eBoltThreadCondition        m_BoltThreadCondition;
        /// <summary>
        /// RTF when ReportFormat is 0 and HTML otherwise. It decides which detailed report file the
        /// check and presize paths write, and GetLastReportFilename updates it as well.
        /// </summary>
        private eDetailedReportFormat       m_DetailedReportFormat;
        /// <summary>
        /// Filled by Utils.getConfigurationData and then set back to 0 in setDefaultValues.
        /// </summary>
        private int                         m_nBoltCheckMethod;
        
        /// <summary>
        /// Uniform-load efforts that setDefaultValues refills through
        /// Utils.getBeamUniformLoadEffort. In automatic mode they become the single load case: the
        /// shear comes from VR or from one of the TR values, and the moment comes from the plastic
        /// or the elastic value.
        /// </summary>
        double								m_dfMPlastic = 0.0;		
        double								m_dfMElastic = 0.0;		
        double								m_dfTRPlastic = 50.0;	
        double								m_dfTRElastic = 50.0;	
        double								m_dfVR = 50.0;			
        /// <summary>
        /// Load-case names. Their count sets how many cases each check and presize loop runs, and
        /// the five effort arrays below are read at the same index, so they must stay in step with
        /// this array.
        /// </summary>
        private string[]					m_sCaseName;	
        /// <summary>
        /// Shear, axial force and moment per load case as delivered, before projection. The
        /// beam-to-beam weld checks use the raw axial force and shear, and the column paths use the
        /// moment in the flange force.
        /// </summary>
        private double[]					m_dfV;			
        private double[]					m_dfP;			
        private double[]					m_dfM;		
        /// <summary>
        /// Axial force and shear projected at the main beam by Utils.getCombinedForcesDataAtMain.
        /// The bolt, plate, coped-web and axial checks use these. The column-flange paths replace
        /// each axial value with its absolute value in place.
        /// </summary>
        private double[]					m_dfP_proj;		
        private double[]					m_dfV_proj;	
        /// <summary>
        /// Weld electrode strength. setDefaultValues replaces it through Utils.getFEXXValue for the
        /// WeldElectrode setting, and it enters both the weld checks and the presize divider.
        /// </summary>
        private double						m_dfFEXX = 413.685; 	
        /// <summary>
        /// Rebuilt on each run: the beam materials come from the input objects, and the plate
        /// material comes from the Endplate object when checking or from the C300_Material default
        /// when presizing. Their Fu values feed the bolt and weld checks.
        /// </summary>
        private Material					m_MainBeamMaterial;		
        private Material					m_SecBeamMaterial;		
        private Material					m_PlateMaterial;		
        /// <summary>
        /// Only stored and returned through the RecalculateSimpleMaxTorsor property.
        /// </summary>
        private int							m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// In automatic mode, 0 makes the single case use VR as its shear. Any other value uses a
        /// TR value chosen by UFLType.
        /// </summary>
        private int							m_nDefaultUniformLoad = 0;	
        /// <summary>
        /// Added to the bolt diameter for every hole dimension that is not the slot length.
        /// setDefaultValues reads it from C401_HoleTolerance.
        /// </summary>
        double								m_dfHoleTolerance = 0.0;	
        /// <summary>
        /// Cope sizes of the secondary beam, measured from the model in computeCopeData or taken
        /// from joint parameters in computeCopeData4Presize. checkCopedBeamWebStrength may set them
        /// to zero, and getWeldLengths4Presize subtracts them from the web weld, so the order of
        /// these calls changes the weld length.
        /// </summary>
        double								m_dfTopCopeLength = 0.0;
        double								m_dfTopCopeDepth = 0.0;	
        double								m_dfBottomCopeLength = 0.0;			
        double								m_dfBottomCopeDepth = 0.0;
        /// <summary>
        /// Current plate thickness. The presize loops grow it in place and restore the starting
        /// value when no thickness passes.
        /// </summary>
        double								m_dfPlateThickness = 10.0;
        /// <summary>
        /// Current bolt diameter used by getBoltPattern. The presize bolt loops step it to the next
        /// available diameter and write each step back to BoltsDiameter.
        /// </summary>
        double								m_dfBoltDiameter = 16.0;
        /// <summary>
        /// Secondary beam height left between the copes, recomputed as the profile height minus the
        /// top and bottom cope depths.
        /// </summary>
        double								m_dfSecBeamMinHeight = 200.0;
        /// <summary>
        /// PlateClearance joint parameter, cached by the cope methods without the plate thickness
        /// added.
        /// </summary>
        double								m_dfPlateClearance = 0.0;
        /// <summary>
        /// Plate height: setDefaultValues reads PlateHeightGrayed when checking, and
        /// computePlateHeight4Presize overwrites it with the height built from the bolt distances.
        /// getWeldLengths4Presize calls that method, so it overwrites the value on both paths.
        /// </summary>
        double								m_dfPlateHeight = 0.0;
        /// <summary>
        /// Plate width: PlateWidthGrayed when checking, or the value from computePlateWidth4Presize
        /// when presizing.
        /// </summary>
        double								m_dfPlateWidth = 200.0;		
        /// <summary>
        /// Weld lengths produced by getWeldLengths4Presize. The web value already counts both faces
        /// of the web.
        /// </summary>
        double								m_dfWeldLengthOnFlange = 0.0;
        double								m_dfWeldLengthOnWeb = 0.0;
        /// <summary>
        /// Set by the plate presize methods when the thickness they found differs from the starting
        /// one. The presize joint loops then run every load case again.
        /// </summary>
        bool								m_bRedoAllChecking = false;
        /// <summary>
        /// True selects the column-flange path. Apart from the constructor, only
        /// computeJointSituation writes it, and only when the main beam is not rotated.
        /// </summary>
        private bool                        m_bColumnFlange_BeamSituation = false;
        /// <summary>
        /// How far bolt rows stand outside the secondary beam depth, computed by
        /// computeBoltData4ColumnFlange_BeamSituation. A positive value makes computeJointSituation
        /// choose the column-flange path, and the value is also passed to the moment end-plate bolt
        /// check.
        /// </summary>
        private	double						m_dfBoltFlangeDist = 0.0;	
        /// <summary>
        /// Profile data with W, H and tf, used for the edge overhang and for the flange-force lever
        /// arm H - tf. setDefaultValues fills it from input object 1, and verifySituation4Presize
        /// fills it from input object 0.
        /// </summary>
        private ProfileData					m_SecBeamProfileData;
        /// <summary>
        /// Set for one load case by each computeBoltData4ColumnFlange_BeamSituation call and read
        /// by the column-flange plate checks, so the most recent call decides its value.
        /// </summary>
        double								m_dfPlateBendingLength = 0.0;	
        /// <summary>
        /// The C800_Thickness default, used whenever the Sec1Web or Sec1FlTop joint parameter is
        /// missing.
        /// </summary>
        double								m_dfDefaultWeldThickness = 0.0;	

/// <summary>
/// the constructor of the class
/// </summary>
public SingleSideEndPlateDesign()
{
            // Repeats the field defaults and gives every effort array one element.
            // computeJointSituation reads m_dfM[0], so this sizing lets it run before
            // setDefaultValues has loaded any load case.
            m_dfTopCopeLength = 0.0;
            m_dfTopCopeDepth = 0.0;		
            m_dfBottomCopeLength= 0.0;			
            m_dfBottomCopeDepth = 0.0;
            m_dfSecBeamMinHeight = 200.0;
            
            m_dfFEXX = 413.685;	//60 ksi
            m_DesignSystem = DesignSystem.Metric;
            m_NAStandard = NAStandard.LRFD;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_nBoltCheckMethod = 0;
            m_nRecalculateSimpleMaxTorsor = 0;
            
            m_dfMPlastic = 0.0;  // neccessery for the selection of the action
            m_dfMElastic = 0.0;  // neccessery for the selection of the action
            m_dfTRPlastic = 50.0;	//kN
            m_dfTRElastic = 50.0;	//kN
            m_dfVR = 50.0;		//kN
            m_dfMPlastic = 0.0;  // neccessery for the selection of the action
            m_dfMElastic = 0.0;  // neccessery for the selection of the action
            m_dfV = new double[1];
            m_dfP = new double[1];
            m_dfM = new double[1];	
            m_dfP_proj = new double[1];
            m_dfV_proj = new double[1];
            m_sCaseName = new string[1];
            m_nDefaultUniformLoad = 0;
            m_BoltThreadCondition = eBoltThreadCondition.N;
            m_dfHoleTolerance = 0.0;	//it is inserted in the holes returned by the joint

            m_dfPlateThickness = 10.0;
            m_dfBoltDiameter = 16.0;
            m_dfPlateWidth = 200.0;		// not on gauge with clearance
            m_bRedoAllChecking = false;
            
            m_dfWeldLengthOnFlange = 0.0;
            m_dfWeldLengthOnWeb= 0.0;
            m_bColumnFlange_BeamSituation = false;
            m_dfBoltFlangeDist = 0.0;
            // Starts empty, and Utils.setProfileData fills it later in setDefaultValues or
            // verifySituation4Presize.
            m_SecBeamProfileData = new ProfileData();
            m_dfPlateBendingLength = 0.0;
            m_dfDefaultWeldThickness = 0.0;
}
	~SingleSideEndPlateDesign()
	{

	}	

/// <summary>
/// the Joint property
/// </summary>
/// <remarks>Joint is a property of type StressModuleJoint.</remarks>
		public StressModuleJoint Joint
		{
			// The check, presize and page members dereference this value without a null test, so
			// it must be set first.
			get{return m_joint;}
			set{m_joint=value;}
		}

		#region INodeStressAppModule Members
		public string ModuleName 
		{
			get
			{
				return ("NA Design");
			}
		}

		public string Standard 
		{
			get
			{
				return ("Standard");
			}
			// The setter ignores the value, and the getter always returns the same text.
			set
			{
			}
		}

		public bool DesignEngineAvailable()
		{
			return true;
		}

		/// <summary>
		/// Export and import are not offered: GetProcessingModes reports both as unavailable, and
		/// ExportJoint and ImportJoint return the not-checked status.
		/// </summary>
		public eJointStatus ExportJoint()
		{
			return eJointStatus.AST_JOINT_NOT_CHECKED;
		}

		/// <summary>
		/// Disposes the settings and torsors dialogs and clears the fields. The simple torsors
		/// dialog is left for FreeUserTorsorsPage.
		/// </summary>
		public void FreeUserPages()
		{
			if (m_pSettingsPage !=null)
			{
				m_pSettingsPage.Dispose();
				m_pSettingsPage=null;
			}
			if (m_pTorsorsPage !=null)
			{
				m_pTorsorsPage.Dispose();
				m_pTorsorsPage=null;
			}
		}
        public void FreeUserTorsorsPage()
        {
            if (m_SimpleTorsorsPage !=null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage=null;
            }
        }
		/// <summary>
		/// Always reports the same feature key and succeeds.
		/// </summary>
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
		/// A quick report is always the .txt short report. Otherwise the extension follows
		/// ReportFormat, and the method updates m_DetailedReportFormat to match as a side effect.
		/// </summary>
		public string GetLastReportFilename(bool bQuickReportFilename)
		{
            if (bQuickReportFilename)
            {
                return (m_joint.GetModuleOutputFileName(this) + ".txt");
            }

            // The joint's stored ReportFormat is used first, with C0_JointDesignReportFormat as
            // the fallback. A value of 0 means RTF and any other value means HTML.
            int iReportFormat = (int)Utils.getJointNSAModuleSpecificData (m_joint, this, "ReportFormat", (int)Utils.getDefaultINT("C0_JointDesignReportFormat"));

            if (iReportFormat ==0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
                return (m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
                return (m_joint.GetModuleOutputFileName(this) + ".html");
            }
		}

		/// <summary>
		/// Check and presize are always offered, while import and export are not.
		/// </summary>
		public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
		{
			bCheckAvailable = true;
			bPresizeAvailable = true;
			bImportAvailable = false;
			bExportAvailable = false;
			// Load cases can be used only when the joint's AutomaticValues setting is 0.
			// setDefaultValues reads the same switch to choose detailed cases over the single
			// uniform-load case.
			bUseLoadCasesAvailable = ((int)m_joint.GetJointNSAModuleSpecificData(this, "AutomaticValues") == 0);
		}

		public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
		{
            // The situation decides which variant of the torsors dialog is built, so it is
            // computed first from the current joint parameters and geometry.
            computeJointSituation();

            if (!m_bColumnFlange_BeamSituation)
            {
                m_pTorsorsPage = new TorsorsDlg(false);
            }
            else
            {
                m_pTorsorsPage = new TorsorsDlg(true);
            }

            // The dialog receives a back reference to this module before its window handle is
            // taken.
            m_pTorsorsPage.setJoint(this);

            // The rule page carries a numeric title prompt and the dialog's window handle. Reading
            // Handle forces the control's window to be created.
            RulePage pProfssPage = m_joint.CreateRulePage();
            pProfssPage.title = 88136;//"Torsors";
			pProfssPage.hWnd = m_pTorsorsPage.Handle.ToInt32();
            pagesRet.Add(pProfssPage);
		}

        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            // The sheet prompt and the page title use the same prompt number.
            pPropSheetData.SheetPrompt = 88140;
            m_pSettingsPage = new NAStandardDlg(true);
            m_pSettingsPage.setJoint(this);
            RulePage pProfssPage = m_joint.CreateRulePage();
            pProfssPage.title = 88140; // "Settings";
            pProfssPage.hWnd = m_pSettingsPage.Handle.ToInt32();
            pagesSettingsRet.Add(pProfssPage);
        }

        public void GetUserTorsorsPage(RulePage pageRet)
        {
            // Same situation test as GetUserPages, but the handle goes into the page object the
            // host passed in.
            computeJointSituation();
            if (!m_bColumnFlange_BeamSituation)
            {
                m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            }
            else
            {
                m_SimpleTorsorsPage = new SimpleTorsorsDlg(true);
            }
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
        }

		public eJointStatus ImportJoint()
		{
			return eJointStatus.AST_JOINT_NOT_CHECKED;
		}

		/// <summary>
		/// Runs only for exactly two input objects, main beam first and secondary beam second. Any
		/// other count returns not-checked without writing a report.
		/// </summary>
		public eJointStatus CheckJoint()
		{
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            
            //Check beams number
            if(m_joint.InputObjects.Count != 2)
                return eStatus;

            // Chooses the path: beam-to-beam checks when no bolt row lies outside the secondary
            // beam depth, and column-flange checks when one does and the main beam is not rotated.
            computeJointSituation();

            if (!m_bColumnFlange_BeamSituation)
            {
                eStatus = checkJoint4Beam_BeamSituation();
            }
            else
            {
                eStatus = checkJoint4ColumnFlange_BeamSituation();
            }

            return eStatus;
		}

		/// <summary>
		/// Presizes in this order: choose a gauge type, load settings and efforts, seed bolt and
		/// plate values, then run the path-specific presize loop. Each step writes joint parameters
		/// that the next step reads back, so the order cannot be changed.
		/// </summary>
		public eJointStatus PresizeJoint()
		{
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            
            //Check beams number
            if(m_joint.InputObjects.Count != 2)
                return eStatus;

            //get gauge values

            bool bMainBeamIsColumn = false;
            // The main beam counts as a column when its mid-section X axis is parallel to global Z
            // within the 0.1 tolerance passed to IsParallelTo.
            Vector3d dir = new Vector3dClass();
            dir.Create(0,0,1);
            bMainBeamIsColumn = dir.IsParallelTo((Vector3d)((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.XAxis,0.1);

		    //get Gauge Type
            int nGaugeType = Utils.GetGaugeType4EndPlateJoints(bMainBeamIsColumn);
            bool bVerify = true;
            // Tries the gauge type returned by Utils and, if verifySituation4Presize rejects it,
            // the next type, stopping after type 1. Starting at 0 can try types 0 and 1, while
            // starting at 1 tries only 1. The values of the last type tried stay in the joint
            // parameters even when none passes.
            do
            {
                setGaugeValues(nGaugeType, bMainBeamIsColumn);
                bVerify = verifySituation4Presize(bMainBeamIsColumn);
                nGaugeType++;
            }
            while(bVerify==false && nGaugeType<=1);
            
            
            //dialog parameters
            bool bShowLoadCaseName;
            // Passing false makes presize take the plate material from C300_Material and compute
            // the plate width, instead of reading the grayed values of a modelled plate.
            setDefaultValues(false, out bShowLoadCaseName);

            //bolt pattern
            RectangularBoltPattern BoltPattern;
            // Seeds the diameter, bolt count and layout from the presize table, then builds the
            // first bolt pattern and the plate height from them.
            SetPresizeValues(out BoltPattern);

            // Recomputed because SetPresizeValues rewrote the layout parameters that decide the
            // bolt-flange distance.
            computeJointSituation();
            
            if (!m_bColumnFlange_BeamSituation)
            {
                eStatus = presizeJoint4Beam_BeamSituation(BoltPattern, bShowLoadCaseName);
            }
            else
            {
                eStatus = presizeJoint4ColumnFlange_BeamSituation(BoltPattern, bShowLoadCaseName);
            }

            return eStatus;
		}

        /// <summary>
        /// Shows the parameters dialog modally, with bReadOnly passed straight through.
        /// </summary>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            SingleSideEndPlateParametersDlg dlg = new SingleSideEndPlateParametersDlg();
            dlg.setJoint(this, bReadOnly);
            dlg.ShowDialog();
        }
        #endregion

        #region INodeStressAppAutoConnection Members

        public int RecalculateSimpleMaxTorsor
        {
            set
            {
                m_nRecalculateSimpleMaxTorsor = value;
            }
            get
            {
                return m_nRecalculateSimpleMaxTorsor;
            }
        }
        #endregion

        #region Private Methods
        #region Properties
        /// <summary>
        /// Null until setInputBeamData creates the formatter, so load-case chapter titles can only
        /// be formatted after that call.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        #endregion

        /// <summary>
        /// Builds the rectangular bolt pattern from joint parameters. Vertical row distances come
        /// from three bolt groups, column distances are laid symmetrically about the centre
        /// distance, and hole sizes are set per connected part. It needs m_dfBoltDiameter,
        /// m_dfHoleTolerance and m_SecBeamProfileData already set, which setDefaultValues and
        /// SetPresizeValues provide, so it must not run before them.
        /// </summary>
        private void getBoltPattern(out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows)
        {
            double dfBoltDiameter = m_dfBoltDiameter;
            // Defaults for missing parameters come from the configured default diameter, not the
            // current one. Edge and spacing defaults are the configured multipliers times it,
            // rounded up to 5. For example, a default diameter of 20 with multipliers 1.5 and 3
            // gives an edge of 30 and a spacing of 60.
            double dfDefBoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            double dfDefEdgeDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * dfDefBoltDiameter, 5.0);
            double dfDefIntermedDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles") * dfDefBoltDiameter, 5.0);
            int nBoltsOnGaugeLines = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLines", 1);
            double dfCenterDistBtwCols = (double)Utils.getJointParameter(m_joint, "CenterDistance", 75.0);
            // With bolts on gauge lines, the centre distance comes from the main beam's gauge
            // lines, and the CenterDistance parameter read above is replaced.
            if (nBoltsOnGaugeLines ==1)
            {
                Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dfCenterDistBtwCols, false);
            }
            // Columns always come in pairs, one set per side, so NoBoltsPerSide 2 gives 4 columns.
            int nNumberOfCols = 2 * (int)Utils.getJointParameter(m_joint, "NoBoltsPerSide", 1);
            double dfIntermedDistBtwCols = (double)Utils.getJointParameter(m_joint, "IntermedDist", dfDefIntermedDistance);
            double dfStartLvl1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", dfDefEdgeDistance);
            double dfStartLvl2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", dfDefEdgeDistance);
            int nHorizLayout = (int)Utils.getJointParameter(m_joint, "HorizLayout", 2);
            double dfPlateWidth = (double)Utils.getJointParameter(m_joint, "Width", 100.0);
            // HorizLayout 0 measures from the plate width, so both side edges become half the
            // overhang of the plate beyond the secondary beam width W. A width of 200 with W 150
            // gives 25 on each side.
            if (nHorizLayout == 0)
            {
                dfStartLvl1 = (dfPlateWidth- m_SecBeamProfileData.W)/2.0;
                dfStartLvl2 = (dfPlateWidth- m_SecBeamProfileData.W)/2.0;
            }
            // VertLayout 1 places the first row at LayoutDist. Other layouts start at the lead
            // distance of the first non-empty group. PlateHeightBy later decides whether the rows
            // are stored from the top or from the bottom.
            int nVerticalLayout = (int)Utils.getJointParameter(m_joint, "VertLayout", 0);
            double dfVerticalLayout = (double)Utils.getJointParameter(m_joint, "LayoutDist", -30.0);
            int nMaximumPlateHeightBy = (int)Utils.getJointParameter(m_joint, "PlateHeightBy", 0);
            double dfMaximum = (double)Utils.getJointParameter(m_joint, "PlateHeight", 100.0);

            int nNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", 2); //g1 is the nearest group from the system top
            int nNoBoltsGr2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr2", 0);
            int nNoBoltsGr3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr3", 0);
            double dfEdgeDistance = (double)Utils.getJointParameter(m_joint, "EdgeDistance", dfDefEdgeDistance);
            double dfDist2FirstGr = (double)Utils.getJointParameter(m_joint, "Dist2FirstGr", 30.0);
            double dfDist2SecGr = (double)Utils.getJointParameter(m_joint, "Dist2SecGr", 30.0);
            double dfSpacingGr1 = (double)Utils.getJointParameter(m_joint, "SpacingGr1", 2 * dfDefIntermedDistance);
            double dfSpacingGr2 = (double)Utils.getJointParameter(m_joint, "SpacingGr2", dfDefIntermedDistance);
            double dfSpacingGr3 = (double)Utils.getJointParameter(m_joint, "SpacingGr3", dfDefIntermedDistance);
            double dfEndDistance = (double)Utils.getJointParameter(m_joint, "EndDistance", dfDefEdgeDistance);
            double dfOffsetFromCenter = (double)Utils.getJointParameter(m_joint, "OffsetFromCenter", 0.0);

            // The row count is the total of the three groups, and the column count is the even
            // number computed above.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNoBoltsGr1 + nNoBoltsGr2 + nNoBoltsGr3, 
                            nNumberOfCols, dfBoltDiameter, //it's ok nNumberOfCols , the actual no of cols is computed in the constructor
                            2, true, false); 

            // iRow counts the entries written to dfVertDist. iCol starts at 1 because slot 0 of
            // IntermedDistCols is kept for the left edge, which is written last.
            int iRow = 0;
            int iCol = 1;

            // Holds up to 50 entries: one per row plus the lead distance and the end distance.
            double[] dfVertDist = new double[50]; //temporary array with the vertical distances
            // First entry: EdgeDistance when group 1 has bolts, otherwise the gap before group 2,
            // otherwise the gap before group 3.
            if (nVerticalLayout != 1)
            {
                if (nNoBoltsGr1 != 0)
                {
                    dfVertDist[iRow++] = dfEdgeDistance;
                }
                else if (nNoBoltsGr2 != 0)
                {
                    dfVertDist[iRow++] = dfDist2FirstGr;
                }
                else
                {
                    dfVertDist[iRow++] = dfDist2SecGr;
                }
            }
            else
            {
                dfVertDist[iRow++] = dfVerticalLayout;
            }

            int i;
            // Each group then adds n-1 spacings between its rows, and a group gap is inserted only
            // when a preceding group has bolts. For example, groups of 3, 2 and 0 give Edge, S1,
            // S1, Dist2FirstGr, S2 and EndDistance: six entries.
            for (i = 1; i < nNoBoltsGr1; i++)
            {
                dfVertDist[iRow++] = dfSpacingGr1;
            }

            if (nNoBoltsGr2 != 0 && nNoBoltsGr1 != 0)
            {
                dfVertDist[iRow++] = dfDist2FirstGr;
            }

            for (i = 1; i < nNoBoltsGr2; i++)
            {
                dfVertDist[iRow++] = dfSpacingGr2;
            }

            if (nNoBoltsGr3 != 0)
            {
                if (nNoBoltsGr1 != 0 || nNoBoltsGr2 != 0)
                {
                    dfVertDist[iRow++] = dfDist2SecGr;
                }
            }

            for (i = 1; i < nNoBoltsGr3; i++)
            {
                dfVertDist[iRow++] = dfSpacingGr3;

            }

            // The end distance below the last row closes the list.
            dfVertDist[iRow++] = dfEndDistance;
                                     
            // A one-slot row array cannot hold each distance, so it receives their sum, which is
            // the full plate height along the rows.
            if (BoltPattern.IntermedDistRows.Length == 1)
            {
                for (i = 0; i < iRow; i++)
                {
                    BoltPattern.IntermedDistRows[0] += dfVertDist[i];
                }
            }
            else
            {
                // PlateHeightBy 0 or 2 keeps the top-down order. Other values store the list
                // reversed, so slot 0 holds the end distance and the distances read from the
                // bottom up.
                if (nMaximumPlateHeightBy == 0 || nMaximumPlateHeightBy == 2)
                {
                    for (i = 0; i < iRow; i++)
                    {
                        BoltPattern.IntermedDistRows[i] = dfVertDist[i];
                    }
                }
                else
                {
                    for (i = iRow-1; i >=0; i--)
                    {
                        BoltPattern.IntermedDistRows[iRow-1-i] = dfVertDist[i];
                    }
                }
            }

            // Column distances are the per-side spacings, then the centre distance between the two
            // sides, then the mirrored spacings. NoBoltsPerSide 2 with spacing 70 and centre 100
            // fills slots 1 to 3 with 70, 100 and 70.
            for (i = 1; i < nNumberOfCols / 2; i++)
            {
                BoltPattern.IntermedDistCols[iCol++] = dfIntermedDistBtwCols;
            }
            BoltPattern.IntermedDistCols[iCol++] = dfCenterDistBtwCols;
            for (i = 1; i < nNumberOfCols / 2; i++)
            {
                BoltPattern.IntermedDistCols[iCol++] = dfIntermedDistBtwCols;
            }

            //sum of distances between columns
            double dfTotal = 0.0D;
            // dfTotal is the span from the outermost left column to the outermost right one: 240
            // in the example above.
            for (i = 1; i < iCol; i++)
            {
                dfTotal = dfTotal + BoltPattern.IntermedDistCols[i];
            }

            // HorizLayout 2 uses EdgeDist1 and EdgeDist2 as given. Slot 0 is the left edge, and
            // the slot after the last spacing is the right edge.
            if (2 == nHorizLayout)
            {                                                
                BoltPattern.IntermedDistCols[iCol++] = dfStartLvl2;
                BoltPattern.IntermedDistCols[0] = dfStartLvl1;
            }
            else
            {
                
                // Layout 0 centres the bolt span on the plate width and shifts it by
                // OffsetFromCenter. A width of 300, a span of 240 and an offset of 10 give 20 in
                // the right slot and 40 in slot 0.
                if (nHorizLayout == 0)//distance from main beam
                {
                    BoltPattern.IntermedDistCols[iCol++] = (dfPlateWidth - dfTotal)/2 - dfOffsetFromCenter;
                    BoltPattern.IntermedDistCols[0] = (dfPlateWidth - dfTotal)/2 + dfOffsetFromCenter;
                }
                else//distace from secondary beam
                {
                    // Layout 1 centres the span in the same way on the secondary beam width plus
                    // both edge distances.
                    BoltPattern.IntermedDistCols[iCol++] = (m_SecBeamProfileData.W + dfStartLvl1 + dfStartLvl2 - dfTotal)/2 - dfOffsetFromCenter;
                    BoltPattern.IntermedDistCols[0] = (m_SecBeamProfileData.W + dfStartLvl1 + dfStartLvl2 - dfTotal)/2 + dfOffsetFromCenter;
                }
            }                                    

            //bolts holes
            int nSlottedPart = (int)Utils.getJointParameter(m_joint, "SlottedPart", 0);
            // SlottedPart 1 slots hole index 0 only, 2 slots index 1 only, 3 slots both, and 0
            // slots neither.
            int nSlottedDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", 0);
            double dfSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", 0.0);
            double dfSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", 2 * dfDefBoltDiameter);
            for (int k = 0; k < 2; k++)
            {
                if (k == 0 && (1 == nSlottedPart || 3 == nSlottedPart) ||
                    k == 1 && (2== nSlottedPart || 3 == nSlottedPart))
                {
                    // SlotDirection 0 lengthens the hole horizontally and shifts it sideways by
                    // SlotOffset. Any other value lengthens and shifts it vertically. The short
                    // side is always the diameter plus tolerance: 22 for a 20 bolt with tolerance
                    // 2.
                    if (nSlottedDirection == 0) //horizontal
                    {
                        BoltPattern.Hole.HorizLength[k] = dfSlotLength;
                        BoltPattern.Hole.VertLength[k] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.HorizOffset[k] = dfSlotOffset;
                        BoltPattern.Hole.VertOffset[k] = 0.0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[k] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[k] = dfSlotLength;
                        BoltPattern.Hole.HorizOffset[k] = 0.0;
                        BoltPattern.Hole.VertOffset[k] = dfSlotOffset;
                    }                                                            
                }
                else
                {
                    // Round holes get the diameter plus tolerance in both directions and no
                    // offset.
                    BoltPattern.Hole.HorizLength[k] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.VertLength[k] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.HorizOffset[k] = 0.0;
                    BoltPattern.Hole.VertOffset[k] = 0.0;
                }
            }
        }

        /// <summary>
        /// Derives the web and flange weld lengths between the secondary beam end and the plate. It
        /// uses the plate height, the plate's offset from the upper flange, the profile and the
        /// cope sizes. Results go to m_dfWeldLengthOnWeb and m_dfWeldLengthOnFlange, and the web
        /// value is doubled at the end for both faces. Because it calls computePlateHeight4Presize,
        /// it replaces m_dfPlateHeight with the layout-based height on the check path as well.
        /// </summary>
        private void getWeldLengths4Presize()
        {
            m_dfWeldLengthOnFlange = 0.0;
            m_dfWeldLengthOnWeb = 0.0;
            double dfPlTopFromUpperFlange = 0.0;

            // Signed offset of the plate top from the upper flange, filled by Utils. Its sign and
            // size choose between the two main branches below.
            Utils.getDistPlFromUpperFl_SSEndPLate(m_joint, (IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], ref dfPlTopFromUpperFlange);
            
            computePlateHeight4Presize();
            IBeam secBeam = (IBeam)m_joint.InputObjects[1];
            // Values are read by profile key: dfTopBottomFlangeWidth holds the flange width and
            // dfMiddleFlangeWidth the flange thickness.
            double dfTopBottomFlangeWidth = secBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
            double dfMiddleFlangeWidth = secBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
            double dfSecBeamHeigth = secBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_H);
            double dfWebThickness = secBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);

            string beamType = Utils.getBeamType(secBeam);
            // For T profiles only, this flag decides which flange end the weld formulas treat as
            // the top. Other profile types keep true.
            bool bPlateIsOnWebFace = true;

            // Intersects the physical body with a line along the section's Z axis through its mid
            // origin. If the first point after sorting upward is the same point, within 1e-6, as
            // the first point after sorting along Z, bPlateIsOnWebFace becomes false.
            if (beamType == "T")
            {
                Vector3d vertical = new Vector3dClass();
                vertical.Create(0,0,1);
                IVector3d startToEndBm = secBeam.PhysicalCSMid.ZAxis;//+Z parallel to the web
                try
                {
                    IAstModeler Modeller = secBeam.getAstModeler(eBodyContext.AST_BODY_CONTEXT_PHYSICAL_BODY);
                    IPoint3d ptMid = secBeam.PhysicalCSMid.Origin;
                    Line3d line = new Line3dClass();
                    line.CreateFromVectorAndPoint((Point3d)ptMid, (Vector3d)startToEndBm);
                    IPoint3dArray ptArr = Modeller.intersectWithLine((ILine3d)line);
                    Utils.SortPoints(ref ptArr, (IVector3d)vertical);
                    if (ptArr.Count > 0)
                    {
                        IPoint3d ptFirst = ptArr[0];
                        Utils.SortPoints(ref ptArr, startToEndBm);
                        IPoint3d ptLast = ptArr[0];
                        if (ptFirst.DistanceTo(ptLast) < 0.000001)
                        {
                            bPlateIsOnWebFace = false;
                        }
                    }
                }
                catch (Exception)
                {
                    // If the body intersection throws, the flag is decided instead by whether Z
                    // makes more than a right angle with global Z.
                    if(startToEndBm.GetAngle((IVector3d)vertical)>Math.PI/2)
                    {
                        bPlateIsOnWebFace = false;
                    }
                }
            }
            // Rolled I, U, T and C shapes use the formulas below. Any other profile falls to the
            // section-polygon perimeter.
            if (beamType == "I" || beamType == "U" ||  beamType == "T" || beamType == "C")
            {
                // This branch covers a plate top above the upper flange (negative offset) or
                // within the flange thickness. An offset of exactly 0, or of at least one flange
                // thickness, goes to the else branch.
                if(dfPlTopFromUpperFlange<0.0 || dfPlTopFromUpperFlange>0.0 && dfPlTopFromUpperFlange<dfMiddleFlangeWidth)
                {
                    // If the plate reaches beyond the beam's bottom, the web weld spans the clear
                    // web height less any cope depth, and each uncoped flange adds a flange weld.
                    if (m_dfPlateHeight > dfSecBeamHeigth - dfMiddleFlangeWidth + Math.Abs(dfPlTopFromUpperFlange))
                    {
                        if (beamType != "T")
                        {
                            // The clear web height is H - 2 tf for two-flange shapes and H - tf
                            // for T shapes.
                            m_dfWeldLengthOnWeb = m_dfWeldLengthOnWeb + (dfSecBeamHeigth - 2*dfMiddleFlangeWidth);
                        }
                        else
                        {
                            m_dfWeldLengthOnWeb = m_dfWeldLengthOnWeb + (dfSecBeamHeigth - dfMiddleFlangeWidth);
                        }

                        // A top cope removes its depth beyond the flange thickness from the web
                        // weld. Without one, the top flange adds 2 b - tw + 2 tf of flange weld: b
                        // 150, tw 7 and tf 10 give 313.
                        if (m_dfTopCopeDepth>0 && m_dfTopCopeLength >0)
                        {
                            if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace != false))//all but angels with z axis perp to web
                            {
                                m_dfWeldLengthOnWeb =  m_dfWeldLengthOnWeb - (m_dfTopCopeDepth - dfMiddleFlangeWidth);
                            }
                            else// angels with z axis perp to web
                            {
                                m_dfWeldLengthOnWeb =  m_dfWeldLengthOnWeb - (m_dfTopCopeDepth);
                            }
                        }
                        else
                        {
                            if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace != false))//all but angels with z axis perp to web
                            {
                                m_dfWeldLengthOnFlange = m_dfWeldLengthOnFlange + ( 2 * dfTopBottomFlangeWidth - dfWebThickness + 2 * dfMiddleFlangeWidth);
                            }
                        }

                        // The bottom end follows the same rule, but for T profiles the face flag
                        // is tested the other way round, so only one end of a T gets the flange
                        // term.
                        if (m_dfBottomCopeDepth >0 && m_dfBottomCopeLength >0)
                        {
                            if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace == false))//all but angels with z axis perp to web
                            {
                                m_dfWeldLengthOnWeb =  m_dfWeldLengthOnWeb - (m_dfBottomCopeDepth - dfMiddleFlangeWidth);
                            }
                            else//angels with z axis perp to web
                            {
                                m_dfWeldLengthOnWeb =  m_dfWeldLengthOnWeb - (m_dfBottomCopeDepth);
                            }
                        }
                        else
                        {
                            if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace == false))//all but angels with z axis perp to web
                            {
                                m_dfWeldLengthOnFlange = m_dfWeldLengthOnFlange + ( 2 * dfTopBottomFlangeWidth - dfWebThickness + 2 * dfMiddleFlangeWidth);
                            }
                        }
                    }
                    else // m_dfPlateHeight <= dfSecBeamHeigth - dfMiddleFlangeWidth + Math.Abs(dfPlTopFromUpperFlange)
                    {
                        // If the plate ends within the web, the web weld is the plate height less
                        // the offset and, except for a T with the flag false, the flange
                        // thickness.
                        if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace != false))//all but angels with z axis perp to web
                        {
                            m_dfWeldLengthOnWeb = m_dfWeldLengthOnWeb + (m_dfPlateHeight - Math.Abs(dfPlTopFromUpperFlange) - dfMiddleFlangeWidth);
                        }
                        else//angels with z axis perp to web
                        {
                            m_dfWeldLengthOnWeb = m_dfWeldLengthOnWeb + (m_dfPlateHeight - Math.Abs(dfPlTopFromUpperFlange));
                        }

                        // Same top-cope deduction and flange addition as in the taller-plate
                        // branch.
                        if (m_dfTopCopeDepth>0 && m_dfTopCopeLength >0)//beam is coped
                        {
                            if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace != false))//all but angels with z axis perp to web
                            {
                                m_dfWeldLengthOnWeb =  m_dfWeldLengthOnWeb - (m_dfTopCopeDepth - dfMiddleFlangeWidth);
                            }
                            else//angels with z axis perp to web
                            {
                                m_dfWeldLengthOnWeb =  m_dfWeldLengthOnWeb - (m_dfTopCopeDepth);
                            }

                        }
                        else//beam is not coped
                        {
                            if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace != false))//all but angels with z axis perp to web
                            {
                                m_dfWeldLengthOnFlange = m_dfWeldLengthOnFlange + (2 * dfTopBottomFlangeWidth - dfWebThickness + 2 * dfMiddleFlangeWidth);
                            }
                        }

                        // With a bottom cope, the web weld cannot exceed the height left between
                        // both copes: 300 - 50 - 40 leaves 210.
                        if (m_dfBottomCopeDepth >0 && m_dfBottomCopeLength >0)//beam is coped
                        {
                            double dfPossibleRemainedValue = dfSecBeamHeigth - m_dfTopCopeDepth - m_dfBottomCopeDepth;
                            if (m_dfWeldLengthOnWeb>dfPossibleRemainedValue)
                            {
                                m_dfWeldLengthOnWeb = dfPossibleRemainedValue;
                            }
                        }

                        //beam is not coped - nothing to do
                    }
                }
                else//if(dfPlTopFromUpperFlange<0.0 || dfPlTopFromUpperFlange>0.0 && dfPlTopFromUpperFlange<dfMiddleFlangeWidth)
                {
                    // Plate top at or below the flange: the available height is H less the offset
                    // and, except for a T with the flag false, the flange thickness.
                    double dfPossibleRemainedValue = 0.0;

                    if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace != false))//all but angels with z axis perp to web
                    {
                        dfPossibleRemainedValue = dfPossibleRemainedValue + dfSecBeamHeigth - dfPlTopFromUpperFlange - dfMiddleFlangeWidth;
                    }
                    else//angels with z axis perp to web
                    {
                        dfPossibleRemainedValue = dfPossibleRemainedValue + dfSecBeamHeigth - dfPlTopFromUpperFlange;
                    }


                    if (m_dfPlateHeight <= dfPossibleRemainedValue)
                    {
                        m_dfWeldLengthOnWeb = m_dfPlateHeight;

                        // A top cope deeper than the offset cuts the excess depth off the web
                        // weld.
                        if (m_dfTopCopeDepth >0 && m_dfTopCopeLength >0 && m_dfTopCopeDepth > dfPlTopFromUpperFlange)
                        {
                            m_dfWeldLengthOnWeb = m_dfWeldLengthOnWeb - (m_dfTopCopeDepth - dfPlTopFromUpperFlange);
                        }

                        // A bottom cope caps the web weld at the height left between the copes;
                        // without one, the bottom flange adds its weld.
                        if (m_dfBottomCopeDepth >0 && m_dfBottomCopeLength >0)
                        {
                            dfPossibleRemainedValue = dfSecBeamHeigth - m_dfTopCopeDepth - m_dfBottomCopeDepth;

                            if (m_dfWeldLengthOnWeb>dfPossibleRemainedValue)
                            {
                                m_dfWeldLengthOnWeb = dfPossibleRemainedValue;
                            }
                        }
                        else
                        {
                            if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace == false))//angels with z axis perp to web
                            {
                                m_dfWeldLengthOnFlange = m_dfWeldLengthOnFlange + ( 2 * dfTopBottomFlangeWidth - dfWebThickness + 2 * dfMiddleFlangeWidth);
                            }
                        }
                    }
                    else// m_dfPlateHeight > dfPossibleRemainedValue
                    {
                        // A plate taller than the available height gets a web weld capped at that
                        // height, with the same cope and flange adjustments.
                        m_dfWeldLengthOnWeb = m_dfWeldLengthOnWeb + dfPossibleRemainedValue;

                        if (m_dfTopCopeDepth >0 && m_dfTopCopeLength >0 && m_dfTopCopeDepth > dfPlTopFromUpperFlange)
                        {
                            m_dfWeldLengthOnWeb = m_dfWeldLengthOnWeb - (m_dfTopCopeDepth - dfPlTopFromUpperFlange);
                        }

                        if (m_dfBottomCopeDepth >0 && m_dfBottomCopeLength >0)
                        {
                            dfPossibleRemainedValue = dfSecBeamHeigth - m_dfTopCopeDepth - m_dfBottomCopeDepth;

                            if (m_dfWeldLengthOnWeb>dfPossibleRemainedValue)
                            {
                                m_dfWeldLengthOnWeb = dfPossibleRemainedValue;
                            }
                        }
                        else
                        {
                            if (beamType != "T" || (beamType == "T" && bPlateIsOnWebFace == false))//angels with z axis perp to web
                            {
                                m_dfWeldLengthOnFlange = m_dfWeldLengthOnFlange + ( 2 * dfTopBottomFlangeWidth - dfWebThickness + 2 * dfMiddleFlangeWidth);
                            }
                        }
                    }
                }

                // Welds run on both faces of the web.
                m_dfWeldLengthOnWeb = m_dfWeldLengthOnWeb * 2;

                // In the column-flange situation, the flange weld is one flange perimeter term,
                // replacing whatever was summed above.
                if (m_bColumnFlange_BeamSituation)
                {
                    m_dfWeldLengthOnFlange = ( 2 * dfTopBottomFlangeWidth - dfWebThickness + 2 * dfMiddleFlangeWidth);
                }
            }
            else //special profile
            {
                // For other profiles, the outer section polygon is moved into the material and
                // end-point frames, and its perimeter becomes the web weld. The flange weld stays
                // 0.
                IProfType pProfile = secBeam.getProfType();
                IAugPolygon3d pPolygon = pProfile.getOuterAugPolygon(false, Utils.Epsilon, false, false);
                IMatrix3d pMaterial2TipCS = secBeam.getMatSysAsXY2Sys();
                ICS3d StartPhysicalCS = secBeam.get_PhysicalCSAt(eBeamEnd.AST_STRAIGHT_BEAM_POINT_END);
                
                IMatrix3d pMat = StartPhysicalCS.Matrix3d;

                pPolygon.TransformBy(pMaterial2TipCS);
                pPolygon.TransformBy(pMat);

                 m_dfWeldLengthOnWeb = pPolygon.Perimeter;
            }
        }

        /// <summary>
        /// Measures the actual copes of the secondary beam from the modelled body. A line across
        /// the section meets the bottom-web and bottom-flange bodies, and the gaps between their
        /// first and between their last hits give the top and bottom cope depths. Lines along the
        /// beam from the flange hits to the web body give the cope lengths. Fields stay unchanged
        /// when an intersection returns no points. Exceptions from the modeller are caught by
        /// checkJoint4Beam_BeamSituation, which then uses computeCopeData4Presize.
        /// </summary>
        private void computeCopeData()
        {
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam secBeam = (IBeam)m_joint.InputObjects[1];

            // The secondary beam bodies are queried per context, and bottomFlangeModeller ends up
            // holding the bottom-flange body used for the flange hits.
            IAstModeler bottomWebModeller = secBeam.getAstModeler(eBodyContext.AST_BODY_CONTEXT_BOTTOM_WEB);
            IAstModeler bottomFlangeModeller = bottomWebModeller;
            bottomFlangeModeller = secBeam.getAstModeler(eBodyContext.AST_BODY_CONTEXT_BOTTOM_FLANGE);

            ICS3d csOuter = null;
            ICS3d csInner = null;
            eBeamEnd eStart = default(eBeamEnd);
            eBeamEnd eEnd = default(eBeamEnd);

            plane FirstBeamStartPlane = new planeClass();
            plane FirstBeamEndPlane = new planeClass();
            plane FirstSecBeamStartPlane = new planeClass();

            IVector3d topDirOfsecBm = secBeam.PhysicalCSStart.XAxis;
            IVector3d topDirMainBm = secBeam.PhysicalCSStart.XAxis;
            IVector3d topDirOfsecBmOtherEnd = secBeam.PhysicalCSStart.XAxis;
            ICS3d secEndCS = secBeam.PhysicalCSStart;

            // Finds which end of the secondary beam is cut against the main beam. A shortening
            // feature counts only when its end matches eEnd.
            secBeam.getCutOuterCS(true, mainBeam, ref csOuter, ref csInner, ref eStart, ref eEnd, true);

            int i = 0;
            // A shortening at that end supplies the normal and the end frame used for the
            // reference plane.
            for (i = 0; i < secBeam.getFeatures().Count; i++)
            {
                if (secBeam.getFeatures()[i].Type == eFeatureType.FeatureType_BeamShortening)
                {
                    eBeamEnd eEndB = ((IBeamShortening)secBeam.getFeatures()[i]).BeamEnd;
                    if (eEndB == eEnd)
                    {
                        topDirMainBm = ((IBeamShortening)secBeam.getFeatures()[i]).Normal;
                        secEndCS = ((IBeamShortening)secBeam.getFeatures()[i]).cs;
                    }
                }
            }

            // At the end point the direction is reversed, so it faces the same way relative to the
            // main beam at either end.
            if (eEnd == eBeamEnd.AST_STRAIGHT_BEAM_POINT_END)
            {
                topDirOfsecBm.Multiply(-1.0);
                topDirOfsecBmOtherEnd.Multiply(-1.0);
            }

            IPoint3d PlanePoint;
            // The reference plane passes through the end frame origin, shifted by a thousandth of
            // the top direction taken with reversed sign, and uses the shortening normal when
            // there is one.
            PlanePoint = secEndCS.Origin;
            IVector3d NormalFromMainBeam;
            NormalFromMainBeam = topDirOfsecBm;
            NormalFromMainBeam.Multiply(-1.0 / 1000.0);
            PlanePoint.Add(NormalFromMainBeam);
            FirstBeamStartPlane.CreateFromPointAndNormal((Point3d)PlanePoint, (Vector3d)topDirMainBm);
            // Two more planes pass through the main beam's mid origin: one normal to its X axis,
            // used to flatten the depth vectors, and one normal to its Z axis, used to flatten the
            // length vectors and the section direction.
            FirstBeamEndPlane.CreateFromPointAndNormal((Point3d)mainBeam.PhysicalCSMid.Origin, (Vector3d)mainBeam.PhysicalCSMid.XAxis);
            FirstSecBeamStartPlane.CreateFromPointAndNormal((Point3d)mainBeam.PhysicalCSMid.Origin, (Vector3d)mainBeam.PhysicalCSMid.ZAxis);

            IPoint3d secBsOrigin = mainBeam.PhysicalCSMid.Origin;
            string beamType=Utils.getBeamType(mainBeam);
            IVector3d vSectionNormDir = default(IVector3d);
            // For W, C and U main beams, the origin moves to the minimum-bending reference axis
            // before being projected onto the reference plane.
            if (beamType == "W" || beamType == "C" || beamType == "U")
            {
                mainBeam.getRefAxisWCS(eProfRefAxis.AD_PROF_REF_AXIS_MIN_BENDING, ref secBsOrigin, ref vSectionNormDir);
            }
            secBsOrigin.Project((IPlane)FirstBeamStartPlane, topDirOfsecBm);

            Line3d Line = new Line3dClass();
            Line3d Line1 = new Line3dClass();

            // The direction across the section is the secondary beam's Z axis projected onto the
            // plane normal to the main beam's Z axis.
            NormalFromMainBeam = secBeam.PhysicalCSMid.ZAxis;
            NormalFromMainBeam.Project((IPlane)FirstSecBeamStartPlane);

            Line.CreateFromVectorAndPoint((Point3d)secBsOrigin, (Vector3d)NormalFromMainBeam);
            Line1.CreateFromVectorAndPoint((Point3d)secBeam.PhysicalCSMid.Origin, (Vector3d)NormalFromMainBeam);

            // The flange line runs through the secondary beam's mid origin and the web line
            // through the projected main-beam point. The flange hits are then projected onto the
            // reference plane along the top direction.
            IPoint3dArray ptsIntersWithBm2 = bottomFlangeModeller.intersectWithLine((ILine3d)Line1);
            IPoint3dArray ptsIntersWithBm1 = bottomWebModeller.intersectWithLine((ILine3d)Line);

            int mm;

            for (mm = 0; mm < ptsIntersWithBm2.Count; mm++)
            {
                ptsIntersWithBm2[mm].Project((IPlane)FirstBeamStartPlane, topDirOfsecBm);
            }

            // Depths need hits on both bodies. m_dfSecBeamMinHeight is the span of the web hits.
            // After sorting along the section direction, the first-to-first and last-to-last
            // distances, flattened in the main beam's cross plane, give the top and bottom cope
            // depths.
            if (ptsIntersWithBm1.Count > 0 && ptsIntersWithBm2.Count > 0)
            {
                m_dfSecBeamMinHeight = ptsIntersWithBm1[0].DistanceTo(ptsIntersWithBm1[ptsIntersWithBm1.Count - 1]);
                Utils.SortPoints(ref ptsIntersWithBm1, NormalFromMainBeam);
                Utils.SortPoints(ref ptsIntersWithBm2, NormalFromMainBeam);

                NormalFromMainBeam = ptsIntersWithBm2[0].Subtract(ptsIntersWithBm1[0]);
                NormalFromMainBeam.Project((IPlane)FirstBeamEndPlane);//transporm in 2D
                m_dfTopCopeDepth = NormalFromMainBeam.Length;

                NormalFromMainBeam = ptsIntersWithBm2[ptsIntersWithBm2.Count - 1].Subtract(ptsIntersWithBm1[ptsIntersWithBm1.Count - 1]);
                NormalFromMainBeam.Project((IPlane)FirstBeamEndPlane);//transporm in 2D
                m_dfBottomCopeDepth = NormalFromMainBeam.Length;
            }

            // From the first and the last flange hit, a line along the beam meets the web body.
            // The distance to the first web hit after sorting along the top direction, flattened,
            // gives the cope length at that end.
            if (ptsIntersWithBm2.Count > 0)
            {
                Line.CreateFromVectorAndPoint((Point3d)ptsIntersWithBm2[0], (Vector3d)topDirOfsecBm);
                IPoint3dArray ptsIntersWithBm3 = bottomWebModeller.intersectWithLine((ILine3d)Line);
                if (ptsIntersWithBm3.Count > 0)
                {
                    Utils.SortPoints(ref ptsIntersWithBm3, topDirOfsecBm);
                    NormalFromMainBeam = ptsIntersWithBm3[0].Subtract(ptsIntersWithBm2[0]);
                    NormalFromMainBeam.Project((IPlane)FirstSecBeamStartPlane);
                    m_dfTopCopeLength = NormalFromMainBeam.Length;
                }

                Line.CreateFromVectorAndPoint((Point3d)ptsIntersWithBm2[ptsIntersWithBm2.Count - 1], (Vector3d)topDirOfsecBm);
                IPoint3dArray ptsIntersWithBm4 = bottomWebModeller.intersectWithLine((ILine3d)Line);
                if (ptsIntersWithBm4.Count > 0)
                {
                    Utils.SortPoints(ref ptsIntersWithBm4, topDirOfsecBm);
                    NormalFromMainBeam = ptsIntersWithBm4[0].Subtract(ptsIntersWithBm2[ptsIntersWithBm2.Count - 1]);
                    NormalFromMainBeam.Project((IPlane)FirstSecBeamStartPlane);
                    m_dfBottomCopeLength = NormalFromMainBeam.Length;
                }
            }

            // When the joint's TopDir4CopeIsSameAsZAxisBeam is 0, the top and bottom results are
            // swapped.
            if ((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam", 1)==0)
            {
                double dfTemp = m_dfBottomCopeLength;
                m_dfBottomCopeLength = m_dfTopCopeLength;
                m_dfTopCopeLength = dfTemp;

                dfTemp = m_dfBottomCopeDepth;
                m_dfBottomCopeDepth = m_dfTopCopeDepth;
                m_dfTopCopeDepth = dfTemp;
            }

            // Cached for later use without the plate thickness; checkCopedBeamWebStrength and
            // computeCopeData4Presize add the thickness themselves.
            m_dfPlateClearance =  (double)Utils.getJointParameter(m_joint, "PlateClearance", 0.0);
        }

        /// <summary>
        /// Loads the settings and efforts for one check or presize run. Configuration defaults are
        /// overridden by the joint's module data, then come the efforts, projected forces,
        /// materials, and plate, bolt and profile data. With bUsedForChecking, the plate data come
        /// from the modelled plate and the grayed parameters; otherwise from defaults and
        /// computePlateWidth4Presize. bShowLoadCaseName is true only for detailed cases, other than
        /// a single case whose name starts with SimpleMax.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            string sWeldElectrode;
            int nDefaultNAStandard;
            int nDefaultUFLType;
            int nDefaultMomentType;
            int nMomentType;

            // Configuration supplies the defaults, and each setting below is replaced by the
            // joint's stored value when one exists.
            Utils.getConfigurationData(out sWeldElectrode, out nDefaultNAStandard, out m_nDefaultUniformLoad, out nDefaultUFLType, out nDefaultMomentType,out m_nBoltCheckMethod);

            //dialog parameters
            int nNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nDefaultNAStandard);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
            int nUniformLoadType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nDefaultUFLType);
            sWeldElectrode = (string )Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sWeldElectrode);
            int nBoltThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
            nMomentType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", nDefaultMomentType);

            // The bolt check method read from configuration is replaced by 0 before any check
            // runs.
            m_nBoltCheckMethod = 0;

            int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", (int)Utils.getDefaultINT("C0_JointDesignReportFormat"));
            
            if (nBoltThreadCondition ==0)
            {
                m_BoltThreadCondition = eBoltThreadCondition.N;
            }
            else
            {
                m_BoltThreadCondition = eBoltThreadCondition.X;
            }

            if (nNAStandard ==0)
            {
                m_NAStandard = NAStandard.LRFD;
            }
            else
            {
                m_NAStandard = NAStandard.ASD;
            }

            if (nReportFormat ==0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
            }

            // Reset to metric before Utils.getDesignSystem may change it, so a value from an
            // earlier run is not kept.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);
            m_dfFEXX = Utils.getFEXXValue(sWeldElectrode);

            // Automatic mode defaults to 1 unless the joint uses detailed torsors, and the stored
            // AutomaticValues setting overrides either default.
            int nAutomatic = 1;
            if (m_joint.UseDetailedTorsors)
            {
                nAutomatic = 0;
            }

            nAutomatic = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nAutomatic);
            
            //end of dialog parameters

            //efforts
            Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out m_dfMPlastic, out m_dfMElastic);

            // Automatic mode builds one case with shear from VR or a TR value, moment from the
            // plastic or elastic value, and zero axial force. For example, DefaultUniformLoad 1
            // with UFLType 0 gives V = m_dfTRPlastic. The arrays are recreated with one element so
            // all loops run once.
            if (1 == nAutomatic)
            {//multiple load cases
                bShowLoadCaseName = false;
                m_dfV = new double[1];
                m_dfP = new double[1];
                m_dfM = new double[1];
                m_dfP_proj = new double[1];
                m_dfV_proj = new double[1];
                m_sCaseName = new string[1];

                if (m_nDefaultUniformLoad == 0)
                {
                    m_dfV[0] = m_dfVR;
                }
                else
                {
                    if (nUniformLoadType == 0)
                    {
                        m_dfV[0] = m_dfTRPlastic;
                    }
                    else
                    {
                        m_dfV[0] = m_dfTRElastic;
                    }
                }

                if (nMomentType == 0)
                {
                    m_dfM[0] = m_dfMPlastic;
                }
                else
                {
                    m_dfM[0] = m_dfMElastic;
                }
                
                m_dfP[0] = 0;
            }
            else
            {
                // Detailed mode takes every case from the module's loading cases, and the
                // projected arrays are sized to the number of case names returned.
                bShowLoadCaseName = true;
                //m_joint.LoadingCases has no data yet
                Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this),
                    m_joint.UseDetailedTorsors,
                    out m_dfM, out m_dfP, out m_dfV, out m_sCaseName, 1);
                m_dfP_proj = new double[m_sCaseName.Length];
                m_dfV_proj = new double[m_sCaseName.Length];

                // A single case named SimpleMax... is treated like the automatic case, and its
                // name is not printed.
                if (m_sCaseName.Length ==1 && m_sCaseName[0].StartsWith("SimpleMax"))
                {
                    bShowLoadCaseName = false;
                }
            }
            
            //everything is taken global Z and x

            //end of efforts

            //projected effocs
            double dfSNc, dfSdgl, dfSdgr, dfSgw;
            // Projects each case's axial force and shear onto the main beam, keeping only the
            // projected values. The moments are used unchanged.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                Utils.getCombinedForcesDataAtMain((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], null, m_dfP[i], m_dfV[i], 0.0,
                    0.0, out m_dfP_proj[i], out m_dfV_proj[i], out dfSdgl, out dfSdgr, out dfSgw, out dfSNc);
            }

            //end of projected efforts

            //materials
            m_MainBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_SecBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());

            if (bUsedForChecking)
            {
                // ASTMA36 is used when no created object has the Endplate role. Otherwise the
                // first matching object's material wins.
                string sMaterial = "ASTMA36";
                //pl material
                for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
                {
                    if (((IRole)m_joint.CreatedObjects[i].RoleObject).Name.ToString()== "Endplate")
                    {
                        sMaterial = ((IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        break;
                    }
                }
                m_PlateMaterial = new Material(sMaterial);

                // Check mode reads the plate size stored by the joint instead of computing it.
                m_dfPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeightGrayed", 200.0);
                m_dfPlateWidth = (double)Utils.getJointParameter(m_joint, "PlateWidthGrayed", 200.0);

            }
            else
            {
                // Presize uses the default plate material and computes the width from the layout
                // parameters. The height is left to computePlateHeight4Presize.
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
                //compute plate width
                computePlateWidth4Presize();
            }

            //end of materials

            //get joint params

            m_dfDefaultWeldThickness = (double)Utils.getDefaultDBL("C800_Thickness");
            // The tolerance and the current plate and bolt sizes come last. getBoltPattern depends
            // on them, so it must run after this method.
            m_dfHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            
            m_dfPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness"));
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            // Fills m_SecBeamProfileData from the secondary beam, replacing anything
            // verifySituation4Presize wrote.
            Utils.setProfileData((IBeam)m_joint.InputObjects[1], ref m_SecBeamProfileData);
            

            //end of joint params
        }

        /// <summary>
        /// Checks the bolts for one load case on the beam-to-beam path: geometric conditions first,
        /// then shear strength, then combined tension and shear when the projected axial force is
        /// tensile. Each step writes to the report. After a failure, later steps still run so the
        /// report is complete, but the status stays error. A pattern with no rows or no columns
        /// returns OK at once.
        /// </summary>
        private eJointStatus checkBolts4Beam_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            if (BoltPattern.nh == 0 || BoltPattern.nv == 0)
            {
                //beam without holes, no bolt pattern defined!
                return eJointStatus.AST_JOINT_OK;
            }

            eJointStatus eStatus;
            
            //material
            double[] dfFu = new double[2];
            // Thickness and Fu pairs: index 0 is the plate and index 1 the main beam face, whose
            // thickness depends on rotation.
            double[] dft = new double[2];
            dft[0] = m_dfPlateThickness;
            dft[1] =  getMainBeamFaceThickness();

            eStatus = eJointStatus.AST_JOINT_OK;
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_MainBeamMaterial.Fu;

            //bolts checking only - only for a few bolts                
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            BoltStrengthCheck boltsCheck = new BoltStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, 
                    m_DesignSystem, BoltPattern, dfFu, dft, true, 0.0);

            // Offsets stay zero while the conditions are verified. The main-beam offset is set
            // only before the strength checks.
            double dfOffsetBtwPlTopAndbmTop = getDistBtwPlateAndMainBeamTop();
            boltsCheck.BoltVerticalTopOffset[0] = 0.0;//plate 
            boltsCheck.BoltVerticalTopOffset[1] = 0.0;//main beam
            boltsCheck.ThreadCondition = m_BoltThreadCondition;
            boltsCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            boltsCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
            // STR 434006 - No number of bolts check.
            boltsCheck.VerfiyConditions = (false);

            // CHECK_OK maps to OK, and anything else maps to error.
            eStatus = (boltsCheck.VerifyConditions() == (int)(Constants.CHECK_OK))?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

            boltsCheck.BoltVerticalTopOffset[1] = dfOffsetBtwPlTopAndbmTop;

            // Zero or compressive projected axial force marks the check as shear only.
            if (m_dfP_proj[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
            {
                boltsCheck.OnlyShearForceExists = (true);
            }

            // When the conditions failed, the shear check still runs for the report, but its
            // result is ignored.
            if (eStatus == eJointStatus.AST_JOINT_OK)
            {
                eStatus = (boltsCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

            }
            else
            {
                boltsCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);
            }

            // A projected axial force above zero triggers the combined check, run the same way.
            if (m_dfP_proj[nTorsorsIndex] > 0.0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
            {
                if (eStatus == eJointStatus.AST_JOINT_OK)
                {
                    eStatus = (boltsCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex])==Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
                }
                else
                {
                    boltsCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                }
            }

            return eStatus;
        }

        /// <summary>
        /// Checks the end plate for one case against the projected shear. It uses the current plate
        /// thickness, height and width fields, and the secondary beam height (AD_PROF_H) as the
        /// last argument.
        /// </summary>
        private eJointStatus checkPlate4Beam_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            double dfBeamThickness = getMainBeamFaceThickness();
            IProfType profType = ((IBeam)m_joint.InputObjects[1]).getProfType();
            // These locals read the H, flange-thickness and root-radius keys, and only the H value
            // is passed to the check.
            double dfProfileWidth = profType.getGeometricalData(eProfCommonData.AD_PROF_H);
            double dfProfileWebWidth = profType.getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
            double dfProfileDepth = profType.getGeometricalData(eProfCommonData.AD_PROF_ROOT_RADIUS);
            //plate checking and crippling (web crippling)
            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            EndPlateStrengthCheck strengthCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard,
                    BoltPattern, m_DesignSystem, m_dfPlateThickness, dfBeamThickness, m_dfPlateHeight, m_dfPlateWidth,
                    m_PlateMaterial, dfProfileWidth);

            eStatus = (strengthCheck.Check(m_dfV_proj[nTorsorsIndex]) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            return eStatus;
        }
        
        /// <summary>
        /// Checks the secondary beam web at its copes for one case against the projected shear.
        /// TopCope1 or BottomCope1 above 1 clears that cope's stored data, which also changes weld
        /// lengths computed later. When neither end has a positive depth and a positive length, it
        /// returns OK without adding a chapter.
        /// </summary>
        private eJointStatus checkCopedBeamWebStrength(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            
            //coped beam web strength checking--only the radius is not checked
            string beamMaterial = m_SecBeamMaterial.MaterialName;
            
            // The clearance passed on includes the plate thickness: a clearance of 2 with a 10
            // plate gives 12.
            double dfClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance", 0.0);
            dfClearance = dfClearance + m_dfPlateThickness;
            double dfDepth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_H);
            double dfThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);

            int nTopCope1 = (int)Utils.getJointParameter(m_joint, "TopCope1", 0);
            int nBottomCope1 = (int)Utils.getJointParameter(m_joint, "BottomCope1", 0);
            if (nTopCope1 > 1)
            {
                m_dfTopCopeDepth = 0.0;
                m_dfTopCopeLength = 0.0;
            }

            if (nBottomCope1 > 1)
            {
                m_dfBottomCopeDepth = 0.0;
                m_dfBottomCopeLength = 0.0;
            }

            // The check is skipped only when both the top and the bottom cope are off, cleared, or
            // have a zero or negative depth or length.
            if (nTopCope1 > 1 ||	(m_dfTopCopeDepth < 0.0 || Utils.Equals(m_dfTopCopeDepth, 0.0)) ||
                (m_dfTopCopeLength < 0.0 || Utils.Equals(m_dfTopCopeLength, 0.0)))
            {
                if (nBottomCope1 > 1 || (m_dfBottomCopeDepth < 0.0 || Utils.Equals(m_dfBottomCopeDepth, 0.0)) || 
                    (m_dfBottomCopeLength < 0.0 || Utils.Equals(m_dfBottomCopeLength, 0.0)))
                {
                    return eJointStatus.AST_JOINT_OK;
                }
            }
            
            Report.AddChapter(Prompts.Instance["JCheck_CopedBeamWebStrengthChecking"]);
            CopedBeamWebStrengthCheck copedCheck = new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard,
                beamMaterial, dfClearance, m_dfTopCopeLength, m_dfBottomCopeLength, m_dfTopCopeDepth, m_dfBottomCopeDepth, dfDepth, dfThickness);
            // The net section modulus for the current cope depths is set before Check runs.
            copedCheck.Snet = Utils.getSectionModulus((IBeam)m_joint.InputObjects[1], m_dfTopCopeDepth, m_dfBottomCopeDepth);
            eStatus = (copedCheck.Check(m_dfV_proj[nTorsorsIndex]) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;	

            return eStatus;
        }

        /// <summary>
        /// Checks the plate-to-secondary-beam weld for one case on the beam-to-beam path. The web
        /// weld is the main length, and the flange weld is the additional length.
        /// </summary>
        private eJointStatus checkWeld4Beam_BeamSituation(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            
            //there are 2 objects
            double dfForcesWeight, dfWeldThickness, dfWeldThicknessAdditional;

            // Resultant of the raw axial force and shear: 30 and 40 give 50.
            dfForcesWeight = Math.Pow((m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex] + 
                                    m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]), 0.5);
            // The web weld size comes from Sec1Web and the flange weld size from Sec1FlTop, each
            // defaulting to C800_Thickness.
            dfWeldThickness = (double)Utils.getJointParameter(m_joint, "Sec1Web", m_dfDefaultWeldThickness);
            dfWeldThicknessAdditional = (double)Utils.getJointParameter(m_joint, "Sec1FlTop", m_dfDefaultWeldThickness);

            int nAdditionalObjects = 1;

            double[] dfFu = new double[2];
            double[] dft = new double[2];
            dft[0] = m_dfPlateThickness;
            // Index 0 is the plate and index 1 the secondary beam web.
            dft[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            WeldStrengthCheck weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard,
                        m_DesignSystem, m_dfWeldLengthOnWeb, dfWeldThickness, m_dfFEXX, nAdditionalObjects, dft, dfFu, true);
            weldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange;
            weldCheck.WeldThicknessAdditional = dfWeldThicknessAdditional;
            weldCheck.doCheckMaxWeldSize = false;
            weldCheck.StrengthCheck1Obj = true;
            eStatus = (weldCheck.Check(dfForcesWeight) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            return eStatus;
        }

        /// <summary>
        /// Runs the profile check with the secondary beam's flange width and flange thickness. Its
        /// result goes only into the report and does not change the joint status.
        /// </summary>
        private void checkSecondaryBeamProfile(JointDesignReport Report)
        {
            IProfType secProfType = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfProfileWidth = secProfType.getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
            double dfProfileDepth = secProfType.getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
            //section disarticulation for a UB fl width<4*ICamm and web h/t>60
            ProfileStrengthCheck check = new ProfileStrengthCheck(new UnitsManager(m_joint.Units), Report, dfProfileWidth, dfProfileDepth);
            check.Check();
        }

        /// <summary>
        /// Checks the plate under projected axial tension, with the prying check chosen by the
        /// caller. The width argument is the secondary beam's web thickness.
        /// </summary>
        private eJointStatus checkAxialLoad(JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bPryingCheck, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            string boltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            double dfMainBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);
            AxialLoadCheck strengthCheck = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, null,
                        m_DesignSystem, m_dfPlateThickness, m_PlateMaterial, boltStandard, dfMainBeamWidth);
                        
            strengthCheck.PryingCheck = (bPryingCheck);
            
            strengthCheck.ObjectStrengthOnAxialLoad = (false);
            strengthCheck.ObjectIsPlate = (true);
            eStatus = (strengthCheck.Check(m_dfP_proj[nTorsorsIndex]) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            return eStatus;
        }

        /// <summary>
        /// Thickness of the main beam face the plate bears on: the web thickness when Utils reports
        /// the main beam rotated relative to the secondary beam, and the flange thickness
        /// otherwise.
        /// </summary>
        private double getMainBeamFaceThickness()
        {
            bool bCondition = false;

            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bCondition, true);

            if (bCondition)
            {
                return ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);
            }
            else
            {
                return ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
            }
        }
				
        /// <summary>
        /// Seeds the presize values. It looks up the diameter, bolt count and minimum height by the
        /// secondary beam's nominal depth and writes them as joint parameters. It then applies the
        /// situation parameters, cope sizes, bolt pattern and plate height in that order, and the
        /// pattern returned uses the final diameter.
        /// </summary>
        private void SetPresizeValues(out RectangularBoltPattern BoltPattern)
        {
            double dfBoltDiameter = 0.0;
            double dfTotalDepth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_H);
            double dfSecBeamMinHeight;
            double nominalDepth = Utils.getMappedNominalDepth((IBeam)m_joint.InputObjects[1], m_DesignSystem);
            int nNoBolts = 0;

            // When the table has no entry for the depth, the joint's current bolt parameters are
            // kept.
            if (DbUtils.getGeneralPresizeValues(nominalDepth, out dfBoltDiameter, out nNoBolts, out dfSecBeamMinHeight))
            {
                m_joint.SetJointParam(dfBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dfBoltDiameter;

                int nNoBoltsGr2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr2", 0);
                int nNoBoltsGr3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr3", 0);
                            
                // Group 1 takes the bolts not already in groups 2 and 3. A table count of 4 with
                // groups 2 and 3 holding 1 and 0 sets group 1 to 3. If groups 2 and 3 already hold
                // as many or more, group 1 is unchanged.
                if (nNoBolts > nNoBoltsGr2 + nNoBoltsGr3)
                {
                    m_joint.SetJointParam(nNoBolts - nNoBoltsGr2 - nNoBoltsGr3, "NoBoltsGr1");
                }

                double dfDefEdgeDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * (double)Utils.getDefaultDBL("C401_Diameter"), 5.0);
                double dfEdgeDistance = (double)Utils.getJointParameter(m_joint, "EdgeDistance", dfDefEdgeDistance);
                // Sets a top-down layout, with plate height by layout, and LayoutDist = -minHeight
                // + edge. With VertLayout 0, computeBoltData4ColumnFlange_BeamSituation starts its
                // first row at -LayoutDist + EdgeDistance, which this choice makes equal to the
                // table's minimum height.
                m_joint.SetJointParam(0, "VertLayout");
                m_joint.SetJointParam(0, "PlateHeightBy");

                m_joint.SetJointParam(-dfSecBeamMinHeight + dfEdgeDistance, "LayoutDist");
            }
            
            // The situation parameters may replace the diameter, so it is read back straight
            // after.
            setSituationPresizeValues();

            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", m_dfBoltDiameter);
                        
            // Cope sizes come from the parameters here, and the remaining height is then
            // recomputed from the profile height.
            computeCopeData4Presize();
            m_dfSecBeamMinHeight = dfTotalDepth - m_dfTopCopeDepth - m_dfBottomCopeDepth;

            getBoltPattern(out BoltPattern, false);

            computePlateHeight4Presize();
        }

        /// <summary>
        /// Presizes the bolts for one case on the beam-to-beam path. It rebuilds the pattern and
        /// runs the bolt checks, stepping to the next available diameter until they pass or Utils
        /// reports that no larger one exists. If none passes, the starting diameter and group 1
        /// count are restored and checked once more for the report. Checks write to a scratch
        /// report, and only its last chapter and capacity values are copied into Report.
        /// </summary>
        private eJointStatus presizeBolts4Beam_BeamSituation(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            if (BoltPattern.nh == 0 || BoltPattern.nv == 0)
            {
                //beam without holes, no bolt pattern defined!
                return eJointStatus.AST_JOINT_OK;
            }

            eJointStatus eStatus = eJointStatus.AST_JOINT_OK;
                        
            //bolts presize
            int nNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", 2);
            double dfBoltDiameter = m_dfBoltDiameter;
            string boltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            string boltSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            string boltMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            
            //material
            double[] dfFu = new double[2];
            double[] dft = new double[2];
            dft[0] = m_dfPlateThickness;
            dft[1] =  getMainBeamFaceThickness();

            // Starting at error forces at least one pass of the loop.
            eStatus = eJointStatus.AST_JOINT_ERROR;
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_MainBeamMaterial.Fu;

            bool bVerifyDiameter = true;

            //bolts checking only - only for a few bolts
            JointDesignReport currentReport  = new JointDesignReport(new UnitsManager(m_joint.Units));
            currentReport.Name = Prompts.Instance["CurrentReport"];
            // Example: 16 fails, Utils returns 20 with bVerifyDiameter still true, and 20 passes,
            // so the loop ends with 20 written to BoltsDiameter.
            while (eStatus != eJointStatus.AST_JOINT_OK && bVerifyDiameter !=false)
            {
                
                getBoltPattern(out BoltPattern, false);
                currentReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                // Capacity values are reset on each pass, so only the final attempt's values are
                // copied.
                currentReport.ConnectionCapacity.resetValues();
                
                BoltStrengthCheck boltsCheck = new BoltStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    m_DesignSystem, BoltPattern, dfFu, dft, false, 0.0);
                // Marks the check as a presize run, not a check of an existing joint.
                boltsCheck.UsedForChecking = (false);

                double dfOffsetBtwPlTopAndbmTop = getDistBtwPlateAndMainBeamTop();
                boltsCheck.BoltVerticalTopOffset[0] = 0.0;//plate 
                boltsCheck.BoltVerticalTopOffset[1] = 0.0;//main beam
                boltsCheck.ThreadCondition = m_BoltThreadCondition;
                boltsCheck.BoltStandard = boltStandard;
                boltsCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
                boltsCheck.VerfiyConditions = (false);
                eStatus = (boltsCheck.VerifyConditions() == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

                boltsCheck.BoltVerticalTopOffset[1] = dfOffsetBtwPlTopAndbmTop;
                if (m_dfP_proj[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                {
                    boltsCheck.OnlyShearForceExists = (true);
                }

                if (eStatus == eJointStatus.AST_JOINT_OK)
                {
                    eStatus = (boltsCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

                }
                else
                {
                    boltsCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);
                }

                if (m_dfP_proj[nTorsorsIndex] > 0.0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                {
                    if (eStatus == eJointStatus.AST_JOINT_OK)
                    {
                        eStatus = (boltsCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex])==Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
                    }
                    else
                    {
                        boltsCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                    }
                }

                // BoltsDiameter and the field are updated on each step, because getBoltPattern
                // reads m_dfBoltDiameter on the next pass.
                if (eStatus != eJointStatus.AST_JOINT_OK)
                {
                    double dfDBoltDiameter = m_dfBoltDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(boltStandard, boltSet, boltMaterial, dfDBoltDiameter, out bVerifyDiameter);
                        
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }

            if (eStatus != eJointStatus.AST_JOINT_OK)
            {//the aprox value didn't work, put it back to let a chance for the next value
                m_joint.SetJointParam(dfBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dfBoltDiameter;
                // Restores NoBoltsGr1 to the value read at entry.
                m_joint.SetJointParam(nNoBoltsGr1, "NoBoltsGr1");
                BoltPattern.BoltDiameter = m_dfBoltDiameter;

                getBoltPattern(out BoltPattern, false);
                currentReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck boltsCheck = new BoltStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    m_DesignSystem, BoltPattern, dfFu, dft, false, 0.0);
                boltsCheck.UsedForChecking = (false);

                double dfOffsetBtwPlTopAndbmTop = getDistBtwPlateAndMainBeamTop();
                boltsCheck.BoltVerticalTopOffset[0] = 0.0;//plate 
                boltsCheck.BoltVerticalTopOffset[1] = 0.0;//main beam
                boltsCheck.ThreadCondition = m_BoltThreadCondition;
                boltsCheck.BoltStandard = boltStandard;
                boltsCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
                boltsCheck.VerfiyConditions = (false);
                eStatus = (boltsCheck.VerifyConditions() == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

                boltsCheck.BoltVerticalTopOffset[1] = dfOffsetBtwPlTopAndbmTop;

                if (m_dfP_proj[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                {
                    boltsCheck.OnlyShearForceExists = (true);
                }

                if (eStatus == eJointStatus.AST_JOINT_OK)
                {
                    eStatus = (boltsCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

                }
                else
                {
                    boltsCheck.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);
                }

                if (m_dfP_proj[nTorsorsIndex] > 0.0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                {
                    if (eStatus == eJointStatus.AST_JOINT_OK)
                    {
                        eStatus = (boltsCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex])==Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
                    }
                    else
                    {
                        boltsCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                    }
                }
            }
            else
            {
                // On success, the passing diameter becomes the stored one.
                m_dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(m_dfBoltDiameter, "BoltsDiameter");
            }

            // The scratch report's last chapter replaces the chapter just added to Report, so
            // Report shows only the final attempt.
            Report.ConnectionCapacity.setNecessaryValuesFrom(currentReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            Report.Chapter[Report.Chapter.Length - 1 ] = currentReport.Chapter[currentReport.Chapter.Length-1];
            //end bolts presize
    
            return eStatus;
        }

        /// <summary>
        /// Column-flange variant of the bolt presize. Diameter stepping and restore work the same
        /// way, but each attempt runs the moment end-plate bolt check, using the bolt split
        /// computed once at entry for this case and applying the spacing limits to the pattern.
        /// </summary>
        private eJointStatus presizeBolts4ColumnFlange_BeamSituation(JointDesignReport Report,ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            if (BoltPattern.nh == 0 || BoltPattern.nv == 0)
            {
                //beam without holes, no bolt pattern defined!
                return eJointStatus.AST_JOINT_OK;
            }

            eJointStatus eStatus = eJointStatus.AST_JOINT_OK;

            //bolts presize
            int nNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", 2);
            double dfBoltDiameter = m_dfBoltDiameter;
            string boltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            string boltSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            string boltMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));

            //material
            double[] dfthickness = new double[2];
            dfthickness[0] = m_dfPlateThickness;
            dfthickness[1] = getMainBeamFaceThickness();

            eStatus = eJointStatus.AST_JOINT_ERROR;

            bool bVerifyDiameter = true;

            bool bCheckWeldOnWeb;
            // bCheckWeldOnWeb holds the result of Utils.isMainBeamRotated, and its negation is
            // passed to the moment check.
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1],out bCheckWeldOnWeb,true);

            double dfDistBtwWeightCenters;
            int nNumberOfMomentCapableBoltsPerSide;
            int nNumberOfShearCapableBoltsPerSide;
            double dfMinSpacing;
            double dfMaxSpacing;

            // Computed once per call. It also refreshes m_dfBoltFlangeDist and
            // m_dfPlateBendingLength for this case.
            computeBoltData4ColumnFlange_BeamSituation(out dfDistBtwWeightCenters, out nNumberOfMomentCapableBoltsPerSide,
                                                    out nNumberOfShearCapableBoltsPerSide, out dfMinSpacing, out dfMaxSpacing,
                                                    nTorsorsIndex);

            JointDesignReport currentReport  = new JointDesignReport(new UnitsManager(m_joint.Units));
            currentReport.Name = Prompts.Instance["CurrentReport"];

            while (eStatus != eJointStatus.AST_JOINT_OK && bVerifyDiameter !=false)
            {
                getBoltPattern(out BoltPattern, false);
                BoltPattern.MinSpacing = dfMinSpacing;
                BoltPattern.MaxSpacing = dfMaxSpacing;
                double dfEdge1 = 0.0;
                double dfEdge2 = 0.0;
                // Edge offsets on the main beam are half of the flange width minus the pattern's
                // horizontal length, less the pattern edge on that side. A flange of 300, a length
                // of 100 and an edge of 40 give 60.
                dfEdge1 = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH) - 
                                              BoltPattern.HorizLength) / 2.0) - BoltPattern.ehL;
                dfEdge2 = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH) - 
                            BoltPattern.HorizLength) / 2.0)  - BoltPattern.ehR;

                currentReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck_MomentEndPlate boltsCheck = new BoltStrengthCheck_MomentEndPlate(NAJoints.SingleSideEndPlate, 
                    new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    m_DesignSystem, BoltPattern, dfthickness, 
                    dfDistBtwWeightCenters, nNumberOfMomentCapableBoltsPerSide, nNumberOfShearCapableBoltsPerSide, m_dfBoltFlangeDist, !bCheckWeldOnWeb);
                boltsCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
                boltsCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
                boltsCheck.BoltHorizontalRightOffset[1] = dfEdge2;
                boltsCheck.BoltHorizontalLeftOffset[1] = dfEdge1;
                eStatus = (boltsCheck.Check(m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

                if (eStatus != eJointStatus.AST_JOINT_OK)
                {
                    double dfDBoltDiameter = m_dfBoltDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(boltStandard, boltSet, boltMaterial, dfDBoltDiameter, out bVerifyDiameter);

                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }
            
            if (eStatus != eJointStatus.AST_JOINT_OK)
            {//the aprox value didn't work, put it back to let a chance for the next value
                m_joint.SetJointParam(dfBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dfBoltDiameter;
                m_joint.SetJointParam(nNoBoltsGr1, "NoBoltsGr1");
                BoltPattern.BoltDiameter = m_dfBoltDiameter;
                getBoltPattern(out BoltPattern, false);
                BoltPattern.MinSpacing = dfMinSpacing;
                BoltPattern.MaxSpacing = dfMaxSpacing;
                double dfEdge1 = 0.0;
                double dfEdge2 = 0.0;

                dfEdge1 = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH) - 
                                            BoltPattern.HorizLength) / 2.0) - BoltPattern.ehL;
                dfEdge2 = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH) - 
                            BoltPattern.HorizLength) / 2.0)  - BoltPattern.ehR;

                currentReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck_MomentEndPlate boltsCheck = new BoltStrengthCheck_MomentEndPlate(NAJoints.SingleSideEndPlate, 
                    new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    m_DesignSystem, BoltPattern, dfthickness, 
                    dfDistBtwWeightCenters, nNumberOfMomentCapableBoltsPerSide, nNumberOfShearCapableBoltsPerSide, m_dfBoltFlangeDist, !bCheckWeldOnWeb);
                boltsCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
                boltsCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
                boltsCheck.BoltHorizontalRightOffset[1] = dfEdge2;
                boltsCheck.BoltHorizontalLeftOffset[1] = dfEdge1;
                eStatus = (boltsCheck.Check(m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            }
            else
            {
                m_dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(m_dfBoltDiameter, "BoltsDiameter");
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(currentReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            Report.Chapter[Report.Chapter.Length - 1 ] = currentReport.Chapter[currentReport.Chapter.Length-1];
            //end bolts presize
            return eStatus;
        }

        /// <summary>
        /// Presizes the plate thickness for one case in up to ten attempts, adding 1 mm (metric) or
        /// 1/16 inch (1.5875 mm) after each failure. A passing thickness is written to
        /// PlateThickness and, if it differs from the start, sets m_bRedoAllChecking. A failure
        /// restores the starting thickness and checks it once more for the report.
        /// </summary>
        private eJointStatus presizePlate4Beam_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            double dfBeamThickness = getMainBeamFaceThickness();
            double dfPlateThickness = m_dfPlateThickness;
            IProfType profType = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfProfileWidth = profType.getGeometricalData(eProfCommonData.AD_PROF_H);

            JointDesignReport currentReport  = new JointDesignReport(new UnitsManager(m_joint.Units));
            currentReport.Name = Prompts.Instance["CurrentReport"];
            
            // Example: 10 mm fails, 11 mm fails and 12 mm passes, so PlateThickness becomes 12 and
            // every case is run again. After ten failures the field would be 10 mm thicker before
            // the restore.
            for (int i = 0; eStatus != eJointStatus.AST_JOINT_OK && i < 10; i++)
            {
                //plate checking and crippling (web crippling)
                currentReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck strengthCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    BoltPattern, m_DesignSystem, m_dfPlateThickness, dfBeamThickness, m_dfPlateHeight, m_dfPlateWidth,
                    m_PlateMaterial, dfProfileWidth);
                eStatus = (strengthCheck.Check(m_dfV_proj[nTorsorsIndex]) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

                if (eStatus != eJointStatus.AST_JOINT_OK)
                {
                    if (m_DesignSystem == DesignSystem.Metric)
                    {
                        m_dfPlateThickness = m_dfPlateThickness + 1.0;
                        
                    }
                    else
                    {
                        m_dfPlateThickness = m_dfPlateThickness + 1.0 / 16.0 * 25.4;
                        
                    }
                }
            }

            if (eStatus != eJointStatus.AST_JOINT_OK)
            {
                m_joint.SetJointParam(dfPlateThickness, "PlateThickness");
                m_dfPlateThickness = dfPlateThickness;

                currentReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck strengthCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    BoltPattern, m_DesignSystem, m_dfPlateThickness, dfBeamThickness, m_dfPlateHeight, m_dfPlateWidth,
                    m_PlateMaterial, dfProfileWidth);
                eStatus = (strengthCheck.Check(m_dfV_proj[nTorsorsIndex]) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            }
            else
            {
                m_joint.SetJointParam(m_dfPlateThickness, "PlateThickness");

                // A redo is needed because earlier cases and checks ran with the old thickness.
                if (!Utils.Equals(m_dfPlateThickness, dfPlateThickness))
                {
                    m_bRedoAllChecking = true;
                }
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(currentReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            Report.Chapter[Report.Chapter.Length - 1 ] = currentReport.Chapter[currentReport.Chapter.Length-1];

            return eStatus;
        }

        /// <summary>
        /// Column-flange variant: same stepping, restore and redo rules, but the plate is checked
        /// against the flange force with the column situation and bending length set.
        /// </summary>
        private eJointStatus presizePlate4ColumnFlange_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            double dfBeamThickness = getMainBeamFaceThickness();
            double dfPlateThickness = m_dfPlateThickness;
            // Flange force is the moment times 1000 over the lever arm H - tf, plus half the
            // projected axial force. M 60 with H 310 and tf 10 gives 60000/300 = 200, and P 100
            // adds 50, for 250.
            double dfTotalMomentForce = m_dfM[nTorsorsIndex] * 1000.0 / (m_SecBeamProfileData.H - m_SecBeamProfileData.tf) + m_dfP_proj[nTorsorsIndex] / 2.0;
            IProfType profType = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfProfileWidth = profType.getGeometricalData(eProfCommonData.AD_PROF_H);


            JointDesignReport currentReport  = new JointDesignReport(new UnitsManager(m_joint.Units));
            currentReport.Name = Prompts.Instance["CurrentReport"];
            
            for (int i = 0; eStatus != eJointStatus.AST_JOINT_OK && i < 10; i++)
            {
                //plate checking and crippling (web crippling)
                currentReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck strengthCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    BoltPattern, m_DesignSystem, m_dfPlateThickness, dfBeamThickness, m_dfPlateHeight, m_dfPlateWidth,
                    m_PlateMaterial, dfProfileWidth);
                // Uses m_dfPlateBendingLength from the latest bolt-data computation, which
                // presizeBolts4ColumnFlange_BeamSituation ran for this case.
                strengthCheck.ColumnSituation = true;
                strengthCheck.PlateBendingLength = m_dfPlateBendingLength;
                eStatus = (strengthCheck.Check(dfTotalMomentForce) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

                if (eStatus != eJointStatus.AST_JOINT_OK)
                {
                    if (m_DesignSystem == DesignSystem.Metric)
                    {
                        m_dfPlateThickness = m_dfPlateThickness + 1.0;
                        
                    }
                    else
                    {
                        m_dfPlateThickness = m_dfPlateThickness + 1.0 / 16.0 * 25.4;
                        
                    }
                }
            }

            if (eStatus != eJointStatus.AST_JOINT_OK)
            {
                m_joint.SetJointParam(dfPlateThickness, "PlateThickness");
                m_dfPlateThickness = dfPlateThickness;

                currentReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck strengthCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    BoltPattern, m_DesignSystem, m_dfPlateThickness, dfBeamThickness, m_dfPlateHeight, m_dfPlateWidth,
                    m_PlateMaterial, dfProfileWidth);
                strengthCheck.ColumnSituation = true;
                strengthCheck.PlateBendingLength = m_dfPlateBendingLength;
                eStatus = (strengthCheck.Check(dfTotalMomentForce) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            }
            else
            {
                m_joint.SetJointParam(m_dfPlateThickness, "PlateThickness");

                // A changed thickness makes the outer presize loop run all cases again.
                if (!Utils.Equals(m_dfPlateThickness, dfPlateThickness))
                {
                    m_bRedoAllChecking = true;
                }
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(currentReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            Report.Chapter[Report.Chapter.Length - 1 ] = currentReport.Chapter[currentReport.Chapter.Length-1];

            return eStatus;
        }

        /// <summary>
        /// Presizes the web and flange weld sizes for one case on the beam-to-beam path. Both sizes
        /// start from the stored values, raised to at least the resultant over the capacity of a
        /// unit-size weld. Up to ten checks follow, each failure growing one size. Passing sizes go
        /// to Sec1Web and Sec1FlTop; on failure the stored sizes are written back and checked again
        /// for the report.
        /// </summary>
        private eJointStatus presizeWeld4Beam_BeamSituation(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;


            //there are 2 objects
            double dfResultantEfforts = Math.Pow((m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex] + m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]), 0.5);

            double dfWeldThickness = (double)Utils.getJointParameter(m_joint, "Sec1Web", m_dfDefaultWeldThickness);
            double dfWeldThicknessAdditional = (double)Utils.getJointParameter(m_joint, "Sec1FlTop", m_dfDefaultWeldThickness);
            // Working copies grown by the loop. The originals are kept for the restore.
            double dfWeldThicknessAdditionalInitial = dfWeldThicknessAdditional;
            double dfWeldThicknessInitial = dfWeldThickness;

            // Weld lengths are recomputed from the current cope and plate data before the divider
            // uses them.
            getWeldLengths4Presize();

            //divider
            int nAdditionalObjects = 1;

            double[] dfFu = new double[2];
            double[] dfthickness = new double[2];
            dfthickness[0] = m_dfPlateThickness;
            dfthickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;
            double dfDivider = 0.0;
            // LRFD capacity per unit size is 0.75 x 0.6 FEXX x cos 45° x web length. FEXX 413.685
            // and length 400 give about 52,654, so a resultant of 100,000 needs a size of about
            // 1.9.
            if (m_NAStandard == NAStandard.LRFD)
            {
                double dfPhi = 0.75;
                dfDivider = (dfPhi * nAdditionalObjects * 0.6 * m_dfFEXX * Math.Cos(Math.PI/ 4.0) * m_dfWeldLengthOnWeb);
                
            }
            else
            {
                // The ASD form divides by a safety factor of 2 instead of multiplying by phi. The
                // same inputs give about 35,102.
                double dfSafetyFactor =  2;
                dfDivider = (nAdditionalObjects * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * m_dfWeldLengthOnWeb / dfSafetyFactor);  
            }

            // Both sizes are raised to the computed minimum, and larger stored sizes are kept.
            if (dfWeldThicknessInitial < dfResultantEfforts / dfDivider)
            {
                dfWeldThicknessInitial = dfResultantEfforts / dfDivider;
            }

            if (dfWeldThicknessAdditionalInitial < dfResultantEfforts / dfDivider)
            {
                dfWeldThicknessAdditionalInitial = dfResultantEfforts / dfDivider;
            }

            int nCounter = 0;
                                    
            JointDesignReport currentReport  = new JointDesignReport(new UnitsManager(m_joint.Units));
            currentReport.Name = Prompts.Instance["CurrentReport"];
            while (eStatus != eJointStatus.AST_JOINT_OK && nCounter < 10)
            {
                currentReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units), 
                    currentReport, m_NAStandard,
                    m_DesignSystem, m_dfWeldLengthOnWeb, dfWeldThicknessInitial, 
                    m_dfFEXX, nAdditionalObjects, dfthickness, dfFu, true);
                weldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange;
                weldCheck.WeldThicknessAdditional = dfWeldThicknessAdditionalInitial;
                weldCheck.doCheckMaxWeldSize = false;
                weldCheck.StrengthCheck1Obj = true;
                eStatus = (weldCheck.Check(dfResultantEfforts) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
                
                if (eStatus != eJointStatus.AST_JOINT_OK)
                {
                    // Odd attempts grow the flange weld when a flange weld exists, and all other
                    // attempts grow the web weld. Attempts 0, 1 and 2 grow web, flange and web.
                    if (nCounter % 2 == 1 && m_dfWeldLengthOnFlange > 0.0 && !Utils.Equals(m_dfWeldLengthOnFlange, 0.0))
                    {
                        if (m_DesignSystem == DesignSystem.Metric)
                        {
                            dfWeldThicknessAdditionalInitial = dfWeldThicknessAdditionalInitial + 1.0;
                        }
                        else
                        {
                            dfWeldThicknessAdditionalInitial = dfWeldThicknessAdditionalInitial + 1.0 / 16.0 * 25.4;
                        }
                    }
                    else
                    {
                        if (m_DesignSystem == DesignSystem.Metric)
                        {
                            dfWeldThicknessInitial = dfWeldThicknessInitial + 1.0;
                        }
                        else
                        {
                            dfWeldThicknessInitial = dfWeldThicknessInitial + 1.0 / 16.0 * 25.4;
                        }
                    }
                }                
                nCounter++;
            }

            // A failure writes the sizes read at entry back and checks them once more, so the
            // report reflects the joint's stored values.
            if (eStatus != eJointStatus.AST_JOINT_OK)
            {
                m_joint.SetJointParam(dfWeldThickness, "Sec1Web");
                m_joint.SetJointParam(dfWeldThicknessAdditional, "Sec1FlTop");

                currentReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                currentReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units),
                   currentReport, m_NAStandard,
                   m_DesignSystem, m_dfWeldLengthOnWeb, dfWeldThickness,
                   m_dfFEXX, nAdditionalObjects, dfthickness, dfFu, true);
                weldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange;
                weldCheck.WeldThicknessAdditional = dfWeldThicknessAdditional;
                weldCheck.doCheckMaxWeldSize = false;
                weldCheck.StrengthCheck1Obj = true;
                eStatus = (weldCheck.Check(dfResultantEfforts) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            }
            else
            {
                m_joint.SetJointParam(dfWeldThicknessInitial, "Sec1Web");
                m_joint.SetJointParam(dfWeldThicknessAdditionalInitial, "Sec1FlTop");
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(currentReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            Report.Chapter[Report.Chapter.Length - 1 ] = currentReport.Chapter[currentReport.Chapter.Length-1];

            return eStatus;
        }

        /// <summary>
        /// Column-flange weld presize. Each call sizes either the web weld (Sec1Web) or the flange
        /// weld (Sec1FlTop), checked against the flange force with the column-flange flag set. The
        /// start size, ten-step growth and restore rules match the beam-to-beam variant.
        /// </summary>
        private eJointStatus presizeWeld4ColumnFlange_BeamSituation(JointDesignReport Report, bool bCheckWeldOnWeb, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;


            //there are 2 objects
            double dfResultantEfforts = m_dfM[nTorsorsIndex] * 1000.0 / (m_SecBeamProfileData.H - m_SecBeamProfileData.tf) + m_dfP_proj[nTorsorsIndex] / 2.0;
            // The flange force is the moment times 1000 over H - tf, plus half the projected axial
            // force.
            double dfResultantEffortsInitial = dfResultantEfforts;
            double dfWeldThickness = (double)Utils.getJointParameter(m_joint, "Sec1Web", m_dfDefaultWeldThickness);
            double dfWeldThicknessAdditional = (double)Utils.getJointParameter(m_joint, "Sec1FlTop", m_dfDefaultWeldThickness);
            double dfWeldThicknessAdditionalInitial = dfWeldThicknessAdditional;
            double dfWeldThicknessInitial = dfWeldThickness;
            // Recomputes the weld lengths, and with them m_dfPlateHeight, from the current cope
            // data.
            getWeldLengths4Presize();

            int nAdditionalObjects = 1;

            double[] dfFu = new double[2];
            double[] dfthickness = new double[2];
            dfthickness[0] = m_dfPlateThickness;
            // The secondary beam thickness matches the weld being sized: the web thickness for the
            // web weld, the flange thickness otherwise.
            if (bCheckWeldOnWeb) 
            {
                dfthickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);
            }
            else
            {
                dfthickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
            }
            
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;
            // The minimum start size uses the same unit-weld divider as the beam-to-beam variant.
            double dfDivider = 0.0;
            if (m_NAStandard == NAStandard.LRFD)
            {
                double dfPhi = 0.75;
                dfDivider = (dfPhi * nAdditionalObjects * 0.6 * m_dfFEXX * Math.Cos(Math.PI/ 4.0) * m_dfWeldLengthOnWeb);
                
            }
            else
            {
                double dfSafetyFactor =  2;
                dfDivider = (nAdditionalObjects * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * m_dfWeldLengthOnWeb / dfSafetyFactor);  
            }

            if (dfWeldThicknessInitial < dfResultantEffortsInitial / dfDivider)
            {
                dfWeldThicknessInitial = dfResultantEffortsInitial / dfDivider;
            }

            if (dfWeldThicknessAdditionalInitial < dfResultantEffortsInitial / dfDivider)
            {
                dfWeldThicknessAdditionalInitial = dfResultantEffortsInitial / dfDivider;
            }
            
            int nCounter = 0;

            JointDesignReport currentReport  = new JointDesignReport(new UnitsManager(m_joint.Units));
            currentReport.Name = Prompts.Instance["CurrentReport"];
            while (eStatus != eJointStatus.AST_JOINT_OK && nCounter < 10)
            {
                currentReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck weldCheck;
                // The web call checks the web length and size, and the flange call checks the
                // flange length and size.
                if (bCheckWeldOnWeb)
                {
                    currentReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
                    weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units),
                      currentReport, m_NAStandard,
                      m_DesignSystem, m_dfWeldLengthOnWeb, dfWeldThicknessInitial,
                      m_dfFEXX, nAdditionalObjects, dfthickness, dfFu, true);
                }
                else
                {
                    currentReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
                    weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units),
                      currentReport, m_NAStandard,
                      m_DesignSystem, m_dfWeldLengthOnFlange, dfWeldThicknessAdditionalInitial,
                      m_dfFEXX, nAdditionalObjects, dfthickness, dfFu, true);
                }
                
                weldCheck.doCheckMaxWeldSize = false;
                weldCheck.StrengthCheck1Obj = true;
                weldCheck.ColumnFlangeSituation = true;
                eStatus = (weldCheck.Check(dfResultantEfforts) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
                
                if (eStatus != eJointStatus.AST_JOINT_OK)
                {
                    // Only the weld being sized grows.
                    if (!bCheckWeldOnWeb)
                    {
                        if (m_DesignSystem == DesignSystem.Metric)
                        {
                            dfWeldThicknessAdditionalInitial = dfWeldThicknessAdditionalInitial + 1.0;
                        }
                        else
                        {
                            dfWeldThicknessAdditionalInitial = dfWeldThicknessAdditionalInitial + 1.0 / 16.0 * 25.4;
                        }
                    }
                    else
                    {
                        if (m_DesignSystem == DesignSystem.Metric)
                        {
                            dfWeldThicknessInitial = dfWeldThicknessInitial + 1.0;
                        }
                        else
                        {
                            dfWeldThicknessInitial = dfWeldThicknessInitial + 1.0 / 16.0 * 25.4;
                        }
                    }
                }                
                nCounter++;
            }

            // Only the parameter for the weld being sized is restored or written.
            if (eStatus != eJointStatus.AST_JOINT_OK)
            {
                if (bCheckWeldOnWeb)
                {
                    m_joint.SetJointParam(dfWeldThickness, "Sec1Web");
                }
                else
                {
                    m_joint.SetJointParam(dfWeldThicknessAdditional, "Sec1FlTop");
                }

                currentReport.ConnectionCapacity.resetValues();
                // The failure path adds a general weld chapter before the web or flange chapter.
                // Only the last chapter is copied into Report.
                currentReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                
                WeldStrengthCheck weldCheck;
                if (bCheckWeldOnWeb)
                {
                    currentReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
                    weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units),
                      currentReport, m_NAStandard,
                      m_DesignSystem, m_dfWeldLengthOnWeb, dfWeldThickness,
                      m_dfFEXX, nAdditionalObjects, dfthickness, dfFu, true);
                }
                else
                {
                    currentReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
                    weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units),
                      currentReport, m_NAStandard,
                      m_DesignSystem, m_dfWeldLengthOnFlange, dfWeldThicknessAdditional,
                      m_dfFEXX, nAdditionalObjects, dfthickness, dfFu, true);
                }
                
                weldCheck.doCheckMaxWeldSize = false;
                weldCheck.StrengthCheck1Obj = true;
                weldCheck.ColumnFlangeSituation = true;
                eStatus = (weldCheck.Check(dfResultantEfforts) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

            }
            else
            {
                if (bCheckWeldOnWeb)
                {
                    m_joint.SetJointParam(dfWeldThicknessInitial, "Sec1Web");
                }
                else
                {
                    m_joint.SetJointParam(dfWeldThicknessAdditionalInitial, "Sec1FlTop");
                }
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(currentReport.ConnectionCapacity);
            if (bCheckWeldOnWeb)
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
            }
            Report.Chapter[Report.Chapter.Length - 1 ] = currentReport.Chapter[currentReport.Chapter.Length-1];

            return eStatus;
        }

        /// <summary>
        /// Passes these five parameter names to Utils.useSituationParameter. SetPresizeValues reads
        /// BoltsDiameter back straight after.
        /// </summary>
        private void setSituationPresizeValues()
        {
            Utils.useSituationParameter(m_joint, "BoltsStandard");
            Utils.useSituationParameter(m_joint, "BoltsMaterial");
            Utils.useSituationParameter(m_joint, "BoltsSet");
            Utils.useSituationParameter(m_joint, "BoltsDiameter");
            Utils.useSituationParameter(m_joint, "PlateClearance");
        }

        /// <summary>
        /// Derives the cope sizes from joint parameters, used when presizing or when
        /// computeCopeData fails. Stored lengths and depths are shifted by the offsets of their
        /// reference settings, cleared when the cope is off or its parameter is neither 0 nor 1,
        /// and clamped at zero. m_dfSecBeamMinHeight is then recomputed.
        /// </summary>
        private void computeCopeData4Presize()
        {
            m_dfPlateClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance", 0.0);
            int nTopCope1 = (int)Utils.getJointParameter(m_joint, "TopCope1", 0);
            int nBottomCope1 = (int)Utils.getJointParameter(m_joint, "BottomCope1", 0);

            //take the eqp
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam secBeam = (IBeam)m_joint.InputObjects[1];

            // Main beam values by profile key: dfBottomFlangeWidth holds H and dfTotalWidth the
            // flange width.
            double dfBottomFlangeWidth = mainBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_H);
            double dfTotalWidth = mainBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
            double dfWebThickness = mainBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);
            double dfFlangeThickness = mainBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
            // This clearance includes the plate thickness.
            double dfPlateClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance", 0.0);
            dfPlateClearance = dfPlateClearance + m_dfPlateThickness;


            // Secondary beam values by profile key: dfSecBeamWidth holds H, followed by the flange
            // thickness and the root radius.
            double dfSecBeamWidth = secBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_H);
            double dfSecBeamTopBottomFlangeWidth = secBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
            double dfSecBeamMiddleFlangeWidth = secBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_ROOT_RADIUS);

            m_dfTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength1", 5.0);
            m_dfTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth1", 10.0);
            m_dfBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength1", 5.0);
            m_dfBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth1", 10.0);

            //standard
            int nTopCopeSettingHoriz1 = (int)Utils.getJointParameter(m_joint, "TopCopeSettingHoriz1", 1);
            int nTopCopeSettingVert1 = (int)Utils.getJointParameter(m_joint, "TopCopeSettingVert1", 1);
            int nBottomCopeSettingHoriz1 = (int)Utils.getJointParameter(m_joint, "BottomCopeSettingHoriz1", 1);
            int nBottomCopeSettingVert1 = (int)Utils.getJointParameter(m_joint, "BottomCopeSettingVert1", 1);

            // Each call asks whether its first beam is rotated relative to the second. The
            // vertical settings apply only when both are rotated.
            bool bMainRotated;
            Utils.isMainBeamRotated(mainBeam, secBeam, out bMainRotated, true);

            bool bSecRotated;
            Utils.isMainBeamRotated(secBeam, mainBeam, out bSecRotated, true);

            IVector3d u, v, w;
            double dfOvemicAngle = 0.0;

            // Setting 1 adds the main flange overhang beyond its web, less the clearance. A flange
            // of 200, a web of 10, clearance plus plate of 12 and a stored 5 give 5 + 95 - 12 =
            // 88. Setting 2 subtracts half the web and the clearance, and other values keep the
            // stored length.
            switch (nTopCopeSettingHoriz1)
            {
                case 1://From Web-to-Plate Gap
                    m_dfTopCopeLength = m_dfTopCopeLength + (dfTotalWidth - dfWebThickness)/2.0 - dfPlateClearance;
                    break;
                case 2://From Flange-to-Plate Gap
                    m_dfTopCopeLength = m_dfTopCopeLength - dfWebThickness/2.0 - dfPlateClearance;
                    break;
            }

            switch (nBottomCopeSettingHoriz1)
            {
                case 1://From Web-to-Plate Gap
                    m_dfBottomCopeLength = m_dfBottomCopeLength + (dfTotalWidth - dfWebThickness)/2.0 - dfPlateClearance;
                    break;
                case 2://From Flange-to-Plate Gap
                    m_dfBottomCopeLength = m_dfBottomCopeLength - dfWebThickness/2.0 - dfPlateClearance;
                    break;
            }
            
            // Only the top direction u is used, to get the vertical offset between the beams.
            getPlateDirections(mainBeam, secBeam, out u, out v, out w);
            
            dfOvemicAngle = Utils.getVerticalMiddleOffset(mainBeam, secBeam, u);
            // Settings 0 and 1 shift the depth by half the height difference of the beams and by
            // the vertical offset, and setting 1 also adds the main flange thickness. Setting 3
            // sets the depth to the secondary flange thickness plus the root radius. The top and
            // bottom depths apply the offset with opposite signs.
            if (bMainRotated && bSecRotated)
            {
                switch (nTopCopeSettingVert1)
                {
                    case 0://From Top Flange Lower Edge to Plate
                        m_dfTopCopeDepth = m_dfTopCopeDepth + (-(dfBottomFlangeWidth - dfSecBeamWidth)/2.0) - dfOvemicAngle;
                        break;
                    case 1://From Top Flange Upper Edge to Plate
                        m_dfTopCopeDepth = m_dfTopCopeDepth + (-(dfBottomFlangeWidth - dfSecBeamWidth)/2.0) + dfFlangeThickness - dfOvemicAngle;
                        break;
                    case 3://From Top Web Edge to Plate
                        m_dfTopCopeDepth = dfSecBeamTopBottomFlangeWidth + dfSecBeamMiddleFlangeWidth;
                        break;
                }
            }

            if (bMainRotated && bSecRotated)
            {
                switch (nBottomCopeSettingVert1)
                {
                    case 0://From Bottom Flange Lower Edge to Plate
                        m_dfBottomCopeDepth = m_dfBottomCopeDepth + (-(dfBottomFlangeWidth - dfSecBeamWidth)/2.0) + dfOvemicAngle;
                        break;
                    case 1://From Bottom Flange Upper Edge to Plate
                        m_dfBottomCopeDepth = m_dfBottomCopeDepth + (-(dfBottomFlangeWidth - dfSecBeamWidth)/2.0) + dfFlangeThickness + dfOvemicAngle;
                        break;
                    case 3://From Bottom Web Edge to Plate
                        m_dfBottomCopeDepth = dfSecBeamTopBottomFlangeWidth + dfSecBeamMiddleFlangeWidth;
                        break;
                }
            }

            // Unless both beams are rotated, a cope switched off with 0 is cleared.
            if (!bMainRotated || (bMainRotated && !bSecRotated))
            {//special situation
                if (nTopCope1 == 0)
                {
                    m_dfTopCopeLength = 0.0;
                    m_dfTopCopeDepth = 0.0;
                }

                if (nBottomCope1 == 0)
                {
                    m_dfBottomCopeLength = 0.0;
                    m_dfBottomCopeDepth = 0.0;
                }
            }

            //special limitations
            if (nTopCope1 != 0 && nTopCope1 != 1)
            {
                // Values other than 0 and 1 clear the cope in every situation.
                m_dfTopCopeLength = 0.0;
                m_dfTopCopeDepth = 0.0;
            }

            if (nBottomCope1 != 0 && nBottomCope1 != 1)
            {
                m_dfBottomCopeLength = 0.0;
                m_dfBottomCopeDepth = 0.0;
            }
            
            // Negative results from the offsets are clamped to zero.
            if (m_dfTopCopeLength<0)
            {
                m_dfTopCopeLength = 0.0;
            }
            if (m_dfTopCopeDepth<0)
            {
                m_dfTopCopeDepth = 0.0;
            }

            if (m_dfBottomCopeLength<0)
            {
                m_dfBottomCopeLength = 0.0;
            }
            if (m_dfBottomCopeDepth<0)
            {
                m_dfBottomCopeDepth = 0.0;
            }
            // Remaining height: H 300 with copes of 40 and 30 leaves 230.
            m_dfSecBeamMinHeight = dfSecBeamWidth - m_dfTopCopeDepth - m_dfBottomCopeDepth;
        }

        /// <summary>
        /// Sets m_dfPlateHeight from the bolt layout. PlateHeightBy 2 or 3 uses the fixed
        /// PlateHeight; otherwise the height is the sum of the lead, spacing, group and end
        /// distances.
        /// </summary>
        private void computePlateHeight4Presize()
        {
            m_dfPlateHeight = 0.0;

            if ((int)Utils.getJointParameter(m_joint, "PlateHeightBy", 0) == 2 ||
                (int)Utils.getJointParameter(m_joint, "PlateHeightBy", 0) == 3)
            {
                m_dfPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight", 100.0);
                return;
            }

            double dfDefIntermedDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles"), 5.0);
            double dfDefEdgeDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * (double)Utils.getDefaultDBL("C401_Diameter"), 5.0);
            int nPlateHeight = (int)Utils.getJointParameter(m_joint, "PlateHeightBy", 0);
            int nVertPattern = (int)Utils.getJointParameter(m_joint, "VertLayout", 0);
            double dfBoltLevel = (double)Utils.getJointParameter(m_joint, "LayoutDist", -30.0);
            double dfPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight", 100.0);
            int nNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", 2);
            int nNoBoltsGr2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr2", 0);
            int nNoBoltsGr3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr3", 0);
            double dfEdgeDistance = (double)Utils.getJointParameter(m_joint, "EdgeDistance", dfDefEdgeDistance);
            double dfDist2FirstGr = (double)Utils.getJointParameter(m_joint, "Dist2FirstGr", 30.0);
            double dfDist2SecGr = (double)Utils.getJointParameter(m_joint, "Dist2SecGr", 30.0);
            double dfSpacingGr1 = (double)Utils.getJointParameter(m_joint, "SpacingGr1", 2 * dfDefIntermedDistance);
            double dfSpacingGr2 = (double)Utils.getJointParameter(m_joint, "SpacingGr2", dfDefIntermedDistance);
            double dfSpacingGr3 = (double)Utils.getJointParameter(m_joint, "SpacingGr3", dfDefIntermedDistance);
            double dfEndDistance = (double)Utils.getJointParameter(m_joint, "EndDistance", dfDefEdgeDistance);

            // Layouts 0, 2 and 3 start from EdgeDistance, and each non-empty group adds its gap
            // (the edge for group 1) and n-1 spacings. Group 1 of 3 at 70 with edge and end of 35
            // gives 35 + 140 + 35 = 210.
            switch (nVertPattern)
            {
                case 0:
                case 2:
                case 3:
                    if (nNoBoltsGr1 != 0)
                    {
                        m_dfPlateHeight = m_dfPlateHeight + (dfEdgeDistance + (nNoBoltsGr1 - 1)*dfSpacingGr1);
                    }

                    if (nNoBoltsGr2 != 0)
                    {
                        m_dfPlateHeight = m_dfPlateHeight + (dfDist2FirstGr + (nNoBoltsGr2 - 1)*dfSpacingGr2);
                    }

                    if (nNoBoltsGr3 != 0)
                    {
                        m_dfPlateHeight = m_dfPlateHeight + (dfDist2SecGr + (nNoBoltsGr3 - 1)*dfSpacingGr3);
                    }

                    m_dfPlateHeight = m_dfPlateHeight + dfEndDistance;

                    break;
                default:
                    // Layout 1 starts at LayoutDist and adds a group's gap only when an earlier
                    // group has bolts. Layout values above 3 leave the height at 0.
                    if (nVertPattern == 1)
                    {
                        m_dfPlateHeight = m_dfPlateHeight + dfBoltLevel;

                        if (nNoBoltsGr1 != 0)
                        {
                            m_dfPlateHeight = m_dfPlateHeight + ((nNoBoltsGr1 - 1)* dfSpacingGr1);
                        }

                        if (nNoBoltsGr2 != 0 && nNoBoltsGr1 != 0)
                        {
                            m_dfPlateHeight = m_dfPlateHeight + (dfDist2FirstGr + (nNoBoltsGr2 - 1)*dfSpacingGr2);
                        }
                        else
                        {
                            if (nNoBoltsGr2 != 0 && nNoBoltsGr1 == 0)
                            {
                                m_dfPlateHeight = m_dfPlateHeight + (nNoBoltsGr2 - 1)*dfSpacingGr2;
                            }
                        }

                        if (nNoBoltsGr3 != 0 && (nNoBoltsGr1 != 0 || nNoBoltsGr2 != 0))
                        {
                            m_dfPlateHeight = m_dfPlateHeight + (dfDist2SecGr + (nNoBoltsGr3 - 1)*dfSpacingGr3);
                        }
                        else
                        {
                            if (nNoBoltsGr3 != 0 && nNoBoltsGr1 == 0 && nNoBoltsGr2 == 0)
                            {
                                m_dfPlateHeight = m_dfPlateHeight + (nNoBoltsGr3 - 1)*dfSpacingGr3;
                                
                            }
                        }
                        m_dfPlateHeight = m_dfPlateHeight + dfEndDistance;
                    }
                    break;
            }
        }

        /// <summary>
        /// Decides m_bColumnFlange_BeamSituation. The bolt-data call for load case 0 updates
        /// m_dfBoltFlangeDist and m_dfPlateBendingLength. If the main beam is not rotated, a
        /// positive bolt-flange distance selects the column-flange path. If it is rotated, the flag
        /// keeps its earlier value, initially false.
        /// </summary>
        private void computeJointSituation()
        {
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam secBeam = (IBeam)m_joint.InputObjects[1];
            bool bMainBeamIsRotated;
            Utils.isMainBeamRotated(mainBeam, secBeam, out bMainBeamIsRotated, true);

            bool bSecBeamIsRotated;
            Utils.isMainBeamRotated(secBeam, mainBeam, out bSecBeamIsRotated, true);

            double dfDistBtwWeightCenters;
            int numberOfMomentCapableBolts;
            int numberOfShearCapableBolts;
            double dfMinSpacing;
            double dfMaxSpacing;
            // Reads m_dfM[0], which the constructor allocates, so this works before any efforts
            // are loaded.
            computeBoltData4ColumnFlange_BeamSituation(out dfDistBtwWeightCenters, out numberOfMomentCapableBolts, out numberOfShearCapableBolts, out dfMinSpacing, out dfMaxSpacing,0);

            if(!bMainBeamIsRotated)
            {
                if (m_dfBoltFlangeDist>0.0 && !Utils.Equals(m_dfBoltFlangeDist, 0.0))
                {
                    m_bColumnFlange_BeamSituation = true;
                }
                else
                {
                    m_bColumnFlange_BeamSituation = false;
                }
            }
        }

        /// <summary>
        /// Full check on the beam-to-beam path. It loads the settings, writes the beam data, builds
        /// the bolt pattern, measures the copes, computes the weld lengths and checks the profile.
        /// For each load case it then checks the bolts, plate, coped web, weld and, under tension,
        /// the axial load. The first case's bolt result starts the status, and any later error sets
        /// it to error. Reports are written at the end.
        /// </summary>
        private eJointStatus checkJoint4Beam_BeamSituation()
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;

            bool bShowLoadCaseName;
            
            setDefaultValues(true, out bShowLoadCaseName);  // param(true) because the "plate" is grayed
                                                            // and it's properties are used in checking

            JointDesignReport Report  = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["SingleSideEndPlate_ReportTitle"];
            
            // Creates the unit formatter that GenericString needs, so it must come before the
            // case-name chapters.
            setInputBeamData(Report);
            RectangularBoltPattern BoltPattern;
            getBoltPattern(out BoltPattern, false);
            // Cope sizes are measured from the model. Any exception falls back to the
            // parameter-based values, which overwrite whatever was partly written.
            try
            {
                computeCopeData();
            }
            catch (Exception)
            {
                computeCopeData4Presize();
            }
            
            // Also replaces the grayed plate height with the layout-based height.
            getWeldLengths4Presize();
                        
            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
            checkSecondaryBeamProfile(Report);

            // With no load cases the loop is skipped, and the status stays not-checked.
            for(int i=0; i<m_sCaseName.Length;i++)
            {     
                if (bShowLoadCaseName)
                {
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
                }

                if (i == 0)
                {
                    eStatus = checkBolts4Beam_BeamSituation(Report, BoltPattern, i);
                }
                else
                {
                    if (checkBolts4Beam_BeamSituation(Report, BoltPattern, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }
                }

                if (checkPlate4Beam_BeamSituation(Report, BoltPattern, i) == eJointStatus.AST_JOINT_ERROR)
                {
                    eStatus = eJointStatus.AST_JOINT_ERROR;
                }

                if (checkCopedBeamWebStrength(Report, i) == eJointStatus.AST_JOINT_ERROR)
                {
                    eStatus = eJointStatus.AST_JOINT_ERROR;
                }

                if (checkWeld4Beam_BeamSituation(Report, i) == eJointStatus.AST_JOINT_ERROR)
                {
                    eStatus = eJointStatus.AST_JOINT_ERROR;
                }

                // The axial check, with prying, runs only for tension.
                if (m_dfP_proj[i] > 0.0 && !Utils.Equals(m_dfP_proj[i], 0.0))
                {
                    if (checkAxialLoad(Report, BoltPattern, true, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }
                }
            }

            // Capacity parameters go to the joint before the capacity section is written into the
            // report's first chapter.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);

            //Connection capacity
            setConnectionCappacity(Report);
            //end of connection capacity

            //error report
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");

            // The short .txt report is always written, and the detailed one follows
            // m_DetailedReportFormat.
            if (m_DetailedReportFormat ==eDetailedReportFormat.RTF)
            {
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }
            //end of error report

            return eStatus;
        }

        /// <summary>
        /// Full check on the column-flange path. For each case it makes the projected axial force
        /// positive, then checks the moment bolts, the plate, the web and flange welds and the
        /// column. This path has no coped-web or axial check.
        /// </summary>
        private eJointStatus checkJoint4ColumnFlange_BeamSituation()
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;

            bool bShowLoadCaseName;
            
            setDefaultValues(true, out bShowLoadCaseName);  // param(true) because the "plate" is grayed
                                                            // and it's properties are used in checking

            JointDesignReport Report  = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["SingleSideEndPlate_ReportTitle"];
            
            setInputBeamData(Report);
            RectangularBoltPattern BoltPattern;
            getBoltPattern(out BoltPattern, false);
            // Weld lengths are computed once and shared by all cases.
            getWeldLengths4Presize();
            
            for(int i=0; i<m_sCaseName.Length;i++)
            {     
                if (bShowLoadCaseName)
                {
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
                }

                // The absolute value is stored back, so every later reader of m_dfP_proj sees the
                // positive value.
                m_dfP_proj[i] = Math.Abs(m_dfP_proj[i]);
                
                if (i == 0)
                {
                    // Each bolt check recomputes the bolt data for its case, and the plate check
                    // that follows relies on the bending length it sets.
                    eStatus = checkBolts4ColumnFlange_BeamSituation(Report, BoltPattern, i);
                }
                else
                {
                    if (checkBolts4ColumnFlange_BeamSituation(Report, BoltPattern, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }
                }

                if (checkPlate4ColumnFlange_BeamSituation(Report, BoltPattern, i) == eJointStatus.AST_JOINT_ERROR)
                {
                    eStatus = eJointStatus.AST_JOINT_ERROR;
                }

                // The web weld is checked first, then the flange weld.
                if (checkWeld4ColumnFlange_BeamSituation(Report, true, i) == eJointStatus.AST_JOINT_ERROR)
                {
                    eStatus = eJointStatus.AST_JOINT_ERROR;
                }

                if (checkWeld4ColumnFlange_BeamSituation(Report, false, i) == eJointStatus.AST_JOINT_ERROR)
                {
                    eStatus = eJointStatus.AST_JOINT_ERROR;
                }

                if (checkColumn(Report, i) == eJointStatus.AST_JOINT_ERROR)
                {
                    eStatus = eJointStatus.AST_JOINT_ERROR;
                }
            }

            Utils.SetParametersConnectionCapacity(m_joint, this, Report);

            //Connection capacity
            setConnectionCappacity(Report);
            //end of connection capacity

            //error report
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");

            if (m_DetailedReportFormat ==eDetailedReportFormat.RTF)
            {
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }
            //end of error report

            return eStatus;
        }

        /// <summary>
        /// Presize on the beam-to-beam path. Each pass builds a new report, runs the bolt, plate,
        /// coped-web and weld presize for every case, then writes the reports. The pass repeats
        /// while a plate presize has set m_bRedoAllChecking, and each repeat starts from the larger
        /// thickness already stored.
        /// </summary>
        private eJointStatus presizeJoint4Beam_BeamSituation(RectangularBoltPattern BoltPattern, bool bShowLoadCaseName)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;

            // Cleared before the first pass and again at the start of each pass, so only a change
            // made in the current pass causes a repeat.
            m_bRedoAllChecking = false;

            do
            {
                m_bRedoAllChecking = false;//all cases have to be re done only if this is changed

                JointDesignReport currentReport = new JointDesignReport(new UnitsManager(m_joint.Units));
                currentReport.Name = Prompts.Instance["SingleSideEndPlate_ReportTitle"];

                setInputBeamData(currentReport);

                currentReport.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);  // if the thickness is changet the chapter's label must be changed !!!
                checkSecondaryBeamProfile(currentReport);

                // BoltPattern is passed by ref, so a diameter found for one case carries into the
                // next case and the plate check.
                for(int i=0; i<m_sCaseName.Length;i++)
                {
                    if (bShowLoadCaseName)
                    {
                        currentReport.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
                    }

                    if (i == 0)
                    {
                        eStatus = presizeBolts4Beam_BeamSituation(currentReport, ref BoltPattern, i);
                    }
                    else
                    {
                        if (presizeBolts4Beam_BeamSituation(currentReport, ref BoltPattern, i) == eJointStatus.AST_JOINT_ERROR)
                        {
                            eStatus = eJointStatus.AST_JOINT_ERROR;
                        }
                    }

                    if (presizePlate4Beam_BeamSituation(currentReport, BoltPattern, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }

                    if (checkCopedBeamWebStrength(currentReport, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }

                    if (presizeWeld4Beam_BeamSituation(currentReport, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }

                    //Dont do the Exceeded Axial Load Check , presize() must not affect this type of comments
                }

                Utils.SetParametersConnectionCapacity(m_joint, this, currentReport);

                //Connection capacity
                setConnectionCappacity(currentReport);
                //end of connection capacity

                //error report
                currentReport.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");

                if (m_DetailedReportFormat ==eDetailedReportFormat.RTF)
                {
                    currentReport.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
                }
                else
                {
                    currentReport.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
                }
                //end of error report

            }while(m_bRedoAllChecking);

            return eStatus;
        }

        /// <summary>
        /// Column-flange presize: like the beam-to-beam loop, but for each case the projected axial
        /// force is made positive, the pattern and weld lengths are rebuilt, and the column check
        /// also runs.
        /// </summary>
        private eJointStatus presizeJoint4ColumnFlange_BeamSituation(RectangularBoltPattern BoltPattern, bool bShowLoadCaseName)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;

            m_bRedoAllChecking = false;

            do
            {
                m_bRedoAllChecking = false;//all cases have to be re done only if this is changed

                JointDesignReport currentReport = new JointDesignReport(new UnitsManager(m_joint.Units));
                currentReport.Name = Prompts.Instance["SingleSideEndPlate_ReportTitle"];

                setInputBeamData(currentReport);

                for(int i=0; i<m_sCaseName.Length;i++)
                {
                    m_dfP_proj[i] = Math.Abs(m_dfP_proj[i]);

                    if (bShowLoadCaseName)
                    {
                        currentReport.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
                    }

                    // Rebuilt so a diameter changed by the previous case is used.
                    getBoltPattern(out BoltPattern, false);
                    getWeldLengths4Presize();

                    if (i == 0)
                    {
                        eStatus = presizeBolts4ColumnFlange_BeamSituation(currentReport, ref BoltPattern, i);
                    }
                    else
                    {
                        if (presizeBolts4ColumnFlange_BeamSituation(currentReport, ref BoltPattern, i) == eJointStatus.AST_JOINT_ERROR)
                        {
                            eStatus = eJointStatus.AST_JOINT_ERROR;
                        }
                    }

                    if (presizePlate4ColumnFlange_BeamSituation(currentReport, BoltPattern, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }

                    // The web weld is sized first, then the flange weld.
                    if (presizeWeld4ColumnFlange_BeamSituation(currentReport, true, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }

                    if (presizeWeld4ColumnFlange_BeamSituation(currentReport, false, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }
                    
                    // The column check does not resize anything; it only reports and sets the
                    // status.
                    if (checkColumn(currentReport, i) == eJointStatus.AST_JOINT_ERROR)
                    {
                        eStatus = eJointStatus.AST_JOINT_ERROR;
                    }
                }

                Utils.SetParametersConnectionCapacity(m_joint, this, currentReport);

                //Connection capacity
                setConnectionCappacity(currentReport);
                //end of connection capacity

                //error report
                currentReport.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");

                if (m_DetailedReportFormat ==eDetailedReportFormat.RTF)
                {
                    currentReport.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
                }
                else
                {
                    currentReport.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
                }
                //end of error report

            }while(m_bRedoAllChecking);

            return eStatus;
        }

        /// <summary>
        /// Moment end-plate bolt check for one case. The bolt data for this case's moment sign give
        /// the distance between the bolt centres, the moment and shear bolt counts, and the spacing
        /// limits applied to the pattern.
        /// </summary>
        private eJointStatus checkBolts4ColumnFlange_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            if (BoltPattern.nh == 0 || BoltPattern.nv == 0)
            {
                //beam without holes, no bolt pattern defined!
                return eJointStatus.AST_JOINT_OK;
            }

            eJointStatus eStatus;
            
            //material
            double[] dft = new double[2];
            dft[0] = m_dfPlateThickness;
            dft[1] =  getMainBeamFaceThickness();

            bool bCheckWeldOnWeb;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1],out bCheckWeldOnWeb,true);

            double dfDistBtwWeightCenters;
            int numberOfMomentCapableBolts;
            int numberOfShearCapableBolts;
            double dfMinSpacing;
            double dfMaxSpacing;
            // Also sets m_dfPlateBendingLength, which the plate check that follows reads.
            computeBoltData4ColumnFlange_BeamSituation(out dfDistBtwWeightCenters, out numberOfMomentCapableBolts, out numberOfShearCapableBolts, out dfMinSpacing, out dfMaxSpacing,nTorsorsIndex);
            BoltPattern.MinSpacing = dfMinSpacing;
            BoltPattern.MaxSpacing = dfMaxSpacing;

            eStatus = eJointStatus.AST_JOINT_OK;

            //bolts checking only - only for a few bolts                
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            BoltStrengthCheck_MomentEndPlate boltsCheck = new BoltStrengthCheck_MomentEndPlate(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units), 
                Report, m_NAStandard,
                m_DesignSystem, BoltPattern, dft, 
                dfDistBtwWeightCenters, numberOfMomentCapableBolts, numberOfShearCapableBolts, m_dfBoltFlangeDist, !bCheckWeldOnWeb);

            double dfEdge1 = 0.0;
            double dfEdge2 = 0.0;

            // Edge offsets on the main beam flange: half of the flange width minus the pattern
            // length, less the pattern edge on each side.
            dfEdge1 =  (((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH) -
                                        BoltPattern.HorizLength) / 2.0 - BoltPattern.ehL;
            dfEdge2 = ( ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH) - 
                        BoltPattern.HorizLength) / 2.0  - BoltPattern.ehR;

            boltsCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            boltsCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
            boltsCheck.BoltHorizontalRightOffset[1] = dfEdge2;
            boltsCheck.BoltHorizontalLeftOffset[1] = dfEdge1;
            // The moment, projected axial force and projected shear are checked together.
            eStatus = (boltsCheck.Check(m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            
            return eStatus;
        }

        /// <summary>
        /// Column-path plate check against the flange force, with the column situation and the
        /// bending length from the latest bolt-data call.
        /// </summary>
        private eJointStatus checkPlate4ColumnFlange_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            double dfBeamThickness = getMainBeamFaceThickness();
            double dfTotalMomentForce = m_dfM[nTorsorsIndex] * 1000.0 / (m_SecBeamProfileData.H - m_SecBeamProfileData.tf) + m_dfP_proj[nTorsorsIndex] / 2.0;
            IProfType profType = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfProfileWidth = profType.getGeometricalData(eProfCommonData.AD_PROF_H);


            //plate checking and crippling (web crippling)
            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            EndPlateStrengthCheck strengthCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard,
                    BoltPattern, m_DesignSystem, m_dfPlateThickness, dfBeamThickness, m_dfPlateHeight, m_dfPlateWidth,
                    m_PlateMaterial, dfProfileWidth);
            strengthCheck.ColumnSituation = true;
            strengthCheck.PlateBendingLength = m_dfPlateBendingLength;
            eStatus = (strengthCheck.Check(dfTotalMomentForce) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;

            return eStatus;
        }

        /// <summary>
        /// Checks the column against the flange force. It uses the column's outer section area,
        /// both profiles, the plate thickness, the flange weld size and the distance from the
        /// secondary beam to the nearer column end.
        /// </summary>
        private eJointStatus checkColumn(JointDesignReport Report, int nTorsorsIndex)
        {
            //check in case of column
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            double dfTotalMomentForce = m_dfM[nTorsorsIndex] * 1000.0 / (m_SecBeamProfileData.H - m_SecBeamProfileData.tf) + m_dfP_proj[nTorsorsIndex] / 2.0;
            
            // Area of the main beam's outer section polygon.
            double dfArea = ((IBeam)m_joint.InputObjects[0]).getProfType().getOuterAugPolygon (true, 0.0, true, true).Area;

            ProfileData columnProfileData = new ProfileData();
            ProfileData secBeamProfileData = new ProfileData();
            Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref columnProfileData);
            Utils.setProfileData((IBeam)m_joint.InputObjects[1], ref secBeamProfileData);
            
            // The flange weld size, with C800_Thickness as the default.
            double dfSec1FlTop = (double)Utils.getJointParameter(m_joint, "Sec1FlTop", m_dfDefaultWeldThickness);
            
            double dfDistToColumnTop = computeDistBtwSecBeamAndColTop((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1]);

            Report.AddChapter(Prompts.Instance["JCheck_ColumnChecking"]);
            ColumnStrengthCheck columnCheck = new ColumnStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dfArea, 
                                                                      m_MainBeamMaterial, columnProfileData, secBeamProfileData, 
                                                                      m_dfPlateThickness, dfSec1FlTop, dfDistToColumnTop);
            eStatus = (columnCheck.Check(dfTotalMomentForce) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            //end of check column

            return eStatus;
        }

        /// <summary>
        /// Returns the smallest of four distances: from each end origin of the secondary beam to
        /// the planes through the main beam's start and end, normal to its axis. With beam ends 400
        /// and 600 from the start plane and 2600 and 2800 from the end plane, it returns 400.
        /// </summary>
        private double computeDistBtwSecBeamAndColTop(IBeam mainBeam, IBeam secBeam)
        {
            plane FirstBeamStartPlane = new planeClass();
            plane FirstBeamEndPlane = new planeClass();

            FirstBeamStartPlane.CreateFromPointAndNormal((Point3d)mainBeam.PhysicalCSStart.Origin, (Vector3d)mainBeam.PhysicalCSStart.XAxis);
            FirstBeamEndPlane.CreateFromPointAndNormal((Point3d)mainBeam.PhysicalCSEnd.Origin, (Vector3d)mainBeam.PhysicalCSEnd.XAxis);

            double dfDistStartS = FirstBeamStartPlane.get_DistanceTo((Point3d)secBeam.PhysicalCSStart.Origin);
            double dfDistEndS = FirstBeamStartPlane.get_DistanceTo((Point3d)secBeam.PhysicalCSEnd.Origin);
            double dfDistStartE = FirstBeamEndPlane.get_DistanceTo((Point3d)secBeam.PhysicalCSStart.Origin);
            double dfDistEndE = FirstBeamEndPlane.get_DistanceTo((Point3d)secBeam.PhysicalCSEnd.Origin);

            double dfMin = System.Math.Min(System.Math.Min(dfDistStartS, dfDistEndS), System.Math.Min(dfDistStartE,dfDistEndE));
            return dfMin;
        }

        /// <summary>
        /// Column-path weld check for one case: either the web weld with Sec1Web or the flange weld
        /// with Sec1FlTop, checked against the flange force.
        /// </summary>
        private eJointStatus checkWeld4ColumnFlange_BeamSituation(JointDesignReport Report, bool bCheckWeldOnWeb, int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.AST_JOINT_NOT_CHECKED;
            double dfTotalMomentForce = m_dfM[nTorsorsIndex] * 1000.0 / (m_SecBeamProfileData.H - m_SecBeamProfileData.tf)  + m_dfP_proj[nTorsorsIndex] / 2.0;
            double dfWeldThickness = (double)Utils.getJointParameter(m_joint, "Sec1Web", m_dfDefaultWeldThickness);
            double dfWeldThicknessAdditional = (double)Utils.getJointParameter(m_joint, "Sec1FlTop", m_dfDefaultWeldThickness);

            int nNumberOfWelds = 1;
            double[] dfFu = new double[2];
            double[] dfthickness = new double[2];
            dfthickness[0] = m_dfPlateThickness;
            // The secondary beam thickness matches the weld checked.
            if (bCheckWeldOnWeb) 
            {
                dfthickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_WEB_THICKNESS);
            }
            else
            {
                dfthickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
            }
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;

            if (bCheckWeldOnWeb)
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
            }
            
            WeldStrengthCheck weldCheck;
            if (bCheckWeldOnWeb)
            {
                weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard,
                    m_DesignSystem, m_dfWeldLengthOnWeb, dfWeldThickness,
                    m_dfFEXX, nNumberOfWelds, dfthickness, dfFu, true);
            }
            else
            {
                weldCheck = new WeldStrengthCheck(NAJoints.SingleSideEndPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard,
                    m_DesignSystem, m_dfWeldLengthOnFlange, dfWeldThicknessAdditional,
                    m_dfFEXX, nNumberOfWelds, dfthickness, dfFu, true);
            }
            weldCheck.doCheckMaxWeldSize = false;
            weldCheck.StrengthCheck1Obj = true;
            weldCheck.ColumnFlangeSituation = true;
            eStatus = (weldCheck.Check(dfTotalMomentForce) == Constants.CHECK_OK)?eJointStatus.AST_JOINT_OK:eJointStatus.AST_JOINT_ERROR;
            
            return eStatus;
        }

        /// <summary>
        /// Walks the bolt row levels y from the first level, comparing each with 0 and with the
        /// secondary beam height H. This gives how far rows stand outside the depth and the plate
        /// bending length. Rows are then split about their mean level into an upper and a lower
        /// set, which gives the distance between their centres and the moment and shear bolt
        /// counts, and computeMinMaxSpacing runs last. m_dfBoltFlangeDist and
        /// m_dfPlateBendingLength are set as side effects.
        /// </summary>
        private void computeBoltData4ColumnFlange_BeamSituation(out double dfDistBtwWeightCenters, out int nNumberOfMomentCapableBolts, out int nNumberOfShearCapableBolts, out double dfMinSpacing, out double dfMaxSpacing, int nTorsorsIndex)
        {
            dfDistBtwWeightCenters = 0.0;
            nNumberOfMomentCapableBolts = 0;
            nNumberOfShearCapableBolts = 0;

            // Edge and spacing defaults here use the configured default diameter.
            double dfBoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            double dfDefEdgeDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * dfBoltDiameter, 5.0);
            double dfDefIntermedDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles") * dfBoltDiameter, 5.0);
            int nVertPattern = (int)Utils.getJointParameter(m_joint, "VertLayout", 0);
            double dfBoltLevel = (double)Utils.getJointParameter(m_joint, "LayoutDist", -30.0);
            int nPlateHeight = (int)Utils.getJointParameter(m_joint, "PlateHeightBy", 0);
            double dfPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight", 100.0);
            int nNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", 2);
            int nNoBoltsGr2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr2", 0);
            int nNoBoltsGr3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr3", 0);
            double dfEdgeDistance = (double)Utils.getJointParameter(m_joint, "EdgeDistance", dfDefEdgeDistance);
            double dfDist2FirstGr = (double)Utils.getJointParameter(m_joint, "Dist2FirstGr", 30.0);
            double dfDist2SecGr = (double)Utils.getJointParameter(m_joint, "Dist2SecGr", 30.0);
            double dfSpacingGr1 = (double)Utils.getJointParameter(m_joint, "SpacingGr1", 2 * dfDefIntermedDistance);
            double dfSpacingGr2 = (double)Utils.getJointParameter(m_joint, "SpacingGr2", dfDefIntermedDistance);
            double dfSpacingGr3 = (double)Utils.getJointParameter(m_joint, "SpacingGr3", dfDefIntermedDistance);

            int numberOfBoltsPerSide = (int)Utils.getJointParameter(m_joint, "NoBoltsPerSide", 1);
            double dfIntermedDist = (double)Utils.getJointParameter(m_joint, "IntermedDist", dfDefIntermedDistance);

            // dfSecMainBeamWidth holds the secondary beam's H.
            double dfSecMainBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_H);

            double dfTmp = 0.0;
            double dfMax1 = 0.0;

            double y = 0.0;
            double topBoltDistance = 0.0;
            bool bBelowFlange = false;
            bool bMaxFound = false;
            double dfz = y;
            // VertLayout 0 starts at -LayoutDist + EdgeDistance, layout 3 at LayoutDist, and other
            // layouts at 0. LayoutDist -30 with an edge of 35 gives 65.
            switch (nVertPattern)
            {
                case 0:
                    y = -dfBoltLevel + dfEdgeDistance;
                    break;
                case 3:
                    y = dfBoltLevel;
                    break;
            }

            double dfMin1 = 0.0;
            dfTmp = 0.0;
            dfMax1 = 0.0;

            topBoltDistance = 0.0;
            bBelowFlange = false;
            bMaxFound = false;

            dfz = y;
            // At a level of 0 or less, dfTmp and topBoltDistance take the distance -y. Above 0,
            // topBoltDistance adds y once, and bBelowFlange blocks further additions.
            if (y < 0.0 || Utils.Equals(y, 0.0))
            {

                dfTmp = -y;
                topBoltDistance = -y;
            }
            else
            {
                topBoltDistance = y + topBoltDistance;
                bBelowFlange = true;
            }

            // The first level at or past H fixes dfMax1 = y - H. dfMin1 follows H - y while levels
            // stay inside, and at the first level past H it becomes y - H plus its last inside
            // value.
            if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
            {

                if (Utils.Equals(dfMax1, 0.0))
                {

                    dfMax1 = y - dfSecMainBeamWidth;
                }
            }

            if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
            {

                if (!bMaxFound)
                {

                    dfMin1 = y - dfSecMainBeamWidth + dfMin1;
                    bMaxFound = true;
                }
            }
            else
            {
                dfMin1 = dfSecMainBeamWidth - y;
            }

            // The same tests run for each row of group 1, then for the level after Dist2FirstGr,
            // group 2, the level after Dist2SecGr, and group 3.
            for (int i = 0; i < nNoBoltsGr1; i++)
            {

                if (i > 0)
                {
                    y = y + dfSpacingGr1;
                }

                if (y < 0.0 || Utils.Equals(y, 0.0))
                {

                    dfTmp = -y;
                    topBoltDistance = -y;
                }
                else
                {
                    if (!bBelowFlange)
                    {

                        topBoltDistance = y + topBoltDistance;
                        bBelowFlange = true;
                    }
                }

                if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
                {

                    if (Utils.Equals(dfMax1, 0.0))
                    {

                        dfMax1 = y - dfSecMainBeamWidth;
                    }
                }

                if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
                {

                    if (!bMaxFound)
                    {

                        dfMin1 = y - dfSecMainBeamWidth + dfMin1;
                        bMaxFound = true;
                    }
                }
                else
                {
                    dfMin1 = dfSecMainBeamWidth - y;
                }
            }

            y = y + dfDist2FirstGr;
            if (y < 0.0 || Utils.Equals(y, 0.0))
            {

                dfTmp = -y;
                topBoltDistance = -y;
            }
            else
            {
                if (!bBelowFlange)
                {

                    topBoltDistance = y + topBoltDistance;
                    bBelowFlange = true;
                }
            }

            if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
            {

                if (Utils.Equals(dfMax1, 0.0))
                {

                    dfMax1 = y - dfSecMainBeamWidth;
                }
            }

            if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
            {

                if (!bMaxFound)
                {

                    dfMin1 = y - dfSecMainBeamWidth + dfMin1;
                    bMaxFound = true;
                }
            }
            else
            {
                dfMin1 = dfSecMainBeamWidth - y;
            }

            for (int i = 0; i < nNoBoltsGr2; i++)
            {

                if (i > 0)
                {
                    y = y + dfSpacingGr2;
                }

                if (y < 0.0 || Utils.Equals(y, 0.0))
                {

                    dfTmp = -y;
                    topBoltDistance = -y;
                }
                else
                {
                    if (!bBelowFlange)
                    {

                        topBoltDistance = y + topBoltDistance;
                        bBelowFlange = true;
                    }
                }

                if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
                {

                    if (Utils.Equals(dfMax1, 0.0))
                    {

                        dfMax1 = y - dfSecMainBeamWidth;
                    }
                }

                if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
                {

                    if (!bMaxFound)
                    {

                        dfMin1 = y - dfSecMainBeamWidth + dfMin1;
                        bMaxFound = true;
                    }
                }
                else
                {
                    dfMin1 = dfSecMainBeamWidth - y;
                }
            }

            y = y + dfDist2SecGr;
            if (y < 0.0 || Utils.Equals(y, 0.0))
            {

                dfTmp = -y;
                topBoltDistance = -y;
            }
            else
            {
                if (!bBelowFlange)
                {

                    topBoltDistance = y + topBoltDistance;
                    bBelowFlange = true;
                }
            }

            if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
            {

                if (Utils.Equals(dfMax1, 0.0))
                {

                    dfMax1 = y - dfSecMainBeamWidth;
                }
            }

            if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
            {

                if (!bMaxFound)
                {

                    dfMin1 = y - dfSecMainBeamWidth + dfMin1;
                    bMaxFound = true;
                }
            }
            else
            {
                dfMin1 = dfSecMainBeamWidth - y;
            }

            for (int i = 0; i < nNoBoltsGr3; i++)
            {

                if (i > 0)
                {
                    y = y + dfSpacingGr3;
                }

                if (y < 0.0 || Utils.Equals(y, 0.0))
                {

                    dfTmp = -y;
                    topBoltDistance = -y;
                }
                else
                {
                    if (!bBelowFlange)
                    {

                        topBoltDistance = y + topBoltDistance;
                        bBelowFlange = true;
                    }
                }

                if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
                {

                    if (Utils.Equals(dfMax1, 0.0))
                    {

                        dfMax1 = y - dfSecMainBeamWidth;
                    }
                }

                if (y > dfSecMainBeamWidth || Utils.Equals(y, dfSecMainBeamWidth))
                {

                    if (!bMaxFound)
                    {

                        dfMin1 = y - dfSecMainBeamWidth + dfMin1;
                        bMaxFound = true;
                    }
                }
                else
                {
                    dfMin1 = dfSecMainBeamWidth - y;
                }
            }

            // If either side is zero, the other becomes the bolt-flange distance; if both are
            // nonzero, the smaller one does. Rows all strictly between 0 and H leave both zero, so
            // computeJointSituation keeps the beam-to-beam path.
            if (System.Math.Abs(dfMax1) < 0.000001 || System.Math.Abs(dfTmp) < 0.000001)
            {
                m_dfBoltFlangeDist = dfTmp + dfMax1;
            }
            else
            {

                m_dfBoltFlangeDist = System.Math.Min(dfMax1, dfTmp);
            }

            // A non-negative moment uses topBoltDistance as the bending length, and a negative
            // moment uses dfMin1.
            if (m_dfM[nTorsorsIndex] > 0.0 || Utils.Equals(m_dfM[nTorsorsIndex], 0.0))
            {
                m_dfPlateBendingLength = topBoltDistance;
            }
            else
            {
                m_dfPlateBendingLength = dfMin1;
            }

            // The second pass measures rows from the first row at 0 and averages their levels.
            // Group 1 of 4 at 80 sums 80 + 160 + 240 = 480 over 4 rows, a mean of 120.
            int nNoBoltsGr11 = 0;
            int nNoBoltsGr22 = 0;
            double dfOffsetFromColumn = 0.0;
            y = 0.0;
            for (int i = 1; i < nNoBoltsGr1; i++)
            {
                y = i * dfSpacingGr1;
                dfOffsetFromColumn = dfOffsetFromColumn + y;
            }

            if (nNoBoltsGr2 > 0)
            {
                y = y + dfDist2FirstGr;
                dfOffsetFromColumn = dfOffsetFromColumn + y;
                for (int i = 1; i < nNoBoltsGr2; i++)
                {
                    y = y + dfSpacingGr2;
                    dfOffsetFromColumn = dfOffsetFromColumn + y;
                }
            }

            if (nNoBoltsGr3 > 0)
            {
                y = y + dfDist2SecGr;
                dfOffsetFromColumn = dfOffsetFromColumn + y;
                for (int i = 1; i < nNoBoltsGr3; i++)
                {
                    y = y + dfSpacingGr3;
                    dfOffsetFromColumn = dfOffsetFromColumn + y;
                }
            }

            dfOffsetFromColumn = dfOffsetFromColumn / (nNoBoltsGr1 + nNoBoltsGr2 + nNoBoltsGr3);

            double dfTopBoltWeightCenter = 0.0;
            double dfBottomBoltWeightCenter = 0.0;
            y = 0.0;
            // Rows above the mean count as upper and add to the top centre, and the others count
            // as lower. In the example, 0 and 80 are upper and 160 and 240 lower, giving centres
            // of 40 and 200 and a distance of 160.
            for (int i = 0; i < nNoBoltsGr1; i++)
            {
                y = i * dfSpacingGr1;
                if (y < dfOffsetFromColumn && !Utils.Equals(y, dfOffsetFromColumn))
                {
                    nNoBoltsGr11++;
                    dfTopBoltWeightCenter = dfTopBoltWeightCenter + y;
                }
                else
                {
                    nNoBoltsGr22++;
                    if (nNoBoltsGr22 == 1)
                    {
                        dfBottomBoltWeightCenter = y;
                    }
                    else
                    {
                        dfBottomBoltWeightCenter = dfBottomBoltWeightCenter + y;
                    }
                }
            }

            // Groups 2 and 3 continue from the last level with their gap and spacings, sorted by
            // the same mean test.
            if (nNoBoltsGr2 > 0)
            {
                y = y + dfDist2FirstGr;

                if (y < dfOffsetFromColumn && !Utils.Equals(y, dfOffsetFromColumn))
                {
                    nNoBoltsGr11++;
                    dfTopBoltWeightCenter = dfTopBoltWeightCenter + y;
                }
                else
                {
                    nNoBoltsGr22++;
                    if (nNoBoltsGr22 == 1)
                    {
                        dfBottomBoltWeightCenter = y;
                    }
                    else
                    {
                        dfBottomBoltWeightCenter = dfBottomBoltWeightCenter + y;
                    }
                }

                for (int i = 1; i < nNoBoltsGr2; i++)
                {
                    y = y + dfSpacingGr2;
                    if (y < dfOffsetFromColumn && !Utils.Equals(y, dfOffsetFromColumn))
                    {
                        nNoBoltsGr11++;
                        dfTopBoltWeightCenter = dfTopBoltWeightCenter + y;
                    }
                    else
                    {
                        nNoBoltsGr22++;
                        if (nNoBoltsGr22 == 1)
                        {
                            dfBottomBoltWeightCenter = y;
                        }
                        else
                        {
                            dfBottomBoltWeightCenter = dfBottomBoltWeightCenter + y;
                        }
                    }
                }
            }

            if (nNoBoltsGr3 > 0)
            {
                y = y + dfDist2SecGr;

                if (y < dfOffsetFromColumn && !Utils.Equals(y, dfOffsetFromColumn))
                {
                    nNoBoltsGr11++;
                    dfTopBoltWeightCenter = dfTopBoltWeightCenter + y;
                }
                else
                {
                    nNoBoltsGr22++;
                    if (nNoBoltsGr22 == 1)
                    {
                        dfBottomBoltWeightCenter = y;
                    }
                    else
                    {
                        dfBottomBoltWeightCenter = dfBottomBoltWeightCenter + y;
                    }
                }

                for (int i = 1; i < nNoBoltsGr3; i++)
                {
                    y = y + dfSpacingGr3;
                    if (y < dfOffsetFromColumn && !Utils.Equals(y, dfOffsetFromColumn))
                    {
                        nNoBoltsGr11++;
                        dfTopBoltWeightCenter = dfTopBoltWeightCenter + y;
                    }
                    else
                    {
                        nNoBoltsGr22++;
                        if (nNoBoltsGr22 == 1)
                        {
                            dfBottomBoltWeightCenter = y;
                        }
                        else
                        {
                            dfBottomBoltWeightCenter = dfBottomBoltWeightCenter + y;
                        }
                    }
                }
            }

            // With a non-negative moment, upper rows resist moment and lower rows shear, each
            // counted as two sides times bolts per side; a negative moment swaps them. With
            // NoBoltsPerSide 1, the example gives 4 and 4.
            if (m_dfM[nTorsorsIndex] > 0.0 || Utils.Equals(m_dfM[nTorsorsIndex], 0.0))
            {
                nNumberOfMomentCapableBolts = 2 * numberOfBoltsPerSide * nNoBoltsGr11;
                nNumberOfShearCapableBolts = 2 * numberOfBoltsPerSide * nNoBoltsGr22;
            }
            else
            {
                nNumberOfMomentCapableBolts = 2 * numberOfBoltsPerSide * nNoBoltsGr22;
                nNumberOfShearCapableBolts = 2 * numberOfBoltsPerSide * nNoBoltsGr11;
            }

            // PlateHeightBy 2 or 3 swaps the moment and shear counts once more.
            if ((nPlateHeight == 2) || (nPlateHeight == 3))
            {
                int nTmp = nNumberOfMomentCapableBolts;
                nNumberOfMomentCapableBolts = nNumberOfShearCapableBolts;
                nNumberOfShearCapableBolts = nTmp;
            }

            // Averages become centres, and the lower centre minus the upper centre is the distance
            // returned.
            dfTopBoltWeightCenter = dfTopBoltWeightCenter / nNoBoltsGr11;
            dfBottomBoltWeightCenter = dfBottomBoltWeightCenter / nNoBoltsGr22;
            dfDistBtwWeightCenters = dfBottomBoltWeightCenter - dfTopBoltWeightCenter;
            // Spacing limits start from dfz, the first level before any row loop moved it.
            computeMinMaxSpacing(dfEdgeDistance, dfDist2FirstGr, dfDist2SecGr, dfSpacingGr1, dfSpacingGr2, dfSpacingGr3, nNoBoltsGr1, nNoBoltsGr2, nNoBoltsGr3,
                                dfSecMainBeamWidth, dfz, numberOfBoltsPerSide, dfIntermedDist, out dfMinSpacing, out dfMaxSpacing);

        }

        /// <summary>
        /// Finds the smallest and largest spacing between consecutive rows in the same zone: below
        /// 0, from 0 up to the beam height, or above it. A spacing counts only when a row lands in
        /// the same zone as the row before. Group 1 starts at the initial level without a start
        /// distance, and groups 2 and 3 add theirs first. Both outputs stay 0 when nothing
        /// qualifies.
        /// </summary>
        private void computeMinMaxSpacing(double dStartDistGr1, double dStartDistGr2, double dStartDistGr3, 
            double dIntermDistGr1, double dIntermDistGr2, double dIntermDistGr3,
            int nNoBoltsGr1, int nNoBoltsGr2, int nNoBoltsGr3, double dSecBeamHeight, double dInitialBoltLvl, int nNoColsPerSide,double dHrIntermedDist, out double dfMinSpacing, out double dfMaxSpacing)
        {
            dfMinSpacing = 0.0;
            dfMaxSpacing = 0.0;

            bool bMinMaxFound = false;

            double dBoltLvl = dInitialBoltLvl;
            int nSpacingGroup = -1;
            double dSpacing = 0.0;
            int i = 0;
            
            // Example: levels 65 and 165 with a height of 300 both fall in the middle zone, so 100
            // becomes both the minimum and the maximum.
            for (i = 0; i < nNoBoltsGr1; i++)
            {
                if (i > 0)
                {
                    dBoltLvl += dIntermDistGr1;
                    dSpacing = dIntermDistGr1;
                }

                // A level exactly equal to the height matches no zone and leaves the previous zone
                // unchanged.
                if (dBoltLvl < 0.0)
                {
                    if (nSpacingGroup == 0)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 0;
                }
                else if (dBoltLvl < dSecBeamHeight)
                {
                    if (nSpacingGroup == 1)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 1;
                }
                else if (dBoltLvl > dSecBeamHeight)
                {
                    if (nSpacingGroup == 2)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 2;
                }
            }

            for (i = 0; i < nNoBoltsGr2; i++)
            {
                if (i > 0)
                {
                    dBoltLvl += dIntermDistGr2;
                    dSpacing = dIntermDistGr2;

                }
                else
                {
                    // The first row of group 2 adds the group's start distance, and that distance
                    // is also the spacing tested.
                    dBoltLvl += dStartDistGr2;
                    dSpacing = dStartDistGr2;
                }

                if (dBoltLvl < 0.0)
                {
                    if (nSpacingGroup == 0)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 0;
                }
                else if (dBoltLvl < dSecBeamHeight)
                {
                    if (nSpacingGroup == 1)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 1;
                }
                else if (dBoltLvl > dSecBeamHeight)
                {
                    if (nSpacingGroup == 2)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 2;
                }
                
            }

            for (i = 0; i < nNoBoltsGr3; i++)
            {
                if (i > 0)
                {
                    dBoltLvl += dIntermDistGr3;
                    dSpacing = dIntermDistGr3;
                }
                else
                {
                    dBoltLvl += dStartDistGr3;
                    dSpacing = dStartDistGr3;
                }

                if (dBoltLvl < 0.0)
                {
                    if (nSpacingGroup == 0)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 0;
                }
                else if (dBoltLvl < dSecBeamHeight)
                {
                    if (nSpacingGroup == 1)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 1;
                }
                else if (dBoltLvl > dSecBeamHeight)
                {
                    if (nSpacingGroup == 2)
                    {
                        if (!bMinMaxFound)
                        {
                            dfMinSpacing = dSpacing;
                            dfMaxSpacing = dSpacing;
                            bMinMaxFound = true;
                        }
                        else
                        {
                            dfMinSpacing = System.Math.Min(dfMinSpacing, dSpacing);
                            dfMaxSpacing = System.Math.Max(dfMaxSpacing, dSpacing);
                        }
                    }
                    nSpacingGroup = 2;
                }
                
            }

            // With more than one column per side, the horizontal spacing between columns also
            // counts toward the limits.
            if (nNoColsPerSide > 1)
            {
                if (!bMinMaxFound)
                {
                    dfMinSpacing = dHrIntermedDist;
                    dfMaxSpacing = dHrIntermedDist;
                    bMinMaxFound = true;
                }
                else
                {
                    dfMinSpacing = System.Math.Min(dfMinSpacing, dHrIntermedDist);
                    dfMaxSpacing = System.Math.Max(dfMaxSpacing, dHrIntermedDist);
                }
            }
        }

        /// <summary>
        /// Presize plate width. Layout 0 uses the Width parameter. Layout 1 uses the secondary
        /// flange width plus both edges. Other layouts add both edges, the centre distance and the
        /// spacings on both sides: edges of 35, a centre of 100 and two bolts per side at 70 give
        /// 35 + 35 + 100 + 140 = 310.
        /// </summary>
        private void computePlateWidth4Presize()
        {
            m_dfPlateWidth = 0.0;

            double dfBoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            double dfDefEdgeDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * dfBoltDiameter, 5.0);
            double dfDefIntermedDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles") * dfBoltDiameter, 5.0);

            int nHorizLayout = (int)Utils.getJointParameter(m_joint, "HorizLayout", 2);
            double dfPlateWidth = (double)Utils.getJointParameter(m_joint, "Width", 100.0);
            int nBoltsOnGaugeLines = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLines", 1);
            double dfCenterDistBtwCols = (double)Utils.getJointParameter(m_joint, "CenterDistance", 75.0);
            // Gauge-line bolts take the centre distance from the main beam.
            if (nBoltsOnGaugeLines ==1)
            {
                Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dfCenterDistBtwCols, false);
            }
            int nNumberOfBoltsPerSide = (int)Utils.getJointParameter(m_joint, "NoBoltsPerSide", 1);
            dfDefIntermedDistance = (double)Utils.getJointParameter(m_joint, "IntermedDist", dfDefIntermedDistance);
            double dfStartLvl1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", dfDefEdgeDistance);
            double dfStartLvl2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", dfDefEdgeDistance);
            
            switch (nHorizLayout)
            {
                case 0:
                    m_dfPlateWidth = dfPlateWidth;
                    break;
                case 1:
                    m_dfPlateWidth = dfStartLvl1 + dfStartLvl2 + ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_WIDTH);
                    break;
                default:
                    m_dfPlateWidth = dfStartLvl1 + dfStartLvl2 + dfCenterDistBtwCols + 2 * (nNumberOfBoltsPerSide - 1) * dfDefIntermedDistance;
                    break;
            }
        }
        
        /// <summary>
        /// Starts a report. It creates the unit formatter, adds the standard chapter, and adds a
        /// section for each beam with its profile run name, identifier and material run name. The
        /// materials must already be loaded by setDefaultValues.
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

            string sAstID="";
            string sRunName="";

            // The main beam comes first and the secondary beam second, matching the order of the
            // input objects.
            sAstID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
            sRunName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
            
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], sRunName, sAstID, m_MainBeamMaterial.MaterialRunName));

            sAstID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
            sRunName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();

            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], sRunName, sAstID, m_SecBeamMaterial.MaterialRunName));
        }
        
        /// <summary>
        /// Applies a gauge type. Utils returns the edge, the gauge-line flag, the centre distance,
        /// the bolts per side and the spacing, and these are written into joint parameters. For an
        /// unrotated main column with gauge-line bolts, a positive gauge distance from the column
        /// replaces the centre distance, and the bolts per side are capped at the column's gauge
        /// line count, or 1 if it has none.
        /// </summary>
        private void setGaugeValues(int nGaugeType, bool bColumnBeamSitation)
        {
            int nNoBoltsPerSide;
            double dfEdgeDistance;
            double dfNumberOfBoltsPerSide;
            int nBoltsOnGaugeLines;
            double dfIntermDist;
            
            bool bRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotated, true);

            Utils.GetGaugeValues4EndPlateJoints(nGaugeType, out dfEdgeDistance, out nBoltsOnGaugeLines, out dfNumberOfBoltsPerSide,
                out nNoBoltsPerSide, out dfIntermDist);

            if (nBoltsOnGaugeLines == 1)
            {
                if (bColumnBeamSitation && !bRotated)
                {
                    double dfCenterDistBtwCols;
                    Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dfCenterDistBtwCols, false);

                    if (dfCenterDistBtwCols > 0 && !Utils.Equals(dfCenterDistBtwCols, 0.0))
                    {
                        dfNumberOfBoltsPerSide = dfCenterDistBtwCols;
                    }

                    int nNumberOfBoltsPerRow = Utils.getNumberOfGaugeLines((IBeam)m_joint.InputObjects[0]);
                    if (nNoBoltsPerSide > nNumberOfBoltsPerRow)
                    {
                        if (nNumberOfBoltsPerRow > 0)
                        {
                            nNoBoltsPerSide = nNumberOfBoltsPerRow;
                        }
                        else
                        {
                            nNoBoltsPerSide = 1;
                        }
                    }
                }
            }

            // Later presize steps read these parameters back instead of the locals.
            m_joint.SetJointParam(dfEdgeDistance, "PlateThickness");
            m_joint.SetJointParam(dfNumberOfBoltsPerSide, "CenterDistance");
            m_joint.SetJointParam(nNoBoltsPerSide, "NoBoltsPerSide");
            m_joint.SetJointParam(nBoltsOnGaugeLines, "BoltsOnGaugeLines");
            m_joint.SetJointParam(dfIntermDist, "IntermedDist");
        }

        /// <summary>
        /// Accepts a gauge setup when the larger side edge is at least 1.75 d, rounded up to 5 mm
        /// (metric) or 1/8 inch, and, for a column, when the plate width does not exceed the usable
        /// column width. A d of 22 gives 38.5, rounded to 40, so edges of 35 fail. PresizeJoint
        /// runs it before setDefaultValues, so m_DesignSystem holds the value from an earlier run
        /// or the constructor.
        /// </summary>
        private bool verifySituation4Presize(bool bMainBeamIsColumn)
        {
            //check if the plate width is greater as the minimum distance between bolt's row and plate top.
            //this is made to avoid the case when the minimum value is not boltsets holes
            bool bVerified = true;

            bool bMainBeamIsRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bMainBeamIsRotated, true);
            // Overwrites m_SecBeamProfileData with input object 0's data. setDefaultValues later
            // refills it from input object 1.
            Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref m_SecBeamProfileData);

            // Reads the stored diameter, which SetPresizeValues has not yet changed at this point
            // in PresizeJoint.
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));

            double dfPlateWidth;

            double dfBoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            double dfDefEdgeDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * dfBoltDiameter, 5.0);
            double dfDefIntermedDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles") * dfBoltDiameter, 5.0);

            double dfCenterDistBtwCols = (double)Utils.getJointParameter(m_joint, "CenterDistance", 75.0);
            int nNumberOfBoltsPerSide = (int)Utils.getJointParameter(m_joint, "NoBoltsPerSide", 1);
            double dfIntermedDistBtwCols = (double)Utils.getJointParameter(m_joint, "IntermedDist", dfDefIntermedDistance);
            double dfStartLvl1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", dfDefEdgeDistance);
            double dfStartLvl2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", dfDefEdgeDistance);
            
            int nHorizLayout = (int)Utils.getJointParameter(m_joint, "HorizLayout", 2);
            // Layout 0 takes both edges as half the plate width beyond W. Other layouts build the
            // width from the edges, the centre distance and one side's spacings.
            if (nHorizLayout == 0)
            {
                dfPlateWidth = (double)Utils.getJointParameter(m_joint, "Width", 100.0);
                dfStartLvl1 = (dfPlateWidth- m_SecBeamProfileData.W)/2.0;
                dfStartLvl2 = (dfPlateWidth- m_SecBeamProfileData.W)/2.0;
            }
            else
            {
                dfPlateWidth = dfStartLvl1 + dfStartLvl2 + dfCenterDistBtwCols + (nNumberOfBoltsPerSide -1) * dfIntermedDistBtwCols;
            }
            
            double dfMin;

            if (m_DesignSystem == DesignSystem.Metric)
            {
                dfMin = Utils.roundValueUp(1.75 * m_dfBoltDiameter, 5.0);
            }
            else
            {
                dfMin = Utils.roundValueUp(1.75 * m_dfBoltDiameter, 0.125 * 25.4);
            }

            if (dfMin > Math.Max(dfStartLvl1, dfStartLvl2) && !Utils.Equals(Math.Max(dfStartLvl1, dfStartLvl2),dfMin))
            {
                bVerified = false;
            }

            if (bMainBeamIsColumn)
            {
                double dfColumnWidthToCheck;

                ProfileData columnProfileData = new ProfileData();
                Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref columnProfileData);

                // A rotated column offers H - 2 tf and an unrotated one its width W. H 300 with tf
                // 15 gives 270.
                if (bMainBeamIsRotated)
                {
                    dfColumnWidthToCheck = columnProfileData.H - 2 * columnProfileData.tf;
                    
                }
                else
                {
                    dfColumnWidthToCheck = columnProfileData.W;
                    
                }
                if (dfColumnWidthToCheck < dfPlateWidth && !Utils.Equals(dfColumnWidthToCheck,dfPlateWidth))
                {
                    bVerified = false;
                }
            }

            return bVerified;
        }

        /// <summary>
        /// Builds the plate frame from the two beams: X is the top direction, Z is the plate
        /// normal, taken as the reverse of the cut-end frame's Z on the secondary beam, and Y = Z x
        /// X. The three outputs receive these axes through setFrom.
        /// </summary>
        private void getPlateDirections(IBeam mainBeam, IBeam secBeam, out IVector3d vPlTopDir, out IVector3d vPlNorm, out IVector3d vPlSideDir)
        {
            vPlTopDir = (IVector3d)new Vector3dClass();
            vPlNorm = (IVector3d)new Vector3dClass();
            vPlSideDir = (IVector3d)new Vector3dClass();

            Vector3d vGlobZ = new Vector3dClass();
            vGlobZ.Create(0.0, 0.0, 1.0);

            ICS3d CS = (ICS3d)new CS3dClass();

            IVector3d zAxis = null;
            IVector3d Vect = (IVector3d)new Vector3dClass();
            IVector3d Nor = (IVector3d)new Vector3dClass();
            IPoint3d ptLocStart = mainBeam.StartPoint;
            IPoint3d ptLocEnd = mainBeam.EndPoint;
            ICS3d csStart = null;
            ICS3d csEnd = null;
            eBeamEnd eStart = default(eBeamEnd);
            eBeamEnd eEnd = default(eBeamEnd);
            // For an inclined main beam, X runs from its lowest to its highest end point.
            if (!Utils.Equals(ptLocStart.z, ptLocEnd.z))
            {
                IPoint3d ptHighest;
                IPoint3d ptLowest;

                Utils.getHighestPt(ptLocStart, ptLocEnd, (IVector3d)vGlobZ, out ptHighest);
                vGlobZ.Multiply(-1.0);
                Utils.getHighestPt(ptLocStart, ptLocEnd, (IVector3d)vGlobZ, out ptLowest);
                vGlobZ.Multiply(-1.0);
                
                Vect = ptHighest.Subtract(ptLowest);

                // The secondary beam's cut-end frame against the main beam supplies the normal.
                secBeam.getCutOuterCS(true, mainBeam, ref csStart, ref csEnd, ref eStart, ref eEnd, true);

                zAxis = csStart.ZAxis;
                zAxis.Multiply(-1.0);
            }
            else
            {
                // For a level main beam, X becomes global Z crossed with the normal, or the beam
                // direction when the two are parallel, and is then reversed.
                Vect = ptLocEnd.Subtract(ptLocStart);

                //get secondary beam end and start
                zAxis = mainBeam.PhysicalCSStart.YAxis;

                bool bRET;

                bool bIsMainColumnRotated;
                Utils.isMainBeamRotated(mainBeam, secBeam, out bIsMainColumnRotated, true);
                if (bIsMainColumnRotated)
                {
                    zAxis = mainBeam.PhysicalCSStart.YAxis;
                }
                else
                {
                    zAxis = mainBeam.PhysicalCSStart.ZAxis;
                }

                secBeam.getCutOuterCS(true, mainBeam, ref csStart, ref csEnd, ref eStart, ref eEnd, true);

                zAxis = csStart.ZAxis;
                zAxis.Multiply(-1.0);

                bRET = ((IVector3d)vGlobZ).IsParallelWith(zAxis);
                if (!bRET)
                {
                    Vect = ((IVector3d)vGlobZ).CrossProduct(zAxis);
                }
                Vect.Multiply(-1.0);
            }

            Nor = zAxis.CrossProduct(Vect);
            //Transfer to PhysicalCSStart
            CS.Origin = csStart.Origin;
            CS.XAxis = Vect;
            CS.YAxis = Nor;
            CS.ZAxis = zAxis;

            bool bIsMainColRotated = false;

            // When the secondary beam is rotated relative to the main beam, the frame turns by
            // -90° about its Z.
            Utils.isMainBeamRotated(secBeam, mainBeam, out bIsMainColRotated, true);

            if (bIsMainColRotated)
            {
                CS.RotateCSAroundZ(-Math.PI / 2.0);
            }

            vPlTopDir.setFrom(CS.XAxis);
            vPlNorm.setFrom(CS.ZAxis);
            vPlSideDir.setFrom(CS.YAxis);
        }

        /// <summary>
        /// Vertical offset between the plate top and the main beam top, used by the bolt checks. It
        /// is zero when the plate top direction is parallel to the main beam axis. Otherwise it is
        /// the distance between the main beam's first point along u and the secondary web's first
        /// point beyond the plate, signed by which is higher along w, plus the plate's offset from
        /// the upper flange. Failing geometry queries fall back to points built from profile sizes.
        /// </summary>
        private double getDistBtwPlateAndMainBeamTop()
        {
            double dfDist = 0.0;
            
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam secBeam = (IBeam)m_joint.InputObjects[1];
        
            IVector3d u, v, w;
            getPlateDirections(mainBeam, secBeam, out u, out v, out w);

            bool bParallelism = u.IsParallelWith(mainBeam.PhysicalCSMid.XAxis);
            
            if (bParallelism)
            {
                return dfDist;
            }

            double dfFlangeOffset = 0.0;
            Utils.getDistPlFromUpperFl_SSEndPLate(m_joint, (IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], ref dfFlangeOffset);

            Line3d line = new Line3dClass();
            IPoint3dArray ptArr = (IPoint3dArray)new Point3dArrayClass();
            // Main beam extent along u. If the body query throws, two points H/2 either side of
            // the mid origin are used instead.
            try
            {
                IAstModeler Modeller = mainBeam.getAstModeler(eBodyContext.AST_BODY_CONTEXT_PHYSICAL_BODY);
                line.CreateFromVectorAndPoint((Point3d)mainBeam.PhysicalCSMid.Origin, (Vector3d)u);
                ptArr = Modeller.intersectWithLine((ILine3d)line);
            }
            catch (Exception)
            {
                double dfHMain = mainBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_H);
                IPoint3d pt1 = mainBeam.PhysicalCSMid.Origin;
                IPoint3d pt2 = mainBeam.PhysicalCSMid.Origin;
                IVector3d vOffsetV = u;
                vOffsetV.Normalize();
                vOffsetV.Multiply(dfHMain / 2.0);
                pt1.Add(vOffsetV);
                ptArr.Add(pt1);
                vOffsetV.Normalize();
                vOffsetV.Multiply(-dfHMain / 2.0);
                pt2.Add(vOffsetV);
                ptArr.Add(pt2);
            }
            
            double dfOvemicAngle = 0.0;

            if (ptArr.Count > 0)
            {
                Utils.SortPoints(ref ptArr, u);
                IPoint3d ptTmpFrom = ptArr[0];

                ICS3d csSecStart = null;
                ICS3d csSecEnd = null;
                eBeamEnd eStart = default(eBeamEnd);
                eBeamEnd eEnd = default(eBeamEnd);
                secBeam.getCutOuterCS(true, mainBeam, ref csSecStart, ref csSecEnd, ref eStart, ref eEnd, true);

                double dfPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness"));
                double dfPlateClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance", 0.0);
                IPoint3d ptTmpTo = (IPoint3d)new Point3dClass();
                // Starts from whichever secondary beam end is cut against the main beam.
                if (eStart == eBeamEnd.AST_STRAIGHT_BEAM_POINT_START)
                {
                    ptTmpTo = secBeam.PhysicalCSStart.Origin;
                }
                else
                {
                    ptTmpTo = secBeam.PhysicalCSEnd.Origin;
                }
                
                // Meets the main beam body along the secondary beam axis and takes the first hit
                // along v. It then steps past the plate and clearance and intersects the secondary
                // beam web along u.
                try
                {
                    IAstModeler ModellerSecBeam = mainBeam.getAstModeler(eBodyContext.AST_BODY_CONTEXT_UNKNOWN);

                    line = new Line3dClass();
                    line.CreateFromVectorAndPoint((Point3d)ptTmpTo, (Vector3d)secBeam.PhysicalCSMid.XAxis);
                    ptArr = ModellerSecBeam.intersectWithLine((ILine3d)line);
                    Utils.SortPoints(ref ptArr, v);
                    ptTmpTo = ptArr[0];
                    IVector3d vOffsetV = (IVector3d)new Vector3dClass();
                    vOffsetV.setFrom(v);
                    vOffsetV.Normalize();
                    vOffsetV.Multiply(dfPlateThickness + dfPlateClearance);
                    ptTmpTo.Add(vOffsetV);

                    IAstModeler ModellerSecBeamWeb = secBeam.getAstModeler(eBodyContext.AST_BODY_CONTEXT_BOTTOM_WEB);
                    line.CreateFromVectorAndPoint((Point3d)ptTmpTo, (Vector3d)u);
                    ptArr = ModellerSecBeamWeb.intersectWithLine((ILine3d)line);

                }
                catch (Exception)
                {
                    // Fallback: an unrotated main beam starts at the cut frame origin, and a
                    // rotated one at the first of two points half a flange thickness either side
                    // of the column mid origin. After the same step past the plate, the secondary
                    // beam's top and bottom at H/2 are projected onto that plane.
                    ptArr.Clear();
                    
                    bool bIsMainColumnRotated = false;
                    Utils.isMainBeamRotated(mainBeam, secBeam, out bIsMainColumnRotated, true);

                    if (!bIsMainColumnRotated)
                    {
                        ptTmpTo = csSecStart.Origin;
                    }
                    else
                    {
                        double dfCol1ThicknessB = mainBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_FLANGE_THICKNESS);
                        IPoint3d ptTmpOffset1 = mainBeam.PhysicalCSMid.Origin;
                        IPoint3d ptTmpOffset2 = mainBeam.PhysicalCSMid.Origin;
                        IVector3d vOffsetV = mainBeam.PhysicalCSMid.YAxis;
                        vOffsetV.Normalize();
                        vOffsetV.Multiply(dfCol1ThicknessB / 2.0);
                        ptTmpOffset1.Add(vOffsetV);
                        ptArr.Add(ptTmpOffset1);
                        vOffsetV.Normalize();
                        vOffsetV.Multiply(-dfCol1ThicknessB / 2.0);
                        ptTmpOffset2.Add(vOffsetV);
                        ptArr.Add(ptTmpOffset2);
                        Utils.SortPoints(ref ptArr, v);
                        ptTmpTo = ptArr[0];

                    }

                    IVector3d vOffsetY = (IVector3d)new Vector3dClass();
                    vOffsetY.setFrom(v);
                    vOffsetY.Normalize();
                    vOffsetY.Multiply(dfPlateThickness + dfPlateClearance);
                    ptTmpTo.Add(vOffsetY);
                    plane PlaneSecBm1Web = new planeClass();
                    PlaneSecBm1Web.CreateFromPointAndNormal((Point3d)ptTmpTo, (Vector3d)v);
                    double dfH_Sec1Beam1 = secBeam.getProfType().getGeometricalData(eProfCommonData.AD_PROF_H);
                    IPoint3d ptPSec11 = secBeam.PhysicalCSMid.Origin;
                    IPoint3d ptPSec12 = secBeam.PhysicalCSMid.Origin;
                    vOffsetY = secBeam.PhysicalCSMid.ZAxis;
                    vOffsetY.Normalize();
                    vOffsetY.Multiply(dfH_Sec1Beam1 / 2.0);
                    ptPSec11.Add(vOffsetY);
                    ptPSec11.Project((IPlane)PlaneSecBm1Web, secBeam.PhysicalCSMid.XAxis);
                    vOffsetY.Normalize();
                    vOffsetY.Multiply(-dfH_Sec1Beam1 / 2.0);
                    ptPSec12.Add(vOffsetY);
                    ptPSec12.Project((IPlane)PlaneSecBm1Web, secBeam.PhysicalCSMid.XAxis);
                    ptArr.Clear();
                    ptArr.Add(ptPSec11);
                    ptArr.Add(ptPSec12);
                }

                // The first point along u is the reference. Its distance to the main beam point is
                // the offset, negative when the secondary point is the higher along w.
                if (ptArr.Count > 0)
                {
                    Utils.SortPoints(ref ptArr, u);
                    IPoint3d ptTmpFromOld = ptArr[0];
                    IPoint3d ptTmpFromProject = ptTmpFromOld;
                    plane plTmp = new planeClass();
                    plTmp.CreateFromPointAndNormal((Point3d)ptTmpFrom, (Vector3d)v);
                    ptTmpFromProject.Project((IPlane)plTmp, v);
                    plTmp.CreateFromPointAndNormal((Point3d)ptTmpFrom, (Vector3d)u);
                    ptTmpFromProject.Project((IPlane)plTmp, u);
                    plTmp = null;

                    dfOvemicAngle = ptTmpFrom.DistanceTo(ptTmpFromOld);
                    IPoint3d ptTestHightest;
                    Utils.getHighestPt(ptTmpFrom, ptTmpFromOld, w, out ptTestHightest);
                    if (Utils.Equals(ptTestHightest.x, ptTmpFromOld.x) &&
                        Utils.Equals(ptTestHightest.y, ptTmpFromOld.y) &&
                        Utils.Equals(ptTestHightest.z, ptTmpFromOld.z))
                    {
                        dfOvemicAngle = dfOvemicAngle * -1.0;
                    }
                }
            }
            // Example: an offset of 25 with the secondary point higher, plus a flange offset of
            // 10, gives -15.
            dfDist = dfOvemicAngle + dfFlangeOffset;

            return dfDist;
        }

        /// <summary>
        /// Adds the connection capacity section to the report's first chapter, with one paragraph
        /// for each of the maximum axial force and shear that is positive. The values come from
        /// what the checks stored in Report.ConnectionCapacity.
        /// </summary>
        private void setConnectionCappacity(JointDesignReport Report)
        {
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
            if (Report.ConnectionCapacity.MaxP > 0.0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0.0))
            {
                string tmp = (string)GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(tmp, ParagraphStatus.OK);
            }
            if (Report.ConnectionCapacity.MaxV > 0.0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0.0))
            {
                string tmp = (string)GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(tmp, ParagraphStatus.OK);
            }
        }
        #endregion
    }
}
