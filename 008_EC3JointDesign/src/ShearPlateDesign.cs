/*
 * Checks a shear-plate connection between the two input beams of a node, as a COM-visible stress
 * module behind the INodeStressAppModule interface, and writes a short text report plus a detailed
 * RTF or HTML report. CheckJoint drives the whole run. setDefaultValues loads the design system,
 * per-load-case forces and materials into fields, readFillerData gathers joint parameters into a
 * JointFillerData struct, and computeCopeData and getBoltPattern derive the cope sizes and bolt
 * layout. Then, for each load case, the bolt or weld, plate, beam, main weld and coped-beam checks
 * run and their statuses are OR-ed together. The helpers share state through the m_ fields, so
 * they depend on the call order inside CheckJoint. Dialog pages are created on request and held in
 * fields until the Free methods dispose of them.
 */
namespace EC3JointDesign
{
	using System;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;

	using AstSTEELAUTOMATIONLib;
	using ValsaVel;
	using AstDocReport;
	using System.IO;

	/// <summary>
	/// Implementation of the INodeStressAppModule interface; it exposes the common external behaviour of a stress module
	/// </summary>
	[ComVisible(true), 
	Guid("86D036B2-0397-4600-8F79-6772DCBD47BF")]
	public class ShearPlateDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule
	{		
		/// <summary>
		/// Starts with one-element placeholder arrays and zero cope sizes, so every field holds a
		/// non-null value before setDefaultValues and computeCopeData replace them during
		/// CheckJoint.
		/// </summary>
		public ShearPlateDesign() 
		{
			m_DesignSystem = DesignSystem.Metric;
			m_nRecalculateSimpleMaxTorsor = 0;

			m_sCaseName = new string[1];
			m_dfV = new double[1];
			m_dfN = new double[1];
			m_dfV_proj = new double[1];
			m_dfN_proj = new double[1];
			m_dfTopCopeLength = 0;
			m_dfTopCopeDepth = 0;
			m_dfBottomCopeLength = 0;
			m_dfBottomCopeDepth = 0;
			m_dfPlateHeightAtMainFace = 0;
			m_dfTopOffsetBtwPlateAndBeam = 0;

			m_BoltThreadCondition = eBoltThreadCondition.Threaded;
			m_DetailedReportFormat = eDetailedReportFormat.RTF;
		}

		~ShearPlateDesign()
		{
		}			

		#region INodeStressAppModule Members

		//public
		public StressModuleJoint Joint
		{
			get
			{
				return m_joint;
			}
			set
			{
				// Every parameter and geometry lookup in this class goes through this joint, so it
				// must be assigned before CheckJoint or any page request. InputObjects[0] is used
				// as the main beam and InputObjects[1] as the secondary beam throughout.
				m_joint = value;
			}
		}

		public string ModuleName
		{
			get
			{
				// Returns the same fixed name on every call.
				return "EC3 Design";
			}
		}
		
		public string Standard
		{
			get
			{
				return "Standard";
			}
			// Assignments are discarded; the getter keeps returning its fixed text.
			set
			{
			}
		}

		//private

		private UnitFormattableString m_UnitFormattableString;

		//data specific for STEEL

		private StressModuleJoint m_joint;

		//private data
		private DesignSystem m_DesignSystem;

		/// <summary>
		/// The three dialog pages are created by GetUserPages, GetUserSettingsPages and
		/// GetUserTorsorsPage and kept here so the Free methods can dispose of them later.
		/// </summary>
		private TorsorsDlg m_pTorsorsPage;
		private SimpleTorsorsDlg m_SimpleTorsorsPage;	
		private SettingsDlg m_SettingsPage;

		/// <summary>
		/// Both values are re-read from module-specific joint data in setDefaultValues;
		/// GetLastReportFilename also overwrites the report format.
		/// </summary>
		private eBoltThreadCondition m_BoltThreadCondition;
		private eDetailedReportFormat m_DetailedReportFormat;
		private int m_nRecalculateSimpleMaxTorsor;

		/// <summary>
		/// Parallel per-load-case arrays: index i of m_sCaseName, m_dfV, m_dfN and the two
		/// projected arrays all describe the same load case, and the arrays are rebuilt together in
		/// setDefaultValues.
		/// </summary>
		private string[] m_sCaseName;
		private double[] m_dfV;
		private double[] m_dfN;
		/// <summary>
		/// Projected forces from getCombinedForcesDataAtMain. The plate, beam and coped-beam checks
		/// use them, and so do bolts under vertical alignment; the main and secondary weld checks
		/// use the unprojected values instead.
		/// </summary>
		private double[] m_dfV_proj;
		private double[] m_dfN_proj;

		/// <summary>
		/// Set in setDefaultValues. The plate material comes from the created LugPlate#1 object
		/// when one exists.
		/// </summary>
		private Material m_MainBeamMaterial;
		private Material m_SecBeamMaterial;
		private Material m_PlateMaterial;

		/// <summary>
		/// Cope sizes derived by computeCopeData. checkCopedBeamStrength can zero them, and that
		/// change persists into later load cases of the same CheckJoint run.
		/// </summary>
		private double m_dfTopCopeLength;
		private double m_dfTopCopeDepth;
		private double m_dfBottomCopeLength;
		private double m_dfBottomCopeDepth;
		/// <summary>
		/// Recomputed for every load case in CheckJoint before the checks run; checkWeldOnMain uses
		/// it directly as the weld length on the main beam.
		/// </summary>
		private double m_dfPlateHeightAtMainFace;
		/// <summary>
		/// Written only by checkBolts and read later by checkBeam, so on the welded path checkBeam
		/// sees whatever value the field already held.
		/// </summary>
		private double m_dfTopOffsetBtwPlateAndBeam;

		public bool DesignEngineAvailable()
		{
			// Always reports the engine as available.
			return true;
		}

		public eJointStatus ExportJoint()
		{			
			// Returns a zero status; GetProcessingModes reports export as unavailable.
			return 0;
		}
		
		public void FreeUserPages()
		{
			// Each page is disposed and then nulled, so a repeated call does nothing and
			// GetUserPages can create fresh pages later.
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

		public void FreeUserTorsorsPage()
		{
			// The simple torsor page is released separately from the other pages because
			// GetUserTorsorsPage creates it on its own.
			if (m_SimpleTorsorsPage != null) 
			{
				m_SimpleTorsorsPage.Dispose();
				m_SimpleTorsorsPage = null;
			}
		}

		public bool GetFeatureName(ref string FeatureName)
		{
			// Always fills in the feature name and reports success.
			FeatureName = "JOINT_DESIGN_EC3";
	
			return true;
		}
		
		public void InvalidFeature(int reserved)
		{				
		}		

		public string GetExportName()
		{
			// Return the path (including filename) of the file containing the manual definition of the connection 
			
			return "";
		}
		
		public string GetImportName()
		{
			// Return the path (including filename) of the file containing the 3D representation of the connection
			
			return "";
		}

		public string GetLastReportFilename(bool bQuickReportFilename)
		{
			// Return the path to the RTF report of the automatic-sizing or elements-checking operation.
			// Set "bQuickReportFilename" parameter to false if the long version of the report is desired.
			
			if (bQuickReportFilename)
			{
				// The quick report is always the .txt file that CheckJoint writes next to the
				// detailed report under the same base name.
				return m_joint.GetModuleOutputFileName(this) + ".txt";
			}

			//long version report;
			int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));			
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

		public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, 
			out bool bExportAvailable, out bool bUseLoadCasesAvailable)
		{			
			// Verification is needed
			bCheckAvailable = true;

			// This module does not support automatic sizing
			bPresizeAvailable = false;			
			
			// We don't have any files for the import nor for the export of our sample joints
			bImportAvailable = false;
			bExportAvailable = false;

			// Stress module uses one of the user selections
			bUseLoadCasesAvailable = true;			
		}

		public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
		{		
			// add the Torsor Dialog
			m_pTorsorsPage = new TorsorsDlg(false);
			// The dialog is linked to this module before its window handle is handed to the host
			// as the page window.
			m_pTorsorsPage.setJoint(this);

			// add the page to the pages collection
			RulePage page = m_joint.CreateRulePage();
			page.title = 88136;
			// The host page takes the window handle as an int, so the dialog's Handle is cast
			// down.
			page.hWnd = (int)m_pTorsorsPage.Handle;
			pagesRet.Add(page);
		}

		public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
		{
			//set settings page caption
			pPropSheetData.SheetPrompt = 88140;

			// add the Settings Dialog
			m_SettingsPage = new SettingsDlg();
			// As with the torsor page, the settings dialog is linked to this module before its
			// handle goes into the settings page.
			m_SettingsPage.setJoint(this);

			// add the page to the pages collection
			RulePage page = m_joint.CreateRulePage();
			page.title = 88140;
			page.hWnd = (int)m_SettingsPage.Handle;
			pagesSettingsRet.Add(page);
		}

		public void GetUserTorsorsPage(RulePage pageRet)
		{						
			// add the Torsor Dialog
			m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
			m_SimpleTorsorsPage.setJoint(this);

			// Only the handle is filled into the page the caller supplies; the dialog object stays
			// in m_SimpleTorsorsPage until FreeUserTorsorsPage.
			pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
		}
		
		public eJointStatus ImportJoint()
		{			
			// Returns a zero status; GetProcessingModes reports import as unavailable.
			return 0;
		}

