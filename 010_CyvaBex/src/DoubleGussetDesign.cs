/*
 * Runs the design check and presizing for a joint whose input object 0 serves as the column and
 * objects 1 and 2 as two diagonals, each joined through a gusset plate, and exposes this to the
 * host as a COM-visible module. CheckJoint and PresizeJoint follow the same order:
 * setDefaultValues loads settings, materials and per-load-case efforts into fields, the filler
 * data is read, a bolt pattern is built for each diagonal, gusset edge forces are computed, and
 * then each load case is checked. The status flags from every check are combined, a capacity
 * summary is added, and a short text report plus an RTF or HTML detailed report are written.
 * PresizeJoint repeats its whole pass while m_bRedoAllChecking is set. The dialog pages are
 * created by the GetUser*Pages methods and disposed by the Free* methods.
 */
using System;

using System.Runtime.InteropServices;
using System.Security;
using Microsoft.Win32;

using AstSTEELAUTOMATIONLib;
using AstDocReport;
using System.Drawing.Imaging;
using System.Security.Permissions;

namespace CyvaBex
{
    [Guid("7056E140-3AD7-4071-9A2F-0B037BB67D1A")]
	[ComVisible(true)]
	public partial class DoubleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
	{
        /// <summary>
        /// Flag for LoadLibraryEx that maps a module as a data file only, so its resources can be
        /// read without running its entry code.
        /// </summary>
        const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;

		#region Private data
        /// <summary>
        /// Direct kernel32 import; a handle returned by LoadLibraryEx has to be released with
        /// FreeLibrary.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "LoadLibraryEx")]
        private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);

        [DllImport("kernel32.dll", EntryPoint = "FreeLibrary")]
        private static extern bool FreeLibrary(IntPtr hModule);

        /// <summary>
        /// Backs GenericString, which formats the load-case chapter titles and the capacity
        /// paragraphs.
        /// </summary>
        UnitFormattableString m_UnitFormattableString;

        /// <summary>
        /// Host joint supplied through Joint; input objects, created objects, units and module data
        /// are all read through it, so it must be set before CheckJoint or PresizeJoint runs.
        /// </summary>
        StressModuleJoint m_joint;
        /// <summary>
        /// Dialog pages kept so the Free* methods can dispose them; each GetUser*Page call replaces
        /// the stored reference.
        /// </summary>
        NAStandardDlg	m_pSettingsPage;
        TorsorsDlg		m_pTorsorsPage;
        SimpleTorsorsDlg	m_SimpleTorsorsPage;

        /// <summary>
        /// LRFD when the standard setting is 0, ASD for any other value; set by setDefaultValues.
        /// </summary>
        NAStandard m_NAStandard;
        DesignSystem m_DesignSystem;
        /// <summary>
        /// N when the thread-condition setting is 0, X otherwise.
        /// </summary>
        eBoltThreadCondition m_BoltThreadCondition;

        /// <summary>
        /// Chooses between the RTF and HTML detailed reports; setDefaultValues and
        /// GetLastReportFilename both overwrite it, so whichever ran last decides.
        /// </summary>
        eDetailedReportFormat m_DetailedReportFormat;

		/// <summary>
		/// Weld electrode strength derived from the electrode name by Utils.getFEXXValue.
		/// </summary>
		double				m_dfFEXX;
        int m_nBoltCheckMethod;

        /// <summary>
        /// PresizeJoint clears this at the start of every pass and runs the whole pass again while
        /// it is true at the end of one.
        /// </summary>
        bool m_bRedoAllChecking;

        Material m_ColumnMaterial;
        Material m_Diagonal1Material;
        Material m_Diagonal2Material;
        Material m_PlateMaterial;

        int m_nRecalculateSimpleMaxTorsor;
		int		m_nDefaultUniformLoad;
        /// <summary>
        /// Both getBeamUniformLoadEffort calls write these, so after setDefaultValues they hold the
        /// values for objects 0 and 2.
        /// </summary>
        double m_dfTRPlastic, m_dfTRElastic, m_dfVR;
		/// <summary>
		/// Load-case names per diagonal; the check loops only run over the shorter of the two
		/// arrays.
		/// </summary>
		string[]			m_sCaseName1;
		string[]			m_sCaseName2;
		/// <summary>
		/// Axial effort per load case for each diagonal; in automatic mode each array holds a
		/// single maximum value.
		/// </summary>
		double[]			m_dfP1;
		double[]			m_dfP2;
		/// <summary>
		/// Filled by setDefaultValues, then replaced by the out arguments of computeGussetEdgeForce
		/// before any load case is checked.
		/// </summary>
		double[]			m_dfV1;
		double[]			m_dfV2;
		double[]			m_dfV;
		double[]			m_dfH1;
		double[]			m_dfH2;
		double[]			m_dfH;
		double[]			m_dfM;

        double m_dGussetLengthAtColumn;
        double dEccentricity1;
        double dEccentricity2;

        double emin;
        double m_dGussetWidth;
        double Lb;
        double Lf;
        double dDistanceBoltsFromCenter;

        #endregion // Private data
		
		#region Constructor/Destructor
		/// <summary>
		/// Starts with one-element case-name arrays so the loop bound is defined even before
		/// setDefaultValues replaces them; Metric, thread condition N and RTF are the defaults
		/// until the settings are read.
		/// </summary>
		public DoubleGussetDesign()
		{
			m_sCaseName1 = new string[1];
			m_sCaseName2 = new string[1];

			m_DesignSystem = DesignSystem.Metric;
			m_BoltThreadCondition = eBoltThreadCondition.N;

			m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_dGussetLengthAtColumn = 0;
            dEccentricity1 = 0.0;
            dEccentricity2 = 0;
			
			Lb=0.0;
			Lf=0.0;
			dDistanceBoltsFromCenter=0.0;
		}

		~DoubleGussetDesign()
		{
		}
		#endregion // Constructor/Destructor

		#region INodeStressAppModule Members
		/// <summary>
		/// Assigned by the host; every design step reads from the joint it holds.
		/// </summary>
		public StressModuleJoint Joint 
		{
			get { return m_joint; }
			set { m_joint = value; }
		}

		public string ModuleName 
		{
			get { return "NA Design"; }
		}

		public string Standard
		{
			get { return "Standard";
				
			}
			set{}
		}

		/// <summary>
		/// Always true; there is no external engine to check.
		/// </summary>
		public bool DesignEngineAvailable()
		{
			return true;
		}

		/// <summary>
		/// Export and import are not supported, which GetProcessingModes also reports, so both
		/// simply return esUnknown.
		/// </summary>
		public eJointStatus ExportJoint()
		{
			return eJointStatus.esUnknown;
		}

		/// <summary>
		/// Disposes and nulls each page, so calling it twice does nothing and the next GetUserPages
		/// or GetUserSettingsPages call starts from a fresh page.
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

		public void FreeUserTorsorsPage()
		{
			if (m_SimpleTorsorsPage != null)
			{
				m_SimpleTorsorsPage.Dispose();
				m_SimpleTorsorsPage = null;
			}
		}