		public eJointStatus CheckJoint()
		{
			// Statuses are combined with bitwise OR starting from 0, so a failure in any check of
			// any load case remains set in the returned value.
			eJointStatus jointStatus = 0;

			// Requires exactly two input objects, a main beam and a secondary beam. Any other
			// count returns 0 without computing anything or writing any report.
			if (m_joint.InputObjects.Count != 2)
			{
				return 0;
			}

			// The report formats values with the joint's units, the same UnitsManager source every
			// check object receives.
			JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));

			Report.Name = Prompts.Instance["ShearPlate_ReportTitle"];

			JointFillerData fillerData;					
			// JointFillerData is a struct, so this local copy is what the helpers receive by
			// value. Only checkBolts gets it by ref and can change it here.
			readFillerData(out fillerData);

			//compute coventional values 
			bool bShowLoadCaseName;
			// Passing true makes the plate material come from the LugPlate#1 object. This call
			// must precede setInputBeamData, which reads the beam materials it sets, and the loop,
			// which reads the force arrays it fills.
			setDefaultValues(true, out bShowLoadCaseName);

			//compute cope data
			computeCopeData(fillerData);

			// Get values of the input beams
			setInputBeamData(Report);			

			RectangularBoltPattern BoltPattern;
			// A null pattern means no bolts were configured, which switches each load case below
			// to the welded branch.
			getBoltPattern(out BoltPattern, fillerData);

			// Do the calculations now for each torsors
			for (int i=0; i < m_sCaseName.Length; i++)
			{
				
				// The chapter per load case is left out only when the sole case is a SimpleMax
				// envelope, as decided in setDefaultValues.
				if (bShowLoadCaseName)
				{
					// GenericString returns the formatter created in setInputBeamData, so that
					// call has to run before this loop.
					Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
				}				

				//Do actual calculation here
				if (BoltPattern != null)
				{	
					// The plate height is the sum of all IntermedDistRows entries. For the default
					// two rows with nothing in group 2, getBoltPattern writes [1]=100 and [2]=50.
					m_dfPlateHeightAtMainFace = BoltPattern.IntermedDistRows[0];
					for (int k = 1; k < BoltPattern.IntermedDistRows.Length; k++)
					{
						m_dfPlateHeightAtMainFace += BoltPattern.IntermedDistRows[k];
					}
						
					fillerData.dPlateHeight = m_dfPlateHeightAtMainFace;
					// computePlateHeightAtMainFace adds to m_dfPlateHeightAtMainFace for some
					// plate types, so the field is set first. Rebuilding it on every iteration
					// keeps one load case from adding onto the previous result.
					computePlateHeightAtMainFace(fillerData);
					// fillerData goes by ref, so the plate height checkBolts writes is kept for
					// the plate check that follows.
					jointStatus = jointStatus | checkBolts(Report, BoltPattern, ref fillerData, i);							
				}
				else
				{
					// Without bolts, the configured weld length stands in for the plate height on
					// both the plate and the main face.
					fillerData.dPlateHeight = fillerData.dWeldLengthIfNoBolts;
					m_dfPlateHeightAtMainFace = fillerData.dWeldLengthIfNoBolts;
					computePlateHeightAtMainFace(fillerData);
					// Only for plate type 4 does the plate height take the main-face height that
					// was just computed; other types keep the weld length.
					if (fillerData.nPlateType == 4)
					{
						fillerData.dPlateHeight = m_dfPlateHeightAtMainFace;
					}
	
					// A zero weld type to the secondary beam skips the secondary weld check.
					if (fillerData.nWeldTypeToSecBeam != 0)
					{
						jointStatus = jointStatus | checkWeldOnSecondary(Report, fillerData, i);
					}					
				}

				// The plate check runs on both paths, so on the welded path it receives a null
				// pattern.
				jointStatus = jointStatus | checkPlate(Report, BoltPattern, fillerData, i);

				//Care for cutback at secondary beam				
				jointStatus = jointStatus | checkBeam(Report, BoltPattern, fillerData, i);
				
				// A zero weld type to the main beam skips the main weld check.
				if (fillerData.nWeldTypeToMainBeam != 0)
				{
					jointStatus = jointStatus | checkWeldOnMain(Report, fillerData, i);
				}

				// The coped-beam check runs only when computeCopeData left a non-zero top or
				// bottom cope length; checkCopedBeamStrength then applies its own depth and length
				// tests.
				if ( !Utils.Equals(m_dfTopCopeLength, 0) || !Utils.Equals(m_dfBottomCopeLength, 0))
				{
					jointStatus = jointStatus | checkCopedBeamStrength(Report, fillerData, i);
				}
			} // for (int i=0; i < m_sCaseName.Length; i++) 
			
			// set parameters connection capacity
			Utils.SetParametersConnectionCapacity(m_joint, this, Report);

			// Write reports
			Report.SetSupportMathMl(true);
			Report.SetSupportGreekLetters(true);
			// The short report is always written; the detailed report below follows
			// m_DetailedReportFormat as set in setDefaultValues.
			Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");			

			if(m_DetailedReportFormat == eDetailedReportFormat.RTF)
			{
				Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
			}
			else
			{
				Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
			}
			
			// A zero value here means no check reported a failure.
			return 	jointStatus;		
		}

		public eJointStatus PresizeJoint()
		{
			// Returns a zero status; GetProcessingModes reports presizing as unavailable.
			return 0;
		}

		public int RecalculateSimpleMaxTorsor
		{
			get
			{
				return m_nRecalculateSimpleMaxTorsor;
			}
			set
			{
				// Only stored and returned here; nothing else in this class reads the value.
				m_nRecalculateSimpleMaxTorsor = value;
			}
		}

		/// <summary>
		/// Check the internal effort spread over the bolts and return the worst status of 
		/// all bolts
		/// </summary>
		/// <returns>Verification status: NoFailure or StrenghtFailure</returns>
		private eJointStatus checkBolts(JointDesignReport Report, RectangularBoltPattern BoltPattern, 
						ref JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus jointStatus;

			double[] dfMainBeamProperties = new double[2];
			double[] dfMainBeamFu = new double[2];

			// Recomputes the same row sum CheckJoint uses, then writes it back through the ref
			// parameter.
			double dfPlateHeight = 0;
			for (int i=0; i < BoltPattern.IntermedDistRows.Length; i++)
			{
				dfPlateHeight += BoltPattern.IntermedDistRows[i];
			}

			double dfSecondaryBeamHeight = getSecBeamHeightAtShortening();
			// Stored in a field because checkBeam later reads the same top offset. It depends on
			// the cope depth from computeCopeData, so that method must have run first.
			m_dfTopOffsetBtwPlateAndBeam = getBoltRowsStartDistOffsetToSecBeam(BoltPattern, fillerData);

			// Create row data
			fillerData.dPlateHeight = dfPlateHeight;
			// Index 0 holds plate data and index 1 secondary-beam web data, for both thickness and
			// ultimate strength; getBoltPattern fills the hole sizes with the same two-index
			// order.
			dfMainBeamProperties[0] = fillerData.dPlateThickness;
			dfMainBeamProperties[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.WEB_THICK);
			dfMainBeamFu[0] = m_PlateMaterial.Fu;
			dfMainBeamFu[1] = m_SecBeamMaterial.Fu;

			// A ChangeSide value above 1 counts two identical connection objects, otherwise one;
			// the other checks use the same rule.
			int numberOfIdenticalConnObjs = (fillerData.nChangeSide > 1)?2:1;

			// Create Calculator object and check bolts
			BoltStrengthCheck ShCalc1 = new BoltStrengthCheck(EC3Joints.ShearPlate, new UnitsManager(m_joint.Units), 
				Report, m_DesignSystem, BoltPattern, dfMainBeamProperties, dfMainBeamFu);
			
			// Index 1 of each offset places the secondary web relative to the pattern, while the
			// plate at index 0 has zero offsets.
			ShCalc1.BoltVerticalTopOffset[0] = 0.0;
			ShCalc1.BoltVerticalTopOffset[1] = m_dfTopOffsetBtwPlateAndBeam;
			ShCalc1.BoltVerticalBottomOffset[0] = 0.0;
			// The bottom margin is the secondary height minus plate height, top offset and both
			// cope depths. For example 400 − 250 − (30 + 0) − 0 = 120.
			ShCalc1.BoltVerticalBottomOffset[1] =  dfSecondaryBeamHeight - dfPlateHeight 
				- (m_dfTopOffsetBtwPlateAndBeam + m_dfTopCopeDepth) - m_dfBottomCopeDepth;
			ShCalc1.BoltHorizontalLeftOffset[0] = 0.0;
			// The horizontal offset is the distance between the secondary beam and the main face,
			// taken as negative.
			ShCalc1.BoltHorizontalLeftOffset[1] = -getDistBtwSecBeamAndMainFace();

			ShCalc1.ThreadCondition = m_BoltThreadCondition;
			ShCalc1.BoltStandard = fillerData.sBoltsStandard;
			ShCalc1.BoltMaterial = fillerData.sBoltsMaterial;

			ShCalc1.NumberOfIdenticalConnObjs = numberOfIdenticalConnObjs;
			ShCalc1.SlottedHoles = fillerData.nSlottedPart;
			ShCalc1.SlottedDirection = fillerData.nSlotDirection;

			// Alignment 0 checks with the projected forces; any other value checks with the raw N
			// and V. Neither call takes the absolute value, so the sign is passed through.
			if (fillerData.nBoltsAlignment == 0)  //vertical alignment
			{
				jointStatus = (ShCalc1.Check(0, m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == HelperLib.eCheckState.Ok) ? eJointStatus.NoFailure : eJointStatus.StrenghtFailure;
			}
			else //plumb alignment
			{
				jointStatus = (ShCalc1.Check(0, m_dfN[nTorsorsIndex], m_dfV[nTorsorsIndex]) == HelperLib.eCheckState.Ok) ? eJointStatus.NoFailure : eJointStatus.StrenghtFailure;			
			}

			return jointStatus;
		}

		private eJointStatus checkPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, 
						JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus jointStatus;

			// Uses the plate height left in fillerData by CheckJoint: the bolt-row sum, the weld
			// length, or for type 4 the main-face height.
			ShearVerification ShCalc2 = new ShearVerification(EC3Joints.ShearPlate, new UnitsManager(m_joint.Units), 
				Report, m_DesignSystem, BoltPattern, fillerData.dPlateHeight, fillerData.dPlateThickness, m_PlateMaterial);

			// Same rule as in checkBolts: ChangeSide above 1 means two identical plates.
			ShCalc2.NumberOfIdenticalConnObjs = (fillerData.nChangeSide > 1)?2:1;

			// The absolute projected shear is checked, so the direction of V does not matter.
			jointStatus = (ShCalc2.Check(System.Math.Abs(m_dfV_proj[nTorsorsIndex])) == HelperLib.eCheckState.Ok) ? eJointStatus.NoFailure : eJointStatus.StrenghtFailure;

			return jointStatus;
		}

		private eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, 
						JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus jointStatus;

			// The web depth left after coping is the height at the shortening minus both cope
			// depths, for example 400 − (40 + 0) = 360.
			double dfSecondaryBeamHeight = getSecBeamHeightAtShortening();
			dfSecondaryBeamHeight -= m_dfTopCopeDepth + m_dfBottomCopeDepth;

			double dfSecondaryBeamProps = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.WEB_THICK);

			BeamStrengthCheck ShCalc3 = new BeamStrengthCheck(EC3Joints.ShearPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, dfSecondaryBeamHeight,
				dfSecondaryBeamProps, m_SecBeamMaterial);
			// The top offset comes from checkBolts in the same load case. When the pattern is null
			// that method did not run, so the field keeps its earlier value.
			ShCalc3.TopOffset       = m_dfTopOffsetBtwPlateAndBeam;
			// The cutback is passed as a negative left offset.
			ShCalc3.LeftOffset      = -fillerData.dCutBack;

			jointStatus = (ShCalc3.Check(System.Math.Abs(m_dfV_proj[nTorsorsIndex]))== HelperLib.eCheckState.Ok) ? eJointStatus.NoFailure : eJointStatus.StrenghtFailure;

			return jointStatus;
		}

		private eJointStatus checkWeldOnMain(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus jointStatus;

			Material[] MainBeamMaterials = new Material[2];
			
			// One weld seam by default; it becomes two when a combined weld is found among the
			// created objects below.
			int weldSeams = 1;
			int isCWIndex = -1;

			// Main web - secondary weld
			MainBeamMaterials[0] = m_MainBeamMaterial;
			MainBeamMaterials[1] = m_PlateMaterial;

			// Check if combined welding exists !!!
			for (int i =0 ; i < m_joint.CreatedObjects.Count; ++i)
				if ((m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld#10") ||
					(m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld#12") || 
					(m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld#13"))
				{
					// Only the first created object with role Weld#10, Weld#12 or Weld#13 is
					// consulted. Any IsCombiWelding result other than −1 counts as a combined
					// weld.
					isCWIndex = ((IWeld)m_joint.CreatedObjects[i]).IsCombiWelding();
					break;
				}

			

			if (isCWIndex != -1)
				weldSeams = 2;

			// The weld length is m_dfPlateHeightAtMainFace from the current load case, so
			// CheckJoint must recompute that field before this call.
			WeldStrengthCheck ShCalc4 = new WeldStrengthCheck(EC3Joints.ShearPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem, fillerData.dWeldThickMainWeb, 
				m_dfPlateHeightAtMainFace, MainBeamMaterials);
			ShCalc4.NumberOfIdenticalConnObjs = (fillerData.nChangeSide > 1)?2:1;			
			ShCalc4.NumberOfWeldSeams = weldSeams;
			// Absolute values of the unprojected N and V are checked, so only their magnitudes
			// matter.
			jointStatus = (ShCalc4.Check(0, System.Math.Abs(m_dfN[nTorsorsIndex]), System.Math.Abs(m_dfV[nTorsorsIndex])) == HelperLib.eCheckState.Ok) ? eJointStatus.NoFailure : eJointStatus.StrenghtFailure;

			return jointStatus;
		}

		private eJointStatus checkWeldOnSecondary(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
		{
			eJointStatus jointStatus;
			double dWeldLenRightFillet, dWeldLenTopFillet, dWeldLenBottomFillet, 
				dEccentricityOffset;

			// Plate - secondary beam
			getWeldLengthsAtSecondary(fillerData, out dWeldLenTopFillet, out dWeldLenBottomFillet, out dWeldLenRightFillet, out dEccentricityOffset);

			// Compute moments of inertia
			double dInertMomX, dInertMomY;
			// The inertia moments come from the same three fillet lengths that make up the total
			// weld length below.
			computeInertiaMomentsForWeldAtSecondary(dWeldLenTopFillet, dWeldLenBottomFillet, dWeldLenRightFillet, fillerData.dWeldThickAtSecBeam, 
				out dInertMomX, out dInertMomY);

			Material[] SecBeamMaterials = new Material[2];
			
			SecBeamMaterials[0] = m_SecBeamMaterial;
			// The weld joins the secondary beam, at index 0, to the plate, at index 1.
			SecBeamMaterials[1] = m_PlateMaterial;

			// The total weld length is the sum of the three fillets, for example 30 + 30 + 200 =
			// 260.
			WeldStrengthCheck ShCalc5 = new WeldStrengthCheck(EC3Joints.ShearPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem, fillerData.dWeldThickAtSecBeam, 
				dWeldLenRightFillet + dWeldLenBottomFillet + dWeldLenTopFillet, SecBeamMaterials);
			// Marks this as the weld on the secondary beam, which lets the check use the fillet
			// lengths, inertias and eccentricity set below.
			ShCalc5.WeldCheckingOnMain = false;
			ShCalc5.NumberOfIdenticalConnObjs = (fillerData.nChangeSide > 1)?2:1;			
			ShCalc5.WeldLengthRight = dWeldLenRightFillet;
			ShCalc5.WeldLengthTop = dWeldLenTopFillet;
			ShCalc5.WeldLengthBottom = dWeldLenBottomFillet;
			ShCalc5.Ix = dInertMomX;
			ShCalc5.Iy = dInertMomY;
			// The eccentricity from getWeldLengthsAtSecondary is the cutback, or the transverse
			// offset for plate types 1 and 3.
			ShCalc5.EccentricityOffset = dEccentricityOffset;
			jointStatus = (ShCalc5.Check(0, System.Math.Abs(m_dfN[nTorsorsIndex]), System.Math.Abs(m_dfV[nTorsorsIndex])) == HelperLib.eCheckState.Ok) ? eJointStatus.NoFailure : eJointStatus.StrenghtFailure;

			return jointStatus;
		}

		/// <summary>
		/// Check Strength of coped secondary beam
		/// </summary>
		/// <param name="Report">JointDesignReport</param>
		/// <param name="fillerData">JointFillerData</param>
		/// <param name="nTorsorsIndex">index of torsor</param>
		/// <returns>eJointStatus</returns>
		private eJointStatus checkCopedBeamStrength(JointDesignReport Report, JointFillerData fillerData, int nTorsorsIndex)
		{			
			// A cope flag above 1 zeroes the shared cope fields. The change lasts for later load
			// cases, and checkBolts and checkBeam then see zero depths too.
			if (fillerData.nTopCope > 1)
			{
				m_dfTopCopeDepth = 0;
				m_dfTopCopeLength = 0;
			}

			if (fillerData.nBottomCope > 1)
			{
				m_dfBottomCopeDepth = 0;
				m_dfBottomCopeLength = 0;
			}

			// Returns NoFailure when neither cope has both a positive depth and a positive length.
			// For example, a top cope of length 50 but depth 0, with no bottom cope, skips the
			// check.
			if ((fillerData.nTopCope > 1 || m_dfTopCopeDepth < 0 || Utils.Equals(m_dfTopCopeDepth, 0) 
				|| m_dfTopCopeLength < 0 || Utils.Equals(m_dfTopCopeLength, 0))
				&& (fillerData.nBottomCope > 1 || m_dfBottomCopeDepth < 0 || Utils.Equals(m_dfBottomCopeDepth, 0) 
				|| m_dfBottomCopeLength < 0 || Utils.Equals(m_dfBottomCopeLength, 0)))
			{
				return eJointStatus.NoFailure;
			}

			eJointStatus jointStatus;

			ProfileData profData = new ProfileData();
			// The section data describe the secondary beam, the one that carries the copes.
			Utils.setProfileData((IBeam)m_joint.InputObjects[1], ref profData);
			
			CopedBeamStrengthCheck CopedCalc = new CopedBeamStrengthCheck(EC3Joints.ShearPlate, new UnitsManager(m_joint.Units), Report, m_DesignSystem, profData, m_SecBeamMaterial, m_dfTopCopeLength, 
				m_dfTopCopeDepth, m_dfBottomCopeLength, m_dfBottomCopeDepth, fillerData.dCutBack);
			// The plastic modulus is taken for the secondary section reduced by both cope depths.
			CopedCalc.PlasticSectionModulus = Utils.getSectionPlasticModulus((IBeam)m_joint.InputObjects[1], m_dfTopCopeDepth, m_dfBottomCopeDepth);

			// The check uses the absolute projected shear, as the plate and beam checks do.
			jointStatus = (CopedCalc.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == HelperLib.eCheckState.Ok) ? eJointStatus.NoFailure : eJointStatus.StrenghtFailure;

			return jointStatus;
		}
	

		/// <summary>
		/// Computes inertia moments of the weld around two axes.
		/// </summary>
		/// <param name="dWeldLenTop">Given length</param>
		/// <param name="dWeldLenBottom">Given length</param>
		/// <param name="dWeldLenRight">Given length</param>
		/// <param name="dWeldThick">Throat thickness</param>
		/// <param name="dIx">Ix inertia moment</param>
		/// <param name="dIy">Iy inertia moment</param>
		private void computeInertiaMomentsForWeldAtSecondary(double dWeldLenTop, double dWeldLenBottom, double dWeldLenRight, double dWeldThick, 
			out double dIx, out double dIy)
		{
			// Zeroed first because out parameters must be assigned; the polygon call below
			// overwrites both values.
			dIx = 0;
			dIy = 0;
			double distToCenterY;

			// Create weld figure
			DSCGEOMCOMLib.AugPolygon3d myPolygon;
			DSCGEOMCOMLib.Point3d p0 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d p1 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d p2 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d p3 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d p4 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d p5 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d p6 = new DSCGEOMCOMLib.Point3dClass();
			DSCGEOMCOMLib.Point3d p7 = new DSCGEOMCOMLib.Point3dClass();			

			// The eight vertices outline a C-shaped weld: the inner edge p0–p3 runs along the top
			// fillet, down the right fillet and along the bottom fillet, and the outer edge p4–p7
			// is offset outward by the throat. For top=30, bottom=30, right=200 and throat=5, the
			// points are (30,200),(0,200),(0,0),(30,0),(30,−5),(−5,−5),(−5,205),(30,205).
			p0.Create(dWeldLenTop, dWeldLenRight, 0);
			p1.Create(0, dWeldLenRight, 0);
			p2.Create(0, 0, 0);
			p3.Create(dWeldLenBottom, 0, 0);
			p4.Create(dWeldLenBottom, -dWeldThick, 0);
			p5.Create(-dWeldThick, -dWeldThick, 0);
			p6.Create(-dWeldThick, dWeldLenRight + dWeldThick, 0);
			p7.Create(dWeldLenTop, dWeldLenRight + dWeldThick, 0);
			
			myPolygon = new DSCGEOMCOMLib.AugPolygon3dClass();
			myPolygon.AppendVertex(p0);
			myPolygon.AppendVertex(p1);
			myPolygon.AppendVertex(p2);
			myPolygon.AppendVertex(p3);
			myPolygon.AppendVertex(p4);
			myPolygon.AppendVertex(p5);
			myPolygon.AppendVertex(p6);		
			myPolygon.AppendVertex(p7);			

			// Only Ix and Iy are used. The centre distance and the point written back into p0 are
			// discarded.
			myPolygon.GetMomentsOfInertia(out dIx, out dIy, out distToCenterY, out p0);
		}

		private void getWeldLengthsAtSecondary(JointFillerData fillerData, out double dLenTop, out double dLenBottom, out double dLenRight, out double dEccentricityOffset)
		{
			dLenTop = 0;
			dLenBottom = 0;
			dLenRight = 0;
			// The eccentricity defaults to the cutback and is replaced below only for plate types
			// 1 and 3 outside the full-dimension angle case.
			dEccentricityOffset = fillerData.dCutBack;
			// The "FullPlate" parameter, defaulting to 0, selects the full-dimension angle branch
			// below.
			int nPlateDimensions = (int)Utils.getJointParameter(m_joint, "FullPlate", 0);

			// The right fillet starts as the configured weld length and is replaced only in the
			// full-dimension angle branch.
			dLenRight = fillerData.dWeldLengthIfNoBolts;			

			// Layout 0 measures the horizontal edge distance from the main face, so the cutback is
			// subtracted. For example 36 − 10 = 26 for both the top and bottom fillets.
			if (fillerData.nHorizLayout == 0)
			{
				dLenTop = fillerData.dHorizEdgeDistStart - fillerData.dCutBack;
				dLenBottom = fillerData.dHorizEdgeDistStart - fillerData.dCutBack;
			}
			else
			{
				dLenTop = fillerData.dHorizEdgeDistStart;
				dLenBottom = fillerData.dHorizEdgeDistStart;
			}

			string beamType = Utils.getBeamType((IBeam)m_joint.InputObjects[0]);

			// Plate type 3 with FullPlate 1 sizes the right fillet from the main beam profile
			// instead of the weld-length parameter.
			if(fillerData.nPlateType == 3 && nPlateDimensions == 1) //Angle full dim
			{
				IProfType mainBeamProfile = ((IBeam)m_joint.InputObjects[0]).getProfType();
				double mainBeamFlangeSize = mainBeamProfile.getGeometricalData(eProfCommonData.END_HEIGTH);
				double mainBeamToeSize = mainBeamProfile.getGeometricalData(eProfCommonData.FLANGE_THICK);
				// The profile size minus two toes, for example 300 − 2·10 = 280. W and T beam
				// types add one toe back, giving 290.
				dLenRight = mainBeamFlangeSize - 2*mainBeamToeSize;
				if(beamType == "W" || beamType == "T")
				{
					dLenRight += mainBeamToeSize;
				}
			}
			else
			{ 
				IProfType mainBeamProfile = ((IBeam)m_joint.InputObjects[0]).getProfType();
				double mainBeamWebHeight = mainBeamProfile.getGeometricalData(eProfCommonData.END_WIDTH);
				double mainBeamWebThick = mainBeamProfile.getGeometricalData(eProfCommonData.WEB_THICK);

				// The transverse offset is half the difference between profile width and web,
				// minus the cutback: (200 − 10)/2 − 10 = 85. For W beams the full difference is
				// used: 200 − 10 − 10 = 180.
				double tmpTransverseOffset = (mainBeamWebHeight - mainBeamWebThick) / 2 - fillerData.dCutBack;
				if (beamType == "W")
				{
					tmpTransverseOffset = mainBeamWebHeight - mainBeamWebThick - fillerData.dCutBack;
				}

				//Care if plate as well as weld goes up/down
				if (fillerData.nPlateType == 1 || fillerData.nPlateType == 3)
				{					
					// Types 1 and 3 shorten the top fillet and types 2 and 3 the bottom fillet, so
					// type 3 shortens both. For example 26 − 85 gives −59, which is not clamped.
					dLenTop -= tmpTransverseOffset;
				}
				if (fillerData.nPlateType == 2 || fillerData.nPlateType == 3)
				{					
					dLenBottom -= tmpTransverseOffset;
				}

				// Types 3 and 1 replace the eccentricity with the same transverse offset formula
				// as above.
				if (fillerData.nPlateType == 3 || fillerData.nPlateType == 1)
				{
					dEccentricityOffset = (mainBeamWebHeight - mainBeamWebThick) / 2 - fillerData.dCutBack;
					if (beamType == "W")
					{
						dEccentricityOffset = mainBeamWebHeight - mainBeamWebThick - fillerData.dCutBack;
					}
				}
			}	
		}

		/// <summary>
		/// From input fillerData build a RectangularBoltPattern object
		/// </summary>
		private void getBoltPattern(out RectangularBoltPattern BoltPattern, JointFillerData fillerData)
		{
			// Layout 1 measures the first column from the outer end, so the cutback is added. The
			// struct is a by-value copy, so only the ehL set below sees this change; the caller's
			// fillerData keeps the unadjusted distance.
			if (1 == fillerData.nHorizLayout) // 'Compute back from outerhant
			{
				fillerData.dHorizEdgeDistStart += fillerData.dCutBack;
			}

			//Is at least one bolt there?
			if ((fillerData.nHorizNoBolts != 0) && ((fillerData.nGr1NoLines + fillerData.nGr2NoLines) != 0))
			{
				// Two is for Sections/Web
				BoltPattern = new RectangularBoltPattern(m_DesignSystem, (fillerData.nGr1NoLines + fillerData.nGr2NoLines), fillerData.nHorizNoBolts, fillerData.dBoltsDiameter, 2);
			}
			else 
			{
				// No bolt columns or no bolt rows gives a null pattern. CheckJoint reads null as
				// the welded-only path and skips checkBolts.
				BoltPattern = null;
				return ;
			}
			
			//first block of bolt rows
			BoltPattern.evT = fillerData.dGr1VertStartDist;
			// Rows after the first in group 1 take the group-1 spacing. The first row's position
			// comes from evT, which holds the group-1 start distance.
			for (int bi = 1; bi < fillerData.nGr1NoLines; ++bi)
				BoltPattern.IntermedDistRows[bi] = fillerData.dGr1VertIntermedDist;
			//second block of bolt rows (if exists)
			if (fillerData.nGr2NoLines > 0)
			{
				// Group 2 follows group 1: its first entry, at index nGr1NoLines, holds the
				// group-2 start distance, and later rows take the group-2 spacing.
				BoltPattern.IntermedDistRows[fillerData.nGr1NoLines] = fillerData.dGr2VertStartDist;				
				for (int bi = 1; bi < fillerData.nGr2NoLines; ++bi)
					BoltPattern.IntermedDistRows[fillerData.nGr1NoLines+bi] = fillerData.dGr2VertIntermedDist;				
			}
			// The entry after the last row holds the bottom edge distance. With nGr1=2 and nGr2=1
			// the array gets [1]=100, [2]=50 (group-2 start) and [3]=50 (end).
			BoltPattern.IntermedDistRows[fillerData.nGr1NoLines+fillerData.nGr2NoLines] = fillerData.dVertEdgeDistEnd;
			
			//first block of bolt cols
			BoltPattern.ehL = fillerData.dHorizEdgeDistStart;
			// Columns follow the same scheme: ehL holds the start edge, the inner entries the
			// spacing, and the entry at index nHorizNoBolts the end edge.
			for (int bj = 1; bj < fillerData.nHorizNoBolts; ++bj)
				BoltPattern.IntermedDistCols[bj] = fillerData.dHorizIntermedDist;				
			BoltPattern.IntermedDistCols[fillerData.nHorizNoBolts] = fillerData.dHorizEdgeDistEnd;

			// Now add holes			
			for (int i=0; i < 2; i++)
			{				

				// SlottedPart selects which index gets slots: 2 slots index 0, 1 slots index 1, 3
				// slots both, and any other value leaves both holes round.
				if (((i == 0) && ((fillerData.nSlottedPart == 2) || (fillerData.nSlottedPart == 3)))
					|| ((i == 1) && ((fillerData.nSlottedPart == 1) || (fillerData.nSlottedPart == 3))))
				{					
					if (fillerData.nSlotDirection == 0) // horizontal direction
					{
						// A horizontal slot takes the slot length across and a round-hole size
						// vertically, with the slot offset along the horizontal axis; the vertical
						// case below swaps these.
						BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.VertLength[i] = (fillerData.dBoltsDiameter + fillerData.dHoleTolerance);
						BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffset;
						BoltPattern.Hole.VertOffset[i] = 0.0;
					}
					else // vertical direction
					{
						BoltPattern.Hole.HorizLength[i] =  (fillerData.dBoltsDiameter + fillerData.dHoleTolerance);
						BoltPattern.Hole.VertLength[i] = fillerData.dSlotLength;
						BoltPattern.Hole.HorizOffset[i] = 0.0;
						BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffset;
					}
				}
				else
				{
					// A round hole is the bolt diameter plus the hole tolerance in both
					// directions, for example 20 + 2 = 22.
					BoltPattern.Hole.HorizLength[i] =  (fillerData.dBoltsDiameter + fillerData.dHoleTolerance);
                    BoltPattern.Hole.VertLength[i] = (fillerData.dBoltsDiameter + fillerData.dHoleTolerance);
					BoltPattern.Hole.HorizOffset[i] = 0.0;
					BoltPattern.Hole.VertOffset[i] = 0.0;
				}
			}
		}		
		
		private void computeCopeData(JointFillerData fillerData)
		{
			IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
			IBeam secBeam = (IBeam)m_joint.InputObjects[1];

			double mainBeamProfSize1 = mainBeam.getProfType().getGeometricalData(eProfCommonData.END_HEIGTH);
			double mainBeamProfSize2 = mainBeam.getProfType().getGeometricalData(eProfCommonData.END_WIDTH);
			double mainBeamToeSize = mainBeam.getProfType().getGeometricalData(eProfCommonData.FLANGE_THICK);			
			double mainBeamWebThickness = mainBeam.getProfType().getGeometricalData(eProfCommonData.WEB_THICK);
			// The cutback distance from the main face is measured once and reused for both
			// cope-length settings.
			double dfDistBtwSecBeamAndMainFace = getDistBtwSecBeamAndMainFace();

			double secBeamProfSize1 = secBeam.getProfType().getGeometricalData(eProfCommonData.END_HEIGTH);
			double secBeamToeSize = secBeam.getProfType().getGeometricalData(eProfCommonData.FLANGE_THICK);
			double secBeamRootRadius = secBeam.getProfType().getGeometricalData(eProfCommonData.ROOT_RADIUS);

			// Starts from the raw cope parameters; the settings below shift them into the frame
			// used by the checks.
			m_dfTopCopeLength = fillerData.dTopCopeLength;
			m_dfTopCopeDepth = fillerData.dTopCopeDepth;
			m_dfBottomCopeLength = fillerData.dBottomCopeLength;
			m_dfBottomCopeDepth = fillerData.dBottomCopeDepth;

			bool isMainBeamRotated;
			// The same helper is called with its arguments swapped to get the rotation state of
			// the secondary beam.
			Utils.isMainBeamRotated(mainBeam, secBeam, out isMainBeamRotated, true);

			bool isSecBeamRotated;
			Utils.isMainBeamRotated(secBeam, mainBeam, out isSecBeamRotated, true);

			// check start points length
			switch (fillerData.nTopCopeSetting4Length)
			{
				case 1: //Top Cope Setting At End (+The End)
					// Setting 1 adds half the difference between main width and web, less the face
					// distance. For example 50 + (200 − 10)/2 − 6 = 139.
					m_dfTopCopeLength += (mainBeamProfSize2 - mainBeamWebThickness) / 2 - dfDistBtwSecBeamAndMainFace;
					break;

				case 2: //Top Cope Setting At Outerface
					// Setting 2 subtracts half the web plus the face distance. For example 50 − (5
					// + 6) = 39.
					m_dfTopCopeLength -= mainBeamWebThickness / 2 + dfDistBtwSecBeamAndMainFace;						 
					break;
			}

			switch (fillerData.nBottomCopeSetting4Length)
			{
				case 1: //Bottom Cope Setting At End (+The End)
					m_dfBottomCopeLength += (mainBeamProfSize2 - mainBeamWebThickness) / 2 - dfDistBtwSecBeamAndMainFace;
					break;

				case 2: //Bottom Cope Setting At Outerface
					m_dfBottomCopeLength -= mainBeamWebThickness / 2 + dfDistBtwSecBeamAndMainFace;
					break;
			}
			
			// check start depth
			IVector3d vDownUp;
			// The upward direction is projected into the secondary beam's cross-section plane and
			// gives the vertical offset between the two beam middles used for the depth settings.
			getDirection4Top(mainBeam, secBeam, out vDownUp);
			double dfMiddleOffsetBetweenBeams = Utils.getVerticalMiddleOffset(mainBeam, secBeam, vDownUp);			


			if (isMainBeamRotated)
			{
				// Combined with the outer test, the depth settings apply only when both the main
				// and the secondary beam report as rotated.
				if (!isMainBeamRotated || isSecBeamRotated)
				{
					//top														
					switch (fillerData.nTopCopeSetting4Depth)
					{
						case 0: //Top Cope Setting At Node
							// At-node depth: half the height difference is removed and the middle
							// offset subtracted. Main 400, secondary 300 and offset 0 turn a depth
							// of 10 into 10 − 50 = −40, later clamped to 0.
							m_dfTopCopeDepth += -(mainBeamProfSize1 - secBeamProfSize1) / 2 - dfMiddleOffsetBetweenBeams;
							break;
						case 1: //Top Cope Setting At Stiffener
							m_dfTopCopeDepth += -(mainBeamProfSize1 - secBeamProfSize1) / 2 + mainBeamToeSize - dfMiddleOffsetBetweenBeams;
							break;
						case 3: //Top Cope Back to End of Setout
							// Setting 3 replaces the depth outright with root radius plus flange
							// thickness of the secondary beam.
							m_dfTopCopeDepth = secBeamRootRadius + secBeamToeSize;
							break;						
					}					
				}
			}



			if (isMainBeamRotated)
			{
				if (!isMainBeamRotated || isSecBeamRotated)
				{
					//Bottom side 
					switch (fillerData.nBottomCopeSetting4Depth)
					{

						case 0: //Bottom Cope Setting At Node
							// The bottom formulas add the middle offset where the top ones
							// subtract it, because the offset moves one flange toward the main
							// beam edge and the other away.
							m_dfBottomCopeDepth += -(mainBeamProfSize1 - secBeamProfSize1) / 2 + dfMiddleOffsetBetweenBeams;
							break;
						case 1: //Bottom Cope Setting At Stiffener
							m_dfBottomCopeDepth += -(mainBeamProfSize1 - secBeamProfSize1) / 2 + mainBeamToeSize + dfMiddleOffsetBetweenBeams;
							break;
						case 3: //Bottom Cope Back to End of Setout
							m_dfBottomCopeDepth = secBeamRootRadius + secBeamToeSize;
							break;						
					}
				}
			}

			// check copes are not needed
			if (!isMainBeamRotated || isMainBeamRotated &&  !isSecBeamRotated)
			{
				// This block runs unless both beams are rotated, so a zero cope flag clears the
				// cope only in that case.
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
			
			// check cope
			if (fillerData.nTopCope != 0 && fillerData.nTopCope != 1)
			{
				// Cope flags other than 0 or 1 always clear that cope, whatever the rotation
				// state.
				m_dfTopCopeLength = 0;
				m_dfTopCopeDepth = 0;
			}

			if (fillerData.nBottomCope != 0 && fillerData.nBottomCope != 1)
			{
				m_dfBottomCopeLength = 0;
				m_dfBottomCopeDepth = 0;
			}
			
			//check cope length and depth positive values
			if (m_dfTopCopeLength < 0)
			{
				// Negative results from the shifts above are clamped to zero, so every cope size
				// leaves this method non-negative.
				m_dfTopCopeLength = 0;
			}

			if (m_dfTopCopeDepth < 0)
			{
				m_dfTopCopeDepth = 0;
			}

			if (m_dfBottomCopeLength < 0)
			{
				m_dfBottomCopeLength = 0;
			}

			if (m_dfBottomCopeDepth < 0)
			{
				m_dfBottomCopeDepth = 0;
			}			
		}

		private void computePlateHeightAtMainFace(JointFillerData fillerData)
		{
			// Main beam profile size and flange thickness feed every formula below.
			double beamProfSize1 = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.END_HEIGTH);
			double beamToeSize = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.FLANGE_THICK);
			
			switch (fillerData.nPlateType)
			{
				case 0: //None
					// Type 0 takes the plate height minus the chamfers, for example 250 − 2·20 =
					// 210.
					m_dfPlateHeightAtMainFace = fillerData.dPlateHeight - fillerData.nNoChamfers * fillerData.dCornerSize;
					break;
				case 1: //Top
					switch (fillerData.nVertLayout)
					{
						case 0: //Vertical Centreline Of Plate Setout From Top Of Mainpect
							// Type 1 adds to the incoming field value, which CheckJoint set to the
							// plate height. For example 250 + 30 − (10 + 0) = 270.
							m_dfPlateHeightAtMainFace += fillerData.dVertSetOutDist - (beamToeSize + fillerData.nNoChamfers * fillerData.dCornerSize);
							break;
						case 1: //Start Of Bolts Setout From Top Of Mainpect
							// Layout 1 also removes the group-1 start distance: 250 + 30 − 50 − 10
							// = 220.
							m_dfPlateHeightAtMainFace += fillerData.dVertSetOutDist - fillerData.dGr1VertStartDist - (beamToeSize + fillerData.nNoChamfers * fillerData.dCornerSize);
							break;
						case 2: //Vertical Middle Of Bolts
							// Layout 2 centres the plate on the main beam: 250/2 + 300/2 − 10 =
							// 265.
							m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace / 2 + beamProfSize1 / 2 - (beamToeSize + fillerData.nNoChamfers * fillerData.dCornerSize);
							break;
					}
					break;
				case 2: //Bottom
					switch (fillerData.nVertLayout)
					{
						case 0: //Vertical Centreline Of Plate Setout From Bottom Of Mainpect
							// Unlike type 1, type 2 assigns instead of adding. For example −30 +
							// 300 − 10 = 260.
							m_dfPlateHeightAtMainFace = -fillerData.dVertSetOutDist + beamProfSize1 - (beamToeSize + fillerData.nNoChamfers * fillerData.dCornerSize);
							break;
						case 1: //Start Of Bolts Setout From Bottom Of Mainpect
							m_dfPlateHeightAtMainFace = fillerData.dGr1VertStartDist - fillerData.dVertSetOutDist + beamProfSize1 - (beamToeSize + fillerData.nNoChamfers * fillerData.dCornerSize);
							break;
						case 2: //Vertical Middle Of Bolts
							m_dfPlateHeightAtMainFace = m_dfPlateHeightAtMainFace / 2 + beamProfSize1 / 2 - (beamToeSize + fillerData.nNoChamfers * fillerData.dCornerSize);
							break;
					}
					break;
				case 3: //TOP & BOTTOM
					// Types 3 and 4 span the full height between the flanges: 300 − 2·10 − 0 =
					// 280.
					m_dfPlateHeightAtMainFace = beamProfSize1 - 2 * beamToeSize - fillerData.nNoChamfers * fillerData.dCornerSize;
					break;
				case 4: //TOP & BOTTOM
					m_dfPlateHeightAtMainFace = beamProfSize1 - 2 * beamToeSize  - fillerData.nNoChamfers * fillerData.dCornerSize;
					break;
				default: //Error
					// Any other plate type leaves the field at the value CheckJoint set.
					break;
			}

		}

		private double getBoltRowsStartDistOffsetToSecBeam(RectangularBoltPattern BoltPattern, JointFillerData fillerData)
		{
			double markTo1stRow = 0;
			// Read once here but used only to decide whether the plumb-bolt branch below runs.
			int nPlateDimensions = (int)Utils.getJointParameter(m_joint, "PlateDimensions", 0);

			switch (fillerData.nVertLayout)
			{
				case 0: //Vertical Setting Out Distance Of Middle Of Boltgroup From Top Of Shortening Beam"				
					// Layout 0 measures from the set-out distance less the top cope depth, for
					// example 30 − 0 = 30.
					markTo1stRow = fillerData.dVertSetOutDist - m_dfTopCopeDepth;
					break;
				case 1: //Distance From Top Of Cutback Beam To First Bolt
					// Layout 1 also removes the first row's start distance, evT.
					markTo1stRow = fillerData.dVertSetOutDist - BoltPattern.evT - m_dfTopCopeDepth;
					break;
				case 2: //Distance From Center Line Of Shortening Beam To First Vertical Row Of Bolts
					// Layout 2 centres the group-1 rows on the secondary beam: 300/2 − 100·(2 −
					// 1)/2 − 50 − 0 = 50.
					markTo1stRow = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.END_HEIGTH) / 2 - 
						BoltPattern.sv * (fillerData.nGr1NoLines - 1) / 2 - BoltPattern.evT - m_dfTopCopeDepth;					
					break;
			}

			IBeam mainBeam, secBeam;
			// Only plumb bolts (alignment 1) with PlateDimensions 0 run the geometric branch;
			// otherwise the layout result above is returned.
			if (fillerData.nBoltsAlignment == 1 && nPlateDimensions == 0) //Plumb bolts
			{				
				double dfAngle = 1; // should not be evaluated further
				mainBeam = (IBeam)m_joint.InputObjects[0];
				secBeam = (IBeam)m_joint.InputObjects[1];

				bool isMainBeamRotated;
				Utils.isMainBeamRotated(mainBeam, secBeam, out isMainBeamRotated, true);

				IVector3d zAxisBoltPatternBeam = secBeam.PhysicalCSMid.XAxis;
				if (isMainBeamRotated)
				{
					// The angle is taken between the secondary beam's X axis and the main beam's Y
					// axis when the main beam is rotated, or its Z axis otherwise.
					dfAngle = mainBeam.PhysicalCSMid.YAxis.GetAngle(zAxisBoltPatternBeam);
				}
				else
				{
					dfAngle = mainBeam.PhysicalCSMid.ZAxis.GetAngle(zAxisBoltPatternBeam);
				}

				double dfDistMainBeamAndSecondaryFace = getDistBtwSecBeamAndMainFace();
				double dfTanAngle = System.Math.Abs(System.Math.Tan(dfAngle));
				double dfCosAngle = System.Math.Abs(System.Math.Cos(dfAngle));
				dfDistMainBeamAndSecondaryFace += m_dfTopCopeLength;
				
				// A cosine below 1e-6 is replaced by 1 to avoid dividing by almost zero.
				if (dfCosAngle < 1e-6)
					dfCosAngle = 1;

				double dfSmallBeamOverlap = 0;
				// The top cope depth is the starting correction; the projection distance found
				// below is added to it.
				double dfCutBack = m_dfTopCopeDepth;
				if (fillerData.nVertLayout == 0)
				{
					// The overlap is the face distance times |tan| plus the set-out distance over
					// |cos|. At angle 0 it is 0 + 30/1 = 30.
					dfSmallBeamOverlap = dfDistMainBeamAndSecondaryFace * dfTanAngle +
						fillerData.dVertSetOutDist / dfCosAngle;  //Can't be negative 
				}
				else
				{
					dfSmallBeamOverlap = dfDistMainBeamAndSecondaryFace * dfTanAngle +
						(fillerData.dVertSetOutDist - fillerData.dGr1VertStartDist ) / dfCosAngle;  //Can't be negative 
				} 
				
				// Get cutout cs for connected member
				ICS3d mainBeamStartCS = null, mainBeamEndCS = null;
				eBeamEnd mainBeamStartEndIsCut = default(eBeamEnd), mainBeamEndEndIsCut = default(eBeamEnd);
				// The cut coordinate system of the secondary beam at the main beam supplies the
				// normal used to orient the plane below.
				secBeam.getCutOuterCS(true, /*bRealCut*/mainBeam, ref mainBeamStartCS, ref mainBeamEndCS, 
					ref mainBeamStartEndIsCut, ref mainBeamEndEndIsCut, true);

				// create plane
				IPlane xzPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
				IPlane yzPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
	
				IPoint3d secBeamOrigin = mainBeam.PhysicalCSMid.Origin;
				IVector3d planeNormal = mainBeamStartCS.ZAxis;
				IVector3d vec1 = mainBeam.PhysicalCSMid.YAxis;
				// If the main Y axis points along the cut's Z axis within tolerance 0.1, it is
				// reversed before use as the offset direction.
				if (vec1.IsCodirectionalWithTol(planeNormal, 0.1))
				{
					vec1.Multiply(-1);
				}
				vec1.Normalize();
				// The origin moves by the face distance plus half the main web, for example 6 +
				// 10·0.5 = 11, to reach the plane where the secondary beam meets the main beam.
				vec1.Multiply(dfDistMainBeamAndSecondaryFace + mainBeam.getProfType().getGeometricalData(eProfCommonData.WEB_THICK) * 0.5);
				secBeamOrigin.Add(vec1);
				xzPlane.CreateFromPointAndNormal(secBeamOrigin, vec1);
				
				// create intersecting line
				ILine3d line = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
				IVector3d lineVector = mainBeam.PhysicalCSMid.ZAxis;
				IVector3d mainBeamOuterLevel;
				getDirection4Top(mainBeam, secBeam, out mainBeamOuterLevel);
				// The line along the main beam Z axis is reversed when it points more than 45°
				// away from the upward direction, so that after sorting the first point is the
				// upper one.
				if (System.Math.Abs(lineVector.GetAngle(mainBeamOuterLevel)) > (System.Math.PI/180*45))
				{
					lineVector.Multiply(-1);
				}
				
				IPoint3dArray intersectingPoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
				try
				{
					IAstModeler modeler = mainBeam.getAstModeler(eBodyContext.Physical);
					line.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin, lineVector);
					// Intersecting the main beam body with this line gives its upper and lower
					// faces.
					intersectingPoints = modeler.intersectWithLine(line);
				}
				catch (Exception)
				{					
					// in some cases Modeler exception is occured
					// in this case boltrow offset is measure from beam origin
					double prof1 = mainBeam.getProfType().getGeometricalData(eProfCommonData.END_HEIGTH);
					// When the modeler throws, two points at ± half the profile height from the
					// main beam origin stand in for the body intersections.
					IPoint3d p1 = mainBeam.PhysicalCSMid.Origin;
					IPoint3d p2 = mainBeam.PhysicalCSMid.Origin;
					lineVector.Normalize();
					// Multiply scales the vector in place, so it is normalised before each
					// scaling.
					lineVector.Multiply(prof1 / 2);
					p1.Add(lineVector);
					lineVector.Normalize();
					lineVector.Multiply(-prof1 / 2);
					p2.Add(lineVector);
					intersectingPoints.Add(p1);
					intersectingPoints.Add(p2);										
					// The direction is reset to the main beam Z axis after the fallback, because
					// the scaling above changed lineVector in place.
					lineVector = mainBeam.PhysicalCSMid.ZAxis;
				}

				//for sorting use actual vector
				Utils.SortPoints(ref intersectingPoints, lineVector);				
						
				// With at least one point, the first point after sorting fixes a plane normal to
				// the line. The secondary beam's first face is then measured against it.
				if (intersectingPoints.Count > 0)
				{
					yzPlane.CreateFromPointAndNormal(intersectingPoints[0], lineVector);
					IPoint3d p1 = secBeam.PhysicalCSMid.Origin;
					// The secondary origin is projected onto the offset plane so the second line
					// passes through the same section as the first.
					p1.orthoProject(xzPlane);
					try
					{
						IAstModeler modeler = secBeam.getAstModeler(eBodyContext.Physical);
						line.CreateFromVectorAndPoint(p1, lineVector);
						intersectingPoints = modeler.intersectWithLine(line);
					}
					catch (Exception)					
					{
						// in some cases Modeler exception is occured
						// in this case angle offset is measure from beam origin
						intersectingPoints.Clear();
						// In the fallback, half the secondary height is divided by the sine of the
						// tilt, for example 300/0.866 ≈ 346 at 60°, so the points sit on the
						// sloped faces.
						double prof1 = secBeam.getProfType().getGeometricalData(eProfCommonData.END_HEIGTH);						
						IPlane noOffsetPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
						noOffsetPlane.CreateFromPointAndNormal(mainBeamStartCS.Origin, mainBeamStartCS.ZAxis);
						IVector3d tmpVecSecondary = secBeam.PhysicalCSMid.XAxis;
						tmpVecSecondary.Project(noOffsetPlane);
						double dfAngTmp = System.Math.Sin(tmpVecSecondary.GetAngle(secBeam.PhysicalCSMid.XAxis));
						if (dfAngTmp > 1e-6)
						{
							prof1 = prof1 / dfAngTmp;
						}

						IPoint3d p2 = secBeam.PhysicalCSMid.Origin;
						IPoint3d p3 = secBeam.PhysicalCSMid.Origin;
						p2.orthoProject(xzPlane);
						p3.orthoProject(xzPlane);
						lineVector.Normalize();
						lineVector.Multiply(prof1 / 2);
						p2.Add(lineVector);
						lineVector.Normalize();
						lineVector.Multiply(-prof1 / 2);
						p3.Add(lineVector);
						intersectingPoints.Add(p2);
						intersectingPoints.Add(p3);
						lineVector = mainBeam.PhysicalCSMid.ZAxis;
					}
		
					Utils.SortPoints(ref intersectingPoints, lineVector);				
							
					if (intersectingPoints.Count > 0)
					{
						IPoint3d originOfMainCut = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
						// The first secondary point is projected along the line onto the main beam
						// plane. The signed distance between the two becomes a correction to
						// dfCutBack.
						originOfMainCut.setFrom(intersectingPoints[0]);
						#region Sometimes intersecting point is incorrect
						IPoint3d origin2OfMainCut = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
						origin2OfMainCut.setFrom(intersectingPoints[0]);
						origin2OfMainCut.Project(yzPlane, lineVector);
						IVector3d projectVec = origin2OfMainCut.Subtract(originOfMainCut);
						double tmpAngle = projectVec.GetAngle(lineVector);
						double tmpDist = 0;
						// The sign is negative when the projection lies within 45° of the line
						// direction, that is, when the main beam face is beyond the secondary
						// point.
						if (tmpAngle < System.Math.PI / 4)
							tmpDist = -originOfMainCut.DistanceTo(origin2OfMainCut);
						else
							tmpDist = originOfMainCut.DistanceTo(origin2OfMainCut);
						
						dfCutBack += tmpDist;
						#endregion
					}
				}

				// Every layout except 2 uses the overlap minus the corrected cut depth, for
				// example 30 − 0 = 30.
				if (fillerData.nVertLayout != 2)
				{											
					markTo1stRow = dfSmallBeamOverlap - dfCutBack;										
				}
				else
				{
					// For layout 2, half the bolt-group span plus the group-1 start gives the
					// group centre. Two group-1 rows give 100·1/2 + 50 = 100.
					double tmpDist = fillerData.dGr1VertIntermedDist * (fillerData.nGr1NoLines - 1);
					if (fillerData.nGr2NoLines != 0)
					{
						tmpDist += fillerData.dGr2VertStartDist + 
							(fillerData.nGr2NoLines - 1) * fillerData.dGr2VertIntermedDist;
					}
					tmpDist = tmpDist / 2 + fillerData.dGr1VertStartDist;

					// For a positive sine the distance is divided by cos(angle), since sin(π/2 −
					// a) equals cos a; at angle 0 the sine is 0 and nothing is scaled.
					if (System.Math.Sin(dfAngle) > 0)
					{
						tmpDist *= 1 / System.Math.Sin(System.Math.PI / 2 - dfAngle);
					}

					double tmpDist2 = mainBeam.getProfType().getGeometricalData(eProfCommonData.END_HEIGTH) / 2;
					if (System.Math.Sin(dfAngle) > 0)
					{
						tmpDist2 *= System.Math.Abs (System.Math.Sin(System.Math.PI / 2 - dfAngle));						
					}
					// Twice the top cope length times |tan(π − a)| is added. At angle 0 the
					// tangent is 0, so with a 300 main height the result is 150 − cut − 100.
					double tmpDist3 = System.Math.Abs(m_dfTopCopeLength * System.Math.Tan(System.Math.PI - dfAngle));
					tmpDist2 += 2*tmpDist3;

					markTo1stRow = System.Math.Abs(tmpDist2) - dfCutBack - System.Math.Abs(tmpDist);
				}				
			}


			return markTo1stRow;
		}

		private double getDistBtwSecBeamAndMainFace()
		{
			double dfResult = 0;
			// The cutback parameter defaults to 10 or 12.7 depending on the joint's unit system.
			// Layout 1 returns it unchanged and the other layouts shift it.
			dfResult = (double)Utils.getJointParameter(m_joint, "CutBack", Utils.getUnitDependentValue(m_joint, 10, 12.7));

			IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
			IBeam secBeam = (IBeam)m_joint.InputObjects[1];
			double mainBeamProfSize1 = mainBeam.getProfType().getGeometricalData(eProfCommonData.END_HEIGTH);
			double mainBeamProfSize2 = mainBeam.getProfType().getGeometricalData(eProfCommonData.END_WIDTH);
			double mainBeamWebThickness = mainBeam.getProfType().getGeometricalData(eProfCommonData.WEB_THICK);
			
			//check start point
			int nCutBackLayout = (int)Utils.getJointParameter(m_joint, "CutBackLayout", 1);

			bool isMainBeamRotated;
			Utils.isMainBeamRotated(mainBeam, secBeam, out isMainBeamRotated, true);

			// Layout 0 and unknown values subtract half the web when the main beam is rotated,
			// otherwise half the profile height; layout 2 adds half the width-minus-web only when
			// it is rotated. With cutback 10 and web 8, the rotated case gives 10 − 4 = 6.
			switch (nCutBackLayout)
			{
				case 0: //To Outerface of Main Beam
				default:
					if (isMainBeamRotated)					
					{
						dfResult -= mainBeamWebThickness / 2;
					}
					else
					{
						dfResult -= mainBeamProfSize1 / 2;
					}
					break;

				case 1: //Centerline of Main Beam
					break;

				case 2: //To Innerface of Main Beam
					if (isMainBeamRotated)
					{
						dfResult += (mainBeamProfSize2 - mainBeamWebThickness) / 2;
					}
					break;
			}
			return dfResult;
		}

		private void getDirection4Top(IBeam mainBeam, IBeam secBeam, out IVector3d vDownUp)
		{
			DSCGEOMCOMLib.CS3d tmpCS;
			// The upward axis comes from the coordinate system that Utils builds for the top of
			// the secondary beam.
			Utils.getCoordSystemForTopOfSecondary(mainBeam, secBeam, out tmpCS);

			IPoint3d ptIntersection;
			getIntersectionPoint(mainBeam, secBeam, out ptIntersection);
			
			vDownUp = (IVector3d)tmpCS.ZAxis;
			
			IVector3d vecPlate = secBeam.getCSAtPoint(ptIntersection).YAxis;
			IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
			plane.CreateFromPointAndNormal(ptIntersection, vecPlate);
			// The upward axis is projected into the plane through the connection end whose normal
			// is the secondary Y axis there, so it lies in that cross-section.
			vDownUp.Project(plane);
		}

		private void getIntersectionPoint(IBeam mainBeam, IBeam secBeam, out IPoint3d ptIntersection)
		{
			ICS3d connectedBeamStartCutCS = null;
			ICS3d connectedBeamEndCutCS = null;

			eBeamEnd connectedMemberStartEndIsCut = default(eBeamEnd);
			eBeamEnd connectedMemberEndEndIsCut = default(eBeamEnd);

			// The cut coordinate systems report which end of the secondary beam the main beam
			// cuts.
			secBeam.getCutOuterCS(true, /*bRealCut*/mainBeam, ref connectedBeamStartCutCS, ref connectedBeamEndCutCS,
				ref connectedMemberStartEndIsCut, ref connectedMemberEndEndIsCut, true);

			// The start point is used when the cut is at the start end, and the end point in every
			// other case.
			if (connectedMemberStartEndIsCut == eBeamEnd.START)
			{
				ptIntersection = secBeam.StartPoint;
			}
			else 
			{
				ptIntersection = secBeam.EndPoint;
			}
		}

		/// <summary>
		/// Returns height of secondary beam as the intersection of beams after shortening
		/// </summary>
		private double getSecBeamHeightAtShortening()
		{
			StraightBeam mainBeam = (StraightBeam)m_joint.InputObjects[0];
			StraightBeam secondaryBeam = (StraightBeam)m_joint.InputObjects[1];

			// The profile height is the fallback result when the modeler returns fewer than two
			// intersections.
			double secBeamSize = secondaryBeam.getProfType().getGeometricalData(eProfCommonData.END_HEIGTH);
			double secTopToe = secondaryBeam.getProfType().getGeometricalData(eProfCommonData.FLANGE_THICK);			

			ICS3d mainBeamStartCS = null, mainBeamEndCS = null;
			eBeamEnd mainBeamStartEndIsCut = default(eBeamEnd), mainBeamEndEndIsCut = default(eBeamEnd);
			secondaryBeam.getCutOuterCS(false, /*bRealCut*/(IBeam)mainBeam,
				ref mainBeamStartCS, ref mainBeamEndCS, 
				ref mainBeamStartEndIsCut, ref mainBeamEndEndIsCut, true);

			try
			{
				IAstModeler modeler = secondaryBeam.getAstModeler(eBodyContext.Beam);
				
				//create plane ZX at the start/end cs
				IPlane xzPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
				xzPlane.CreateFromPointAndNormal(mainBeamStartCS.Origin, mainBeamStartCS.ZAxis);

				ILine3d line = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
				line.CreateFromVectorAndPoint(secondaryBeam.PhysicalCSMid.Origin, secondaryBeam.PhysicalCSMid.ZAxis);
				IPoint3dArray intersectingPoints = modeler.intersectWithLine(line);

				// With two or more points, the first and last after sorting are projected onto the
				// cut plane along the secondary X axis, and their distance is the height at the
				// shortening.
				if (intersectingPoints.Count > 1)
				{
					Utils.SortPoints(ref intersectingPoints, secondaryBeam.PhysicalCSMid.ZAxis);

					IPoint3d firstPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
					IPoint3d lastPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
					firstPt.setFrom(intersectingPoints[0]);
					lastPt.setFrom(intersectingPoints[intersectingPoints.Count - 1]);
					
					//project
					firstPt.Project(xzPlane, secondaryBeam.PhysicalCSMid.XAxis);
					lastPt.Project(xzPlane, secondaryBeam.PhysicalCSMid.XAxis);

					secBeamSize = firstPt.DistanceTo(lastPt);

					if (intersectingPoints.Count > 2)
					{
						IPoint3d secondPt = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
						IPoint3d lastPtSec = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
						double dfDist1 = Double.MaxValue;
						double dfDist2 = Double.MaxValue;

						secondPt.setFrom(intersectingPoints[1]);
						secondPt.Project(xzPlane, secondaryBeam.PhysicalCSMid.XAxis);
						dfDist1 = firstPt.DistanceTo(secondPt); 

						if (intersectingPoints.Count > 3)
						{
							lastPtSec.setFrom(intersectingPoints[2]);
							lastPtSec.Project(xzPlane, secondaryBeam.PhysicalCSMid.XAxis);
							dfDist2 = lastPtSec.DistanceTo(lastPt);							
						}
						secTopToe = System.Math.Min(dfDist1, dfDist2);
					}
				}
			}
			catch (Exception)
			{
				// in some cases Modeler exception is occured
				// in this case height measure from beam origin
				IPlane noOffsetPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
				// When the modeler throws, the profile height is divided by the sine of the angle
				// between the secondary X axis and its projection onto the cut plane. For example
				// 300/0.866 ≈ 346.4; a sine at or below 1e-6 leaves it unchanged.
				noOffsetPlane.CreateFromPointAndNormal(mainBeamStartCS.Origin, mainBeamStartCS.ZAxis);
				IVector3d tmpVecSecondary = secondaryBeam.PhysicalCSMid.XAxis;
				tmpVecSecondary.Project(noOffsetPlane);
				double dfAngTmp = System.Math.Sin(tmpVecSecondary.GetAngle(secondaryBeam.PhysicalCSMid.XAxis));
				if (dfAngTmp > 1e-6)
				{
					secBeamSize = secBeamSize / dfAngTmp;
					secTopToe = secTopToe / dfAngTmp;
				}
			}

			return secBeamSize;
		}
		
		private void readFillerData(out JointFillerData fillerData)
		{
			// The default diameter, not the joint's own diameter, feeds the edge and spacing
			// defaults below.
			double dBoltsDiameterDef = Utils.getDefaultDBL("C401_Diameter");

			// The same cutback parameter and unit-dependent default are read in
			// getDistBtwSecBeamAndMainFace.
			fillerData.dCutBack = (double)Utils.getJointParameter(m_joint, "CutBack", Utils.getUnitDependentValue(m_joint, 10, 12.7));
			fillerData.nTopCope = (int)Utils.getJointParameter(m_joint, "TopCope", 0);
			fillerData.nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope", 0);
			fillerData.dTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength", 5.0);
			fillerData.dTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth", 10.0);
			fillerData.dBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength", 5.0);
			fillerData.dBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth", 10.0);

			fillerData.nTopCopeSetting4Length = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Length", 1);
			fillerData.nTopCopeSetting4Depth = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Depth", 1);
			fillerData.nBottomCopeSetting4Length = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Length", 1);
			fillerData.nBottomCopeSetting4Depth = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Depth", 1);
			
			fillerData.dCornerSize = (double)Utils.getJointParameter(m_joint, "CornerSize", Utils.getUnitDependentValue(m_joint, 20, 25.4));
			fillerData.nNoChamfers = (int)Utils.getJointParameter(m_joint, "NoChamfers", 0);
			// A PlateCornerFinish of 0 replaces the corner size with the main beam's root radius.
			if ((int)Utils.getJointParameter(m_joint, "PlateCornerFinish", 3) == 0) //toe finish
			{
				fillerData.dCornerSize = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.ROOT_RADIUS);
			}
			fillerData.nChangeSide = (int)Utils.getJointParameter(m_joint, "ChangeSide", 0);
			fillerData.nPlateType = (int)Utils.getJointParameter(m_joint, "PlateType", 0);
			fillerData.dPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness") );
			
			// The hole tolerance is read before the edge distances because their defaults use it.
			fillerData.dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");

			fillerData.sBoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			fillerData.sBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
			fillerData.sBoltsSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
			fillerData.dBoltsDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", dBoltsDiameterDef);
			fillerData.dSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", 0.0);
			fillerData.dSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", Utils.getUnitDependentValue(m_joint, 50.0, 50.8));
			fillerData.nSlottedPart = (int)Utils.getJointParameter(m_joint, "SlottedPart", 0);
			fillerData.nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", 0);
			fillerData.dPlateLength = (double)Utils.getJointParameter(m_joint, "PlateLength", 0.0);
			// The default edge distance is 1.5 times the default diameter plus twice the
			// tolerance, for example 1.5·(20 + 2·2) = 36. The default spacing is 4.5·20 = 90.
			fillerData.dHorizEdgeDistStart = (double)Utils.getJointParameter(m_joint, "HorizEdgeDistStart", 1.5 * (dBoltsDiameterDef + 2 * fillerData.dHoleTolerance ));
			fillerData.dHorizIntermedDist  = (double)Utils.getJointParameter(m_joint, "HorizIntermedDist", 4.5 * dBoltsDiameterDef );
			fillerData.dHorizEdgeDistEnd = (double)Utils.getJointParameter(m_joint, "HorizEdgeDistEnd", 1.5 * (dBoltsDiameterDef + 2 * fillerData.dHoleTolerance) );
			fillerData.nHorizLayout = (int)Utils.getJointParameter(m_joint, "HorizLayout", 0);

			fillerData.nBoltsAlignment = (int)Utils.getJointParameter(m_joint, "BoltsAlignment", 0);
			fillerData.nHorizNoBolts = (int)Utils.getJointParameter(m_joint, "HorizNoBolts", 2);	
			fillerData.dVertSetOutDist = (double)Utils.getJointParameter(m_joint, "VertSetOutDist", Utils.getUnitDependentValue(m_joint, 30.0, 25.4));
			fillerData.dPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight", 0.0);
			fillerData.dGr1VertStartDist = (double)Utils.getJointParameter(m_joint, "Gr1VertStartDist", 50.0);
			fillerData.dGr1VertIntermedDist  = (double)Utils.getJointParameter(m_joint, "Gr1VertIntermedDist", 100.0 ); 
			fillerData.dGr2VertStartDist = (double)Utils.getJointParameter(m_joint, "Gr2VertStartDist", 50.0);
			fillerData.dGr2VertIntermedDist  = (double)Utils.getJointParameter(m_joint, "Gr2VertIntermedDist", 100.0 ); 
			fillerData.dVertEdgeDistEnd = (double)Utils.getJointParameter(m_joint, "VertEndDist", 50.0);			
			fillerData.nVertLayout = (int)Utils.getJointParameter(m_joint, "VertLayout", 0);
			fillerData.nGr2NoLines = (int)Utils.getJointParameter(m_joint, "Gr2NoLines", 0);
			fillerData.nGr1NoLines = (int)Utils.getJointParameter(m_joint, "Gr1NoLines", 2);	

			fillerData.dWeldThickMainWeb = (double)Utils.getJointParameter(m_joint, "WeldThickMainWeb", Utils.getDefaultDBL("C800_Thickness") );
			fillerData.dWeldLengthIfNoBolts = (double)Utils.getJointParameter(m_joint, "WeldLengthIfNoBolts", 100.0);
			fillerData.dWeldThickAtSecBeam = (double)Utils.getJointParameter(m_joint, "WeldThickAtSecBeam", Utils.getDefaultDBL("C800_Thickness"));
			// These weld type values only decide in CheckJoint whether each weld check runs: 0
			// disables the check and any other value enables it.
			fillerData.nWeldTypeToSecBeam = (int)Utils.getJointParameter(m_joint, "WeldLocationToSecBeam", 0);
			fillerData.nWeldTypeToMainBeam = (int)Utils.getJointParameter(m_joint, "WeldLocationMainWeb", 1);
		}

		private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
		{
			// Load-case names are shown unless the single SimpleMax case below turns them off.
			bShowLoadCaseName = true;

			m_DesignSystem = DesignSystem.Metric;
			// The design system is reset to Metric, then overridden by whatever the joint reports.
			Utils.getDesignSystem(m_joint, ref m_DesignSystem);
						
			int bolts_thread_condition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
			// Module data value 0 means threaded bolts and any other value means unthreaded.
			if(bolts_thread_condition == 0)
			{
				m_BoltThreadCondition = eBoltThreadCondition.Threaded;
			}
			else
			{
				m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;
			}

			int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));			
			if (nReportFormat == 0)
			{
				m_DetailedReportFormat = eDetailedReportFormat.RTF;
			}
			else
			{
				m_DetailedReportFormat = eDetailedReportFormat.HTML;
			}

			double[] dfM;

			// compute efforts
			Utils.computeTheEfforts(m_joint, 
				m_joint.GetJointNSAModuleLoadingCases(this), 
				m_joint.UseDetailedTorsors, 
				out dfM, out m_dfN, out m_dfV, out m_sCaseName, 1);
			
			// computeTheEfforts replaces m_dfN, m_dfV and m_sCaseName, so the projected arrays are
			// rebuilt here at the new case count to stay parallel.
			m_dfN_proj = new double[m_sCaseName.Length];
			m_dfV_proj = new double[m_sCaseName.Length];

			// Only a single case whose name starts with SimpleMax hides the load-case chapters.
			if ((m_sCaseName.Length == 1) && (m_sCaseName[0].StartsWith("SimpleMax")))
			{
				bShowLoadCaseName = false;
			}

			// For each case compute proj values
			for (int i=0; i < m_sCaseName.Length; i++) 
			{
				double dfNa;
				double dfV3a;
				double dfM2a;
				double dfM3a;
				// Each case's N and V are projected at the main beam into m_dfN_proj and
				// m_dfV_proj; the other outputs are not kept.
				Utils.getCombinedForcesDataAtMain((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], 
					null, m_dfN[i], m_dfV[i], 0, 
					0, 
					out m_dfN_proj[i], out m_dfV_proj[i], out dfNa, out dfM2a, out dfV3a, out dfM3a);
			}
			
			string mainDefMaterial = Utils.getDefaultSTR("C300_Material");
			// Beam materials come from the two input objects, the main beam at index 0 and the
			// secondary beam at index 1.
			m_MainBeamMaterial = new Material(((IEqualPartObject) m_joint.InputObjects[0]).Material.ToString());
			m_SecBeamMaterial = new Material(((IEqualPartObject) m_joint.InputObjects[1]).Material.ToString());

			if (bUsedForChecking)
			{
				string strMatPlate = mainDefMaterial;				
				// The first created object with role LugPlate#1 supplies the plate material;
				// without one the default material is used.
				for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
				{
					if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "LugPlate#1")
					{
						strMatPlate = ((IEqualPartObject) m_joint.CreatedObjects[i]).Material.ToString();
						break;
					}
				} 
				m_PlateMaterial = new Material(strMatPlate);
			}
			else
			{					
				// When not checking, the plate always takes the default C300 material.
				m_PlateMaterial = new Material(mainDefMaterial);
			}
		}

		private void setInputBeamData(JointDesignReport Report)
		{
			// Creates the formatter that GenericString returns, so the per-case chapter titles in
			// CheckJoint depend on this call happening first.
			m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));

			Report.AddChapter(Prompts.Instance["Standard"]);
			
			string mainBeamProfileName = "";
			string mainBeamAstID = "";
			
			// Get Profile and Material of main beam
			mainBeamAstID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
			mainBeamProfileName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
			// Each beam gets a section with its profile name, identifier and material name; the
			// materials come from setDefaultValues.
			Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], mainBeamProfileName, mainBeamAstID, m_MainBeamMaterial.MaterialRunName));
					
			
			string sBmAstID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
			string sBmProfileName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
			Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], sBmProfileName, sBmAstID, m_SecBeamMaterial.MaterialRunName));

		}
	
		private void setConnectionCappacity(JointDesignReport Report)
		{
			// The section is added to chapter 0, and the paragraphs below go into its last
			// section, which is the one just added.
			Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);

			// A capacity is reported only when it is positive and not approximately zero; MaxV
			// uses the same test.
			if (Report.ConnectionCapacity.MaxN > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxN, 0))
			{
				string sMessageMaxN = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxN, Report.ConnectionCapacity.ChapterNameForMaxN);
				Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sMessageMaxN);
			}

			if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0))
			{
				string sMessageMaxV = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
				Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sMessageMaxV);
			}
		}

		//utility memebers

		// Unit Formattable string
		private UnitFormattableString GenericString
		{
			get
			{
				return m_UnitFormattableString;
			}
		}
		#endregion

		#region Utilities

		/// <summary>
		///	Joint task specific data placed togeher in structure for passing to methods
		/// </summary>
		private struct JointFillerData
		{
			/// <summary>
			/// Fields are filled by readFillerData. As a struct it is copied whenever it is passed
			/// by value, so changes made in getBoltPattern or computeCopeData stay local, and only
			/// checkBolts, which takes it by ref, writes back.
			/// </summary>
			public double dCutBack;
			public double dCornerSize;

			public int nPlateType;
			public int nChangeSide;

			public double dPlateThickness;
			public double dHoleTolerance;
			public string sBoltsStandard;
			public string sBoltsMaterial;
			public string sBoltsSet;
			public double dBoltsDiameter;
			public double dSlotOffset;
			public double dSlotLength;
			public int nSlottedPart;
			public int nSlotDirection;

			public double dPlateLength;
			public double dHorizEdgeDistStart;
			public double dHorizIntermedDist;
			public double dHorizEdgeDistEnd;
			public int nHorizLayout;

			public int nBoltsAlignment;
			public int nHorizNoBolts;
			public double dVertSetOutDist;
			public double dPlateHeight;
			public double dGr1VertStartDist;
			public double dGr1VertIntermedDist;
			public double dGr2VertStartDist;
			public double dGr2VertIntermedDist;
			public double dVertEdgeDistEnd;
			public int nVertLayout;
			public int nGr2NoLines;
			public int nGr1NoLines;

			public double dWeldThickMainWeb;
			public double dWeldLengthIfNoBolts;
			public double dWeldThickAtSecBeam;
			public int nWeldTypeToSecBeam;
			public int nWeldTypeToMainBeam;

			public int nNoChamfers;
			public int nTopCope;
			public int nBottomCope;
			public double dTopCopeLength;
			public double dTopCopeDepth;
			public double dBottomCopeLength;
			public double dBottomCopeDepth;
			public int nTopCopeSetting4Length;
			public int nTopCopeSetting4Depth;
			public int nBottomCopeSetting4Length;
			public int nBottomCopeSetting4Depth;
		}
		#endregion
	}
}