		/// <summary>
		/// The feature name is fixed and the call always reports success.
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
		/// The quick report is always the .txt file. Otherwise ReportFormat (defaulting to
		/// C0_JointDesignReportFormat) picks the extension: 0 gives .rtf and any other value gives
		/// .html, so 2 also gives .html. As a side effect the chosen format is stored in
		/// m_DetailedReportFormat.
		/// </summary>
		public string GetLastReportFilename(bool bQuickReportFilename)
		{
			if(bQuickReportFilename)
			{
				return ((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".txt";
			}
			else
			{
				switch((int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat")))
				{
					case 0:
						m_DetailedReportFormat = eDetailedReportFormat.RTF;
						return ((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".rtf";
					default:
						m_DetailedReportFormat = eDetailedReportFormat.HTML;
						return ((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".html";
				}
			}
		}

		/// <summary>
		/// Check and presize are always offered and import and export never are; load cases can be
		/// used only when AutomaticValues is 0, meaning explicit cases rather than automatic
		/// maximum values.
		/// </summary>
		public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, 
										out bool bImportAvailable, out bool bExportAvailable, 
										out bool bUseLoadCasesAvailable)
		{
			bCheckAvailable = true;
			bPresizeAvailable = true;

			bImportAvailable = false;
			bExportAvailable = false;
			// The cast expects the module data to come back as a boxed int.
			bUseLoadCasesAvailable = (int)((IStressModuleJoint)Joint).GetJointNSAModuleSpecificData(this, "AutomaticValues") == 0;
		}

		/// <summary>
		/// Builds the torsors dialog and hands the host its window handle inside a rule page titled
		/// by prompt 88136; FreeUserPages releases it.
		/// </summary>
		public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
		{
			m_pTorsorsPage = new TorsorsDlg(false, false);
			m_pTorsorsPage.setJoint(this);

			RulePage page = m_joint.CreateRulePage();
			page.title = 88136;
			page.hWnd = (int)m_pTorsorsPage.Handle;

			pagesRet.Add(page);
		}

		/// <summary>
		/// The sheet prompt and the page title use the same prompt id.
		/// </summary>
		public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
		{
            pPropSheetData.SheetPrompt = 88140;
			
            m_pSettingsPage = new NAStandardDlg(false);
			m_pSettingsPage.setJoint(this);
			RulePage page = m_joint.CreateRulePage();

			page.title = 88140;
			page.hWnd = (int)m_pSettingsPage.Handle;

			pagesSettingsRet.Add(page);
		}


		/// <summary>
		/// Only the handle of the caller's page is set here; its title is left as the caller gave
		/// it.
		/// </summary>
		public void GetUserTorsorsPage(RulePage pageRet)
		{
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false, false);
			m_SimpleTorsorsPage.setJoint(this);
 
			pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
		}

		public eJointStatus ImportJoint()
		{
			return eJointStatus.esUnknown;
		}
 
 		/// <summary>
 		/// Checks the existing geometry for every load case and writes the reports. Statuses are
 		/// combined with OR, so a flag raised by any check in any case stays in the returned value.
 		/// </summary>
 		public eJointStatus CheckJoint()
		{
            eJointStatus monObj = eJointStatus.esUnknown;

			bool bShowLoadCaseName;
 			// Passing true makes the plate material come from the created gusset object instead of
 			// the default setting.
 			setDefaultValues(true, out bShowLoadCaseName);

			JointDesignReport Report = new JointDesignReport(new UnitsManager(((IStressModuleJoint)m_joint).Units));
			Report.Name = Prompts.Instance["DoubleGusset_ReportTitle"];

            setInputBeamData(Report);
            // A failure while adding the picture is swallowed so the rest of the report is still
            // produced.
            try
            {
                AddJointPicture(Report);
            }
            catch (Exception)
            {
            }

			// The filler data is read once and shared by every load case, because checking does
			// not change it.
			JointFillerData FillerData = new JointFillerData();
			readFillerData(ref FillerData);
			RectangularBoltPattern monBoulPattern1;
			getBoltPattern(FillerData, out monBoulPattern1, 1);
			RectangularBoltPattern monBoulPattern2;
			getBoltPattern(FillerData, out monBoulPattern2, 2);

 			monObj = eJointStatus.esOK;

            // Edge forces for both gussets come from the two bolt patterns together, before any
            // single case is checked.
            computeGussetEdgeForce(FillerData, monBoulPattern1, monBoulPattern2, out m_dfV1, out m_dfV2, out m_dfH1, out m_dfH2, out m_dfV, out m_dfH, out m_dfM);

			// Runs over the shorter case list; for example, three cases for diagonal 1 and one
			// automatic entry for diagonal 2 give a single pass.
			for (int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
			{
				if (bShowLoadCaseName)
				{
                    // Different names are joined, so "LC1" and "LC2" give "LC1-LC2"; matching
                    // names are shown once.
                    string LCName = m_sCaseName1[i];
                    if (LCName != m_sCaseName2[i])
					{
                        LCName += "-" + m_sCaseName2[i];
					}
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], LCName));
				}
                

				// A diagonal counts as bolted only when both bolt counts are nonzero; otherwise
				// its weld is checked only if a weld location is set, and if none is set that
				// diagonal gets no check in this case.
				if (monBoulPattern1.nv != 0 && monBoulPattern1.nh != 0)
				{
					monObj |= checkBolts(FillerData, Report, monBoulPattern1, i, 1);
					monObj |= checkBraceAndGusset(FillerData, Report, monBoulPattern1, i, 1);

				}
                else if (FillerData.nDiagGussetWeldLocation1 != 0)
                {
                    monObj |= checkBraceAndGusset(FillerData, Report, monBoulPattern1, i, 1);
                    monObj |= checkWeldAtBrace(FillerData, Report, monBoulPattern1, i, 1);
                    
                }

				if (monBoulPattern2.nv != 0 && monBoulPattern2.nh != 0)
				{
					monObj |= checkBolts(FillerData, Report, monBoulPattern2, i, 2);
					monObj |= checkBraceAndGusset(FillerData, Report, monBoulPattern2, i, 2);
				}
                else if (FillerData.nDiagGussetWeldLocation2 != 0)
                {
                    monObj |= checkBraceAndGusset(FillerData, Report, monBoulPattern2, i, 2);
                    monObj |= checkWeldAtBrace(FillerData, Report, monBoulPattern2, i, 2);
                }

                // 0 means no end plate, where the gusset weld to the column is checked only for
                // connection type 1; 2 means a bolted end plate; any other nonzero value means a
                // welded end plate.
                if (FillerData.nCreateEndPlatePg9 == 0)
                {
					if (FillerData.nBGConnectionType == 1)
					{
						Report.AddChapter(Prompts.Instance["JCheck_WeldOnColumnGusset"]);
						monObj |= checkWeldOnColumn(FillerData, Report, i);
					}
                }
                else
                {
                    Report.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);
                    // Empty pattern (zero counts); only the bolted-plate branch replaces it with a
                    // computed one, and the gusset checks below then receive it.
                    RectangularBoltPattern monBoulPatternPl = new RectangularBoltPattern(m_DesignSystem, 0, 0, 0.0, 2);
                    double dTopOffset, dBotOffset;
                    if (FillerData.nCreateEndPlatePg9 == 2)
                    {
                        getBoltPatternOnColumn_PlateConnection(ref FillerData, out monBoulPatternPl, false, out dTopOffset, out dBotOffset);
						monObj |= checkBoltsOnColumn(FillerData, Report, monBoulPatternPl, dTopOffset, dBotOffset, 0, i);
                        monObj |= checkPlateOnColumn(FillerData, Report, monBoulPatternPl, false, i);
                    }
                    else
                    {
						monObj |= checkWeldOnColumn(FillerData, Report, i);
                        // A welded plate is checked with a new empty pattern and the welded flag
                        // set to true.
                        monObj |= checkPlateOnColumn(FillerData, Report, new RectangularBoltPattern(m_DesignSystem, 0, 0, 0.0, 2), true, i);
                    }
					// Connection types 1 and 3 add the gusset-to-plate weld and plate checks; the
					// flag is true unless the plate is bolted.
					if (FillerData.nBGConnectionType == 1 || FillerData.nBGConnectionType == 3)
					{
						Report.AddChapter(Prompts.Instance["JCheck_ColumnGuss2"]);
						monObj |= checkWeldOnGusset(FillerData, Report, monBoulPatternPl, i);
						monObj |= checkPlateOnColumn(FillerData, Report, monBoulPatternPl, FillerData.nCreateEndPlatePg9 != 2, i);
					}
                }

				// Types 2 and 3 add the extended bolt check on the column, so type 3 gets both the
				// weld and the bolt checks.
				if (FillerData.nBGConnectionType == 2 || FillerData.nBGConnectionType == 3)
				{
					RectangularBoltPattern pOutBoltPattern;
					getBoltPatternOnColumn(FillerData, out pOutBoltPattern);
					monObj |= checkBoltsExtendedOnColumn(FillerData, Report, pOutBoltPattern, i);
				}
			}

			// setConnectionCappacity writes into the first chapter, so the report must already
			// contain one at this point.
			Utils.SetParametersConnectionCapacity(m_joint, this, Report);
			setConnectionCappacity(Report);
            Report.SetSupportMathMl(true);
			// The short text report is always written; the detailed format follows
			// m_DetailedReportFormat, which setDefaultValues just read from ReportFormat.
			Report.GenerateShortReport(((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".txt");
			if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
			{
			    Report.GenerateDetailedRTFReport(((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".rtf");
			}
			else
			{
			    Report.GenerateDetailedReport(((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".html");
			}

			return monObj;
        }
        
		/// <summary>
		/// Returns esUnknown when fewer than three input objects exist, because setDefaultValues
		/// reads objects 0 to 2.
		/// </summary>
		public eJointStatus PresizeJoint()
		{
			eJointStatus eRetStatus = eJointStatus.esUnknown;

			if ((int)m_joint.InputObjects.Count < 3)
			{
				return eJointStatus.esUnknown;
			}
			
			bool bShowLoadCaseName;
	 		// Passing false takes the plate material from the C300_Material default, since no
	 		// gusset may exist yet.
	 		setDefaultValues(false, out bShowLoadCaseName);
 			
			JointFillerData FillerData = new JointFillerData();
			readFillerData(ref FillerData);
			// Presize situation values are applied to the filler data before the bolt patterns are
			// built from it.
			setSituationPresizeValues(ref FillerData);
			RectangularBoltPattern monBoulPattern1;
			getBoltPattern(FillerData, out monBoulPattern1, 1);
			RectangularBoltPattern monBoulPattern2;
			getBoltPattern(FillerData, out monBoulPattern2, 2);

			// Edge forces are computed once, outside the repeat loop, so later passes reuse them.
			computeGussetEdgeForce(FillerData, monBoulPattern1, monBoulPattern2, out m_dfV1, out m_dfV2, out m_dfH1, out m_dfH2, out m_dfV, out m_dfH, out m_dfM);

			m_bRedoAllChecking = false;
			// Each pass builds a fresh report and resets the status to esOK, so only the last
			// pass's files and status remain. The filler data and bolt patterns are passed by ref
			// and carry their sized values into the next pass.
			do
			{
				m_bRedoAllChecking = false;
                eRetStatus = eJointStatus.esOK;

                JointDesignReport Report = new JointDesignReport(new UnitsManager(((IStressModuleJoint)m_joint).Units));
				Report.Name = Prompts.Instance["DoubleGusset_ReportTitle"];

                setInputBeamData(Report);
                try
                {
                    AddJointPicture(Report);
                }
                catch (Exception)
                {
                }

				for (int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
				{
					if (bShowLoadCaseName)
					{
                        string LCName = m_sCaseName1[i];
                        if (LCName != m_sCaseName2[i])
                        {
                            LCName += "-" + m_sCaseName2[i];
                        }
						Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], LCName));
                        
					}
										
					if (monBoulPattern1.nv != 0 && monBoulPattern1.nh != 0)
					{
						eRetStatus |= presizeBolts(ref FillerData, Report, ref monBoulPattern1, i, 1);
						eRetStatus |= checkBraceAndGusset(FillerData, Report, monBoulPattern1, i, 1);

					}
					else
					{
						eRetStatus |= checkBraceAndGusset(FillerData, Report, monBoulPattern1, i, 1);
						eRetStatus |= presizeWeldAtBrace(ref FillerData, Report, monBoulPattern1, i, 1);
					}

					if (monBoulPattern2.nv != 0 && monBoulPattern2.nh != 0)
					{
						eRetStatus |= presizeBolts(ref FillerData, Report, ref monBoulPattern2, i, 2);
						eRetStatus |= checkBraceAndGusset(FillerData, Report, monBoulPattern2, i, 2);
					}
					else
					{
						eRetStatus |= checkBraceAndGusset(FillerData, Report, monBoulPattern2, i, 2);
						eRetStatus |= presizeWeldAtBrace(ref FillerData, Report, monBoulPattern2, i, 2);
					}

                    
                    // Same branching as CheckJoint, but the presize helpers take the filler data
                    // and patterns by ref so they can change sizes.
                    if (FillerData.nCreateEndPlatePg9 == 0)
                    {
						if (FillerData.nBGConnectionType == 1)
						{
							eRetStatus |= presizeWeldOnColumn(ref FillerData, Report, false, i);
						}
                    }
                    else
                    {
                        // Stays empty unless the plate is bolted, and is then passed on to the
                        // gusset weld presizing.
                        RectangularBoltPattern monBoulPatternPl = new RectangularBoltPattern(m_DesignSystem, 0, 0, 0.0, 2);
                        double dTopOffset, dBotOffset;
                        if (FillerData.nCreateEndPlatePg9 == 2)
                        {
                            getBoltPatternOnColumn_PlateConnection(ref FillerData, out monBoulPatternPl, false, out dTopOffset, out dBotOffset);

							eRetStatus |= presizeBoltsOnColumn(ref FillerData, Report, ref monBoulPatternPl, ref dTopOffset, ref dBotOffset, i);
							eRetStatus |= checkPlateOnColumn(FillerData, Report, monBoulPatternPl, false, i);
                        }
                        else
                        {
							eRetStatus |= presizeWeldOnColumn(ref FillerData, Report, true, i);
                            // A separate empty pattern is used for the welded plate check, so
                            // monBoulPatternPl is left untouched for the gusset step.
                            RectangularBoltPattern monBoulPatternPl2 = new RectangularBoltPattern(m_DesignSystem, 0, 0, 0.0, 2);
							eRetStatus |= checkPlateOnColumn(FillerData, Report, monBoulPatternPl2, true, i);
                        }
						if (FillerData.nBGConnectionType == 1 || FillerData.nBGConnectionType == 3)
						{
							eRetStatus |= presizeWeldOnGusset(ref FillerData, Report, ref monBoulPatternPl, i);
							eRetStatus |= checkPlateOnColumn(FillerData, Report, monBoulPatternPl, FillerData.nCreateEndPlatePg9 != 2, i);
						}
                    }
					if (FillerData.nBGConnectionType == 2 || FillerData.nBGConnectionType == 3)
					{
						RectangularBoltPattern pOutPattern;
						getBoltPatternOnColumn(FillerData, out pOutPattern);
						eRetStatus |= presizeBoltsExtendedOnColumn(FillerData, Report, pOutPattern, i);
					}
				}
	
	 			Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            	setConnectionCappacity(Report);
                Report.SetSupportMathMl(true);
                Report.GenerateShortReport(((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".txt");
			    if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
			    {
			        Report.GenerateDetailedRTFReport(((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".rtf");
			    }
			    else
			    {
			        Report.GenerateDetailedReport(((IStressModuleJoint)m_joint).GetModuleOutputFileName(this) + ".html");
			    }
			} while (m_bRedoAllChecking);

            return eRetStatus;
		}
		
		/// <summary>
		/// Shows the parameters dialog modally; the read-only flag is passed through unchanged.
		/// </summary>
		public void ShowAutoConnectionSituationPages(bool bReadOnly)
		{
			DoubleGussetParametersDlg ParametersDlg = new DoubleGussetParametersDlg();
			ParametersDlg.setJoint(this, bReadOnly);
			ParametersDlg.ShowDialog ();
		}

		/// <summary>
		/// Replaces the caller's array with the fixed list of parameter names this module uses.
		/// </summary>
		public void GetUsedParameters(ref System.Array pUsedParams)
		{
            string[] Params = new string[]{
					"PlateThickness","Dist2Diag1","Dist2Diag2","Shape","GussetPlCentered","GDDiameter","GDNoLinesDiag1","GDNoColumnsDiag1",
					"GDNoLinesDiag2","GDNoColumnsDiag2","DistBoltDiag1","IntermedDistLines1",
					"DistBoltGusset1","EdgeDist1","IntermedDistCols1","DistBoltDiag2","IntermedDistLines2","DistBoltGusset2","EdgeDist2",
					"IntermedDistCols2","Projection1","Projection4","Projection5","Projection6","BeamGussetWeldTh","Diag1GussetWeldTh",
					"Diag1GussetWeldLocation","Diag1WeldLength","Diag2GussetWeldTh","Diag2GussetWeldLocation","Diag2WeldLength",
					"Thickness","Stiffener","CreateEndPlatePg9","ThicknessPg9","WidthLayoutPg9","WidthPg9","WidthOffset1Pg9","WidthOffset2Pg9",
					"HeightLayoutPg9","HeightPg9","HeightOffset1Pg9","HeightOffset2Pg9","BoltLayout","BoltsOnGaugeLine",
					"Gauge","EdgeDistance1","EdgeDistance2","Offset1","NumberOfBolts","IntermediateDistance","EdgeDistance3",
					"EdgeDistance4","Offset2","BoltsDiameter","SlottedParts","SlotDirection","SlotOffset","SlotLength","BGConnectionType","BGDiameter",
					"BoltsInGroup1Along","Dist4Gr1","BoltsInGroup2Along","Dist4Gr2","BoltsPositionAlong","DistBtwGroups","DistGussetBoltAlong",
					"CreateBoltsInside","Trusquinage","NoBoltsAcross","DistBtwBoltsAcross"};
			pUsedParams = Params;
		}
		#endregion

        private UnitFormattableString GenericString
        {
            get { return m_UnitFormattableString; }
        }

        public int RecalculateSimpleMaxTorsor
        {
            get { return m_nRecalculateSimpleMaxTorsor; }
            set { m_nRecalculateSimpleMaxTorsor = value; }
        }

 		#region Private functions
		/// <summary>
		/// Configuration values come first and are then overridden by the joint's own module data,
		/// with the configuration value as the fallback. Efforts for diagonals 1 and 2 are filled
		/// from either automatic maximums or the loading cases, and then the materials are set.
		/// </summary>
		private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
		{
			string			strElectrode;
			int				iNAStandard;
			int				iBoltThreadCondition;
			int				iMomentType;

			Utils.getConfigurationData(out strElectrode, out iNAStandard,
									out m_nDefaultUniformLoad, out iMomentType, 
									out iBoltThreadCondition, out m_nBoltCheckMethod);

			iNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", iNAStandard);
			m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
			
			iMomentType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", iMomentType);
			strElectrode = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", strElectrode);
			// Falls back to a literal 0 (thread condition N), not to the configuration value read
			// above.
			iBoltThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
			// Overrides the UFLType value read two lines earlier; the later read wins.
			iMomentType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", iMomentType);
			m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);

			int iReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

			if (iBoltThreadCondition == 0)
			{
				m_BoltThreadCondition = eBoltThreadCondition.N;
			}
			else
			{
				m_BoltThreadCondition = eBoltThreadCondition.X;
			}
			if (iNAStandard == 0)
			{
				m_NAStandard = NAStandard.LRFD;
			}
			else
			{
				m_NAStandard = NAStandard.ASD;
			}
			if (iReportFormat == 0)
			{
				m_DetailedReportFormat = eDetailedReportFormat.RTF;
			}
			else
			{
				m_DetailedReportFormat = eDetailedReportFormat.HTML;
			}
			m_DesignSystem = DesignSystem.Metric;
			// Metric is set first so that getDesignSystem, which takes it by ref, has a starting
			// value.
			Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            m_dfFEXX = Utils.getFEXXValue(strElectrode);

			// Defaults to automatic (1) unless the joint uses detailed torsors; the
			// AutomaticValues module data then overrides that default.
			int bAutomaticValues = 1;
			if (((IStressModuleJoint)m_joint).UseDetailedTorsors)
			{
				bAutomaticValues = 0;
			}
			bAutomaticValues = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", bAutomaticValues);
			
			double dfHmax, dfVmax, dfPmax; 
			// Pairs object 0 with diagonal 1; dfPmax becomes the single load when automatic values
			// are used.
			Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0],
								    (IStraightBeam)m_joint.InputObjects[1],
									m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR,
									out dfHmax, out dfVmax, out dfPmax);
            if (bAutomaticValues == 1)
            {
                // Automatic mode keeps one case with a null name and a zero shear; the second
                // diagonal's block sets bShowLoadCaseName again, and that later value is the one
                // returned.
                bShowLoadCaseName = false;
                m_dfP1 = new double[1];
                m_dfV1 = new double[1];
                m_sCaseName1 = new string[1];
                m_dfP1[0] = dfPmax;
            }
            else
            {
				bShowLoadCaseName = true;
        		double[] pReactions;
				Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this),
										((IStressModuleJoint)m_joint).UseDetailedTorsors, out pReactions, out m_dfP1, out m_dfV1, out m_sCaseName1, 1);
	            // A single case named SimpleMax... is treated like automatic values, so no case
	            // chapter title is shown.
	            if (m_sCaseName1.Length == 1 && m_sCaseName1[0].StartsWith("SimpleMax"))
	            {
	                bShowLoadCaseName = false;
	            }
            }

			bAutomaticValues = 1;
			if (((IStressModuleJoint)m_joint).UseDetailedTorsors)
			{
				bAutomaticValues = 0;
			}
			bAutomaticValues = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues2", bAutomaticValues);
			
			// Same derivation for diagonal 2, which overwrites the TR and VR fields set for
			// diagonal 1.
			Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0],
								    (IStraightBeam)m_joint.InputObjects[2],
									m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR,
									out dfHmax, out dfVmax, out dfPmax);
            if (bAutomaticValues == 1)
            {
                bShowLoadCaseName = false;
                m_dfP2 = new double[1];
                m_dfV2 = new double[1];
                m_sCaseName2 = new string[1];
                m_dfP2[0] = dfPmax;
            }
            else
            {
				bShowLoadCaseName = true;
        		double[] pReactions;
				Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this),
										((IStressModuleJoint)m_joint).UseDetailedTorsors, out pReactions, out m_dfP2, out m_dfV2, out m_sCaseName2, 2);
	            if (m_sCaseName2.Length == 1 && m_sCaseName2[0].StartsWith("SimpleMax"))
	            {
	                bShowLoadCaseName = false;
	            }
            }

            // Each material is built from the name of the material on the matching input object.
            m_ColumnMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_Diagonal1Material = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());
            m_Diagonal2Material = new Material(((IEqualPartObject)m_joint.InputObjects[2]).Material.ToString());

            // When checking, the plate material comes from the first created object whose role
            // name starts with "Gusset"; if none does, the C300_Material default is kept.
            if (bUsedForChecking)
            {
                string strPlateMatName = Utils.getDefaultSTR("C300_Material");
                for (int i = 0; i < (int)m_joint.CreatedObjects.Count; i++)
                {
                    if (m_joint.CreatedObjects[i].RoleObject.Name.ToString().StartsWith("Gusset"))
                    {
                        strPlateMatName = ((IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        break;
                    }
                }
				m_PlateMaterial = new Material(strPlateMatName);
            }
            else
            {
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
            }
		}

        /// <summary>
        /// Adds a capacity section to the first chapter and appends to its last section, which is
        /// the one just added. A paragraph is added only for a maximum that is positive and not
        /// equal to zero within Utils.Equals, so a MaxP of 0 leaves the section with just its
        /// title.
        /// </summary>
        private void setConnectionCappacity(JointDesignReport Report)
        {
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
            if (Report.ConnectionCapacity.MaxP > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0))
            {
                string strTxt = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], 
                    Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);

                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(strTxt);
            }
            if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0))
            {
                string strTxt = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"],
                    Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);

                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(strTxt);
            }
        }
		#endregion
	}
}
