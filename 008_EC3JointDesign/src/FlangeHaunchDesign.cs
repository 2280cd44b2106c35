/*
 * Checks a bolted end-plate joint between a column (input object 0) and a rafter (input object 1),
 * with or without a haunch, as a COM module that the host joint framework calls through
 * INodeStressAppModule. CheckJoint drives the whole run. setDefaultValues loads the design system,
 * report format, per-load-case forces, materials and the projected rafter height. readFillerData
 * copies the joint parameters into a JointFillerData struct. The haunch dimensions, bolt pattern
 * and stiffener indexes are then built once, and bolt, plate, column, haunch, weld, stiffener and
 * rotational-stiffness checks run for each load case before the short and detailed reports are
 * written. These steps share instance fields such as m_dfM, m_dHaunchHeight and m_dTopSecOff, so
 * the call order in CheckJoint matters. Several checks flip the sign of m_dfM or reverse
 * BoltPattern.IntermedDistRows for their own calculation and undo it before returning.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using AstSTEELAUTOMATIONLib;
using System.Windows.Forms;

namespace EC3JointDesign
{
    /// <summary>
    /// COM visibility and the fixed Guid let the host create this class as a joint module. It
    /// implements both module interfaces, so the host can reach the paging, feature and settings
    /// members as well as the checking entry points.
    /// </summary>
    [ComVisible(true)]
    [Guid("791281A5-BE49-43dc-A570-7C203902A42B")]
    public class FlangeHaunchDesign : INodeStressAppModule, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Empty finalizer that releases nothing. The dialog pages are disposed only through
        /// FreeUserPages and FreeUserTorsorsPage, which the host has to call.
        /// </summary>
        ~FlangeHaunchDesign()
        {
        }

        #region INodeStressAppModule Members
        /// <summary>
        /// Get a pointer to the current joint object
        /// </summary>
        public StressModuleJoint Joint
        {
            // m_joint has no initializer, so it is null until the host assigns Joint. Every check
            // and page method dereferences it, so the setter must run before any of them.
            get
            {
                return m_joint;
            }
            /// <summary>
            /// Set a pointer to the current joint object
            /// </summary>
            set
            {
                // Replaces the joint that every later call works on. No per-joint state is reset
                // here, so fields such as m_dfM, m_dHaunchHeight and the materials keep the
                // previous check's values until CheckJoint recomputes them.
                m_joint = value;
            }
        }

        /// <summary>
        /// The name of this app module
        /// </summary>
        public string ModuleName
        {
            get
            {
                // Constant display name that does not depend on the joint or its parameters.
                return "EC3 Design";
            }
        }

        /// <summary>
        /// Norm
        /// </summary>
        public string Standard
        {
            get
            {
                // Standard always reports the same literal. The setter below has an empty body, so
                // values assigned by the host are discarded.
                return "Standard";
            }
            set
            {
            }
        }

        /// <summary>
        /// Returns TRUE if the Design engine is available; FALSE if it is not available.
        /// </summary>
        /// <returns></returns>
        public Boolean DesignEngineAvailable()
        {
            // Returns true unconditionally, so the host always treats the design engine as
            // present.
            return true;
        }

        /// <summary>
        /// Export a joint without actually checking it. This method is not used.
        /// </summary>
        /// <returns></returns>
        public eJointStatus ExportJoint()
        {
            // No export work is done; the module only reports the joint as unchecked, which
            // matches bExportAvailable = false in GetProcessingModes.
            eJointStatus function_return;
            function_return = eJointStatus.JS_UNCHECKED;
            return function_return;
        }

        /// <summary>
        /// Free the pages that were user-defined in this application module
        /// </summary>
        public void FreeUserPages()
        {
            // Each page is disposed and its field set to null, so a second call finds nothing to
            // dispose. GetUserPages and GetUserSettingsPages can then create fresh dialogs.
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

        /// <summary>
        /// Free the simple view pages that were user-defined in this application module
        /// </summary>
        public void FreeUserTorsorsPage()
        {
            // The simple torsors page is freed separately from the other pages because
            // GetUserTorsorsPage creates it on its own request path.
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }

        /// <summary>
        /// Returns the feature name
        /// </summary>
        /// <param name="FeatureName"></param>
        /// <returns></returns>
        public bool GetFeatureName(ref string FeatureName)
        {
            // Writes a fixed feature key into the ref argument and reports success; the key does
            // not vary with the joint.
            FeatureName = "JOINT_DESIGN_EC3";
            return true;
        }

        /// <summary>
        /// Warn of a change in feature availability
        /// </summary>
        /// <param name="reserved"> Reserved for future use. Do not use</param>
        /// <remarks>
        /// This function is called when the Robot main Joints > Design Features are called during the Joints User Session execution.
        /// It warns each module of any change (added or deleted) so that the module can behave accordingly.
        /// </remarks>
        public void InvalidFeature(int reserved)
        {
        }

        /// <summary>
        /// Get the name to use for the seamless export
        /// </summary>
        /// <returns></returns>
        public string GetExportName()
        {
            // Empty export name, consistent with bExportAvailable being false.
            return "";
        }

        /// <summary>
        /// Get the name to use for the seamless import
        /// </summary>
        /// <returns></returns>
        public string GetImportName()
        {
            // Empty import name, consistent with bImportAvailable being false.
            return "";
        }

        /// <summary>
        /// Get the filename of the detailed report if one has been generated
        /// </summary>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            // The quick report name is the joint's module output base name plus ".txt", the same
            // name GenerateShortReport writes in CheckJoint.
            if (bQuickReportFilename)
            {
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            }
            else
            {
                // ReportFormat is read with the same default as in setDefaultValues. Value 0
                // selects RTF and anything else HTML, so for example 1 returns base + ".html". The
                // method also writes m_DetailedReportFormat as a side effect, so it agrees with
                // the file CheckJoint writes.
                int value = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
                if (value == 0)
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
        /// Determines what methods are available for this application module
        /// </summary>
        /// <param name="bCheckAvailable"></param>
        /// <param name="bPresizeAvailable"></param>
        /// <param name="bImportAvailable"></param>
        /// <param name="bExportAvailable"></param>
        /// <param name="bUseLoadCasesAvailable"></param>
        public void GetProcessingModes(out Boolean bCheckAvailable,
                                       out Boolean bPresizeAvailable,
                                       out Boolean bImportAvailable,
                                       out Boolean bExportAvailable,
                                       out Boolean bUseLoadCasesAvailable)
        {
            bCheckAvailable = true;                 // Checking functionality is available
            bPresizeAvailable = false;              // Presizing functionality is not available
            bImportAvailable = false;               // Importing functionality is not available
            bExportAvailable = false;               // Exporting functionality is not available
            bUseLoadCasesAvailable = true;          // Use different load cases for checking functionality is available
        }

        /// <summary>
        /// Obtain the property pages provided by this application module
        /// </summary>
        /// <param name="pagesRet"></param>
        /// <param name="pPropSheetData"></param>
        /// <remarks>
        /// 	At this step there is no data to calculate, unless it is the calculation  used to define the torsors to be used in the detailed view.
        /// </remarks>
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            //Create the torsors page
            m_pTorsorsPage = new TorsorsDlg(true);
            // The dialog receives this module, not m_joint, so it can reach the joint through the
            // Joint property and the module-specific data calls that take a module.
            m_pTorsorsPage.setJoint(this);

            //Return the pages to the joint for inclusion in the dialog box
            RulePage pageRet;

            pageRet = Joint.CreateRulePage();                           //Generic dialog box structure
            pageRet.title = 88136;
            // The host embeds the page through its window handle, narrowed to int. The dialog
            // object must stay referenced in m_pTorsorsPage until FreeUserPages disposes it.
            pageRet.hWnd = (int)m_pTorsorsPage.Handle;
            pagesRet.Add(pageRet);

            //PropertySheetData parameters are not used, as the Settings property sheet is 'hosted'
        }

        /// <summary>
        /// Obtain the settings pages offered by the application module in case the Settings
        /// button is pressed
        /// </summary>
        /// <param name="pagesSettingsRet"></param>
        /// <param name="pPropSheetData"></param>
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            pPropSheetData.SheetPrompt = 88140;
            // The settings dialog is kept in m_SettingsPage so FreeUserPages can dispose it. Its
            // handle is added to the settings page array the same way GetUserPages adds the
            // torsors page.
            m_SettingsPage = new SettingsDlg();
            m_SettingsPage.setJoint(this);

            //Return the pages to the joint for inclusion in the dialog box
            RulePage pageRet;

            pageRet = Joint.CreateRulePage();        //Same as the generic dialog box
            pageRet.title = 88140;
            pageRet.hWnd = (int)m_SettingsPage.Handle;
            pagesSettingsRet.Add(pageRet);
        }
        /// <summary>
        /// Obtain the torsors pages in case the user wants to view them
        /// </summary>
        /// <param name="pageRet"></param>
        /// <remarks>
        /// The output page is returned to the GraphicalTorsorsDlg object.
        /// </remarks>
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            // A new simple torsors dialog is created for each request, and only its handle is
            // written into the caller's RulePage. FreeUserTorsorsPage disposes it.
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(true);
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
        }

        /// <summary>
        /// Import a joint
        /// </summary>
        /// <returns></returns>
        public eJointStatus ImportJoint()
        {
            // Import is not implemented; the unchecked status matches bImportAvailable = false.
            eJointStatus function_return;
            function_return = eJointStatus.JS_UNCHECKED;
            return function_return;
        }

        /// <summary>
        /// The module presizes a joint
        /// </summary>
        /// <returns></returns>
        /// <remarks>
        /// 	For the Master module, when Presize was called in Robot, the main joint tried
        /// 	to call the Presize module, even if no Input Module did not support it.
        /// </remarks>
        public eJointStatus PresizeJoint()
        {
            // Presizing is not implemented; the unchecked status matches bPresizeAvailable =
            // false.
            eJointStatus function_return;
            function_return = eJointStatus.JS_UNCHECKED;
            return function_return;
        }

        /// <summary>
        /// The module performs the check on the joint
        /// </summary>
        /// <returns></returns>
        public eJointStatus CheckJoint()
        {
            // The status starts as the enum's zero value and is returned as is when the joint does
            // not have exactly two input objects. Every later step reads InputObjects[0] as the
            // column and InputObjects[1] as the rafter.
            eJointStatus function_return = 0;
            if (m_joint.InputObjects.Count != 2)
                return function_return;

            // From here on each check result is merged with |=, so bits set by any check in any
            // load case are never cleared by a later one.
            function_return = eJointStatus.JS_OK;

            // Each inspector below gets its own UnitsManager built from the same joint units, and
            // all of them write into this one report.
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["FlangeHaunch_ReportTitle"];
            bool bUsedForChecking;
            // This call must run first. It fills m_dfM, m_dfN, m_dfV, the projected arrays,
            // m_sCaseName, the materials and m_dSecBeamHeight, which every later step reads. Its
            // out flag is false only when there is a single load case whose name starts with
            // "SimpleMax", and that suppresses the per-case chapter titles.
            setDefaultValues(true, out bUsedForChecking);
            // This call also creates m_UnitFormattableString, which GenericString returns. It must
            // therefore precede the GenericString.Format call inside the loop.
            setInputBeamData(Report);
            // The sketch comes from the host's bitmap library; without it the report goes on without the sketch.
            try { AddJointPicture(Report); } catch (Exception) { }

            // JointFillerData is a struct, so readFillerData receives it by ref to fill this
            // variable rather than a copy.
            JointFillerData fillerData = new JointFillerData();
            readFillerData(ref fillerData);

            // Needed in some functions and has to be set here
            computeHaunchDimensions4Check(fillerData);

            RectangularBoltPattern BoltPattern;
            // The pattern's rows and columns are built once and shared by every load case.
            // checkBolts and checkRotationalStiffness may reverse IntermedDistRows temporarily but
            // restore it before returning.
            getBoltPattern(fillerData, out BoltPattern);

            m_dTopSecOff = getVerticalDistBtwPlateAndSecBeam(fillerData, BoltPattern, true, false);
            m_dBottomSecOff = getVerticalDistBtwPlateAndSecBeam(fillerData, BoltPattern, false, false);

            // Needed in almost all other calculations - used to get the index for the morris stiffener and the interm one
            System.Collections.ArrayList StiffIndexColumn;
            System.Collections.ArrayList StiffIndexEndPlate;
            double[,] StiffDataColumn;
            int nMorrisStiffIndex = -1;
            int nIntermStiffIndex = -1;
            // Besides the index lists, this call sets m_dDistFromPlTopToMorrisStiff.
            // getMorrisStiffData then reads that field from inside
            // setValuesForStiffenersStrengthCheck, which is why this runs before the loop.
            getStiffenerIndexes(fillerData, BoltPattern, out StiffIndexColumn, out StiffDataColumn, out StiffIndexEndPlate, out nMorrisStiffIndex, out nIntermStiffIndex);

            // Index i picks the same load case in m_sCaseName, m_dfM, m_dfN, m_dfV and the
            // projected N and V arrays. setDefaultValues sizes the projected arrays from the case
            // count.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                // Loop on each loading case
                if (bUsedForChecking)
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

                // The callee reassigns the inspector through ref. The object used by the checks
                // below is therefore the one built inside setValuesForStiffenersStrengthCheck for
                // this case.
                StiffenersStrengthCheck stiffenerInspector = new StiffenersStrengthCheck();
                setValuesForStiffenersStrengthCheck(Report, fillerData, BoltPattern, nMorrisStiffIndex, nIntermStiffIndex, ref stiffenerInspector, i);

                double[] dBeffTrWc, dLeffMin_col, dLeffMin_plate, dFtrRd;
                double dM_col, dM_plate, dMx_plate;
                // Besides its status, checkBolts returns effective widths, lengths, lever arms and
                // row resistances. These are passed unchanged to checkRotationalStiffness at the
                // end of the iteration.
                function_return |= checkBolts(Report, BoltPattern, ref fillerData, stiffenerInspector, StiffIndexColumn, StiffIndexEndPlate, StiffDataColumn, out dBeffTrWc, out dLeffMin_col, out dLeffMin_plate, out dM_col, out dM_plate, out dMx_plate, out dFtrRd, i);
                function_return |= checkPlate(Report, BoltPattern, fillerData, i);
                function_return |= checkColumn(Report, fillerData, stiffenerInspector, i);

                double dFfHEd_sloped, dFfHEd, dFfBEd_sloped, dBeta;
                // The haunch flange forces and the angle it returns are the inputs that checkWelds
                // uses for the haunch weld check.
                function_return |= checkHaunchAndRafter(Report, fillerData, stiffenerInspector, out dFfHEd_sloped, out dFfHEd, out dFfBEd_sloped, out dBeta, i);

                // Manage case of haunch
                function_return |= checkWelds(Report, BoltPattern, fillerData, dFfHEd_sloped, dFfHEd, dFfBEd_sloped, dBeta, i);

                // The stiffener inspector has already been handed to the bolt, column and haunch
                // inspectors, so its own Check runs after they have used it. A zero result maps to
                // JS_OK.
                function_return |= stiffenerInspector.Check() == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK;

                // Done after all the force effort passing
                function_return |= checkRotationalStiffness(Report, BoltPattern, fillerData, stiffenerInspector, dBeffTrWc, dLeffMin_col, dLeffMin_plate, dM_col, dM_plate, dMx_plate, dFtrRd, i);
            }
            // Connection capacity parameters are written back to the joint once, after every load
            // case has added its results to the report.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);

            // The report options are set before any file is generated. Both files use the module
            // output base name with the extension that GetLastReportFilename returns.
            Report.SetSupportMathMl(true);
            Report.SetSupportGreekLetters(true);
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            // m_DetailedReportFormat was set in setDefaultValues from the ReportFormat module
            // data, so exactly one detailed format is produced per check.
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            else
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

            return function_return;
        }
        #endregion

        #region IModulesSpecificSettings members

        /// <summary>
        /// Win32 flag value that maps a DLL only for reading its resources, without running its
        /// code. AddJointPicture uses it to load the bitmap library.
        /// </summary>
        private const int LOAD_LIBRARY_AS_DATAFILE = 2;

        /// <summary>
        /// Win32 import used with LOAD_LIBRARY_AS_DATAFILE. The handle it returns is passed to
        /// Bitmap.FromResource and released with FreeLibrary.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);

        /// <summary>
        /// Releases the module handle obtained by LoadLibraryEx in AddJointPicture.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern bool FreeLibrary(IntPtr hModule);

        /// <summary>
        /// Plain stored integer that starts at 0. It is returned exactly as the host last set it,
        /// and no other member of this class changes it.
        /// </summary>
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

        /// <summary>
        /// Hands the host the list of parameter names this module declares as used. The list is
        /// kept separately from readFillerData: names read there, such as BoltsGroup1Distance or
        /// ColumnStiff1Thickness, are not all in it, so adding a parameter in one place does not
        /// add it to the other.
        /// </summary>
        public void GetUsedParameters(ref Array pUsedParams)
        {
            string[] aList = {"EndPlateThickness", 
                                "ConstructionGap",
                                "EndPlateLengthChoice",
                                "EndPlateLength",
                                "EndPlateProjTop",
                                "EndPlateProjBottom",
                                "EndPlateWidthChoice",
                                "EndPlateWidth",
                                "EndPlateProjLeft",
                                "EndPlateProjRight",
                                "CapPlateType",
                                "CapPlateHorizontal",
                                "CapPlateThickness",
                                "ContinuousColumn",
                                "ColumnExtension",
                                "HaunchType",
                                "HaunchPosition",
                                "HaunchLengthSettings",
                                "HaunchHeightSettings",
                                "HaunchLength",
                                "HaunchHeight",
                                "Chamfer1",
                                "Chamfer2",
                                "Chamfer3",
                                "HaunchClass",
                                "HaunchWebPlateThickness",
                                "HaunchFlangePlateThickness",
                                "HaunchFlangePlateWidth",
                                "AdditionalPlateUnderHaunch",
                                "AdditionalPlateThickness",
                                "ColumnStiffeningType",
                                "ColumnStiff1Type",
                                "ColumnStiff2Type",
                                "ColumnStiff3Type",
                                "RafterStiff4Type",
                                "MorrisThickness",
                                "MorrisWidth",
                                "MorrisStartFrom",
                                "MorrisClearance",
                                "MorrisChamfer",
                                "CreateRib",
                                "RibStartFrom",
                                "RibNumber",
                                "RibThickness",
                                "WebDoublerSide",
                                "WebDoublerWidthSetting",
                                "WebDoublerWidth",
                                "WebDoublerHeightSetting",
                                "WebDoublerHeight",
                                "WebDoublerThickness",
                                "S2Present",
                                "S2RafterLength",
                                "S2TopDistance",
                                "S2Side",
                                "S2Thickness",
                                "S2CornerFinish",
                                "S2CornerFinishSizeAtColumn",
                                "BoltsDiameter",
                                "BoltsOnGaugeLine",
                                "BoltsHorDistance",
                                "BoltsNumberPerSide",
                                "BoltsIntermDistance",
                                "BoltsDistanceToPreviousBolt",
                                "BoltsGroup1LinesNumber",
                                "BoltsGroup1Reinforcement",
                                "BoltsGroup2LinesNumber",
                                "BoltsGroup2Reinforcement",
                                "BoltsGroup3LinesNumber",
                                "BoltsGroup3Reinforcement",
                                "BoltsGroup4LinesNumber",
                                "BoltsGroup4Reinforcement",
                                "BoltsReinforcementPlateThickness",
                                "OutsideStiffOnRafter",
                                "WeldStiffFlange",
                                "WeldStiffWeb",
                                "WeldHaunchFlange",
                                "WeldHaunchWeb",
                                "WeldCapPlateFlange",
                                "WeldRafterFlange",
                                "WeldRafterWeb",
                                "WeldHaunchRafter",
                                "Justification1",
                                "Justification2",
                                "Justification3",
                                "Justification4",
                                "SlopedStiffDirection",
                                "SlopedStiffThickness",
                                "SlopedStiffLengthType",
                                "SlopedStiffLengthValue",
                                "SlopedStiffCornerFinishType",
                                "SlopedStiffCornerFinishSize" };
            // The string array is assigned directly to the ref Array, replacing whatever the host
            // passed in.
            pUsedParams = aList;
        }

        #region Private data fields
        /// <summary>
        /// Null until setInputBeamData creates it; GenericString returns this field.
        /// </summary>
        UnitFormattableString m_UnitFormattableString;
        private StressModuleJoint m_joint;
        /// <summary>
        /// Metric is only the starting value; setDefaultValues resets it and then lets
        /// Utils.getDesignSystem overwrite it from the joint.
        /// </summary>
        private DesignSystem m_DesignSystem = DesignSystem.Metric;

        private TorsorsDlg m_pTorsorsPage;  // User-Defined property page (GUI)
        private SimpleTorsorsDlg m_SimpleTorsorsPage;  // User-Defined page (GUI) for the Simple Torsors
        private SettingsDlg m_SettingsPage;  // User-Defined property page (GUI)

        /// <summary>
        /// Backing field for RecalculateSimpleMaxTorsor.
        /// </summary>
        private int m_nRecalculateSimpleMaxTorsor = 0;

        /// <summary>
        /// Overwritten by setDefaultValues from the BoltThreadCondition module data: 0 means
        /// threaded, any other value unthreaded.
        /// </summary>
        private eBoltThreadCondition m_BoltThreadCondition = eBoltThreadCondition.Threaded;
        /// <summary>
        /// Read by CheckJoint and AddJointPicture to pick the detailed report and sketch formats.
        /// Both setDefaultValues and GetLastReportFilename write it.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat = eDetailedReportFormat.RTF;

        /// <summary>
        /// One-element placeholders until setDefaultValues replaces the arrays with one entry per
        /// load case. Helper methods temporarily negate m_dfM entries in place, so a check that
        /// throws midway can leave an entry negated.
        /// </summary>
        private string[] m_sCaseName = new string[1];
        private double[] m_dfV = new double[1];
        private double[] m_dfN = new double[1];
        private double[] m_dfM = new double[1];
        private double[] m_dfV_proj = new double[1];
        private double[] m_dfN_proj = new double[1];

        /// <summary>
        /// Materials are rebuilt on each setDefaultValues call. m_HaunchMaterial starts as the
        /// rafter's material object and is replaced only when a created "Haunch" object is found
        /// during checking.
        /// </summary>
        private Material m_MainBeamMaterial;
        private Material m_SecBeamMaterial;
        private Material m_PlateMaterial;
        private Material m_HaunchMaterial;
        private Material m_StiffenerMaterial;

        /// <summary>
        /// These starting values are replaced by getSecBeamHeightAtShortening with the rafter
        /// height and flange thickness divided by the sine of the column-rafter angle.
        /// </summary>
        private double m_dSecBeamFlangeThick = 10.0;
        private double m_dSecBeamHeight = 100.0;
        /// <summary>
        /// Replaced by computeHaunchDimensions4Check with the effective haunch height; it is 0 when
        /// there is no haunch.
        /// </summary>
        private double m_dHaunchHeight = 300.0;
        private double m_dHaunchLength;
        private double m_dHaunchFlange;
        /// <summary>
        /// Hold the plate projections beyond the rafter's top and bottom flanges, set in CheckJoint
        /// before the stiffener indexes and bolt counts are computed.
        /// </summary>
        private double m_dTopSecOff = 0.0;
        private double m_dBottomSecOff = 0.0;

        /// <summary>
        /// Distance along the plate from its top edge to the Morris stiffener's mid-thickness.
        /// getStiffenerIndexes resets and sets it, and getMorrisStiffData reads it.
        /// </summary>
        private double m_dDistFromPlTopToMorrisStiff = 0.0;

        /// <summary>
        /// Starts true and is set again, for the current joint, each time the stiffener inspector
        /// is filled, from whether the column Z axis points along global Z.
        /// </summary>
        private bool m_bHaunchDirSameAsZWCS = true;
        #endregion

        #region Private methods
        /// <summary>
        /// Builds a fresh stiffener inspector for one load case. It decides whether the haunch acts
        /// as a top or a bottom haunch from the sign of the moment and the joint Z direction, then
        /// maps the transverse, sloped, web-plate, Morris, intermediate and rafter stiffeners onto
        /// the inspector. m_dfM[nTorsorsIndex] is negated after the haunch decision and negated
        /// back at the end, so the stiffener mapping sees the moment sign relative to the joint
        /// orientation while callers see it unchanged.
        /// </summary>
        private void setValuesForStiffenersStrengthCheck(JointDesignReport Report, JointFillerData fillerData, RectangularBoltPattern BoltPattern, int nMorrisStiffIndex, int nIntermStiffIndex, ref StiffenersStrengthCheck stiffenerInspector, int nTorsorsIndex)
        {
            IVector3d LocalZ = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            // Global Z unit vector used as the reference direction for the joint's Z axis.
            IVector3d CrossAxis = new DSCGEOMCOMLib.Vector3dClass() as IVector3d; CrossAxis.Create(0.0, 0.0, 1.0);
            ICS3d columnCS;
            // getPlateDirections rebuilds the joint coordinate system from the cut geometry on
            // every call; only its Z axis is needed here.
            getPlateDirections(fillerData,
                               m_joint.InputObjects[0] as IBeam,
                               m_joint.InputObjects[1] as IBeam,
                               out columnCS);
            LocalZ = columnCS.ZAxis;
            // The 0.01 tolerance decides codirectionality. The result is kept in a field because
            // checkBolts, checkHaunchAndRafter, checkWelds and checkRotationalStiffness read it
            // later for the same load case.
            m_bHaunchDirSameAsZWCS = LocalZ.IsCodirectionalWithTol(CrossAxis, 0.01);

            // Detect haunch on top or bottom - looking from the same direction as the ZWCS
            stiffenerInspector = new StiffenersStrengthCheck(EC3Joints.FlangeHaunch, new UnitsManager(m_joint.Units), Report, m_DesignSystem, m_MainBeamMaterial);
            // Haunch type 0 means no haunch, so neither flag is set and no haunch dimensions are
            // copied.
            if (fillerData.nHaunchType == 0)
            {
                stiffenerInspector.Haunch.bTopHaunch = false;
                stiffenerInspector.Haunch.bBottomHaunch = false;
            }
            else if (m_bHaunchDirSameAsZWCS)
            {
                // With the joint Z along global Z, a negative moment makes it a top haunch and a
                // zero or positive moment a bottom haunch. For example, M = -50 gives bTopHaunch =
                // true.
                if (m_dfM[nTorsorsIndex] < 0)
                {
                    stiffenerInspector.Haunch.bTopHaunch = true;
                    stiffenerInspector.Haunch.bBottomHaunch = false;
                }
                else
                {
                    stiffenerInspector.Haunch.bTopHaunch = false;
                    stiffenerInspector.Haunch.bBottomHaunch = true;
                }
            }
            else
            {
                // With the joint Z reversed the test flips: only a strictly positive moment gives
                // a top haunch, so M = 0 still gives a bottom haunch.
                if (m_dfM[nTorsorsIndex] > 0)
                {
                    stiffenerInspector.Haunch.bTopHaunch = true;
                    stiffenerInspector.Haunch.bBottomHaunch = false;
                }
                else
                {
                    stiffenerInspector.Haunch.bTopHaunch = false;
                    stiffenerInspector.Haunch.bBottomHaunch = true;
                }
            }

            // Only the side chosen above receives the haunch length, height and flange, and the
            // other side's fields stay as the constructor set them. The flange value is the
            // sloped-cut thickness from computeHaunchDimensions4Check.
            if (stiffenerInspector.Haunch.bBottomHaunch)
            {
                stiffenerInspector.Haunch.dBottomHaunchLength = m_dHaunchLength;
                stiffenerInspector.Haunch.dBottomHaunchHeight = m_dHaunchHeight;
                stiffenerInspector.Haunch.dBottomHaunchFlange = m_dHaunchFlange;
            }
            else if (stiffenerInspector.Haunch.bTopHaunch)
            {
                stiffenerInspector.Haunch.dTopHaunchLength = m_dHaunchLength;
                stiffenerInspector.Haunch.dTopHaunchHeight = m_dHaunchHeight;
                stiffenerInspector.Haunch.dTopHaunchFlange = m_dHaunchFlange;
            }

            // From here to the end of the method the moment is negated when the joint Z is
            // reversed. The final lines undo it, and no early return exists in between.
            if (!m_bHaunchDirSameAsZWCS)
                m_dfM[nTorsorsIndex] *= -1.0;

            IBeam column = m_joint.InputObjects[0] as IBeam;
            // The flange outstand on one side of the web is (b - tw) / 2. For example, b = 300 and
            // tw = 11 give 144.5.
            double b = column.getProfType().getGeometricalData(eProfCommonData.PROF_B);
            double tw = column.getProfType().getGeometricalData(eProfCommonData.PROF_TW);
            double dColumnInternalWidth = (b - tw) / 2.0;

            int nNoSeams = 1;

            double StiffenerLength1, StiffenerLength2;
            // Passing true makes computeColumnStiffenerLengths return the stored stiffener lengths
            // unchanged.
            computeColumnStiffenerLengths(fillerData, true, out StiffenerLength1, out StiffenerLength2);
            if (fillerData.nColumnStiffChamferType != 0)    // Chamfer
                stiffenerInspector.Stiffeners.dCornerSize = fillerData.dColumnStiffChamferSize;  // Rounded or not -> same
            // The stiffener weld size is taken as the larger of the flange and web weld
            // thicknesses.
            stiffenerInspector.Stiffeners.dWeldThickness = Math.Max(fillerData.dWeldStiffFlange, fillerData.dWeldStiffWeb);
            stiffenerInspector.Stiffeners.mMaterial = m_StiffenerMaterial;
            stiffenerInspector.Stiffeners.nNoSeams = 1;

            // If automatic weld, get the number of seams from the column first weld index
            int addWeld = 0;
            // The first created object whose role is named "Weld" decides the seam count. Only an
            // IsCombiWelding result of -1 keeps one seam. If no such object exists, addWeld stays
            // 0 and two seams are used.
            for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
            {
                if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld")
                {
                    addWeld = (m_joint.CreatedObjects[i] as IWeld).IsCombiWelding();
                    break;
                }
            }
            if (addWeld != -1)
            {
                nNoSeams = 2;
                stiffenerInspector.Stiffeners.nNoSeams = 2;
            }

            // If the cap plate is used, the stiffener direction SHOULD be opposite the M
            if (m_dfM[nTorsorsIndex] > -1e-6)
            {
                // A moment above -1e-6 counts as non-negative, so rounding noise just below zero
                // takes this branch. Here stiffener 1 is mapped to the top and stiffener 3 to the
                // bottom; type 0 means absent and type 3 means a full-depth stiffener.
                stiffenerInspector.Stiffeners.dWidth = dColumnInternalWidth;
                stiffenerInspector.Stiffeners.bTopStiffeners = fillerData.nColumnStiff1Type == 0 ? false : true;
                stiffenerInspector.Stiffeners.dThicknessTop = fillerData.dColumnStiff1Thickness;
                stiffenerInspector.Stiffeners.dLengthTop = StiffenerLength1;
                stiffenerInspector.Stiffeners.bFullTopStiffener = fillerData.nColumnStiff1Type == 3 ? true : false;
                stiffenerInspector.Stiffeners.bBottomStiffeners = fillerData.nColumnStiff3Type == 0 ? false : true;
                stiffenerInspector.Stiffeners.dThicknessBottom = fillerData.dColumnStiff3Thickness;
                stiffenerInspector.Stiffeners.dLengthBottom = StiffenerLength2;
                stiffenerInspector.Stiffeners.bFullBottomStiffener = fillerData.nColumnStiff3Type == 3 ? true : false;
                stiffenerInspector.Stiffeners.bTopOuterBolts = getNumberOfOuterBolts(BoltPattern, true, false) > 0;
            }
            else
            {
                // For a clearly negative moment the mapping is swapped: stiffener 1 becomes the
                // bottom one and stiffener 3 the top. The outer bolts are then counted from the
                // plate's bottom edge.
                stiffenerInspector.Stiffeners.dWidth = dColumnInternalWidth;
                stiffenerInspector.Stiffeners.bBottomStiffeners = fillerData.nColumnStiff1Type == 0 ? false : true;
                stiffenerInspector.Stiffeners.dThicknessBottom = fillerData.dColumnStiff1Thickness;
                stiffenerInspector.Stiffeners.dLengthBottom = StiffenerLength1;
                stiffenerInspector.Stiffeners.bFullBottomStiffener = fillerData.nColumnStiff1Type == 3 ? true : false;
                stiffenerInspector.Stiffeners.bTopStiffeners = fillerData.nColumnStiff3Type == 0 ? false : true;
                stiffenerInspector.Stiffeners.dThicknessTop = fillerData.dColumnStiff3Thickness;
                stiffenerInspector.Stiffeners.dLengthTop = StiffenerLength2;
                stiffenerInspector.Stiffeners.bFullTopStiffener = fillerData.nColumnStiff3Type == 3 ? true : false;
                stiffenerInspector.Stiffeners.bTopOuterBolts = getNumberOfOuterBolts(BoltPattern, false, false) > 0;
            }
            // Stiffening type 3 selects the sloped (diagonal) stiffener; its data is filled only
            // in that case.
            stiffenerInspector.Stiffeners.bDiagStiffeners = fillerData.nColumnStiffeningType == 3;
            if (fillerData.nColumnStiffeningType == 3)
            {
                stiffenerInspector.Stiffeners.dWeldThicknessDiag = Math.Max(fillerData.dWeldStiffFlange, fillerData.dWeldStiffWeb);
                stiffenerInspector.Stiffeners.dThicknessDiag = fillerData.dSlopedStiffThickness;
                stiffenerInspector.Stiffeners.dLengthDiag = fillerData.dSlopedStiffLengthValue;
                stiffenerInspector.Stiffeners.bFullDiagStiffener = fillerData.nSlopedStiffLengthType == 0 ? true : false;
                stiffenerInspector.Stiffeners.dCornerSizeDiag = fillerData.nSlopedStiffCornerFinishType != 0 ? fillerData.dSlopedStiffCornerFinishSize : 0.0;
                stiffenerInspector.Stiffeners.bTensionDiagStiffener = true; // Needs to be set if stiffener at top - Otherwise bottom stiffener are put into tension
                // The diagonal is treated as compressed when a negative moment meets direction 0,
                // or a non-negative moment meets direction 1. For example, M = 20 with direction 1
                // gives false. For M = -5e-7 both clauses can match, so either direction gives
                // false.
                if ((m_dfM[nTorsorsIndex] < 0.0 && fillerData.nSlopedStiffDirection == 0) ||
                    (m_dfM[nTorsorsIndex] > -1e-6 && fillerData.nSlopedStiffDirection == 1))
                    stiffenerInspector.Stiffeners.bTensionDiagStiffener = false;
                stiffenerInspector.Stiffeners.nNoSeamsDiag = nNoSeams;
                double Angle;
                // The stiffener angle comes from the cut geometry and the stiffener heights; see
                // getSlopedStiffData.
                getSlopedStiffData(fillerData, out Angle);
                stiffenerInspector.Stiffeners.dAlphaDiag = Angle;
            }
            // Web doubler plates apply only for stiffening type 2 with a doubler side other than
            // 0.
            stiffenerInspector.Stiffeners.bWebPlates = fillerData.nColumnStiffeningType == 2 && fillerData.nWebDoublerSide != 0;
            if (fillerData.nColumnStiffeningType == 2 && fillerData.nWebDoublerSide != 0)
            {
                double dWebDblHeight, dWebDblWidth;
                computeWebDoublerDimensions(fillerData, true, out dWebDblHeight, out dWebDblWidth);
                // Side value 3 (inside and outside) gives two plates; sides 1 and 2 give one.
                stiffenerInspector.Stiffeners.nNoWebPl = fillerData.nWebDoublerSide == 3 ? 2 : 1;
                stiffenerInspector.Stiffeners.dLengthWebPl = dWebDblHeight;
                stiffenerInspector.Stiffeners.dWidthWebPl = dWebDblWidth;
                stiffenerInspector.Stiffeners.dThicknessWebPl = fillerData.dWebDoublerThickness;
                stiffenerInspector.Stiffeners.dWeldThicknessWebPl = fillerData.dWeldStiffFlange;

                // If automatic weld, get the number of seams from the column second weld index
                eWeldType type = eWeldType.WeldTypeWELD;
                int webDblNoSeam = 1;
                // The seam count and weld type come from the created object named "Weld#1". The
                // top-left seam type is used unless it is WeldTypeNONE, in which case the
                // bottom-right seam type is used. If no such object exists, addWeld keeps its
                // value from the search above.
                for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
                {
                    if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld#1")
                    {
                        addWeld = (m_joint.CreatedObjects[i] as IWeld).IsCombiWelding();
                        type = (m_joint.CreatedObjects[i] as IWeld).GetWeldType(eWeldSeam.ETOP_LEFT_WELD);
                        if (type != eWeldType.WeldTypeNONE)
                            break;
                        type = (m_joint.CreatedObjects[i] as IWeld).GetWeldType(eWeldSeam.EBOTTOM_RIGHT_WELD);
                        break;
                    }
                }
                if (addWeld != -1)
                    webDblNoSeam = 2;
                stiffenerInspector.Stiffeners.nNoSeamsWebPl = webDblNoSeam;
                stiffenerInspector.Stiffeners.bButtWeldWebPl = type != eWeldType.WeldTypeWELD && (int)type != 1011; //C0_JointParameter_WeldTypeBUTTWELD
            }
            // Stiffening type 1 selects the Morris stiffener, which is in tension when the moment
            // is above -1e-6.
            stiffenerInspector.Stiffeners.bMorrisStiffeners = fillerData.nColumnStiffeningType == 1;
            if (fillerData.nColumnStiffeningType == 1)
            {
                double dAngle, dLength;
                // The angle and length come from the plate length below the stiffener and the
                // column's clear web depth; see getMorrisStiffData.
                getMorrisStiffData(fillerData, BoltPattern, out dAngle, out dLength);
                stiffenerInspector.Stiffeners.dAlphaMorris = dAngle;
                stiffenerInspector.Stiffeners.dLengthMorris = dLength;
                stiffenerInspector.Stiffeners.bTensionMorrisStiffener = (m_dfM[nTorsorsIndex] > -1e-6);
                stiffenerInspector.Stiffeners.dWidthMorris = fillerData.dMorrisWidth;
                stiffenerInspector.Stiffeners.dThicknessMorris = fillerData.dMorrisThickness;
                stiffenerInspector.Stiffeners.dCornerSizeMorris = fillerData.dMorrisChamfer;  // Straight or normal -> same
                stiffenerInspector.Stiffeners.dWeldThicknessMorris = Math.Max(fillerData.dWeldStiffFlange, fillerData.dWeldStiffWeb);
                stiffenerInspector.Stiffeners.nNoSeamsMorris = nNoSeams;
                stiffenerInspector.Stiffeners.nMorrisStiffIndex = nMorrisStiffIndex;
            }
            // The intermediate stiffener S2 counts on the column only when it is present and not
            // placed solely on beam B.
            stiffenerInspector.Stiffeners.bIntermStiffener = fillerData.nS2Present == 1 && fillerData.nS2Side != (int)eSideType.OnBeamB;
            if (fillerData.nS2Present == 1 && fillerData.nS2Side != (int)eSideType.OnBeamB)
            {
                stiffenerInspector.Stiffeners.dLengthInterm = fillerData.dS2RafterLength; // Straight or normal -> same
                stiffenerInspector.Stiffeners.dThicknessInterm = fillerData.dS2Thickness;
                stiffenerInspector.Stiffeners.nNoSeamsInterm = nNoSeams;
                stiffenerInspector.Stiffeners.dWeldThicknessInterm = Math.Max(fillerData.dWeldStiffFlange, fillerData.dWeldStiffWeb);
                stiffenerInspector.Stiffeners.nIntermStiffIndex = nIntermStiffIndex;
            }
            // The rafter stiffener is considered only when a haunch exists and stiffener 4 is not
            // type 0.
            stiffenerInspector.Stiffeners.bRaftStiff = fillerData.nColumnStiff4Type != 0 && fillerData.nHaunchType != 0;
            if (fillerData.nColumnStiff4Type != 0 && fillerData.nHaunchType != 0)
            {
                // The width is taken from the rafter (input object 1), and it overwrites the
                // column b and tw read earlier in this method.
                IBeam secBeam = m_joint.InputObjects[1] as IBeam;
                b = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_B);
                tw = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_TW);
                double RafterStiffLength;
                // The length depends on the stiffener type and slope setting; see
                // getRafterStiffLength.
                getRafterStiffLength(fillerData, out RafterStiffLength);
                stiffenerInspector.Stiffeners.bFullRaftStiff = fillerData.nColumnStiff4Type == 3 ? true : false;
                stiffenerInspector.Stiffeners.dThicknessRaftStiff = fillerData.dColumnStiff4Thickness;
                stiffenerInspector.Stiffeners.dWidthRaftStiff = (b - tw) / 2.0;
                stiffenerInspector.Stiffeners.dLengthRafterStiff = RafterStiffLength;
                stiffenerInspector.Stiffeners.dWeldThicknessRaftStiff = Math.Max(fillerData.dWeldStiffFlange, fillerData.dWeldStiffWeb);
                stiffenerInspector.Stiffeners.nNoSeamsRaftStiff = nNoSeams;
            }

            // Undoes the negation applied before the stiffener mapping, so m_dfM leaves the method
            // with the sign it arrived with.
            if (!m_bHaunchDirSameAsZWCS)
                m_dfM[nTorsorsIndex] *= -1.0;
        }
        /// <summary>
        /// Runs the bolt-row resistance check for one load case. It assembles plate and column
        /// thicknesses and strengths and the plate projections, decides from the moment sign and
        /// the haunch side which edge of the plate is in tension, and reverses the row spacings
        /// when that edge is the bottom one. After the check it restores the spacing order and the
        /// moment sign and returns the intermediate results that checkRotationalStiffness needs.
        /// </summary>
        private eJointStatus checkBolts(JointDesignReport Report,
                                        RectangularBoltPattern BoltPattern,
                                        ref JointFillerData fillerData,
                                        StiffenersStrengthCheck stiffenerInspector,
                                        System.Collections.ArrayList StiffIndexColumn,
                                        System.Collections.ArrayList StiffIndexEndPlate,
                                        double[,] StiffDataColumn,
                                        out double[] dBeffTrWc,
                                        out double[] dLeffMin_col,
                                        out double[] dLeffMin_plate,
                                        out double dM_col,
                                        out double dM_plate,
                                        out double dMx_plate,
                                        out double[] dFtrRd,
                                        int nTorsorsIndex)
        {
            eJointStatus function_return;
            double[] dThicknesses = new double[3]; //EndPlate, Column, ReinforcementPlate
            double[] dFus = new double[3];
            double[] dFys = new double[3];
            // Signed distances between the plate edges and the column, measured past the rafter
            // flanges and, at the bottom, past the haunch; see getVerticalDistBtwPlateAndMainBeam.
            double dProjTop = getVerticalDistBtwPlateAndMainBeam(fillerData, BoltPattern, true);
            double dProjBottom = getVerticalDistBtwPlateAndMainBeam(fillerData, BoltPattern, false);
            double dProjLeft = 0.0, dProjRight = 0.0;
            // Passing true measures the side offsets against the column body rather than only the
            // plate projections.
            getHorizontalOffset(fillerData, BoltPattern, out dProjLeft, out dProjRight, true);

            dThicknesses[0] = fillerData.dEndPlateThickness;
            bool bMainBeamRotated;
            Utils.isMainBeamRotated(m_joint.InputObjects[0] as IBeam, m_joint.InputObjects[1] as IBeam, out bMainBeamRotated, true);
            // When the column is rotated relative to the rafter, the plate bears on the column
            // web, so the web thickness replaces the flange thickness.
            if (bMainBeamRotated)
                dThicknesses[1] = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TW);
            else
                dThicknesses[1] = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF);
            // The reinforcement plate counts only if some group has both its reinforcement flag
            // set to 1 and at least one bolt line. For example, group 3 flagged with zero lines
            // does not count.
            if ((fillerData.nBoltsGroup1Reinforcement == 1 && fillerData.nBoltsGroup1LinesNumber > 0) ||
                (fillerData.nBoltsGroup2Reinforcement == 1 && fillerData.nBoltsGroup2LinesNumber > 0) ||
                (fillerData.nBoltsGroup3Reinforcement == 1 && fillerData.nBoltsGroup3LinesNumber > 0) ||
                (fillerData.nBoltsGroup4Reinforcement == 1 && fillerData.nBoltsGroup4LinesNumber > 0))
                dThicknesses[2] = fillerData.dBoltsReinforcementPlateThickness;
            else
                dThicknesses[2] = 0.0;
            // dThicknesses is filled by position 0, 1, 2 while dFus and dFys are indexed through
            // eJointConnectedObjects casts. The enum values must therefore follow the order given
            // in the comment on dThicknesses.
            dFus[(int)eJointConnectedObjects.eEndPlate] = m_PlateMaterial.Fu;
            dFus[(int)eJointConnectedObjects.eMainMember] = m_MainBeamMaterial.Fu;
            dFus[(int)eJointConnectedObjects.eReinforcementPlate] = m_PlateMaterial.Fu;
            dFys[(int)eJointConnectedObjects.eEndPlate] = m_PlateMaterial.Fy;
            dFys[(int)eJointConnectedObjects.eMainMember] = m_MainBeamMaterial.Fy;
            dFys[(int)eJointConnectedObjects.eReinforcementPlate] = m_SecBeamMaterial.Fy;

            ProfileData mainMembProfile = new ProfileData();
            Utils.setProfileData(m_joint.InputObjects[0] as IBeam, ref mainMembProfile);

            // The inspector receives the pattern, thicknesses, strengths and column profile at
            // construction; the offsets, bolt counts and welds are set on it below.
            BoltStrengthCheck_Moment BoltInspector = new BoltStrengthCheck_Moment(EC3Joints.FlangeHaunch, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, dThicknesses, dFus, dFys, mainMembProfile);

            IVector3d LocalZ = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            IVector3d CrossAxis = new DSCGEOMCOMLib.Vector3dClass() as IVector3d; CrossAxis.Create(0.0, 0.0, 1.0);
            ICS3d columnCS;
            getPlateDirections(fillerData,
                               m_joint.InputObjects[0] as IBeam,
                               m_joint.InputObjects[1] as IBeam,
                               out columnCS);
            LocalZ = columnCS.ZAxis;
            // This can only clear the orientation flag, never set it, so the value left by
            // setValuesForStiffenersStrengthCheck for this case stands when the axes agree.
            if (!LocalZ.IsCodirectionalWithTol(CrossAxis, 0.01))
                m_bHaunchDirSameAsZWCS = false;

            bool bReversed = false;
            BoltInspector.StiffenerIndexesOnColumn = StiffIndexColumn;
            BoltInspector.StiffenerDistancesOnColumn = StiffDataColumn;
            BoltInspector.StiffenerIndexesOnEndPlate = StiffIndexEndPlate;

            // If the haunch is directed opposite ZWCS, the results are directed opposite ZWCS - meaning AM on the bottom flange - bolt vertical offset should be measured from the botom flange
            if (!m_bHaunchDirSameAsZWCS)
                m_dfM[nTorsorsIndex] *= -1.0;

            // Taken together, the four clauses mean any negative moment, or a positive moment with
            // a top haunch. For example, M = 30 with a bottom haunch, or M = 0, takes the else
            // branch.
            if ((m_dfM[nTorsorsIndex] < 0.0 && stiffenerInspector.Haunch.bBottomHaunch) ||
                (m_dfM[nTorsorsIndex] < 0.0 && !stiffenerInspector.Haunch.bBottomHaunch && !stiffenerInspector.Haunch.bTopHaunch) ||
                (m_dfM[nTorsorsIndex] < 0.0 && stiffenerInspector.Haunch.bTopHaunch) ||
                (m_dfM[nTorsorsIndex] > 0.0 && stiffenerInspector.Haunch.bTopHaunch))
            {
                // In the reversed branch the top and bottom offsets are swapped. Outer bolts on
                // side 0 count both the bottom outer rows and the rows alongside the haunch, and
                // the row spacings are reversed so the inspector walks the plate from its bottom
                // edge.
                BoltInspector.BoltVerticalTopOffset[0] = 0.0;
                BoltInspector.BoltVerticalTopOffset[1] = dProjBottom;
                BoltInspector.BoltVerticalTopOffset[2] = m_dBottomSecOff;
                BoltInspector.BoltVerticalBottomOffset[0] = 0.0;
                BoltInspector.BoltVerticalBottomOffset[1] = dProjTop;
                BoltInspector.BoltVerticalBottomOffset[2] = m_dTopSecOff;
                BoltInspector.NumberOfOuterBolts[0] = getNumberOfOuterBolts(BoltPattern, false, false) + getNumberOfOuterBolts(BoltPattern, false, true);
                BoltInspector.NumberOfOuterBolts[1] = getNumberOfOuterBolts(BoltPattern, true, false);
                BoltInspector.NumberOfOuterBolts[2] = 0;
                bReversed = true;
                Array.Reverse(BoltPattern.IntermedDistRows);
            }
            else
            {
                // In the normal branch the offsets keep their sides. Side 0 outer bolts are
                // counted only when there is no haunch, and side 2 counts the rows alongside the
                // haunch.
                BoltInspector.BoltVerticalTopOffset[0] = 0.0;
                BoltInspector.BoltVerticalTopOffset[1] = dProjTop;
                BoltInspector.BoltVerticalTopOffset[2] = m_dTopSecOff;
                BoltInspector.BoltVerticalBottomOffset[0] = 0.0;
                BoltInspector.BoltVerticalBottomOffset[1] = dProjBottom;
                BoltInspector.BoltVerticalBottomOffset[2] = m_dBottomSecOff;
                BoltInspector.NumberOfOuterBolts[0] = 0;
                if (!stiffenerInspector.Haunch.bBottomHaunch && !stiffenerInspector.Haunch.bTopHaunch)
                    BoltInspector.NumberOfOuterBolts[0] = getNumberOfOuterBolts(BoltPattern, true, false);
                BoltInspector.NumberOfOuterBolts[1] = getNumberOfOuterBolts(BoltPattern, false, false);
                BoltInspector.NumberOfOuterBolts[2] = getNumberOfOuterBolts(BoltPattern, false, true);
            }
            BoltInspector.BoltHorizontalLeftOffset[0] = 0.0;
            BoltInspector.BoltHorizontalLeftOffset[1] = dProjLeft;
            BoltInspector.BoltHorizontalRightOffset[0] = 0.0;
            BoltInspector.BoltHorizontalRightOffset[1] = dProjRight;
            // The construction gap, thread condition and bolt type and grade go straight from the
            // parameters and module settings. The connection is treated as a single object without
            // slotted holes.
            BoltInspector.PlateClearance = fillerData.dConstructionGap;
            BoltInspector.ThreadCondition = m_BoltThreadCondition;
            BoltInspector.BoltStandard = fillerData.sBoltsType;
            BoltInspector.BoltMaterial = fillerData.sBoltsGrade;
            BoltInspector.NumberOfIdenticalConnObjs = 1;
            BoltInspector.SlottedHoles = 0;
            BoltInspector.SlottedDirection = 0;
            BoltInspector.BeamWebThickness = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TW);
            // The flange thickness used here is the projected value set by
            // getSecBeamHeightAtShortening, not the raw profile thickness.
            BoltInspector.BeamFlangeThickness = m_dSecBeamFlangeThick;
            BoltInspector.BeamWidth = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_B);
            BoltInspector.Welds.dWebWeldThickness = fillerData.dWeldRafterWeb;
            BoltInspector.Welds.dStiffWeldThickness = fillerData.dWeldStiffFlange;
            BoltInspector.Welds.dFlangeWeldThickness = fillerData.dWeldRafterFlange;
            BoltInspector.OutsideTopStiffener = fillerData.nOutsideStiffener_Rafter == 1;
            BoltInspector.StiffenerInspector = stiffenerInspector;
            // The check receives the projected axial and shear forces and the moment, which at
            // this point is negated if the joint Z is reversed. A zero result maps to JS_OK.
            function_return = (eJointStatus)(BoltInspector.Check(m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], m_dfM[nTorsorsIndex]) == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK);

            // The spacings are put back in their original order before later checks read
            // BoltPattern for this or the next load case.
            if (bReversed)
                Array.Reverse(BoltPattern.IntermedDistRows);

            // These outputs are read from the inspector after its Check, so they reflect this load
            // case.
            dBeffTrWc = BoltInspector.BeffTrWc;
            dLeffMin_col = BoltInspector.MinLeff_col;
            dLeffMin_plate = BoltInspector.MinLeff_plate;
            dFtrRd = BoltInspector.FtrRd;
            dM_col = BoltInspector.IndividualBoltRows.m;
            dM_plate = BoltInspector.IndividualBoltRows.m_pl;
            dMx_plate = BoltInspector.IndividualBoltRows.mx_pl;

            // Restores the moment sign changed above, so checkPlate and the later checks receive
            // the value setDefaultValues produced.
            if (!m_bHaunchDirSameAsZWCS)
                m_dfM[nTorsorsIndex] *= -1.0;

            return function_return;
        }
        /// <summary>
        /// dLpl adds every entry of IntermedDistRows, including the remainder to the bottom edge
        /// that getBoltPattern appends, so it equals the plate length. For example, rows 60, 90, 90
        /// and a remainder of 160 give 400. Only the magnitude of the projected shear is checked.
        /// </summary>
        private eJointStatus checkPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus function_return;
            double dLpl = 0.0;
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                dLpl += BoltPattern.IntermedDistRows[i];
            ShearVerification ShearInspector = new ShearVerification(EC3Joints.FlangeHaunch, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, dLpl, fillerData.dEndPlateThickness, m_PlateMaterial);

            ShearInspector.NumberOfIdenticalConnObjs = 1;
            ShearInspector.ShearCheckingOnMain = true;
            function_return = (eJointStatus)(ShearInspector.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK);
            return function_return;
        }
        /// <summary>
        /// Checks the column panel under the moment magnitude and the projected axial force. A
        /// bottom stiffener, when present, contributes its thickness with a count of 2 to the
        /// buckling inertia; otherwise both are 0.
        /// </summary>
        private eJointStatus checkColumn(JointDesignReport Report,
                                         JointFillerData fillerData,
                                         StiffenersStrengthCheck stiffenerInspector,
                                         int nTorsorsIndex)
        {
            eJointStatus function_return;
            ProfileData columnProfile = new ProfileData();
            Utils.setProfileData(m_joint.InputObjects[0] as IBeam, ref columnProfile);
            double dStiffFlange = 0.0;
            int nStiffNumber = 0;

            if (stiffenerInspector.Stiffeners.bBottomStiffeners)
            {
                dStiffFlange = stiffenerInspector.Stiffeners.dThicknessBottom;
                nStiffNumber = 2;
            }

            ColumnStrengthCheck_Moment ColumnInspector = new ColumnStrengthCheck_Moment(EC3Joints.FlangeHaunch, new UnitsManager(m_joint.Units), Report, m_DesignSystem, columnProfile, m_MainBeamMaterial, m_PlateMaterial);
            ColumnInspector.BeamFlangeThickness = m_dSecBeamFlangeThick;
            ColumnInspector.BeamHeight = m_dSecBeamHeight;
            ColumnInspector.FlangeWeldThickness = fillerData.dWeldRafterFlange;
            ColumnInspector.PlateThickness = fillerData.dEndPlateThickness;
            ColumnInspector.StiffenerInspector = stiffenerInspector;
            // The third argument is the rafter flange thickness. Web-plate thickness and count
            // come from the stiffener inspector and are 0 when no web plates were mapped.
            ColumnInspector.BucklingMomentOfInertia = Utils.getInertialMoment4Buckling(columnProfile.H, columnProfile.tw, (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF), stiffenerInspector.Stiffeners.dThicknessWebPl, stiffenerInspector.Stiffeners.nNoWebPl, stiffenerInspector.Stiffeners.dWidth, dStiffFlange, nStiffNumber, m_StiffenerMaterial.Fy);
            function_return = (eJointStatus)(ColumnInspector.Check(Math.Abs(m_dfM[nTorsorsIndex]), m_dfN_proj[nTorsorsIndex]) == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK);
            return function_return;
        }
        /// <summary>
        /// Checks the haunch and the rafter next to it. When there is no haunch, the method returns
        /// OK with zero forces and angle. Otherwise it builds the haunch section data from a rolled
        /// profile or from plates, places it on the top or bottom side according to the joint
        /// orientation, and passes the smaller of the top and bottom flange forces on to
        /// checkWelds.
        /// </summary>
        private eJointStatus checkHaunchAndRafter(JointDesignReport Report,
                                                  JointFillerData fillerData,
                                                  StiffenersStrengthCheck stiffenerInspector,
                                                  out double dFfHEd_sloped,
                                                  out double dFfHEd,
                                                  out double dFfBEd_sloped,
                                                  out double dBeta,
                                                  int nTorsorsIndex)
        {
            eJointStatus function_return;
            ProfileData beamProfile = new ProfileData();
            Utils.setProfileData(m_joint.InputObjects[1] as IBeam, ref beamProfile);

            if (fillerData.nHaunchType == 0)
            {
                dFfHEd_sloped = 0.0;
                dFfHEd = 0.0;
                dFfBEd_sloped = 0.0;
                dBeta = 0.0;
                return eJointStatus.JS_OK;
            }

            double dAlpha, dHaunchLengthProj;
            // Alpha is the rafter-to-joint angle and beta the haunch flange slope, both folded to
            // at most 90 degrees. The projected haunch length comes from the same call; see
            // getHaunchStrengthCheckData.
            getHaunchStrengthCheckData(fillerData, out dAlpha, out dBeta, out dHaunchLengthProj);
            double tw = 0.0, b = 0.0;
            // Type 1 reads web thickness and width from the named rolled section. The other types
            // use the web plate thickness and the flange plate width.
            if (fillerData.nHaunchType == 1)
            {
                IProfType Profile = (m_joint.InputObjects[1] as IBeam).getProfType();
                Profile.createProfType(fillerData.sHaunchClass, fillerData.sHaunchSection);
                tw = Profile.getGeometricalData(eProfCommonData.PROF_TW);
                Profile.getGeometricalData(eProfCommonData.PROF_TF);
                b = Profile.getGeometricalData(eProfCommonData.PROF_B);
            }
            else
            {
                tw = fillerData.dHaunchWebPlateThickness;
                b = fillerData.dHaunchFlangePlateWidth;
            }

            HaunchAndRafterStrengthCheck HaunchInspector = new HaunchAndRafterStrengthCheck(EC3Joints.FlangeHaunch, new UnitsManager(m_joint.Units), Report, m_DesignSystem, beamProfile, m_HaunchMaterial, m_SecBeamMaterial);
            HaunchInspector.BeamWeldThickness = fillerData.dWeldHaunchRafter;
            HaunchInspector.SecBeamFlange = m_dSecBeamFlangeThick;
            HaunchInspector.SecBeamHeight = m_dSecBeamHeight;
            HaunchInspector.ColumnHeight = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_H);
            if (fillerData.nAdditionalPlateUnderHaunch == 1) // Only relevant in the case of a bottom haunch
                HaunchInspector.AdditionalPlateThickness = fillerData.dAdditionalPlateThickness;
            // The side is chosen by the joint orientation alone. A joint Z opposed to global Z
            // puts the haunch data on the top side; otherwise it goes to the bottom.
            if (!m_bHaunchDirSameAsZWCS)
            {
                HaunchInspector.TopHaunch = true;
                HaunchInspector.TopHaunchFlange = m_dHaunchFlange;
                HaunchInspector.TopHaunchHeight = m_dHaunchHeight;
                HaunchInspector.TopHaunchLength = dHaunchLengthProj;
                HaunchInspector.TopHaunchWeb = tw;
                HaunchInspector.TopHaunchWidth = b;
                HaunchInspector.AlphaTop = dAlpha;
                HaunchInspector.BetaTop = dBeta;
            }
            else
            {
                HaunchInspector.BottomHaunch = true;
                HaunchInspector.BottomHaunchFlange = m_dHaunchFlange;
                HaunchInspector.BottomHaunchHeight = m_dHaunchHeight;
                HaunchInspector.BottomHaunchLength = dHaunchLengthProj;
                HaunchInspector.BottomHaunchWeb = tw;
                HaunchInspector.BottomHaunchWidth = b;
                HaunchInspector.AlphaBottom = dAlpha;
                HaunchInspector.BetaBottom = dBeta;
            }
            HaunchInspector.StiffenerInspector = stiffenerInspector;
            // Unlike the weld check, this call receives the signed moment, axial and shear values
            // as well as the projected axial force.
            function_return = (eJointStatus)(HaunchInspector.Check(m_dfM[nTorsorsIndex], m_dfN[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfN_proj[nTorsorsIndex]) == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK);

            // The minimum of the top and bottom values is taken for each force and handed to
            // checkWelds.
            dFfHEd_sloped = Math.Min(HaunchInspector.FfHEd_sloped_top, HaunchInspector.FfHEd_sloped_bottom);
            dFfHEd = Math.Min(HaunchInspector.FfHEd_top, HaunchInspector.FfHEd_bottom);
            dFfBEd_sloped = Math.Min(HaunchInspector.FfBEd_sloped_top, HaunchInspector.FfBEd_sloped_bottom);
            return function_return;
        }
        /// <summary>
        /// Checks the rafter-to-plate flange and web welds under absolute forces and, when a haunch
        /// exists, the haunch welds as well. The results are combined so that either failure gives
        /// JS_NOTOK.
        /// </summary>
        private eJointStatus checkWelds(JointDesignReport Report,
                                        RectangularBoltPattern BoltPattern,
                                        JointFillerData fillerData,
                                        double dFfHEd_sloped,
                                        double dFfHEd,
                                        double dFfBEd_sloped,
                                        double dBeta,
                                        int nTorsorsIndex)
        {
            eJointStatus function_return = eJointStatus.JS_OK;

            double dWeldLengthOnWeb, dWeldLengthOnFlangeTop, dWeldLengthOnFlangeBottom;
            // The web weld length returned here already covers both sides of the web; see the
            // doubling at the end of getWeldLengths.
            getWeldLengths(fillerData, BoltPattern, out dWeldLengthOnWeb, out dWeldLengthOnFlangeTop, out dWeldLengthOnFlangeBottom);

            Material[] Mats = new Material[3];
            Mats[0] = m_SecBeamMaterial;
            Mats[1] = m_PlateMaterial;
            Mats[2] = m_HaunchMaterial;
            int nSeams = 1;
            double dThickness = 0.0;
            // The rafter flange weld thickness parameter is passed as the weld throat (tf_lw) to
            // the inspector constructor.
            double tf_lw = fillerData.dWeldRafterFlange;
            // A strictly positive moment uses the top flange weld length; zero or negative uses
            // the bottom one. The value goes into the constructor argument named dThickness.
            if (m_dfM[nTorsorsIndex] > 0.0)
            {
                dThickness = dWeldLengthOnFlangeTop;
            }
            else
            {
                dThickness = dWeldLengthOnFlangeBottom;
            }

            WeldStrengthCheck WeldInspector = new WeldStrengthCheck(EC3Joints.FlangeHaunch, new UnitsManager(m_joint.Units), Report, m_DesignSystem, tf_lw, dThickness, Mats);
            WeldInspector.MomentFlangeCase = true;
            WeldInspector.NumberOfIdenticalConnObjs = 1;
            WeldInspector.NumberOfWeldSeams = nSeams;
            // Two additional seams each get half the doubled web length, which restores the
            // per-side length computed in getWeldLengths.
            WeldInspector.NumberOfWeldSeamsAdditional = 2;
            WeldInspector.WeldThicknessAdditional = fillerData.dWeldRafterWeb;
            WeldInspector.WeldLengthAdditional = dWeldLengthOnWeb / 2.0;
            WeldInspector.BeamData.dHeight = m_dSecBeamHeight;
            WeldInspector.BeamData.dFlange = m_dSecBeamFlangeThick;
            WeldInspector.BeamData.dWeb = (m_joint.InputObjects[1] as IStraightBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TW);
            WeldInspector.BeamData.dWidth = (m_joint.InputObjects[1] as IStraightBeam).getProfType().getGeometricalData(eProfCommonData.PROF_B);
            function_return = (eJointStatus)(WeldInspector.Check(Math.Abs(m_dfM[nTorsorsIndex]), Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex])) == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK);


            // Add haunch welds
            if (fillerData.nHaunchType != 0)
            {
                double dWeldLength_WebSecBeam;
                double dWeldLength_WebPlate;
                double dWeldLength_FlangePlate;
                double dWeldLength_WebFlange;
                getWeldLengths4Haunch(fillerData, out dWeldLength_WebSecBeam, out dWeldLength_WebPlate, out dWeldLength_FlangePlate, out dWeldLength_WebFlange);
                // The two branches set identical haunch weld data; only the final top/bottom
                // argument of CheckHaunchWelds differs, chosen by the joint orientation.
                if (!m_bHaunchDirSameAsZWCS)
                {
                    WeldInspector.HaunchWelds.dWeldThickness_WebSecBeam = fillerData.dWeldHaunchWeb;
                    WeldInspector.HaunchWelds.dWeldLength_WebSecBeam = dWeldLength_WebSecBeam;
                    WeldInspector.HaunchWelds.nNoSeams_WebSecBeam = 2;
                    WeldInspector.HaunchWelds.dWeldThickness_WebPlate = fillerData.dWeldHaunchWeb;
                    WeldInspector.HaunchWelds.dWeldLength_WebPlate = dWeldLength_WebPlate;
                    WeldInspector.HaunchWelds.nNoSeams_WebPlate = 2;
                    WeldInspector.HaunchWelds.dWeldThickness_FlangePlate = fillerData.dWeldHaunchFlange;
                    WeldInspector.HaunchWelds.dWeldLength_FlangePlate = dWeldLength_FlangePlate;
                    WeldInspector.HaunchWelds.nNoSeams_FlangePlate = 2; // Is not relevant to have 1 - Applied load is - in any case - on the 2 welds
                    WeldInspector.HaunchWelds.dWeldThickness_WebFlange = fillerData.dWeldHaunchWeb;
                    WeldInspector.HaunchWelds.dWeldLength_WebFlange = dWeldLength_WebFlange;
                    WeldInspector.HaunchWelds.nNoSeams_WebFlange = 2;
                    WeldInspector.HaunchWelds.dFfHEd_sloped = dFfHEd_sloped;
                    WeldInspector.HaunchWelds.dFfHEd = dFfHEd;
                    WeldInspector.HaunchWelds.dFfBEd_sloped = dFfBEd_sloped;
                    WeldInspector.HaunchWelds.dBeta = dBeta;
                    eJointStatus function_return_haunch = eJointStatus.JS_OK;
                    function_return_haunch = (eJointStatus)(WeldInspector.CheckHaunchWelds(Math.Abs(m_dfM[nTorsorsIndex]), Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex]), true /* Top */) == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK);
                    // Either the flange weld check or the haunch weld check failing marks the
                    // whole weld result as JS_NOTOK.
                    if (function_return == eJointStatus.JS_NOTOK || function_return_haunch == eJointStatus.JS_NOTOK)
                        function_return = eJointStatus.JS_NOTOK;
                }
                else
                {
                    WeldInspector.HaunchWelds.dWeldThickness_WebSecBeam = fillerData.dWeldHaunchWeb;
                    WeldInspector.HaunchWelds.dWeldLength_WebSecBeam = dWeldLength_WebSecBeam;
                    WeldInspector.HaunchWelds.nNoSeams_WebSecBeam = 2;
                    WeldInspector.HaunchWelds.dWeldThickness_WebPlate = fillerData.dWeldHaunchWeb;
                    WeldInspector.HaunchWelds.dWeldLength_WebPlate = dWeldLength_WebPlate;
                    WeldInspector.HaunchWelds.nNoSeams_WebPlate = 2;
                    WeldInspector.HaunchWelds.dWeldThickness_FlangePlate = fillerData.dWeldHaunchFlange;
                    WeldInspector.HaunchWelds.dWeldLength_FlangePlate = dWeldLength_FlangePlate;
                    WeldInspector.HaunchWelds.nNoSeams_FlangePlate = 2; // Is not relevant to have 1 - Applied load is - in any case - on the 2 welds
                    WeldInspector.HaunchWelds.dWeldThickness_WebFlange = fillerData.dWeldHaunchWeb;
                    WeldInspector.HaunchWelds.dWeldLength_WebFlange = dWeldLength_WebFlange;
                    WeldInspector.HaunchWelds.nNoSeams_WebFlange = 2;
                    WeldInspector.HaunchWelds.dFfHEd_sloped = dFfHEd_sloped;
                    WeldInspector.HaunchWelds.dFfHEd = dFfHEd;
                    WeldInspector.HaunchWelds.dFfBEd_sloped = dFfBEd_sloped;
                    WeldInspector.HaunchWelds.dBeta = dBeta;
                    eJointStatus function_return_haunch = eJointStatus.JS_OK;
                    function_return_haunch = (eJointStatus)(WeldInspector.CheckHaunchWelds(Math.Abs(m_dfM[nTorsorsIndex]), Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex]), false /* Bottom */) == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK);
                    if (function_return == eJointStatus.JS_NOTOK || function_return_haunch == eJointStatus.JS_NOTOK)
                        function_return = eJointStatus.JS_NOTOK;
                }
            }
            return function_return;
        }
        /// <summary>
        /// Computes the joint's rotational stiffness for one load case. It uses bolt elongation
        /// length, the tension-side offset and the results checkBolts left for the same case. It
        /// applies the same moment-sign negation and row reversal as checkBolts and undoes both
        /// after the check.
        /// </summary>
        private eJointStatus checkRotationalStiffness(JointDesignReport Report,
                                                      RectangularBoltPattern BoltPattern,
                                                      JointFillerData fillerData,
                                                      StiffenersStrengthCheck stiffenerInspector,
                                                      double[] dBeffTrWc,
                                                      double[] dLeffMin_col,
                                                      double[] dLeffMin_plate,
                                                      double dM_col,
                                                      double dM_plate,
                                                      double dMx_plate,
                                                      double[] dFtrRd,
                                                      int nTorsorsIndex)
        {
            eJointStatus function_return;

            ProfileData mainMembProfile = new ProfileData();
            Utils.setProfileData(m_joint.InputObjects[0] as IBeam, ref mainMembProfile);

            // Despite the variable name, this is the rafter flange weld thickness, passed as
            // FlangeWeldThickness.
            double dWeldLength = fillerData.dWeldRafterFlange;

            double dThicknessMother, dThicknessWasher, dThicknessNut;
            Utils.getBoltThicknesses(fillerData.sBoltsType, fillerData.sBoltsGrade, BoltPattern.BoltDiameter, out dThicknessMother, out dThicknessWasher, out dThicknessNut);

            double dMainBeamFlangeThick = 0.0;
            bool bMainBeamRotated;
            Utils.isMainBeamRotated(m_joint.InputObjects[0] as IBeam, m_joint.InputObjects[1] as IBeam, out bMainBeamRotated, true);
            if (bMainBeamRotated)
                dMainBeamFlangeThick = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TW);
            else
                dMainBeamFlangeThick = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF);
            // Bolt elongation length adds plate, column flange (or web when rotated), gap, the
            // full dThicknessMother value and half the washer and nut values. For example, 20 + 15
            // + 0 + 16 + 1.5 + 6.5 = 59.
            double dBoltElongation = fillerData.dEndPlateThickness + dMainBeamFlangeThick + fillerData.dConstructionGap + dThicknessMother + dThicknessWasher / 2.0 + dThicknessNut / 2.0;

            // The reinforcement plate thickness is added under the same group rule used for
            // dThicknesses in checkBolts.
            if ((fillerData.nBoltsGroup1Reinforcement == 1 && fillerData.nBoltsGroup1LinesNumber > 0) ||
                (fillerData.nBoltsGroup2Reinforcement == 1 && fillerData.nBoltsGroup2LinesNumber > 0) ||
                (fillerData.nBoltsGroup3Reinforcement == 1 && fillerData.nBoltsGroup3LinesNumber > 0) ||
                (fillerData.nBoltsGroup4Reinforcement == 1 && fillerData.nBoltsGroup4LinesNumber > 0))
                dBoltElongation += fillerData.dBoltsReinforcementPlateThickness;

            double dOff;
            // The offset is chosen from the moment sign before the orientation negation below. A
            // negative moment uses the top offset and a zero or positive moment the bottom offset.
            if (m_dfM[nTorsorsIndex] < 0)
                dOff = m_dTopSecOff;
            else
                dOff = m_dBottomSecOff;

            RotationalStiffnessCheck RigidityInspector = new RotationalStiffnessCheck(this, EC3Joints.FlangeHaunch, new UnitsManager(m_joint.Units), Report, m_DesignSystem, BoltPattern, mainMembProfile, m_PlateMaterial, m_SecBeamMaterial);
            RigidityInspector.BoltVerticalBottomOffset = dOff;
            RigidityInspector.BeamFlangeThickness = m_dSecBeamFlangeThick;
            RigidityInspector.BeamHeight = m_dSecBeamHeight;
            RigidityInspector.FlangeWeldThickness = dWeldLength;
            RigidityInspector.PlateThickness = fillerData.dEndPlateThickness;
            RigidityInspector.BeffTrWc = dBeffTrWc;
            RigidityInspector.MinLeff_col = dLeffMin_col;
            RigidityInspector.MinLeff_plate = dLeffMin_plate;
            RigidityInspector.M_col = dM_col;
            RigidityInspector.M_plate = dM_plate;
            RigidityInspector.Mx_plate = dMx_plate;
            RigidityInspector.FtrRd = dFtrRd;
            RigidityInspector.BoltElongation = dBoltElongation;
            RigidityInspector.BoltStandard = fillerData.sBoltsType;
            RigidityInspector.BoltMaterial = fillerData.sBoltsGrade;
            RigidityInspector.NumberOfOuterBolts[0] = getNumberOfOuterBolts(BoltPattern, true, false);
            RigidityInspector.NumberOfOuterBolts[1] = getNumberOfOuterBolts(BoltPattern, false, false);
            bool bReversed = false;

            // If the haunch is directed opposite ZWCS, the results are directed opposite ZWCS - meaning AM on the bottom flange - bolt vertical offset should be measured from the bottom
            if (!m_bHaunchDirSameAsZWCS)
                m_dfM[nTorsorsIndex] *= -1.0;

            // Same tension-side test as in checkBolts: any negative moment, or a positive moment
            // with a top haunch, reverses the rows.
            if ((m_dfM[nTorsorsIndex] < 0.0 && stiffenerInspector.Haunch.bBottomHaunch) ||
                (m_dfM[nTorsorsIndex] < 0.0 && !stiffenerInspector.Haunch.bBottomHaunch && !stiffenerInspector.Haunch.bTopHaunch) ||
                (m_dfM[nTorsorsIndex] < 0.0 && stiffenerInspector.Haunch.bTopHaunch) ||
                (m_dfM[nTorsorsIndex] > 0.0 && stiffenerInspector.Haunch.bTopHaunch))
            {
                // The reversed case counts bottom outer rows plus rows alongside the haunch on
                // side 0 and top outer rows on side 1.
                RigidityInspector.NumberOfOuterBolts[0] = getNumberOfOuterBolts(BoltPattern, false, false) + getNumberOfOuterBolts(BoltPattern, false, true);
                RigidityInspector.NumberOfOuterBolts[1] = getNumberOfOuterBolts(BoltPattern, true, false);
                RigidityInspector.NumberOfOuterBolts[2] = 0;
                bReversed = true;
                Array.Reverse(BoltPattern.IntermedDistRows);
            }
            else
            {
                // The normal case counts nothing on side 0, bottom outer rows on side 1 and rows
                // alongside the haunch on side 2.
                RigidityInspector.NumberOfOuterBolts[0] = 0;
                RigidityInspector.NumberOfOuterBolts[1] = getNumberOfOuterBolts(BoltPattern, false, false);
                RigidityInspector.NumberOfOuterBolts[2] = getNumberOfOuterBolts(BoltPattern, false, true);
            }
            RigidityInspector.StiffenerInspector = stiffenerInspector;
            RigidityInspector.SecBeamMomentOfInertia = Utils.getMomentOfInertia((m_joint.InputObjects[1] as IBeam).getProfType());
            RigidityInspector.SecBeamLength = (m_joint.InputObjects[1] as IBeam).SystemlineLength;
            // The stiffness diagram is written as base + ".jpg". AddJointPicture writes its sketch
            // as base + "1.jpg", so the two files do not overwrite each other.
            RigidityInspector.DiagramOutputPath = m_joint.GetModuleOutputFileName(this) + ".jpg";
            function_return = (eJointStatus)(RigidityInspector.Check(m_dfN_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], m_dfM[nTorsorsIndex]) == 0 ? eJointStatus.JS_OK : eJointStatus.JS_NOTOK);

            // The moment sign and the row order are restored independently, so their order does
            // not matter. Both must happen before the next load case.
            if (!m_bHaunchDirSameAsZWCS)
                m_dfM[nTorsorsIndex] *= -1.0;

            if (bReversed)
                Array.Reverse(BoltPattern.IntermedDistRows);

            return function_return;
        }
        /// <summary>
        /// Computes the haunch weld lengths. The web-to-plate length subtracts the haunch flange
        /// and chamfers from the haunch height. For example, 300 - 12 - 15 = 273, and type 2 with
        /// chamfer 3 = 15 gives 258.
        /// </summary>
        private void getWeldLengths4Haunch(JointFillerData fillerData, out double dWeldLength_WebSecBeam, out double dWeldLength_WebPlate, out double dWeldLength_FlangePlate, out double dWeldLength_WebFlange)
        {
            dWeldLength_WebPlate = m_dHaunchHeight - m_dHaunchFlange - fillerData.dChamfer2;
            if (fillerData.nHaunchType == 2)
                dWeldLength_WebPlate -= fillerData.dChamfer3;
            IBeam mainBeam = m_joint.InputObjects[0] as IBeam;
            IBeam secBeam = m_joint.InputObjects[1] as IBeam;
            IVector3d CS1_Z = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            IVector3d CS1_X = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            ICS3d columnCS;
            // The joint system's X runs along the rafter direction used for the haunch length and
            // its Z across it; see getPlateDirections.
            getPlateDirections(fillerData, mainBeam, secBeam, out columnCS);
            CS1_Z = columnCS.ZAxis;
            CS1_X = columnCS.XAxis;
            IVector3d CS2_X = secBeam.PhysicalCSMid.XAxis;
            IPoint3d pt1 = columnCS.Origin;
            IPoint3d pt2 = columnCS.Origin;
            CS1_X.Normalize();
            CS1_X.Multiply(m_dHaunchLength);
            pt2.Add(CS1_X);
            IPlane planeZ = new DSCGEOMCOMLib.planeClass() as IPlane;
            // Both points are projected along the joint Z onto a plane normal to the rafter Z, so
            // their distance is the haunch length measured in the rafter's plane.
            planeZ.CreateFromPointAndNormal(columnCS.Origin, secBeam.PhysicalCSMid.ZAxis);
            pt1.Project(planeZ, CS1_Z);
            pt2.Project(planeZ, CS1_Z);
            double dDistBetwPlateAndHaunch = pt1.DistanceTo(pt2);
            // WebSecBeam
            double k = 0.0, b = 0.0;
            // Type 1 takes the flange width and thickness from the named rolled section; the other
            // types take them from the flange plate parameters.
            if (fillerData.nHaunchType == 1)
            {
                IProfType Profile = (m_joint.InputObjects[1] as IBeam).getProfType();
                Profile.createProfType(fillerData.sHaunchClass, fillerData.sHaunchSection);
                b = Profile.getGeometricalData(eProfCommonData.PROF_B);
                k = Profile.getGeometricalData(eProfCommonData.PROF_TF);
            }
            else
            {
                b = fillerData.dHaunchFlangePlateWidth;
                k = fillerData.dHaunchFlangePlateThickness;
            }
            // The web-to-rafter weld starts from the projected haunch length minus chamfers 1 and
            // 2; the flange thickness term is removed a few lines below.
            dWeldLength_WebSecBeam = dDistBetwPlateAndHaunch - fillerData.dChamfer1 - fillerData.dChamfer2;
            dWeldLength_FlangePlate = b;
            CS1_Z.Normalize();
            // Moving pt1 down by the haunch height makes the pt1-to-pt2 distance the length of the
            // sloped haunch flange line.
            CS1_Z.Multiply(-m_dHaunchHeight);
            pt1.Add(CS1_Z);
            dWeldLength_WebFlange = pt1.DistanceTo(pt2);

            double dFirstPart = 0.0;
            double dSecondPart = 0.0;
            IVector3d dir = pt1.Subtract(pt2);
            dir.Normalize();
            // The angle between the sloped flange direction and the rafter axis is folded back
            // when it exceeds pi.
            double dHaunchAngle = dir.GetAngle(secBeam.PhysicalCSMid.XAxis);
            if (dHaunchAngle > Math.PI)
                dHaunchAngle = 2 * Math.PI - dHaunchAngle;
            // The flange thickness k shortens the rafter-side weld by k / sin(angle). For example,
            // k = 12 at 30 degrees removes 24. dFirstPart is the cut-back at the rafter end of the
            // flange.
            dFirstPart = fillerData.dChamfer1 * Math.Cos(dHaunchAngle) + k / Math.Tan(dHaunchAngle);
            dWeldLength_WebSecBeam = dWeldLength_WebSecBeam - k / Math.Sin(dHaunchAngle);
            dHaunchAngle = dir.GetAngle(CS1_Z);
            dSecondPart = fillerData.dChamfer3 * Math.Cos(dHaunchAngle) + k / Math.Tan(dHaunchAngle);
            // Only type 2 gets a web-to-flange weld, shortened at both ends by the two cut-backs;
            // every other type gets 0.
            if (fillerData.nHaunchType == 2)
                dWeldLength_WebFlange = dWeldLength_WebFlange - (dFirstPart + dSecondPart);
            else
                dWeldLength_WebFlange = 0.0;
        }
        /// <summary>
        /// Estimates the flange and web weld lengths between the rafter and the plate from the
        /// plate length, the top offset and a scaled column profile. The web length is doubled at
        /// the end to cover both sides.
        /// </summary>
        private void getWeldLengths(JointFillerData fillerData, RectangularBoltPattern BoltPattern, out double dWeldLengthOnWeb, out double dWeldLengthOnFlangeTop, out double dWeldLengthOnFlangeBottom)
        {
            IBeam mainBeam = m_joint.InputObjects[0] as IBeam;
            IBeam secBeam = m_joint.InputObjects[1] as IBeam;
            double dLpl = 0.0;
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                dLpl += BoltPattern.IntermedDistRows[i];
            dWeldLengthOnWeb = 0.0;
            dWeldLengthOnFlangeTop = 0.0;
            dWeldLengthOnFlangeBottom = 0.0;

            // The column web and flange thicknesses are kept under the names mainLeftPointY and
            // mainRighPointY and enter the flange weld formula below.
            double mainLeftPointY = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROF_TW);
            double mainRighPointY = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROF_TF);
            double mainHeight = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROF_H);
            double secWidth = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_B);

            // The flange value is scaled by the ratio of projected rafter height to column height.
            // For example, TF 20 with heights 400 and 300 becomes 26.67. mainHeight then takes the
            // projected rafter height.
            mainRighPointY = mainRighPointY * (m_dSecBeamHeight / mainHeight);
            mainHeight = m_dSecBeamHeight;

            IVector3d CS1_Y = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            IVector3d CS1_Z = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            IVector3d CS1_X = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            ICS3d columnCS;
            getPlateDirections(fillerData, mainBeam, secBeam, out columnCS);
            CS1_Z = columnCS.ZAxis;
            CS1_X = columnCS.XAxis;
            CS1_Y = columnCS.YAxis;
            ICS3d sPlateCS = null, pCS = null;
            eBeamEnd Beamend1 = default(eBeamEnd), Beamend2 = default(eBeamEnd);      // Not relevant to search for the cutoff end
            secBeam.getCutOuterCS(false, mainBeam, ref sPlateCS, ref pCS, ref Beamend2, ref Beamend1, true);
            IPlane planeZ = new DSCGEOMCOMLib.planeClass() as IPlane;
            planeZ.CreateFromPointAndNormal(sPlateCS.Origin, sPlateCS.ZAxis);
            IVector3d ProjSecVect = secBeam.PhysicalCSMid.ZAxis;
            ProjSecVect.Project(planeZ);
            CS1_Z.IsCodirectionalWithTol(ProjSecVect, 0.01);
            // A top flange weld length is computed when the top offset is positive or smaller in
            // magnitude than the scaled flange. For example, 2*10 + 2*26.67 - 200 is negative, so
            // the check below treats the flange as not touching.
            if (m_dTopSecOff > 0 || Math.Abs(m_dTopSecOff) < mainRighPointY)
            {
                dWeldLengthOnFlangeTop = 2 * mainLeftPointY + 2 * mainRighPointY - secWidth;
            }
            if (dWeldLengthOnFlangeTop > 0)    // i.e. the flange touches the web
            {
                double dWeldWebLengthTop = 0.0;
                // With a positive top offset, the web weld is the plate length minus that offset
                // and the scaled flange. Otherwise the flange overlap left below the plate top is
                // subtracted.
                if (m_dTopSecOff > 0)
                {
                    dWeldWebLengthTop = dLpl - m_dTopSecOff - mainRighPointY;
                }
                else
                {
                    dWeldWebLengthTop = dLpl - (mainRighPointY - Math.Abs(m_dTopSecOff));
                }
                // The web weld is capped at the clear depth between the two scaled flanges.
                if (dWeldWebLengthTop > mainHeight - mainRighPointY)
                {
                    dWeldLengthOnWeb = mainHeight - 2 * mainRighPointY;
                }
                else
                {
                    dWeldLengthOnWeb = dWeldWebLengthTop;
                }
            }
            else
            {
                double dWeldWebLengthTop = 0.0;
                // When there is no top flange weld, the web weld is the clear depth below the top
                // offset, capped at the plate length. Values within 1e-6 of that length count as
                // equal.
                dWeldWebLengthTop = mainHeight - Math.Abs(m_dTopSecOff) - mainRighPointY;
                if (dWeldWebLengthTop > dLpl || Math.Abs(dWeldWebLengthTop - dLpl) < 1e-6)
                {
                    dWeldLengthOnWeb = dLpl;
                }
                else
                {
                    dWeldLengthOnWeb = dWeldWebLengthTop;
                }
            }
            // A bottom flange weld exists when the rafter bottom lies above the plate bottom, or
            // lies below it by less than the scaled flange.
            double dWeldWebLengthBottom = dLpl - m_dTopSecOff - mainHeight;
            if (dWeldWebLengthBottom > 0 || Math.Abs(dWeldWebLengthBottom) < mainRighPointY)
            {
                dWeldLengthOnFlangeBottom = 2 * mainLeftPointY + 2 * mainRighPointY - secWidth;
            }
            dWeldLengthOnWeb = dWeldLengthOnWeb * 2;  // On each side
        }
        private void getBoltPattern(JointFillerData fillerData, out RectangularBoltPattern BoltPattern)
        {
            // One row per bolt line across the four groups; groups with 0 lines add nothing.
            // Columns are twice the bolts per side.
            int nNoRows = fillerData.nBoltsGroup1LinesNumber + fillerData.nBoltsGroup2LinesNumber + fillerData.nBoltsGroup3LinesNumber + fillerData.nBoltsGroup4LinesNumber;

            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNoRows, 2 * fillerData.nBoltsNumberPerSide, fillerData.dBoltsDiameter, 2);
            double dTF = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_B);
            // Horizontal bolt span across both sides. For example, 2 per side at 30 with a central
            // distance of 60 gives 2*1*30 + 60 = 120.
            double dLpl_secbeam = (2 * (fillerData.nBoltsNumberPerSide - 1) * fillerData.dBoltsIntermDistance) + fillerData.dBoltsHorDistance;
            double dLeft_secbeam = 0.0, dRight_secbeam = 0.0;
            // Width choice 1 centres the span on the given plate width: 200 - 120 gives edges of
            // 40 each. Otherwise the edges are the projections plus half the difference between
            // the rafter width and the span.
            if (fillerData.nEndPlateWidthChoice == 1)
            {
                dLeft_secbeam = (fillerData.dEndPlateWidth - dLpl_secbeam) / 2.0;
                dRight_secbeam = dLeft_secbeam;
            }
            else
            {
                dLeft_secbeam = fillerData.dEndPlateProjLeft + (dTF - dLpl_secbeam) / 2.0;
                dRight_secbeam = fillerData.dEndPlateProjRight + (dTF - dLpl_secbeam) / 2.0;
            }

            int i = 0;
            // Column entries run left edge, spacings, central gap, spacings, right edge, so they
            // add up to the plate width. For example, 40, 30, 60, 30, 40 = 200.
            BoltPattern.IntermedDistCols[i++] = dLeft_secbeam;
            for (int j = 0; j < fillerData.nBoltsNumberPerSide - 1; j++)
                BoltPattern.IntermedDistCols[i++] = fillerData.dBoltsIntermDistance;
            BoltPattern.IntermedDistCols[i++] = fillerData.dBoltsHorDistance;
            for (int j = 0; j < fillerData.nBoltsNumberPerSide - 1; j++)
                BoltPattern.IntermedDistCols[i++] = fillerData.dBoltsIntermDistance;
            BoltPattern.IntermedDistCols[i++] = dRight_secbeam;

            // In this mode each group's first distance is measured from the previous group's last
            // line, or from the plate top for the first group. The final entry is whatever remains
            // of the plate length. For example, 50, 100, 150, 100 in a 600 plate leave 200.
            if (fillerData.nBoltsDistanceToPreviousBolt == 1)    // 1 - Distance to previous bolt
            {
                i = 0;
                double sum = 0.0;
                if (fillerData.nBoltsGroup1LinesNumber > 0)
                {
                    BoltPattern.IntermedDistRows[i++] = fillerData.dBoltsGroup1Distance;
                    sum += fillerData.dBoltsGroup1Distance;
                    for (int j = 0; j < fillerData.nBoltsGroup1LinesNumber - 1; j++)
                    {
                        BoltPattern.IntermedDistRows[i++] = fillerData.dBoltsGroup1LinesDist;
                        sum += fillerData.dBoltsGroup1LinesDist;
                    }
                }
                if (fillerData.nBoltsGroup2LinesNumber > 0)
                {
                    BoltPattern.IntermedDistRows[i++] = fillerData.dBoltsGroup2Distance;
                    sum += fillerData.dBoltsGroup2Distance;
                    for (int j = 0; j < fillerData.nBoltsGroup2LinesNumber - 1; j++)
                    {
                        BoltPattern.IntermedDistRows[i++] = fillerData.dBoltsGroup2LinesDist;
                        sum += fillerData.dBoltsGroup2LinesDist;
                    }
                }
                if (fillerData.nBoltsGroup3LinesNumber > 0)
                {
                    BoltPattern.IntermedDistRows[i++] = fillerData.dBoltsGroup3Distance;
                    sum += fillerData.dBoltsGroup3Distance;
                    for (int j = 0; j < fillerData.nBoltsGroup3LinesNumber - 1; j++)
                    {
                        BoltPattern.IntermedDistRows[i++] = fillerData.dBoltsGroup3LinesDist;
                        sum += fillerData.dBoltsGroup3LinesDist;
                    }
                }
                if (fillerData.nBoltsGroup4LinesNumber > 0)
                {
                    BoltPattern.IntermedDistRows[i++] = fillerData.dBoltsGroup4Distance;
                    sum += fillerData.dBoltsGroup4Distance;
                    for (int j = 0; j < fillerData.nBoltsGroup4LinesNumber - 1; j++)
                    {
                        sum += fillerData.dBoltsGroup4LinesDist;
                        BoltPattern.IntermedDistRows[i++] = fillerData.dBoltsGroup4LinesDist;
                    }
                }
                BoltPattern.IntermedDistRows[i++] = fillerData.dEndPlateLength - sum;
            }
            else // Distance to plate edge
            {
                i = 0;
                double[] dDistPl = new double[nNoRows];
                double tracker = 0.0;

                if (fillerData.nBoltsGroup1LinesNumber > 0)
                {
                    tracker = fillerData.dBoltsGroup1Distance;
                    dDistPl[i++] = fillerData.dBoltsGroup1Distance;
                    for (int j = 0; j < fillerData.nBoltsGroup1LinesNumber - 1; j++)
                    {
                        dDistPl[i++] = fillerData.dBoltsGroup1LinesDist + tracker;
                        tracker += fillerData.dBoltsGroup1LinesDist;
                    }
                }
                if (fillerData.nBoltsGroup2LinesNumber > 0)
                {
                    tracker = fillerData.dBoltsGroup2Distance;
                    dDistPl[i++] = fillerData.dBoltsGroup2Distance;
                    for (int j = 0; j < fillerData.nBoltsGroup2LinesNumber - 1; j++)
                    {
                        dDistPl[i++] = fillerData.dBoltsGroup2LinesDist + tracker;
                        tracker += fillerData.dBoltsGroup2LinesDist;
                    }
                }
                if (fillerData.nBoltsGroup3LinesNumber > 0)
                {
                    tracker = fillerData.dBoltsGroup3Distance;
                    dDistPl[i++] = fillerData.dBoltsGroup3Distance;
                    for (int j = 0; j < fillerData.nBoltsGroup3LinesNumber - 1; j++)
                    {
                        dDistPl[i++] = fillerData.dBoltsGroup3LinesDist + tracker;
                        tracker += fillerData.dBoltsGroup3LinesDist;
                    }
                }
                if (fillerData.nBoltsGroup4LinesNumber > 0)
                {
                    tracker = fillerData.dBoltsGroup4Distance;
                    dDistPl[i++] = fillerData.dBoltsGroup4Distance;
                    for (int j = 0; j < fillerData.nBoltsGroup4LinesNumber - 1; j++)
                    {
                        dDistPl[i++] = fillerData.dBoltsGroup4LinesDist + tracker;
                        tracker += fillerData.dBoltsGroup4LinesDist;
                    }
                }
                // Sorting lets groups be entered in any order. The sorted positions are then
                // turned into gaps: 50, 150, 400 become 50, 100, 250, plus the remainder to the
                // plate length. At least one bolt row is required, because dDistPl[0] is read
                // unconditionally.
                Array.Sort(dDistPl);
                double sum = dDistPl[0];
                i = 0;
                BoltPattern.IntermedDistRows[i++] = dDistPl[0];
                for (int j = 1; j < dDistPl.Length; j++)
                {
                    BoltPattern.IntermedDistRows[i++] = dDistPl[j] - dDistPl[j - 1];
                    sum += dDistPl[j] - dDistPl[j - 1];
                }
                BoltPattern.IntermedDistRows[i++] = fillerData.dEndPlateLength - sum;
            }

            // Hole not put as 'flexible' - BoltInspector therefore uses the same tolerance for every hole
            for (int j = 0; j < 2; j++)
            {
                // Each hole is the bolt diameter plus the hole tolerance in both directions,
                // without offset. For example, a 20 diameter with a tolerance of 2 gives 22.
                BoltPattern.Hole.HorizLength[j] = fillerData.dBoltsDiameter + fillerData.dHoleTolerance;
                BoltPattern.Hole.VertLength[j] = fillerData.dBoltsDiameter + fillerData.dHoleTolerance;
                BoltPattern.Hole.HorizOffset[j] = 0.0;
                BoltPattern.Hole.VertOffset[j] = 0.0;
            }
        }
        /// <summary>
        /// Counts bolt rows lying outside the rafter flanges, or alongside the haunch. In top mode
        /// it walks the gaps from the top edge and counts rows before the cumulative distance
        /// reaches m_dTopSecOff. For example, gaps 40 and 80 with an offset of 100 give 1, and a
        /// zero or negative offset gives 0.
        /// </summary>
        private int getNumberOfOuterBolts(RectangularBoltPattern BoltPattern, bool bTop, bool bOnHaunch)
        {
            int nNumberOfOuterBolts = 0;
            double dVertical = 0.0;
            if (!bOnHaunch)
            {
                if (bTop)
                {
                    for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    {
                        dVertical += BoltPattern.IntermedDistRows[i];
                        if (dVertical >= m_dTopSecOff)
                            break;
                        ++nNumberOfOuterBolts;
                    }
                }
                else
                {
                    // Bottom mode walks from the last entry, the gap to the bottom edge, and stops
                    // at the first cumulative distance that reaches m_dBottomSecOff.
                    for (int i = BoltPattern.IntermedDistRows.Length - 1; i >= 0; i--)
                    {
                        dVertical += BoltPattern.IntermedDistRows[i];
                        if (dVertical >= m_dBottomSecOff)
                            break;
                        ++nNumberOfOuterBolts;
                    }
                }
            }
            else
            {
                // Haunch mode does not stop early. It counts every cumulative distance from the
                // bottom edge that lies strictly between the bottom offset and that offset plus
                // the haunch height.
                for (int i = BoltPattern.IntermedDistRows.Length - 1; i >= 0; i--)
                {
                    dVertical += BoltPattern.IntermedDistRows[i];
                    if (dVertical < (m_dBottomSecOff + m_dHaunchHeight) && dVertical > m_dBottomSecOff)
                        nNumberOfOuterBolts++;
                }
            }
            return nNumberOfOuterBolts;
        }
        /// <summary>
        /// Sets m_dHaunchHeight, m_dHaunchLength and m_dHaunchFlange for the check. With no haunch,
        /// height and length become 0 and m_dHaunchFlange is not changed. The flange thickness is
        /// finally divided by the sine of the haunch slope to give its vertical-cut size.
        /// </summary>
        private void computeHaunchDimensions4Check(JointFillerData fillerData)
        {
            if (fillerData.nHaunchType == (int)eHaunchType.NO)
            {
                m_dHaunchHeight = 0.0;
                m_dHaunchLength = 0.0;
                return;
            }
            IBeam column = m_joint.InputObjects[0] as IBeam;
            IBeam secBeam = m_joint.InputObjects[1] as IBeam;

            // Below-beam-B mode gives the total depth, so the projected rafter height is removed.
            // For example, 700 - 400 = 300.
            if (fillerData.nHaunchHeightSettings == (int)eHaunchHeightSettings.eAdditionalUnderBeamB)
            {
                m_dHaunchHeight = fillerData.dHaunchHeight - m_dSecBeamHeight;
            }
            else if (fillerData.nHaunchHeightSettings == (int)eHaunchHeightSettings.eNormalToBeamB)
            {
                // Normal-to-beam-B mode corrects by half the rafter height less a slope term. At a
                // right angle alpha is 0, so 500 - 400/2 = 300.
                double h = column.getProfType().getGeometricalData(eProfCommonData.PROF_H);
                double alpha = Math.PI / 2.0 - column.PhysicalCSMid.XAxis.GetAngle(secBeam.PhysicalCSMid.XAxis);
                m_dHaunchHeight = fillerData.dHaunchHeight - (m_dSecBeamHeight / 2.0 - (h / 2.0 + fillerData.dEndPlateThickness) * Math.Tan(alpha));
            }
            else if (fillerData.nHaunchHeightSettings == (int)eHaunchHeightSettings.eVerticalToBeamA)
            {
                m_dHaunchHeight = fillerData.dHaunchHeight;
            }
            else if (fillerData.nHaunchHeightSettings == (int)eHaunchHeightSettings.eIdentWithBeamALimit)
            {
                // Identical-to-beam-A mode uses the host's CalculatedHaunchHeight parameter,
                // falling back to the entered height.
                m_dHaunchHeight = (double)Utils.getJointParameter(m_joint, "CalculatedHaunchHeight", fillerData.dHaunchHeight);
            }
            else
            {
                m_dHaunchHeight = fillerData.dHaunchHeight;
            }

            // The length always comes from CalculatedHaunchLength, with the entered length as
            // fallback, whatever the length setting.
            m_dHaunchLength = (double)Utils.getJointParameter(m_joint, "CalculatedHaunchLength", fillerData.dHaunchLength);

            // Get the haunch original dimensions
            IVector3d vHaunchZ = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            IVector3d vHaunchX = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            ICS3d secColSideCS;
            getPlateDirections(fillerData, column, secBeam, out secColSideCS);
            vHaunchZ = secColSideCS.ZAxis;
            vHaunchX = secColSideCS.XAxis;

            IPlane planeZ = new DSCGEOMCOMLib.planeClass() as IPlane;
            planeZ.CreateFromPointAndNormal(secBeam.PhysicalCSMid.Origin, secBeam.PhysicalCSMid.ZAxis);
            IPoint3d pt1 = secBeam.PhysicalCSMid.Origin;
            IPoint3d pt2 = secBeam.PhysicalCSMid.Origin;
            IPoint3d pt3 = secBeam.PhysicalCSMid.Origin;
            vHaunchZ.Normalize();
            // pt1 lies one haunch height below the rafter origin along the joint Z. pt2 is pt1
            // moved one haunch length along the joint X, then projected back along the joint Z
            // onto the rafter's mid-plane.
            vHaunchZ.Multiply(-m_dHaunchHeight);
            pt1.Add(vHaunchZ);
            pt2.setFrom(pt1);
            vHaunchX.Normalize();
            vHaunchX.Multiply(m_dHaunchLength);
            pt2.Add(vHaunchX);
            pt2.Project(planeZ, vHaunchZ);
            IVector3d ptvect1 = pt3.Subtract(pt1);
            IVector3d ptvect2 = pt2.Subtract(pt1);
            // The angle at pt1 between the vertical leg and the sloped flange gives the slope. A
            // sine below 1e-6 is replaced by 1 to avoid dividing by zero.
            double angleBetw = ptvect1.GetAngle(ptvect2);
            double sinHaunchAngle = Math.Sin(angleBetw);
            if (Math.Abs(sinHaunchAngle) < 1e-6)
                sinHaunchAngle = 1.0;

            if (fillerData.nHaunchType == (int)eHaunchType.eRolled)
            {
                IProfType Profile = (m_joint.InputObjects[1] as IBeam).getProfType();
                Profile.createProfType(fillerData.sHaunchClass, fillerData.sHaunchSection);
                m_dHaunchFlange = Profile.getGeometricalData(eProfCommonData.PROF_TF);
            }
            else
            {
                m_dHaunchFlange = fillerData.dHaunchFlangePlateThickness;
            }
            // For example, a 12 mm flange at a 30 degree slope becomes 24.
            m_dHaunchFlange *= 1.0 / sinHaunchAngle;
        }
        /// <summary>
        /// Produces the rafter angle alpha, the haunch flange slope beta and the haunch length
        /// projected into the rafter's plane. Both angles are folded into 0 to 90 degrees.
        /// </summary>
        private void getHaunchStrengthCheckData(JointFillerData fillerData, out double dAlpha, out double dBeta, out double dHaunchLengthProj)
        {
            dAlpha = 0.0;
            dBeta = 0.0;
            dHaunchLengthProj = m_dHaunchLength;
            IBeam column = m_joint.InputObjects[0] as IBeam;
            IBeam secBeam = m_joint.InputObjects[1] as IBeam;
            IVector3d vHaunchZ = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            IVector3d vHaunchX = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            ICS3d secColSideCS;
            getPlateDirections(fillerData, column, secBeam, out secColSideCS);
            vHaunchZ = secColSideCS.ZAxis;
            vHaunchX = secColSideCS.XAxis;
            dAlpha = vHaunchX.GetAngle(secBeam.PhysicalCSMid.XAxis);
            // An angle of 100 degrees between the joint X and the rafter X becomes 80.
            if (dAlpha > Math.PI / 2)
                dAlpha = Math.PI - dAlpha;

            IPoint3d pt1 = secColSideCS.Origin;
            IPoint3d pt2 = secColSideCS.Origin;
            IVector3d vHaunchX1 = secBeam.PhysicalCSMid.XAxis;
            IPoint3d pt1Proj = secColSideCS.Origin;
            IPoint3d pt2Proj = secColSideCS.Origin;
            vHaunchX.Normalize();
            // The far point is one haunch length along the joint X. Both points are projected
            // along the joint Z onto the plane normal to the rafter Z, so dHaunchLengthProj is the
            // in-plane length.
            vHaunchX.Multiply(m_dHaunchLength);
            pt2Proj.Add(vHaunchX);
            IPlane planeZ = new DSCGEOMCOMLib.planeClass() as IPlane;
            planeZ.CreateFromPointAndNormal(secColSideCS.Origin, secBeam.PhysicalCSMid.ZAxis);
            pt1Proj.Project(planeZ, vHaunchZ);
            pt2Proj.Project(planeZ, vHaunchZ);
            dHaunchLengthProj = pt1Proj.DistanceTo(pt2Proj);
            vHaunchZ.Normalize();
            vHaunchZ.Multiply(m_dHaunchHeight);
            pt1.Add(vHaunchZ);
            vHaunchX1.Normalize();
            vHaunchX1.Multiply(dHaunchLengthProj);
            // pt1 is the haunch-height point on the joint Z and pt2 the projected-length point
            // along the rafter axis. Beta is the angle between their connecting line and the
            // haunch X.
            pt2.Add(vHaunchX1);

            IVector3d v1 = pt1.Subtract(pt2);
            dBeta = vHaunchX.GetAngle(v1);
            if (dBeta > Math.PI / 2)
                dBeta = Math.PI - dBeta;
        }
        /// <summary>
        /// Returns the plate's left and right offsets. Without bOnColumn these are the projections
        /// beyond the rafter flange. With it they are measured from the column's side faces, so
        /// they include where the rafter sits across the column.
        /// </summary>
        private void getHorizontalOffset(JointFillerData fillerData, RectangularBoltPattern BoltPattern, out double dLeftOffset, out double dRightOffset, bool bOnColumn)
        {
            dLeftOffset = 0.0;
            dRightOffset = 0.0;
            // Width choice 0 uses the entered projections. Otherwise the projections are half the
            // excess of plate width over rafter width: 220 against 200 gives 10 each.
            if (fillerData.nEndPlateWidthChoice == 0)
            {
                dLeftOffset = fillerData.dEndPlateProjLeft;
                dRightOffset = fillerData.dEndPlateProjRight;
            }
            else
            {
                double dTF_secbeam = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_B);
                dLeftOffset = (fillerData.dEndPlateWidth - dTF_secbeam) / 2.0;
                dRightOffset = dLeftOffset;
            }

            if (bOnColumn)
            {
                IBeam mainBeam = m_joint.InputObjects[0] as IBeam;
                IBeam secBeam = m_joint.InputObjects[1] as IBeam;
                double mainProfileB = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROF_B);
                IVector3d vHaunchZ = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
                IVector3d vHaunchX = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
                IVector3d vHaunchY = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
                ICS3d columnCS;
                getPlateDirections(fillerData, mainBeam, secBeam, out columnCS);
                vHaunchZ = columnCS.ZAxis;
                vHaunchX = columnCS.XAxis;
                vHaunchY = columnCS.YAxis;

                double columnOffsetLeft = 0.0;
                try
                {
                    // Intersecting the column solid with a line along the joint Y gives the real
                    // column width, replacing the profile's B.
                    IAstModeler iBodyMainBeam = mainBeam.getAstModeler(eBodyContext.eBodyColumnJointMassive);
                    IAstModeler iBodySecBeam = secBeam.getAstModeler(eBodyContext.eBodyColumnJointMassive);
                    ILine3d line = new DSCGEOMCOMLib.Line3dClass() as ILine3d;
                    line.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin, vHaunchY);
                    IPoint3dArray InterPoints = iBodyMainBeam.intersectWithLine(line);
                    if (InterPoints.Count > 0)
                    {
                        Utils.SortPoints(ref InterPoints, vHaunchY);
                        IPoint3d PtMainInterX = InterPoints[0];
                        mainProfileB = PtMainInterX.DistanceTo(InterPoints[InterPoints.Count - 1]);
                        // The rafter's first intersection point is projected into the column's
                        // face plane. Its distance to the column's first point is the left offset,
                        // made negative when the rafter point lies higher along the joint Y.
                        line.CreateFromVectorAndPoint(secBeam.PhysicalCSMid.Origin, vHaunchY);
                        InterPoints = iBodySecBeam.intersectWithLine(line);
                        if (InterPoints.Count > 0)
                        {
                            Utils.SortPoints(ref InterPoints, vHaunchY);
                            IPoint3d PtSecInterX = InterPoints[0];
                            IPlane planeOfsets = new DSCGEOMCOMLib.planeClass() as IPlane;
                            planeOfsets.CreateFromPointAndNormal(PtMainInterX, vHaunchX);
                            PtSecInterX.Project(planeOfsets, secBeam.PhysicalCSMid.XAxis);
                            planeOfsets.CreateFromPointAndNormal(PtMainInterX, vHaunchZ);
                            PtSecInterX.Project(planeOfsets, vHaunchZ);
                            columnOffsetLeft = PtMainInterX.DistanceTo(PtSecInterX);
                            IPoint3d HighPointCol;
                            Utils.getHighestPt(PtMainInterX, PtSecInterX, vHaunchY, out HighPointCol);
                            if (Utils.Equals(HighPointCol.x, PtSecInterX.x) && Utils.Equals(HighPointCol.y, PtSecInterX.y) && Utils.Equals(HighPointCol.z, PtSecInterX.z))
                                columnOffsetLeft *= -1.0;
                        }
                    }
                }
                catch (Exception)    // If not column but can be a-priori
                {
                    // Used when the solid intersection throws. The two side points are placed at
                    // half the column width and half the rafter width along the joint Y and
                    // projected, and the same sign rule is applied.
                    double mainSecondBeamWidth = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_B);
                    IPoint3d MainBeamBoxPt = mainBeam.PhysicalCSMid.Origin;
                    IVector3d VectTestbox = new DSCGEOMCOMLib.Vector3dClass() as IVector3d; VectTestbox.setFrom(vHaunchY);
                    VectTestbox.Normalize();
                    VectTestbox.Multiply(mainProfileB / 2.0);
                    MainBeamBoxPt.Add(VectTestbox);
                    IPoint3d SecBeamBoxPt = secBeam.PhysicalCSMid.Origin;
                    VectTestbox.Normalize();
                    VectTestbox.Multiply(mainSecondBeamWidth / 2.0);
                    SecBeamBoxPt.Add(VectTestbox);
                    IPlane PlaneProj = new DSCGEOMCOMLib.planeClass() as IPlane;
                    PlaneProj.CreateFromPointAndNormal(MainBeamBoxPt, mainBeam.PhysicalCSMid.ZAxis);
                    SecBeamBoxPt.Project(PlaneProj, secBeam.PhysicalCSMid.XAxis);
                    PlaneProj.CreateFromPointAndNormal(MainBeamBoxPt, mainBeam.PhysicalCSMid.XAxis);
                    SecBeamBoxPt.orthoProject(PlaneProj);
                    columnOffsetLeft = MainBeamBoxPt.DistanceTo(SecBeamBoxPt);
                    IPoint3d HighPointCol;
                    Utils.getHighestPt(MainBeamBoxPt, SecBeamBoxPt, vHaunchY, out HighPointCol);
                    if (Utils.Equals(HighPointCol.x, SecBeamBoxPt.x) && Utils.Equals(HighPointCol.y, SecBeamBoxPt.y) && Utils.Equals(HighPointCol.z, SecBeamBoxPt.z))
                        columnOffsetLeft *= -1.0;
                }
                // The right offset is what remains of the column width: 300 - 50 - 200 = 50. Both
                // sides then subtract the plate projections.
                double columnOffsetRight = mainProfileB - columnOffsetLeft - (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_B);
                dLeftOffset = columnOffsetLeft - dLeftOffset;
                dRightOffset = columnOffsetRight - dRightOffset;          // Not symmetric !!
            }
        }
        /// <summary>
        /// Computes the sloped stiffener's angle to the rafter Z axis. The two stiffener positions
        /// are found along the plate and a corner is offset across the column depth, either slanted
        /// or along the column Z. If fewer than two rafter points are found, the angle stays 0.
        /// </summary>
        private void getSlopedStiffData(JointFillerData fillerData, out double dAngle)
        {
            dAngle = 0.0;
            IBeam mainBeam = m_joint.InputObjects[0] as IBeam;
            IBeam secBeam = m_joint.InputObjects[1] as IBeam;

            ICS3d sCS = null, pCS = null;
            eBeamEnd secBeamEnd1 = default(eBeamEnd), secBeamEnd2 = default(eBeamEnd);
            IVector3d secBeamXaxis = secBeam.PhysicalCSMid.XAxis;
            secBeam.getCutOuterCS(true, mainBeam, ref sCS, ref pCS, ref secBeamEnd1, ref secBeamEnd2, true);
            // When the cut lies at the rafter's start, its X axis is reversed so it points away
            // from the joint.
            if (secBeamEnd1 == eBeamEnd.BeamEnd_START)
                secBeamXaxis.Multiply(-1.0); // Part of the haunch geometry !!!

            IVector3d secBeamSlopedHaunchNormal_Z;
            ICS3d columnCS;
            getPlateDirections(fillerData, mainBeam, secBeam, out columnCS);
            secBeamSlopedHaunchNormal_Z = columnCS.ZAxis;

            IPlane pl1 = new DSCGEOMCOMLib.planeClass() as IPlane;
            pl1.CreateFromPointAndNormal(sCS.Origin, sCS.ZAxis);
            IPoint3dArray InterPoints = new DSCGEOMCOMLib.Point3dArrayClass() as IPoint3dArray;
            // The rafter solid is intersected along its own Z axis. If that throws, two points at
            // plus and minus half the rafter height stand in for the flange faces.
            try
            {
                ILine3d line = new DSCGEOMCOMLib.Line3dClass() as ILine3d;
                line.CreateFromVectorAndPoint(secBeam.PhysicalCSMid.Origin, secBeam.PhysicalCSMid.ZAxis);
                IAstModeler iBodySecBeam = secBeam.getAstModeler(eBodyContext.eBodyJoinColumnApprox);
                InterPoints = iBodySecBeam.intersectWithLine(line);
            }
            catch (Exception)    // Only if not column
            {
                InterPoints = new DSCGEOMCOMLib.Point3dArrayClass() as IPoint3dArray;
                double hsec = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_H);
                IPoint3d origPt = secBeam.PhysicalCSMid.Origin;
                IVector3d translVect = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
                translVect = secBeam.PhysicalCSMid.ZAxis;
                translVect.Normalize();
                translVect.Multiply(hsec / 2.0);
                origPt.Add(translVect);
                InterPoints.Add(origPt);
                origPt = secBeam.PhysicalCSMid.Origin;
                translVect.Normalize();
                translVect.Multiply(-hsec / 2.0);
                origPt.Add(translVect);
                InterPoints.Add(origPt);
            }
            if (InterPoints.Count > 1)
            {
                // The clear height between stiffeners subtracts both thicknesses, then adds back
                // half or a full thickness for justification 1 or 2. For example, 400 + 300 - 10 -
                // 10 = 680 becomes 685 with justification 1 for stiffener 1.
                double mainSecondBeamHeight = m_dSecBeamHeight + m_dHaunchHeight;
                mainSecondBeamHeight -= fillerData.dColumnStiff1Thickness;
                mainSecondBeamHeight -= fillerData.dColumnStiff3Thickness;
                if (fillerData.nJustification1 == 1)
                    mainSecondBeamHeight += fillerData.dColumnStiff1Thickness / 2.0;
                else if (fillerData.nJustification1 == 2)
                    mainSecondBeamHeight += fillerData.dColumnStiff1Thickness;
                if (fillerData.nJustification3 == 1)
                    mainSecondBeamHeight += fillerData.dColumnStiff3Thickness / 2.0;
                else if (fillerData.nJustification3 == 2)
                    mainSecondBeamHeight += fillerData.dColumnStiff3Thickness;

                // The top position is the first rafter point along the joint Z. The bottom
                // position lies the clear height below it. Both are projected onto the plate plane
                // along the rafter axis.
                Utils.SortPoints(ref InterPoints, secBeamSlopedHaunchNormal_Z);
                IPoint3d TopStiffPos = new DSCGEOMCOMLib.Point3dClass() as IPoint3d;
                IPoint3d BottomStiffPos = new DSCGEOMCOMLib.Point3dClass() as IPoint3d;
                TopStiffPos.setFrom(InterPoints[0]);
                BottomStiffPos.setFrom(InterPoints[0]);
                // The two multiplications leave the vector along +Z with length
                // mainSecondBeamHeight. Later uses only take its angle or normalise it.
                secBeamSlopedHaunchNormal_Z.Multiply(-mainSecondBeamHeight);
                BottomStiffPos.Add(secBeamSlopedHaunchNormal_Z);
                secBeamSlopedHaunchNormal_Z.Multiply(-1);
                TopStiffPos.Project(pl1, secBeam.PhysicalCSMid.XAxis);
                BottomStiffPos.Project(pl1, secBeam.PhysicalCSMid.XAxis);
                int topBoltColPl = fillerData.nColumnStiff1Sloped;
                int bottomBoltColPl = fillerData.nColumnStiff3Sloped;
                // A sine below 1e-6 is treated as 1 so the slanted offset stays finite.
                double sina = Math.Sin(secBeamSlopedHaunchNormal_Z.GetAngle(secBeamXaxis));
                if (Math.Abs(sina) < 1e-6)
                    sina = 1.0;
                IPoint3d TopStiffCorner = new DSCGEOMCOMLib.Point3dClass() as IPoint3d;
                IPoint3d BottomStiffCorner = new DSCGEOMCOMLib.Point3dClass() as IPoint3d;
                TopStiffCorner.setFrom(TopStiffPos);
                BottomStiffCorner.setFrom(BottomStiffPos);
                double h1 = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROF_H);
                double tf1 = mainBeam.getProfType().getGeometricalData(eProfCommonData.PROF_TF);
                // Clear column depth between flanges. For example, 300 - 2*15 = 270.
                double dColumnInternalHeight = h1 - 2 * tf1;
                double a = dColumnInternalHeight;
                double b = a;
                // Slope flag 0 moves the corner slanted along -Z by depth / sin: 270 / 0.9 = 300.
                // Otherwise it moves along the column Z by the plain depth.
                if (topBoltColPl == 0)
                {
                    IVector3d TopVect = new DSCGEOMCOMLib.Vector3dClass() as IVector3d; TopVect.setFrom(secBeamSlopedHaunchNormal_Z);
                    a = a * 1.0 / sina;
                    TopVect.Normalize();
                    TopVect.Multiply(-a);
                    TopStiffCorner.Add(TopVect);
                }
                else
                {
                    IVector3d TopVect = new DSCGEOMCOMLib.Vector3dClass() as IVector3d; TopVect.setFrom(mainBeam.PhysicalCSMid.ZAxis);
                    TopVect.Normalize();
                    TopVect.Multiply(a);
                    TopStiffCorner.Add(TopVect);
                }
                if (bottomBoltColPl == 0)
                {
                    IVector3d TopVect = new DSCGEOMCOMLib.Vector3dClass() as IVector3d; TopVect.setFrom(secBeamSlopedHaunchNormal_Z);
                    b = b * 1.0 / sina;
                    TopVect.Normalize();
                    TopVect.Multiply(-b);
                    BottomStiffCorner.Add(TopVect);
                }
                else
                {
                    IVector3d TopVect = new DSCGEOMCOMLib.Vector3dClass() as IVector3d; TopVect.setFrom(mainBeam.PhysicalCSMid.ZAxis);
                    TopVect.Normalize();
                    TopVect.Multiply(b);
                    BottomStiffCorner.Add(TopVect);
                }
                IVector3d dir_bottom_stiff = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
                // Direction 0 runs from the bottom corner to the top position; otherwise from the
                // top corner to the bottom position. The angle to the rafter Z is folded to at
                // most 90 degrees.
                if (fillerData.nSlopedStiffDirection == 0)//SlopedStiffDirection
                    dir_bottom_stiff = TopStiffPos.Subtract(BottomStiffCorner);
                else
                    dir_bottom_stiff = TopStiffCorner.Subtract(BottomStiffPos);
                dAngle = dir_bottom_stiff.GetAngle(secBeam.PhysicalCSMid.ZAxis);
                if (dAngle > Math.PI / 2)
                    dAngle = Math.PI - dAngle;
            }
        }
        /// <summary>
        /// Finds the Morris stiffener's angle and length from the right triangle formed by the
        /// plate length below it and the clear column web width. For example, legs 300 and 200 give
        /// atan(1.5) = 56.3 degrees and a length of 360.6.
        /// </summary>
        private void getMorrisStiffData(JointFillerData fillerData, RectangularBoltPattern BoltPattern, out double dAngle, out double dLength)
        {
            double dLpl = 0.0;
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                dLpl += BoltPattern.IntermedDistRows[i];
            // The vertical leg starts from the plate length minus the distance to the Morris
            // stiffener and the bottom offset. It is then reduced by stiffener 3 in full for
            // justification 0, by half for 1, and not at all for 2.
            dLpl -= m_dDistFromPlTopToMorrisStiff + m_dBottomSecOff;
            if (fillerData.nJustification3 == 0)
                dLpl -= fillerData.dColumnStiff3Thickness;

            else if (fillerData.nJustification3 == 1)
                dLpl -= fillerData.dColumnStiff3Thickness / 2.0;

            //beam column
            IProfType Profile = (m_joint.InputObjects[0] as IBeam).getProfType();

            double a = fillerData.dMorrisClearance;
            // The horizontal leg is the column depth minus both flanges, the Morris thickness and
            // the default flange gap; the clearance is subtracted in the next line.
            double b_width = Profile.getGeometricalData(eProfCommonData.PROF_H) - 2 * Profile.getGeometricalData(eProfCommonData.PROF_TF) - fillerData.dMorrisThickness - (double)Utils.getDefaultDBL("C0_StiffenerFlangeGap");
            // If the width equals the clearance, the division gives infinity and Atan returns pi/2
            // for a positive leg.
            dAngle = Math.Atan(dLpl / (b_width - a));
            dLength = Math.Sqrt(Math.Pow(dLpl, 2) + Math.Pow(b_width - a, 2));
        }
        /// <summary>
        /// Returns the rafter stiffener length. Type 4 uses the entered length. Other types use the
        /// clear rafter depth, raw when not sloped or projected when sloped, halved for
        /// eToAboveBolt and zero for eNotUsed. For example, H 400 and TF 15 give 370, or 185 when
        /// halved.
        /// </summary>
        private void getRafterStiffLength(JointFillerData fillerData, out double dLength)
        {
            dLength = fillerData.dColumnStiff4Length;
            if (fillerData.nColumnStiff4Type != 4)
            {
                if (fillerData.nColumnStiff4Sloped == 0)
                    dLength = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_H) - 2 * (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF);
                else
                    dLength = m_dSecBeamHeight - 2 * m_dSecBeamFlangeThick;
                if (fillerData.nColumnStiff4Type == (int)eStiffenerType.eToAboveBolt)
                    dLength = dLength / 2;
                else if (fillerData.nColumnStiff4Type == (int)eStiffenerType.eNotUsed)
                    dLength = dLength * 0.0;
            }
        }
        private void computeWebDoublerDimensions(JointFillerData fillerData, bool bUsedForChecking, out double dWebDblHeight, out double dWebDblWidth)
        {
            // During checking the entered height and width are returned as stored.
            if (bUsedForChecking)
            {
                dWebDblHeight = fillerData.dWebDoublerHeight;
                dWebDblWidth = fillerData.dWebDoublerWidth;
                return;
            }

            IBeam mainBeam = m_joint.InputObjects[0] as IBeam;
            IProfType pProfileStress = mainBeam.getProfType();

            // Width setting 0 spans the column depth between the root radii, H - 2*R1; otherwise
            // the entered width is used.
            if (fillerData.nWebDoublerWidthSetting == 0)
            {
                dWebDblWidth = pProfileStress.getGeometricalData(eProfCommonData.PROF_H) - 2 * pProfileStress.getGeometricalData(eProfCommonData.PROF_R1);
            }
            else
            {
                dWebDblWidth = fillerData.dWebDoublerWidth;
            }
            if (fillerData.nWebDoublerHeightSetting == 1)
            {
                dWebDblHeight = fillerData.dWebDoublerHeight;
            }
            else
            {
                // The automatic height uses the same stiffener and justification arithmetic as the
                // sloped stiffener height in getSlopedStiffData.
                dWebDblHeight = m_dSecBeamHeight + m_dHaunchHeight;
                dWebDblHeight -= fillerData.dColumnStiff1Thickness;
                dWebDblHeight -= fillerData.dColumnStiff3Thickness;
                if (fillerData.nJustification1 == 1)
                    dWebDblHeight += fillerData.dColumnStiff1Thickness / 2.0;
                else if (fillerData.nJustification1 == 2)
                    dWebDblHeight += fillerData.dColumnStiff1Thickness;
                if (fillerData.nJustification3 == 1)
                    dWebDblHeight += fillerData.dColumnStiff3Thickness / 2.0;
                else if (fillerData.nJustification3 == 2)
                    dWebDblHeight += fillerData.dColumnStiff3Thickness;
            }
        }
        /// <summary>
        /// Returns the lengths of column stiffeners 1 and 3. During checking the stored lengths are
        /// returned unchanged. Otherwise it uses the clear depth minus flange gaps, halves it for
        /// eToAboveBolt, zeroes it for eToLevelWithBolt, and divides by the sine of the
        /// column-rafter angle when sloped. For example, 300 - 2*(15 + 5) = 260, halved to 130,
        /// sloped at sine 0.866 gives 150.1.
        /// </summary>
        private void computeColumnStiffenerLengths(JointFillerData fillerData, bool bUsedForChecking, out double dStiff1Length, out double dStiff3Length)
        {
            dStiff1Length = fillerData.dColumnStiff1Length;
            dStiff3Length = fillerData.dColumnStiff3Length;
            if (!bUsedForChecking)
            {
                double H = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_H);
                double tf = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF);
                double internalGap = (double)Utils.getDefaultDBL("C0_StiffenerFlangeGap");
                // The angle between the column and rafter axes is folded into 0 to 90 degrees
                // before its sine is taken.
                double radAngle = (m_joint.InputObjects[0] as IBeam).PhysicalCSMid.XAxis.GetAngle((m_joint.InputObjects[1] as IBeam).PhysicalCSMid.XAxis);
                if (radAngle > Math.PI / 2)
                    radAngle = Math.PI - radAngle;
                double sina = Math.Sin(radAngle);
                if (!(fillerData.nColumnStiff1Type == (int)eStiffenerType.eNotUsed || fillerData.nColumnStiff1Type == (int)eStiffenerType.eBTypeRafterStiff))
                {
                    dStiff1Length = H - 2 * (tf + internalGap);
                    if (fillerData.nColumnStiff1Type == (int)eStiffenerType.eToAboveBolt)
                        dStiff1Length = dStiff1Length / 2;
                    if (fillerData.nColumnStiff1Type == (int)eStiffenerType.eToLevelWithBolt)
                        dStiff1Length = dStiff1Length * 0.0;
                    if (fillerData.nColumnStiff1Sloped == 1)
                    {
                        dStiff1Length = dStiff1Length / (sina > 1e-6 ? sina : 1.0);
                    }
                }
                if (!(fillerData.nColumnStiff3Type == (int)eStiffenerType.eNotUsed || fillerData.nColumnStiff3Type == (int)eStiffenerType.eBTypeRafterStiff))
                {
                    dStiff3Length = H - 2 * (tf + internalGap);
                    if (fillerData.nColumnStiff3Type == (int)eStiffenerType.eToAboveBolt)
                        dStiff3Length = dStiff3Length / 2;
                    if (fillerData.nColumnStiff3Type == (int)eStiffenerType.eToLevelWithBolt)
                        dStiff3Length = dStiff3Length * 0.0;
                    if (fillerData.nColumnStiff3Sloped == 1)
                    {
                        dStiff3Length = dStiff3Length / (sina > 1e-6 ? sina : 1.0);
                    }
                }
            }
        }
        private double getVerticalDistBtwPlateAndMainBeam(JointFillerData fillerData, RectangularBoltPattern BoltPattern, bool bTopDist)
        {
            // Returns the signed distance from the plate edge to the column edge on one side, as
            // the column distance past the rafter minus the plate's own projection. For example, a
            // column reaching 50 beyond the rafter with a plate projecting 20 gives 30.
            double dProj1 = getVerticalDistBtwPlateAndSecBeam(fillerData, BoltPattern, bTopDist, true);
            IBeam mainBeam = m_joint.InputObjects[0] as IBeam;
            IBeam secBeam = m_joint.InputObjects[1] as IBeam;

            IVector3d mainVect = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            IVector3d secXaxis = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            IVector3d secYaxis = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
            ICS3d columnCS;
            getPlateDirections(fillerData, mainBeam, secBeam, out columnCS);
            mainVect = columnCS.ZAxis;
            secXaxis = columnCS.XAxis;
            secYaxis = columnCS.YAxis;
            // The bottom side measures along the negated joint Z.
            if (!bTopDist)
                mainVect.Multiply(-1.0);
            IPoint3dArray InterPoints = new DSCGEOMCOMLib.Point3dArrayClass() as IPoint3dArray;
            ILine3d line = new DSCGEOMCOMLib.Line3dClass() as ILine3d;
            // The column solid is intersected along the measuring direction. If that throws, the
            // column's start and end points are used instead.
            try
            {
                IAstModeler iBodyMainBeam = mainBeam.getAstModeler(eBodyContext.eBodyColumnJointMassive);
                line.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin, mainVect);
                InterPoints = iBodyMainBeam.intersectWithLine(line);
            }
            catch (Exception)
            {
                InterPoints.Add(mainBeam.StartPoint);
                InterPoints.Add(mainBeam.EndPoint);
            }
            double dProjColumn = 0;
            if (InterPoints.Count > 0)
            {
                Utils.SortPoints(ref InterPoints, mainVect);
                IPoint3d PtMainTopMassive = InterPoints[0];

                IPoint3d PointOnFlange;
                ICS3d sPlateCS = null, pCS = null;
                eBeamEnd Beamend1 = default(eBeamEnd), Beamend2 = default(eBeamEnd);      // Not relevant to search for the cutoff end
                secBeam.getCutOuterCS(true, mainBeam, ref sPlateCS, ref pCS, ref Beamend2, ref Beamend1, true);
                Utils.SortPoints(ref InterPoints, secXaxis);
                // The reference point sits on the rafter side, one plate thickness plus gap away
                // from the rafter cut along the joint X.
                PointOnFlange = sPlateCS.Origin;
                IVector3d vectFl = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
                vectFl.setFrom(secXaxis);
                vectFl.Normalize();
                vectFl.Multiply(fillerData.dEndPlateThickness + fillerData.dConstructionGap);
                PointOnFlange.Add(vectFl);
                try
                {
                    line.CreateFromVectorAndPoint(PointOnFlange, mainVect);
                    IAstModeler iBodySecBeam = secBeam.getAstModeler(eBodyContext.eBodyColumnJointMassive);
                    InterPoints = iBodySecBeam.intersectWithLine(line);
                }
                catch (Exception)
                {
                    // If intersecting the rafter solid throws, the rafter flange faces are
                    // approximated by the points at plus and minus half its height, projected onto
                    // the plate-side plane.
                    InterPoints = new DSCGEOMCOMLib.Point3dArrayClass() as IPoint3dArray;
                    IPlane rPlaneNormalToPlateOnFlCross = new DSCGEOMCOMLib.planeClass() as IPlane;
                    rPlaneNormalToPlateOnFlCross.CreateFromPointAndNormal(PointOnFlange, sPlateCS.ZAxis);
                    IPoint3d origPt = secBeam.PhysicalCSMid.Origin;
                    IVector3d translVect = new DSCGEOMCOMLib.Vector3dClass() as IVector3d;
                    translVect = secBeam.PhysicalCSMid.ZAxis;
                    translVect.Normalize();
                    double h1 = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_H);
                    translVect.Multiply(h1 / 2.0);
                    origPt.Add(translVect);
                    origPt.Project(rPlaneNormalToPlateOnFlCross, secBeam.PhysicalCSMid.XAxis);
                    InterPoints.Add(origPt);
                    origPt = secBeam.PhysicalCSMid.Origin;
                    translVect.Normalize();
                    translVect.Multiply(-h1 / 2.0);
                    origPt.Add(translVect);
                    origPt.Project(rPlaneNormalToPlateOnFlCross, secBeam.PhysicalCSMid.XAxis);
                    InterPoints.Add(origPt);
                }
                if (InterPoints.Count > 0)
                {
                    Utils.SortPoints(ref InterPoints, mainVect);

                    IPoint3d ptIntersection = InterPoints[0];

                    IPlane planeOfsets = new DSCGEOMCOMLib.planeClass() as IPlane;
                    planeOfsets.CreateFromPointAndNormal(PtMainTopMassive, secYaxis);
                    ptIntersection.Project(planeOfsets, secYaxis);
                    planeOfsets.CreateFromPointAndNormal(PtMainTopMassive, secXaxis);
                    ptIntersection.Project(planeOfsets, secXaxis);
                    // After projecting onto the column point's Y and X planes, the remaining
                    // distance runs along the measuring direction. It is negated when the rafter
                    // point is the higher one along that direction.
                    dProjColumn = PtMainTopMassive.DistanceTo(ptIntersection);
                    IPoint3d HighPointCol;
                    Utils.getHighestPt(PtMainTopMassive, ptIntersection, mainVect, out HighPointCol);
                    if (Utils.Equals(HighPointCol.x, ptIntersection.x) && Utils.Equals(HighPointCol.y, ptIntersection.y) && Utils.Equals(HighPointCol.z, ptIntersection.z))
                        dProjColumn *= -1.0;
                }
            }
            // On the top side of a column that ends at the joint, the column distance is replaced
            // by the extension geometry, which depends on the cap plate type and whether the plate
            // is horizontal.
            if (bTopDist && fillerData.nContinuousColumn == 0)
            {
                if (fillerData.nCapPlateType == 0)  // With Cap Plate
                {
                    if (fillerData.nCapPlateHorizontal == 1)
                    {
                        // A horizontal plate with cap type 0 uses the column extension directly.
                        dProjColumn = fillerData.dColumnExtension;
                    }
                    else
                    {
                        IPlane planecapPlate = new DSCGEOMCOMLib.planeClass() as IPlane;
                        planecapPlate.CreateFromPointAndNormal(columnCS.Origin, secBeam.PhysicalCSMid.ZAxis);
                        IVector3d SecZ = secBeam.PhysicalCSMid.ZAxis;
                        SecZ.Normalize();
                        SecZ.Multiply(fillerData.dColumnExtension);
                        IPoint3d capPlatePt = columnCS.Origin;
                        IPoint3d TestPtCap = columnCS.Origin;
                        IVector3d EndPlateVectTest = mainBeam.PhysicalCSMid.ZAxis;
                        EndPlateVectTest.Normalize();
                        EndPlateVectTest.Multiply(fillerData.dEndPlateThickness + fillerData.dConstructionGap);
                        TestPtCap.Add(EndPlateVectTest);
                        TestPtCap.Project(planecapPlate, mainBeam.PhysicalCSMid.XAxis);
                        double dRealExt = capPlatePt.DistanceTo(TestPtCap);
                        // dRealExt is the leg of a right triangle whose hypotenuse is plate
                        // thickness plus gap. For example, hypotenuse 20 and distance 12 give 16,
                        // and an extension of 100 becomes 84. The absolute value keeps the root
                        // defined.
                        dRealExt = Math.Sqrt(Math.Abs((fillerData.dEndPlateThickness + fillerData.dConstructionGap) * (fillerData.dEndPlateThickness + fillerData.dConstructionGap) - dRealExt * dRealExt));
                        dProjColumn = fillerData.dColumnExtension - dRealExt;
                    }
                }
                else // With capingPlate
                {
                    if (fillerData.nCapPlateHorizontal == 1)
                    {
                        // With other cap types and a horizontal plate, the cap plate thickness is
                        // taken off the extension.
                        dProjColumn = fillerData.dColumnExtension - fillerData.dCapPlateThickness;
                    }
                    else
                    {
                        IPlane planecapPlate = new DSCGEOMCOMLib.planeClass() as IPlane;
                        planecapPlate.CreateFromPointAndNormal(columnCS.Origin, mainBeam.PhysicalCSMid.ZAxis);
                        IVector3d SecZ = secBeam.PhysicalCSMid.ZAxis;
                        SecZ.Normalize();
                        SecZ.Multiply(fillerData.dCapPlateThickness);
                        IPoint3d TestPtCap = columnCS.Origin;
                        IVector3d EndPlateVectTest = mainBeam.PhysicalCSMid.ZAxis;
                        EndPlateVectTest.Normalize();
                        EndPlateVectTest.Multiply(fillerData.dEndPlateThickness);
                        TestPtCap.Add(EndPlateVectTest);
                        IPoint3d TestCappingPlatePt = columnCS.Origin;
                        TestCappingPlatePt.Add(EndPlateVectTest);
                        TestCappingPlatePt.Add(SecZ);
                        TestPtCap.Project(planecapPlate, EndPlateVectTest);
                        TestCappingPlatePt.Project(planecapPlate, secBeam.PhysicalCSMid.XAxis);
                        // For the sloped case, the distance between the two projected test points
                        // is taken off the extension.
                        double dRealExt = TestPtCap.DistanceTo(TestCappingPlatePt);
                        dProjColumn = fillerData.dColumnExtension - dRealExt;
                    }
                }
            }
            // The returned value is the column distance minus the plate projection. A negative
            // result means the plate reaches beyond the column on that side.
            dProj1 = dProjColumn - dProj1;
            return dProj1;
        }
        /// <summary>
        /// Builds the joint coordinate system that most geometry helpers use. The origin is the
        /// rafter cut point projected onto the column's cut plane, X points along the reversed
        /// rafter cut normal, Y is perpendicular to both cut normals, and Z completes the set. Each
        /// call recomputes it from the beams.
        /// </summary>
        private void getPlateDirections(JointFillerData fillerData, IBeam column, IBeam rafter, out ICS3d columnCS)
        {
            columnCS = new DSCGEOMCOMLib.CS3dClass() as ICS3d;
            ICS3d rafterCS = new DSCGEOMCOMLib.CS3dClass() as ICS3d;
            ICS3d pCS = null;
            eBeamEnd columnEnd1 = default(eBeamEnd), columnEnd2 = default(eBeamEnd); eBeamEnd Beamend1 = default(eBeamEnd), Beamend2 = default(eBeamEnd);
            // Haunch position eOnBeamAPositive uses the column cut with a false flag. The other
            // position uses true and then negates the column system's Z and Y.
            if (fillerData.nHaunchPosition == (int)eHaunchPosition.eOnBeamAPositive)
            {
                // End 1 -> Meaning the downside one - same geometrical direction as for End -2 !!!
                column.getCutOuterCS(false, rafter, ref columnCS, ref pCS, ref columnEnd2, ref columnEnd1, true);
            }
            else
            {
                // End 2 -> Meaning the upper side part
                column.getCutOuterCS(true, rafter, ref columnCS, ref pCS, ref columnEnd2, ref columnEnd1, true);
                if (eBeamEnd.BeamEnd_START == columnEnd2)
                    columnEnd2 = eBeamEnd.BeamEnd_END;          // Make sure that the end plate is always directed down to the ground because in order to calculate the total lenghts of the haunche to be able to find the projected vertical distance from the end plate to the main profile clippin plane
                else
                    columnEnd2 = eBeamEnd.BeamEnd_START;
                IVector3d vxHaunch = columnCS.ZAxis;
                IVector3d xHaunch = columnCS.YAxis;
                vxHaunch.Multiply(-1.0);
                xHaunch.Multiply(-1.0);
                columnCS.ZAxis = vxHaunch;
                columnCS.YAxis = xHaunch;
            }
            // The rafter's cut system is taken at its end facing the column.
            rafter.getCutOuterCS(true, column, ref rafterCS, ref pCS, ref Beamend1, ref Beamend2, true);
            IVector3d vYTranslation;
            IVector3d vXTranslation;
            IVector3d vXColumn;
            IVector3d vZColumn;
            IVector3d vXRafter;
            IPoint3d PointColumn = columnCS.Origin;
            IPoint3d PointRafter = rafterCS.Origin;
            // The column cut normal and the reversed rafter cut normal define the two face planes
            // used for the projections below.
            vXColumn = columnCS.ZAxis;
            vXRafter = rafterCS.ZAxis;
            vXRafter.Multiply(-1.0);
            IPlane planeRafter = new DSCGEOMCOMLib.planeClass() as IPlane;
            IPlane planeColumn = new DSCGEOMCOMLib.planeClass() as IPlane;
            planeRafter.CreateFromPointAndNormal(PointRafter, vXRafter);
            planeColumn.CreateFromPointAndNormal(PointColumn, vXColumn);
            // Both vectors start as the cross product of the two normals. One stays as the Y axis,
            // and the other is crossed with the column normal to give a direction lying in the
            // column face.
            vYTranslation = vXColumn.CrossProduct(vXRafter);
            vXTranslation = vXColumn.CrossProduct(vXRafter);
            // Z is the rafter normal crossed with Y, so X, Y and Z form a right-handed set once
            // normalised.
            vZColumn = vXRafter.CrossProduct(vXTranslation);
            vYTranslation = vYTranslation.CrossProduct(vXColumn);
            // The rafter point is projected onto the rafter plane and then onto the column plane
            // along Z, so the origin lies on the column face at the rafter.
            PointRafter.Project(planeRafter, vYTranslation);
            PointRafter.Project(planeColumn, vZColumn);
            vXRafter.Normalize();
            vXTranslation.Normalize();
            vZColumn.Normalize();
            columnCS.Origin = PointRafter;
            columnCS.XAxis = vXRafter;
            columnCS.YAxis = vXTranslation;
            columnCS.ZAxis = vZColumn;
        }
        /// <summary>
        /// The top side returns the top projection. The bottom side returns the bottom projection,
        /// or that projection plus the haunch height when bIgnoreHaunch is true: for example, 5 +
        /// 300 = 305.
        /// </summary>
        private double getVerticalDistBtwPlateAndSecBeam(JointFillerData fillerData, RectangularBoltPattern BoltPattern, bool bTopDist, bool bIgnoreHaunch)
        {
            if (bTopDist)
                return fillerData.dEndPlateProjTop;
            if (!bIgnoreHaunch)
                return fillerData.dEndPlateProjBottom;
            return fillerData.dEndPlateProjBottom + m_dHaunchHeight;
        }
        /// <summary>
        /// Returns the rafter height measured along the column, which is the profile height divided
        /// by the sine of the column-rafter angle. As a side effect it stores the flange thickness
        /// scaled the same way. For example, H 400 at sine 0.985 gives 406.2. Both inputs must be
        /// IStraightBeam, because the as-casts yield null otherwise.
        /// </summary>
        private double getSecBeamHeightAtShortening()
        {
            IStraightBeam mainBeam = m_joint.InputObjects[0] as IStraightBeam;
            IStraightBeam secBeam = m_joint.InputObjects[1] as IStraightBeam;
            double h2 = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_H);
            m_dSecBeamFlangeThick = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_TF);
            h2 = secBeam.getProfType().getGeometricalData(eProfCommonData.PROF_H);
            double sina = Math.Sin(mainBeam.PhysicalCSMid.XAxis.GetAngle(secBeam.PhysicalCSMid.XAxis));
            // A sine of 1e-6 or less leaves both values unscaled rather than dividing by a
            // near-zero value.
            if (sina > 1e-6)
            {
                h2 = h2 / sina;
                m_dSecBeamFlangeThick = m_dSecBeamFlangeThick / sina;
            }
            return h2;
        }
        /// <summary>
        /// Works out which bolt gaps hold a stiffener on the column (indexCol, with offset,
        /// thickness and weld in stiffenerDataCol) and which gaps need end-plate checks (indexEp).
        /// Each item is located by adding gaps from the plate top until a target distance is
        /// passed. When two items fall in the same gap, the one with the smaller offset is kept. It
        /// also sets m_dDistFromPlTopToMorrisStiff and the Morris and intermediate indexes.
        /// </summary>
        private void getStiffenerIndexes(JointFillerData fillerData, RectangularBoltPattern BoltPattern,
            out System.Collections.ArrayList indexCol, out double[,] stiffenerDataCol,
            out System.Collections.ArrayList indexEp, out int nMorrisStiffIndex, out int nIntermStiffIndex)
        {
            nMorrisStiffIndex = -1;
            nIntermStiffIndex = -1;
            double proj1 = getVerticalDistBtwPlateAndMainBeam(fillerData, BoltPattern, true);
            double proj2 = getVerticalDistBtwPlateAndMainBeam(fillerData, BoltPattern, false);
            indexCol = new System.Collections.ArrayList();
            indexEp = new System.Collections.ArrayList();
            // One row per gap, nv + 1 rows. Column 0 is the offset within the gap, column 1 the
            // thickness and column 2 the weld size.
            stiffenerDataCol = new double[BoltPattern.nv + 1, 3];
            // Any cap plate type other than 0 adds a cap plate stiffener here.
            if (fillerData.nCapPlateType != 0)
            {
                if (proj1 > 0)
                {
                    // A cap plate above the plate top goes in gap 0 with a negative offset. For
                    // example, proj1 30 and thickness 10 give -35.
                    stiffenerDataCol[0, 0] = -proj1 - fillerData.dCapPlateThickness / 2.0;
                    stiffenerDataCol[0, 1] = fillerData.dCapPlateThickness;
                    stiffenerDataCol[0, 2] = fillerData.dWeldCapPlateFlange;
                    indexCol.Add(0);
                }
                else
                {
                    // Otherwise the gap containing the distance -proj1 from the plate top is
                    // found, and gap 0 is used when it falls within the first gap.
                    int nFirstBolt = 0;
                    double tracker = BoltPattern.IntermedDistRows[0];
                    if (tracker < -proj1)
                    {
                        for (int i = 1; i < BoltPattern.IntermedDistRows.Length; i++)
                        {
                            tracker += BoltPattern.IntermedDistRows[i];
                            if (tracker > -proj1)
                            {
                                nFirstBolt = i;
                                break;
                            }
                        }
                    }
                    if (!indexCol.Contains(nFirstBolt))
                    {
                        stiffenerDataCol[nFirstBolt, 0] = -proj1 - fillerData.dCapPlateThickness / 2.0;
                        stiffenerDataCol[nFirstBolt, 1] = fillerData.dCapPlateThickness;
                        stiffenerDataCol[nFirstBolt, 2] = fillerData.dWeldCapPlateFlange;
                        indexCol.Add(nFirstBolt);
                    }
                }
            }
            if (fillerData.nColumnStiff1Type != (int)eStiffenerType.eNotUsed) // Top
            {
                double d1proj = 0.0;
                // A negative top offset means the rafter flange lies above the plate top, so
                // stiffener 1 goes in gap 0. Its offset is the top offset plus half its thickness,
                // less half or a full thickness for justification 1 or 2. For example, -5 + 5 = 0,
                // or -10 with justification 2.
                if (m_dTopSecOff < 0)
                {
                    d1proj = m_dTopSecOff + fillerData.dColumnStiff1Thickness / 2.0;
                    switch (fillerData.nJustification1)
                    {
                        case 1:
                            d1proj -= fillerData.dColumnStiff1Thickness / 2.0;
                            break;
                        case 2:
                            d1proj -= 1.0 * fillerData.dColumnStiff1Thickness;
                            break;
                    }
                    if (!indexCol.Contains(0))
                    {
                        stiffenerDataCol[0, 0] = d1proj;
                        stiffenerDataCol[0, 1] = fillerData.dColumnStiff1Thickness;
                        stiffenerDataCol[0, 2] = fillerData.dWeldStiffFlange;
                        indexCol.Add(0);
                    }
                    else
                    {
                        // An existing entry in gap 0 is replaced when its offset, or that offset's
                        // magnitude, exceeds the new one.
                        if (stiffenerDataCol[0, 0] > d1proj || Math.Abs(stiffenerDataCol[0, 0]) > d1proj)
                        {
                            stiffenerDataCol[0, 0] = d1proj;
                            stiffenerDataCol[0, 1] = fillerData.dColumnStiff1Thickness;
                            stiffenerDataCol[0, 2] = fillerData.dWeldStiffFlange;
                        }
                    }
                }
                else
                {
                    // With a non-negative offset, TableVal ends as the distance to the row above
                    // the target. For example, gaps 40 and 80 with an offset of 60 give gap 1 and
                    // 60 - 40 + 5 = 25.
                    int nFirstBolt = 0;
                    double TableVal = BoltPattern.IntermedDistRows[0];
                    if (TableVal < m_dTopSecOff)
                    {
                        for (int j = 1; j < BoltPattern.IntermedDistRows.Length; j++)
                        {
                            TableVal += BoltPattern.IntermedDistRows[j];
                            if (TableVal > m_dTopSecOff)
                            {
                                TableVal -= BoltPattern.IntermedDistRows[j];
                                nFirstBolt = j;
                                break;
                            }
                        }
                    }
                    d1proj = m_dTopSecOff - TableVal + fillerData.dColumnStiff1Thickness / 2.0; // Check with respect to the haunch
                    switch (fillerData.nJustification1)
                    {
                        case 1:
                            d1proj -= fillerData.dColumnStiff1Thickness / 2.0;
                            break;
                        case 2:
                            d1proj -= 1.0 * fillerData.dColumnStiff1Thickness;
                            break;
                    }
                    if (!indexCol.Contains(nFirstBolt))
                    {
                        stiffenerDataCol[nFirstBolt, 0] = d1proj;
                        stiffenerDataCol[nFirstBolt, 1] = fillerData.dColumnStiff1Thickness;
                        stiffenerDataCol[nFirstBolt, 2] = fillerData.dWeldStiffFlange;
                        indexCol.Add(nFirstBolt);
                    }
                    else
                    {
                        if (stiffenerDataCol[nFirstBolt, 0] > d1proj)
                        {
                            stiffenerDataCol[nFirstBolt, 0] = d1proj;
                            stiffenerDataCol[nFirstBolt, 1] = fillerData.dColumnStiff1Thickness;
                            stiffenerDataCol[nFirstBolt, 2] = fillerData.dWeldStiffFlange;
                        }
                    }
                }
            }
            // The middle stiffener is placed only with stiffening type 0; the other stiffening
            // types take its place.
            if (fillerData.nColumnStiff2Type != (int)eStiffenerType.eNotUsed && fillerData.nColumnStiffeningType == 0) // Web Plates take priority
            {
                int nSecondBolt = 0;
                // The target is the rafter's bottom flange level less the stiffener thickness.
                // Justification then adds half or a full thickness, the opposite sign from
                // stiffener 1.
                double d2proj = m_dSecBeamHeight + m_dTopSecOff - fillerData.dColumnStiff2Thickness;
                double TableVal = BoltPattern.IntermedDistRows[0];
                if (TableVal < d2proj)
                {
                    for (int j = 1; j < BoltPattern.IntermedDistRows.Length; j++)
                    {
                        TableVal += BoltPattern.IntermedDistRows[j];
                        if (TableVal > d2proj)
                        {
                            TableVal -= BoltPattern.IntermedDistRows[j];
                            nSecondBolt = j;
                            break;
                        }
                    }
                }

                d2proj = d2proj - TableVal + fillerData.dColumnStiff2Thickness / 2.0;
                switch (fillerData.nJustification2)
                {
                    case 1:
                        d2proj += fillerData.dColumnStiff2Thickness / 2.0;
                        break;
                    case 2:
                        d2proj += 1.0 * fillerData.dColumnStiff2Thickness;
                        break;
                }
                if (!indexCol.Contains(nSecondBolt))
                {
                    stiffenerDataCol[nSecondBolt, 0] = d2proj;
                    stiffenerDataCol[nSecondBolt, 1] = fillerData.dColumnStiff2Thickness;
                    stiffenerDataCol[nSecondBolt, 2] = fillerData.dWeldStiffFlange;
                    indexCol.Add(nSecondBolt);
                }
                else
                {
                    if (stiffenerDataCol[nSecondBolt, 0] > d2proj)
                    {
                        stiffenerDataCol[nSecondBolt, 0] = d2proj;
                        stiffenerDataCol[nSecondBolt, 1] = fillerData.dColumnStiff2Thickness;
                        stiffenerDataCol[nSecondBolt, 2] = fillerData.dWeldStiffFlange;
                    }
                }
            }
            if (fillerData.nColumnStiff3Type != 0)   // Bottom
            {
                int nBottomBolt = 0;

                // Stiffener 3 is placed the same way, with the haunch height added so it lines up
                // with the haunch's lower flange.
                double d3proj = m_dSecBeamHeight + m_dTopSecOff + m_dHaunchHeight - fillerData.dColumnStiff3Thickness;
                double TableVal = BoltPattern.IntermedDistRows[0];
                if (TableVal < d3proj)
                {
                    for (int j = 1; j < BoltPattern.IntermedDistRows.Length; j++)
                    {
                        TableVal += BoltPattern.IntermedDistRows[j];
                        if (TableVal > d3proj)
                        {
                            TableVal -= BoltPattern.IntermedDistRows[j];
                            nBottomBolt = j;
                            break;
                        }
                    }
                }

                d3proj = d3proj - TableVal + fillerData.dColumnStiff3Thickness / 2.0;
                switch (fillerData.nJustification3)
                {
                    case 1:
                        d3proj += fillerData.dColumnStiff3Thickness / 2.0;
                        break;
                    case 2:
                        d3proj += 1.0 * fillerData.dColumnStiff3Thickness;
                        break;
                }
                if (!indexCol.Contains(nBottomBolt))
                {
                    stiffenerDataCol[nBottomBolt, 0] = d3proj;
                    stiffenerDataCol[nBottomBolt, 1] = fillerData.dColumnStiff3Thickness;
                    stiffenerDataCol[nBottomBolt, 2] = fillerData.dWeldStiffFlange;
                    indexCol.Add(nBottomBolt);
                }
                else
                {
                    if (stiffenerDataCol[nBottomBolt, 0] > d3proj)
                    {
                        stiffenerDataCol[nBottomBolt, 0] = d3proj;
                        stiffenerDataCol[nBottomBolt, 1] = fillerData.dColumnStiff3Thickness;
                        stiffenerDataCol[nBottomBolt, 2] = fillerData.dWeldStiffFlange;
                    }
                }
            }
            if (fillerData.nS2Present == 1)
            {
                int nSecondBolt = 0;
                // The S2 stiffener is measured from the rafter top, so the top offset is added to
                // its distance.
                double d4proj = fillerData.dS2TopDistance + m_dTopSecOff;
                double TableVal = BoltPattern.IntermedDistRows[0];
                if (TableVal < d4proj)
                {
                    for (int j = 1; j < BoltPattern.IntermedDistRows.Length; j++)
                    {
                        TableVal += BoltPattern.IntermedDistRows[j];
                        if (TableVal > d4proj)
                        {
                            TableVal -= BoltPattern.IntermedDistRows[j];
                            nSecondBolt = j;
                            break;
                        }
                    }
                }
                // S2 goes into the column list unless it sits only on beam B, and into the
                // end-plate list unless it sits only on beam A. nIntermStiffIndex is set only for
                // the column case.
                if (fillerData.nS2Side != (int)eSideType.OnBeamB)
                {
                    if (!indexCol.Contains(nSecondBolt))
                    {
                        stiffenerDataCol[nSecondBolt, 0] = d4proj - TableVal + fillerData.dS2Thickness / 2.0;
                        stiffenerDataCol[nSecondBolt, 1] = fillerData.dS2Thickness;
                        stiffenerDataCol[nSecondBolt, 2] = fillerData.dWeldStiffFlange;
                        indexCol.Add(nSecondBolt);
                    }
                    else
                    {
                        if (stiffenerDataCol[nSecondBolt, 0] > d4proj - TableVal + fillerData.dS2Thickness / 2.0)
                        {
                            stiffenerDataCol[nSecondBolt, 0] = d4proj - TableVal + fillerData.dS2Thickness / 2.0;
                            stiffenerDataCol[nSecondBolt, 1] = fillerData.dS2Thickness;
                            stiffenerDataCol[nSecondBolt, 2] = fillerData.dWeldStiffFlange;
                        }
                    }
                    nIntermStiffIndex = nSecondBolt;
                }
                if (fillerData.nS2Side != (int)eSideType.OnBeamA)
                {
                    indexEp.Add(nSecondBolt);
                }
            }
            // Taking place on the columnside - since the bounderies referes that way
            m_dDistFromPlTopToMorrisStiff = 0.0;
            // Stiffening type 1 places the Morris stiffener. The rule depends on whether there are
            // bolt rows above the rafter flange and on nMorrisStartFrom.
            if (fillerData.nColumnStiffeningType == 1)
            {
                int nNumberOfBoltsTop = getNumberOfOuterBolts(BoltPattern, true, false);
                int nNumberOfBoltsBottom = getNumberOfOuterBolts(BoltPattern, false, false);
                int nMorrisIndex = 0;
                if (nNumberOfBoltsTop == 0)
                {
                    // Without top outer rows, the requested start index is capped at nv minus the
                    // bottom outer rows, and the stiffener sits mid-gap.
                    if (fillerData.nMorrisStartFrom > BoltPattern.nv - nNumberOfBoltsBottom)
                        nMorrisIndex = BoltPattern.nv - nNumberOfBoltsBottom;
                    else
                        nMorrisIndex = fillerData.nMorrisStartFrom;
                    if (!indexCol.Contains(nMorrisIndex))
                    {
                        stiffenerDataCol[nMorrisIndex, 0] = BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0;
                        stiffenerDataCol[nMorrisIndex, 1] = fillerData.dMorrisThickness;
                        stiffenerDataCol[nMorrisIndex, 2] = fillerData.dWeldStiffFlange;
                        indexCol.Add(nMorrisIndex);
                    }
                    else
                    {
                        if (stiffenerDataCol[nMorrisIndex, 0] > BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0)
                        {
                            stiffenerDataCol[nMorrisIndex, 0] = BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0;
                            stiffenerDataCol[nMorrisIndex, 1] = fillerData.dMorrisThickness;
                            stiffenerDataCol[nMorrisIndex, 2] = fillerData.dWeldStiffFlange;
                        }
                    }
                    for (int i = 0; i < nMorrisIndex; i++)
                        m_dDistFromPlTopToMorrisStiff += BoltPattern.IntermedDistRows[i];
                    m_dDistFromPlTopToMorrisStiff += BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0;
                    nMorrisStiffIndex = nMorrisIndex;
                }
                else
                {
                    // Start value 0 with top outer rows puts the stiffener at the rafter top
                    // flange. This happens only when the top offset is positive; otherwise nothing
                    // is placed and nMorrisStiffIndex stays -1.
                    if (fillerData.nMorrisStartFrom == 0)
                    {
                        // To put it on the beam which is next to it
                        if (m_dTopSecOff > 0)
                        {
                            double TableVal = BoltPattern.IntermedDistRows[0];
                            double d5proj = TableVal;
                            if (TableVal < m_dTopSecOff)
                            {
                                for (int i = 1; i < BoltPattern.IntermedDistRows.Length; i++)
                                {
                                    TableVal += BoltPattern.IntermedDistRows[i];
                                    if (TableVal > m_dTopSecOff)
                                    {
                                        TableVal -= BoltPattern.IntermedDistRows[i];
                                        d5proj = BoltPattern.IntermedDistRows[i];
                                        nMorrisIndex = i;
                                        break;
                                    }
                                }
                            }
                            if (!indexCol.Contains(nMorrisIndex))
                            {
                                // The offset is measured from the gap's lower row. For example,
                                // gaps 40 and 80 with an offset of 60 give 80 - (60 - 40) = 60.
                                stiffenerDataCol[nMorrisIndex, 0] = d5proj - (m_dTopSecOff - TableVal);
                                stiffenerDataCol[nMorrisIndex, 1] = fillerData.dMorrisThickness;
                                stiffenerDataCol[nMorrisIndex, 2] = fillerData.dWeldStiffFlange;
                                indexCol.Add(nMorrisIndex);
                            }
                            else
                            {
                                if (stiffenerDataCol[nMorrisIndex, 0] > d5proj - (m_dTopSecOff - TableVal) ||
                                    (nMorrisIndex == 0 && Math.Abs(stiffenerDataCol[nMorrisIndex, 0]) > d5proj - (m_dTopSecOff - TableVal)))
                                {
                                    stiffenerDataCol[nMorrisIndex, 0] = d5proj - (m_dTopSecOff - TableVal);
                                    stiffenerDataCol[nMorrisIndex, 1] = fillerData.dMorrisThickness;
                                    stiffenerDataCol[nMorrisIndex, 2] = fillerData.dWeldStiffFlange;
                                }
                            }
                            for (int i = 0; i < nMorrisIndex; i++)
                                m_dDistFromPlTopToMorrisStiff += BoltPattern.IntermedDistRows[i];
                            m_dDistFromPlTopToMorrisStiff += BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0;
                            nMorrisStiffIndex = nMorrisIndex;
                        }
                    }
                    else
                    {
                        int nIndexBottomLimit = 1; // since 0 cannot be selected for a morris stiffener neither at the EC3Joints !!!
                        // The start index is clamped between the first gap whose midpoint passes
                        // the top offset and nv minus all outer rows. For example, start 0 with a
                        // lower limit of 2 gives 2.
                        int nIndexUpperLimit = BoltPattern.nv - nNumberOfBoltsBottom - nNumberOfBoltsTop;

                        double TableVal = BoltPattern.IntermedDistRows[0];
                        if (TableVal < m_dTopSecOff)
                        {
                            for (int i = 1; i < BoltPattern.IntermedDistRows.Length; i++)
                            {
                                // The search advances by half a gap, tests, then adds the other
                                // half, so it stops on the first gap whose midpoint lies beyond
                                // the top offset.
                                TableVal += BoltPattern.IntermedDistRows[i] / 2.0;
                                if (TableVal > m_dTopSecOff)
                                {
                                    nIndexBottomLimit = i;
                                    break;
                                }
                                TableVal += BoltPattern.IntermedDistRows[i] / 2.0;
                            }
                        }
                        if (fillerData.nMorrisStartFrom < nIndexBottomLimit)
                        {
                            nMorrisIndex = nIndexBottomLimit;
                        }
                        else if (fillerData.nMorrisStartFrom > nIndexUpperLimit)
                        {
                            nMorrisIndex = nIndexUpperLimit;
                        }
                        else
                        {
                            nMorrisIndex = fillerData.nMorrisStartFrom;
                        }
                        if (!indexCol.Contains(nMorrisIndex))
                        {
                            stiffenerDataCol[nMorrisIndex, 0] = BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0;
                            stiffenerDataCol[nMorrisIndex, 1] = fillerData.dMorrisThickness;
                            stiffenerDataCol[nMorrisIndex, 2] = fillerData.dWeldStiffFlange;
                            indexCol.Add(nMorrisIndex);
                        }
                        else
                        {
                            if (stiffenerDataCol[nMorrisIndex, 0] > BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0)
                            {
                                stiffenerDataCol[nMorrisIndex, 0] = BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0;
                                stiffenerDataCol[nMorrisIndex, 1] = fillerData.dMorrisThickness;
                                stiffenerDataCol[nMorrisIndex, 2] = fillerData.dWeldStiffFlange;
                            }
                        }
                        // The distance to the stiffener centre is the sum of the gaps above its
                        // gap plus half its gap; the next step adds half the Morris thickness.
                        for (int i = 0; i < nMorrisIndex; i++)
                            m_dDistFromPlTopToMorrisStiff += BoltPattern.IntermedDistRows[i];
                        m_dDistFromPlTopToMorrisStiff += BoltPattern.IntermedDistRows[nMorrisIndex] / 2.0;
                        nMorrisStiffIndex = nMorrisIndex;
                    }
                }
                m_dDistFromPlTopToMorrisStiff += fillerData.dMorrisThickness / 2.0;
                // Ribs fill nRibNumber consecutive gaps from nRibStartFrom at mid-gap, but only
                // where no stiffener is recorded yet. The start index plus the count must stay
                // within nv, or the array access throws.
                if (fillerData.nCreateRib == 1)
                {
                    if (!indexCol.Contains(fillerData.nRibStartFrom))
                    {
                        stiffenerDataCol[fillerData.nRibStartFrom, 0] = BoltPattern.IntermedDistRows[fillerData.nRibStartFrom] / 2.0;
                        stiffenerDataCol[fillerData.nRibStartFrom, 1] = fillerData.dRibThickness;
                        stiffenerDataCol[fillerData.nRibStartFrom, 2] = fillerData.dWeldStiffFlange;
                        indexCol.Add(fillerData.nRibStartFrom);
                    }
                    for (int i = 1; i < fillerData.nRibNumber; i++)
                    {
                        if (!indexCol.Contains(fillerData.nRibStartFrom + i))
                        {
                            stiffenerDataCol[fillerData.nRibStartFrom + i, 0] = BoltPattern.IntermedDistRows[fillerData.nRibStartFrom + i] / 2.0;
                            stiffenerDataCol[fillerData.nRibStartFrom + i, 1] = fillerData.dRibThickness;
                            stiffenerDataCol[fillerData.nRibStartFrom + i, 2] = fillerData.dWeldStiffFlange;
                            indexCol.Add(fillerData.nRibStartFrom + i);
                        }
                    }
                }
            }
            // The end plate gets gap 0 when the rafter top lies above the plate top, otherwise the
            // gap containing the top offset.
            if (m_dTopSecOff < 0)
            {
                if (!indexEp.Contains(0))
                    indexEp.Add(0);
            }
            else
            {
                int nFirstBolt = 0;
                double TableVal = BoltPattern.IntermedDistRows[0];
                if (TableVal < m_dTopSecOff)
                {
                    for (int i = 1; i < BoltPattern.IntermedDistRows.Length; i++)
                    {
                        TableVal += BoltPattern.IntermedDistRows[i];
                        if (TableVal > m_dTopSecOff)
                        {
                            nFirstBolt = i;
                            break;
                        }
                    }
                }
                if (!indexEp.Contains(nFirstBolt))
                    indexEp.Add(nFirstBolt);
            }

            int nSecondIndex = 0;
            // The second end-plate index is the gap containing the inner face of the rafter's
            // bottom flange: projected height plus top offset minus flange thickness.
            double d6proj = m_dSecBeamHeight + m_dTopSecOff - m_dSecBeamFlangeThick;
            double TableVal2 = BoltPattern.IntermedDistRows[0];
            if (TableVal2 < d6proj)
            {
                for (int j = 1; j < BoltPattern.IntermedDistRows.Length; j++)
                {
                    TableVal2 += BoltPattern.IntermedDistRows[j];
                    if (TableVal2 > d6proj)
                    {
                        nSecondIndex = j;
                        break;
                    }
                }
            }
            if (!indexEp.Contains(nSecondIndex))
                indexEp.Add(nSecondIndex);

            // Both lists come back in ascending gap order.
            indexEp.Sort(); indexCol.Sort();    // Usefull for a one time verification
        }
        /// <summary>
        /// Copies every joint parameter the check needs into fillerData, each with a default used
        /// when the parameter is absent. Several defaults come from the profiles, rounded to 5 or
        /// 10. The plate thickness default, for example, is the column flange rounded up to 5 with
        /// 15 as the minimum.
        /// </summary>
        private void readFillerData(ref JointFillerData fillerData)
        {
            // Beams
            // from EndPlate tab page
            fillerData.dEndPlateThickness = (double)Utils.getJointParameter(m_joint, "EndPlateThickness", Math.Max(Utils.roundValueUp((m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF), 5), 15));
            // Each value is read through Utils.getJointParameter and cast to the struct field's
            // type.
            fillerData.dConstructionGap = (double)Utils.getJointParameter(m_joint, "ConstructionGap", (double)0);
            fillerData.nEndPlateLengthChoice = (int)Utils.getJointParameter(m_joint, "EndPlateLengthChoice", (int)0);
            fillerData.dEndPlateLength = (double)Utils.getJointParameter(m_joint, "EndPlateLength", (double)100);
            fillerData.dEndPlateProjTop = (double)Utils.getJointParameter(m_joint, "EndPlateProjTop", (double)(-5));
            fillerData.dEndPlateProjBottom = (double)Utils.getJointParameter(m_joint, "EndPlateProjBottom", (double)5);
            fillerData.nEndPlateWidthChoice = (int)Utils.getJointParameter(m_joint, "EndPlateWidthChoice", (int)1);
            fillerData.dEndPlateWidth = (double)Utils.getJointParameter(m_joint, "EndPlateWidth", (double)(m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_B));
            fillerData.dEndPlateProjLeft = (double)Utils.getJointParameter(m_joint, "EndPlateProjLeft", (double)5);
            fillerData.dEndPlateProjRight = (double)Utils.getJointParameter(m_joint, "EndPlateProjRight", (double)5);
            // These four values are then replaced by calculateEndPlateDimensions, which reads the
            // parameters again itself. The left and right projections keep the values read above.
            calculateEndPlateDimensions(out fillerData.dEndPlateLength, out fillerData.dEndPlateWidth, out fillerData.dEndPlateProjTop, out fillerData.dEndPlateProjBottom);

            // From Bolts tab page
            fillerData.dBoltsDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", (double)Utils.getJointParameter(m_joint, "BoltDiameter", (double)16.0));
            fillerData.dHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");        // +2 mm on the bolt diameter
            // Bolt type and grade default to the host's standard settings when the joint does not
            // define them.
            fillerData.sBoltsType = (string)Utils.getJointParameter(m_joint, "BoltsType", Utils.getDefaultSTR("C401_Norm"));
            fillerData.sBoltsGrade = (string)Utils.getJointParameter(m_joint, "BoltsGrade", Utils.getDefaultSTR("C401_Material"));
            fillerData.nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", (int)1);
            fillerData.dBoltsHorDistance = (double)Utils.getJointParameter(m_joint, "BoltsHorDistance", (double)60);
            fillerData.nBoltsNumberPerSide = (int)Utils.getJointParameter(m_joint, "BoltsNumberPerSide", (int)1);
            fillerData.dBoltsIntermDistance = (double)Utils.getJointParameter(m_joint, "BoltsIntermDistance", (double)30);
            fillerData.nBoltsDistanceToPreviousBolt = (int)Utils.getJointParameter(m_joint, "BoltsDistanceToPreviousBolt", (int)1);
            // With bolts on the gauge line, the horizontal distance is replaced by the column's
            // gauge distance.
            if (fillerData.nBoltsOnGaugeLine == 1)
            {
                Utils.GetGaugeLinesDist(m_joint.InputObjects[0] as IBeam, out fillerData.dBoltsHorDistance, false);
            }

            double profileH = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_H);

            double maxDistAtBoltRows = profileH;
            double minDistAtBoltRows = profileH;

            double tf = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF);
            double tw = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TW);

            // Spacing defaults come from the rafter height: a quarter for the first group distance
            // and half for line spacing, both rounded up to 5. For example, H 400 gives 100 and
            // 200.
            maxDistAtBoltRows *= 0.25;
            minDistAtBoltRows *= 0.5;

            maxDistAtBoltRows = Utils.roundValueUp(maxDistAtBoltRows, 5);
            minDistAtBoltRows = Utils.roundValueUp(minDistAtBoltRows, 5);
            tf = Utils.roundValueUp(tf, 5);
            // The rafter web thickness rounded up, for example 13.5 to 15, becomes the default
            // thickness for stiffeners and ribs below.
            tw = Utils.roundValueUp(tw, 5);

            fillerData.dBoltsGroup1Distance = (double)Utils.getJointParameter(m_joint, "BoltsGroup1Distance", (double)maxDistAtBoltRows);
            fillerData.dBoltsGroup1LinesDist = (double)Utils.getJointParameter(m_joint, "BoltsGroup1LinesDist", (double)minDistAtBoltRows);
            fillerData.nBoltsGroup1LinesNumber = (int)Utils.getJointParameter(m_joint, "BoltsGroup1LinesNumber", (int)2);
            fillerData.dBoltsGroup2Distance = (double)Utils.getJointParameter(m_joint, "BoltsGroup2Distance", (double)minDistAtBoltRows);
            fillerData.dBoltsGroup2LinesDist = (double)Utils.getJointParameter(m_joint, "BoltsGroup2LinesDist", (double)minDistAtBoltRows);
            fillerData.nBoltsGroup2LinesNumber = (int)Utils.getJointParameter(m_joint, "BoltsGroup2LinesNumber", (int)2);
            // Groups 3 and 4 default to zero lines, so only groups 1 and 2 contribute rows unless
            // the joint sets them.
            fillerData.dBoltsGroup3Distance = (double)Utils.getJointParameter(m_joint, "BoltsGroup3Distance", (double)50);
            fillerData.dBoltsGroup3LinesDist = (double)Utils.getJointParameter(m_joint, "BoltsGroup3LinesDist", (double)100);
            fillerData.nBoltsGroup3LinesNumber = (int)Utils.getJointParameter(m_joint, "BoltsGroup3LinesNumber", (int)0);
            fillerData.dBoltsGroup4Distance = (double)Utils.getJointParameter(m_joint, "BoltsGroup4Distance", (double)50);
            fillerData.dBoltsGroup4LinesDist = (double)Utils.getJointParameter(m_joint, "BoltsGroup4LinesDist", (double)100);
            fillerData.nBoltsGroup4LinesNumber = (int)Utils.getJointParameter(m_joint, "BoltsGroup4LinesNumber", (int)0);
            fillerData.nBoltsGroup1Reinforcement = (int)Utils.getJointParameter(m_joint, "BoltsGroup1Reinforcement", (int)0);
            fillerData.nBoltsGroup2Reinforcement = (int)Utils.getJointParameter(m_joint, "BoltsGroup2Reinforcement", (int)0);
            fillerData.nBoltsGroup3Reinforcement = (int)Utils.getJointParameter(m_joint, "BoltsGroup3Reinforcement", (int)0);
            fillerData.nBoltsGroup4Reinforcement = (int)Utils.getJointParameter(m_joint, "BoltsGroup4Reinforcement", (int)0);
            fillerData.dBoltsReinforcementPlateThickness = (double)Utils.getJointParameter(m_joint, "BoltsReinforcementPlateThickness", (double)5);

            // Haunch tab page
            fillerData.nHaunchType = (int)Utils.getJointParameter(m_joint, "HaunchType", (int)1);
            fillerData.nHaunchPosition = (int)Utils.getJointParameter(m_joint, "HaunchPosition", (int)0);
            fillerData.nHaunchLengthSettings = (int)Utils.getJointParameter(m_joint, "HaunchLengthSettings", (int)0);
            fillerData.nHaunchHeightSettings = (int)Utils.getJointParameter(m_joint, "HaunchHeightSettings", (int)2);
            // Haunch length and height default to six and two times the line spacing. For example,
            // 200 gives 1200 and 400.
            fillerData.dHaunchLength = (double)Utils.getJointParameter(m_joint, "HaunchLength", (double)(minDistAtBoltRows * 6.0));
            fillerData.dHaunchHeight = (double)Utils.getJointParameter(m_joint, "HaunchHeight", (double)(minDistAtBoltRows * 2.0));
            fillerData.sHaunchClass = (string)Utils.getJointParameter(m_joint, "HaunchClass", "HEA nach DIN");
            fillerData.sHaunchSection = (string)Utils.getJointParameter(m_joint, "HaunchSection", "HEA100");

            double ReverseHaunchWeb = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TW);
            double ReverseHaunchFlange = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF);
            double ReverseHaunchB = (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_B);

            ReverseHaunchWeb = Utils.roundValueUp(ReverseHaunchWeb, 5);
            ReverseHaunchFlange = Utils.roundValueUp(ReverseHaunchFlange, 5);
            // Plate haunch defaults follow the rafter: web and flange rounded up to 5 and width
            // rounded down to 10, so B 205 becomes 200.
            ReverseHaunchB = Utils.roundValueDown(ReverseHaunchB, 10);

            fillerData.dHaunchWebPlateThickness = (double)Utils.getJointParameter(m_joint, "HaunchWebPlateThickness", (double)ReverseHaunchWeb);
            fillerData.dHaunchFlangePlateThickness = (double)Utils.getJointParameter(m_joint, "HaunchFlangePlateThickness", (double)ReverseHaunchFlange);
            fillerData.dHaunchFlangePlateWidth = (double)Utils.getJointParameter(m_joint, "HaunchFlangePlateWidth", (double)ReverseHaunchB);

            // This settings value is the default for all three haunch chamfers, the Morris chamfer
            // and the column stiffener corner size.
            double chamferType = (double)Utils.getDefaultDBL("C0_StiffenerChamferValueI");

            fillerData.dChamfer1 = (double)Utils.getJointParameter(m_joint, "Chamfer1", (double)chamferType);
            fillerData.dChamfer2 = (double)Utils.getJointParameter(m_joint, "Chamfer2", (double)chamferType);
            fillerData.dChamfer3 = (double)Utils.getJointParameter(m_joint, "Chamfer3", (double)chamferType);

            fillerData.nAdditionalPlateUnderHaunch = (int)Utils.getJointParameter(m_joint, "AdditionalPlateUnderHaunch", (int)0);
            fillerData.dAdditionalPlateThickness = (double)Utils.getJointParameter(m_joint, "AdditionalPlateThickness", (double)ReverseHaunchFlange);

            // Capping and column continuity page
            fillerData.nCapPlateType = (int)Utils.getJointParameter(m_joint, "CapPlateType", (int)2);
            fillerData.nCapPlateHorizontal = (int)Utils.getJointParameter(m_joint, "CapPlateHorizontal", (int)0);
            // The cap plate thickness defaults to the rafter flange rounded up to 5.
            fillerData.dCapPlateThickness = (double)Utils.getJointParameter(m_joint, "CapPlateThickness", (double)tf);
            fillerData.nContinuousColumn = (int)Utils.getJointParameter(m_joint, "ContinuousColumn", (int)0);
            fillerData.dColumnExtension = (double)Utils.getJointParameter(m_joint, "ColumnExtension", (double)0);
            fillerData.nOutsideStiffener_Rafter = (int)Utils.getJointParameter(m_joint, "OutsideStiffOnRafter", (int)0);

            // Stiffeners page
            fillerData.nColumnStiffeningType = (int)Utils.getJointParameter(m_joint, "ColumnStiffeningType", (int)0);
            fillerData.nColumnStiff1Type = (int)Utils.getJointParameter(m_joint, "ColumnStiff1Type", (int)0);
            fillerData.nColumnStiff2Type = (int)Utils.getJointParameter(m_joint, "ColumnStiff2Type", (int)0);
            fillerData.nColumnStiff3Type = (int)Utils.getJointParameter(m_joint, "ColumnStiff3Type", (int)0);
            // The stiffener-4 fields are read from the RafterStiff4 parameter names although the
            // struct names them ColumnStiff4.
            fillerData.nColumnStiff4Type = (int)Utils.getJointParameter(m_joint, "RafterStiff4Type", (int)0);
            fillerData.dColumnStiff1Thickness = (double)Utils.getJointParameter(m_joint, "ColumnStiff1Thickness", (double)tw);
            fillerData.dColumnStiff2Thickness = (double)Utils.getJointParameter(m_joint, "ColumnStiff2Thickness", (double)tw);
            fillerData.dColumnStiff3Thickness = (double)Utils.getJointParameter(m_joint, "ColumnStiff3Thickness", (double)tw);
            fillerData.dColumnStiff4Thickness = (double)Utils.getJointParameter(m_joint, "RafterStiff4Thickness", (double)tw);

            fillerData.nJustification1 = (int)Utils.getJointParameter(m_joint, "Justification1", (int)0);
            fillerData.nJustification2 = (int)Utils.getJointParameter(m_joint, "Justification2", (int)0);
            fillerData.nJustification3 = (int)Utils.getJointParameter(m_joint, "Justification3", (int)0);
            fillerData.nJustification4 = (int)Utils.getJointParameter(m_joint, "Justification4", (int)0);

            // Stored lengths are used as they are during checking, because
            // computeColumnStiffenerLengths returns them unchanged when called with true.
            fillerData.dColumnStiff1Length = (double)Utils.getJointParameter(m_joint, "ColumnStiff1Length", (double)50);
            fillerData.dColumnStiff2Length = (double)Utils.getJointParameter(m_joint, "ColumnStiff2Length", (double)50);
            fillerData.dColumnStiff3Length = (double)Utils.getJointParameter(m_joint, "ColumnStiff3Length", (double)50);
            fillerData.dColumnStiff4Length = (double)Utils.getJointParameter(m_joint, "RafterStiff4Length", (double)50);

            fillerData.nColumnStiff1Sloped = (int)Utils.getJointParameter(m_joint, "ColumnStiff1Sloped", (int)0);
            fillerData.nColumnStiff2Sloped = (int)Utils.getJointParameter(m_joint, "ColumnStiff2Sloped", (int)0);
            fillerData.nColumnStiff3Sloped = (int)Utils.getJointParameter(m_joint, "ColumnStiff3Sloped", (int)0);
            fillerData.nColumnStiff4Sloped = (int)Utils.getJointParameter(m_joint, "RafterStiff4Sloped", (int)0);

            // Default thickness for S2, the web doubler and the sloped stiffener.
            double dMinRecomValue = Utils.getDefaultDBL("C300_Thickness");
            fillerData.nS2Present = (int)Utils.getJointParameter(m_joint, "S2Present", (int)0);
            fillerData.nS2Side = (int)Utils.getJointParameter(m_joint, "S2Side", (int)eSideType.OnBoth);
            fillerData.dS2TopDistance = (double)Utils.getJointParameter(m_joint, "S2TopDistance", (double)50);
            fillerData.dS2Thickness = (double)Utils.getJointParameter(m_joint, "S2Thickness", (double)dMinRecomValue);
            fillerData.dS2RafterLength = (double)Utils.getJointParameter(m_joint, "S2RafterLength", (double)(75));
            fillerData.nMorrisStartFrom = (int)Utils.getJointParameter(m_joint, "MorrisStartFrom", (int)1);
            // The Morris clearance defaults to the column height rounded down to 5. The width
            // defaults to (B - TF) / 2 of the column, rounded down to 5.
            fillerData.dMorrisClearance = (double)Utils.getJointParameter(m_joint, "MorrisClearance", (double)(Utils.roundValueDown((m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_H), 5)));
            fillerData.dMorrisWidth = (double)Utils.getJointParameter(m_joint, "MorrisWidth", (double)(Utils.roundValueDown(((m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_B) - (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.PROF_TF)) / 2.0, 5)));
            fillerData.dMorrisChamfer = (double)Utils.getJointParameter(m_joint, "MorrisChamfer", chamferType);
            fillerData.nCreateRib = (int)Utils.getJointParameter(m_joint, "CreateRib", (int)0);
            fillerData.nRibStartFrom = (int)Utils.getJointParameter(m_joint, "RibStartFrom", (int)1);
            fillerData.nRibNumber = (int)Utils.getJointParameter(m_joint, "RibNumber", (int)3);
            fillerData.dMorrisThickness = (double)Utils.getJointParameter(m_joint, "MorrisThickness", (double)tw);
            fillerData.dRibThickness = (double)Utils.getJointParameter(m_joint, "RibThickness", (double)tw);
            fillerData.nWebDoublerSide = (int)Utils.getJointParameter(m_joint, "WebDoublerSide", (int)eWebDoublerType.eInsideOutside);
            fillerData.nWebDoublerWidthSetting = (int)Utils.getJointParameter(m_joint, "WebDoublerWidthSetting", (int)eWebDoublerSetting.eBetweenFilletAreas);
            fillerData.dWebDoublerWidth = (double)Utils.getJointParameter(m_joint, "WebDoublerWidth", (double)150);
            fillerData.nWebDoublerHeightSetting = (int)Utils.getJointParameter(m_joint, "WebDoublerHeightSetting", (int)eWebDoublerSetting.eAccordingToStiffeners);
            fillerData.dWebDoublerHeight = (double)Utils.getJointParameter(m_joint, "WebDoublerHeight", (double)100);
            fillerData.dWebDoublerThickness = (double)Utils.getJointParameter(m_joint, "WebDoublerThickness", (double)dMinRecomValue);
            fillerData.nSlopedStiffDirection = (int)Utils.getJointParameter(m_joint, "SlopedStiffDirection", (int)eSlopedStiffDirectionType.eDownward);
            fillerData.dSlopedStiffThickness = (double)Utils.getJointParameter(m_joint, "SlopedStiffThickness", (double)dMinRecomValue);
            fillerData.nSlopedStiffLengthType = (int)Utils.getJointParameter(m_joint, "SlopedStiffLengthType", (int)eSlopedStiffLengthType.eFromTopToBottomColumnFlange);
            fillerData.dSlopedStiffLengthValue = (double)Utils.getJointParameter(m_joint, "SlopedStiffLengthValue", (double)100);
            fillerData.nSlopedStiffCornerFinishType = (int)Utils.getJointParameter(m_joint, "SlopedStiffCornerFinishType", (int)eCornerFinishType.eNoChamfer);
            fillerData.dSlopedStiffCornerFinishSize = (double)Utils.getJointParameter(m_joint, "SlopedStiffCornerFinishSize", (double)20);

            // The S2 corner finish parameters feed the column stiffener chamfer fields that
            // setValuesForStiffenersStrengthCheck applies.
            fillerData.nColumnStiffChamferType = (int)Utils.getJointParameter(m_joint, "S2CornerFinish", (int)eCornerFinishType.eNoChamfer);
            fillerData.dColumnStiffChamferSize = (double)Utils.getJointParameter(m_joint, "S2CornerFinishSizeAtColumn", (double)chamferType);

            // Welds tab page
            double dMinWeldRecom = (double)Utils.getDefaultDBL("C800_Thickness");
            // Every weld size defaults to the same recommended thickness from settings.
            fillerData.dWeldStiffFlange = (double)Utils.getJointParameter(m_joint, "WeldStiffFlange", (double)dMinWeldRecom);
            fillerData.dWeldStiffWeb = (double)Utils.getJointParameter(m_joint, "WeldStiffWeb", (double)dMinWeldRecom);
            fillerData.dWeldCapPlateFlange = (double)Utils.getJointParameter(m_joint, "WeldCapPlateFlange", (double)dMinWeldRecom);
            fillerData.dWeldRafterFlange = (double)Utils.getJointParameter(m_joint, "WeldRafterFlange", (double)dMinWeldRecom);
            fillerData.dWeldRafterWeb = (double)Utils.getJointParameter(m_joint, "WeldRafterWeb", (double)dMinWeldRecom);
            fillerData.dWeldHaunchWeb = (double)Utils.getJointParameter(m_joint, "WeldHaunchWeb", (double)dMinWeldRecom);
            fillerData.dWeldHaunchFlange = (double)Utils.getJointParameter(m_joint, "WeldHaunchFlange", (double)dMinWeldRecom);
            fillerData.dWeldHaunchRafter = (double)Utils.getJointParameter(m_joint, "WeldHaunchRafter", (double)dMinWeldRecom);
        }
        /// <summary>
        /// Loads the per-check state: design system, thread condition, report format, load-case
        /// forces, projected forces, materials and the projected rafter height. bShowLoadCaseName
        /// starts true and becomes false only for a single load case named "SimpleMax..." .
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            bShowLoadCaseName = true;

            // Design System
            m_DesignSystem = DesignSystem.Metric;
            // The design system is reset to Metric first, so a value from a previous joint cannot
            // carry over if Utils.getDesignSystem does not change it.
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            // Bolts tab page
            int nVal = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", (int)0);
            // Module value 0 means threaded bolts; any other value means unthreaded.
            if (nVal == 0)
                m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            else
                m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;

            // Report tab page 
            nVal = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", (int)Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nVal == 0)
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
                m_DetailedReportFormat = eDetailedReportFormat.HTML;

            // Setting of the internal variables
            Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out m_dfM, out m_dfN, out m_dfV, out m_sCaseName, 1);
            // The projected arrays are resized to the case count returned by computeTheEfforts,
            // replacing the one-element placeholders.
            m_dfN_proj = new double[m_sCaseName.Length];
            m_dfV_proj = new double[m_sCaseName.Length];
            if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith("SimpleMax"))
                bShowLoadCaseName = false;
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                double dMalpha, M, dValpha, dVbeta;
                // Only the projected N and V are kept. The moment and angle outputs are discarded,
                // and the moment inputs are passed as 0.
                Utils.getCombinedForcesDataAtMain(m_joint.InputObjects[0] as IBeam, m_joint.InputObjects[1] as IBeam, null, m_dfN[i], m_dfV[i], 0.0, 0.0, out m_dfN_proj[i], out m_dfV_proj[i], out dMalpha, out dValpha, out M, out dVbeta);
            }

            // Material
            string sStiffenerPlateMaterials = Utils.getDefaultSTR("C300_Material");
            // Column and rafter materials come from the input objects. The haunch shares the
            // rafter's Material object, and plates and stiffeners start from the default settings
            // material.
            m_MainBeamMaterial = new Material((m_joint.InputObjects[0] as IEqualPartObject).Material.ToString());
            m_SecBeamMaterial = new Material((m_joint.InputObjects[1] as IEqualPartObject).Material.ToString());
            m_HaunchMaterial = m_SecBeamMaterial;
            m_StiffenerMaterial = new Material(sStiffenerPlateMaterials);
            m_PlateMaterial = new Material(sStiffenerPlateMaterials);
            // During checking, created objects override the defaults by role name: "Endplate",
            // "Haunch" and any name starting with "Stiffener". When several match, the last one
            // found wins.
            if (bUsedForChecking)
            {
                string sPlateMaterial = sStiffenerPlateMaterials, sHaunchMaterial = sStiffenerPlateMaterials, sStiffenerMaterial = sStiffenerPlateMaterials;
                for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
                {
                    if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Endplate")
                    {
                        sPlateMaterial = (m_joint.CreatedObjects[i] as IEqualPartObject).Material.ToString();
                        m_PlateMaterial = new Material(sPlateMaterial);
                    }
                    else if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Haunch")
                    {
                        sHaunchMaterial = (m_joint.CreatedObjects[i] as IEqualPartObject).Material.ToString();
                        m_HaunchMaterial = new Material(sHaunchMaterial);
                    }
                    else if (m_joint.CreatedObjects[i].RoleObject.Name.ToString().StartsWith("Stiffener"))
                    {
                        sStiffenerMaterial = (m_joint.CreatedObjects[i] as IEqualPartObject).Material.ToString();
                        m_StiffenerMaterial = new Material(sStiffenerMaterial);
                    }
                }
            }
            // Runs last; it sets m_dSecBeamHeight and m_dSecBeamFlangeThick, which the haunch,
            // bolt, weld and stiffener calculations all read.
            m_dSecBeamHeight = getSecBeamHeightAtShortening();
        }
        private void setInputBeamData(JointDesignReport Report)
        {
            // Creates the formatter GenericString returns. It has to exist before the load-case
            // chapter titles are formatted in CheckJoint.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            Report.AddChapter(Prompts.Instance["Standard"]);
            string str1 = "";
            string str2 = "";
            // Each section lists the profile name, the identifier Utils.GetAstID returns and the
            // material name loaded by setDefaultValues.
            str2 = Utils.GetAstID(m_joint, m_joint.InputObjects[0] as IBeam);
            str1 = (m_joint.InputObjects[0] as IBeam).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Column"], str1, str2, m_MainBeamMaterial.MaterialRunName));
            str2 = Utils.GetAstID(m_joint, m_joint.InputObjects[1] as IBeam);
            str1 = (m_joint.InputObjects[1] as IBeam).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Rafter"], str1, str2, m_SecBeamMaterial.MaterialRunName));
        }
        private UnitFormattableString GenericString
        {
            // Returns null before setInputBeamData has run.
            get
            {
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// Adds the joint sketch to the report. It loads a bitmap resource from a resource DLL,
        /// saves it next to the report as JPEG for RTF or BMP for HTML, and adds the bare file name
        /// to the report. CheckJoint catches any exception thrown here and continues without the
        /// sketch.
        /// </summary>
        private void AddJointPicture(JointDesignReport Report)
        {
            IntPtr hRelay = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            System.Drawing.Bitmap cmImage = System.Drawing.Bitmap.FromResource(hRelay, "FLANGEHAUNCH");
            // The "1" suffix keeps the sketch apart from the stiffness diagram, which uses the
            // plain base name. For example, base "joint" becomes "joint1.jpg".
            string sFileImageName = m_joint.GetModuleOutputFileName(this) + "1";
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                sFileImageName += ".jpg";
                cmImage.Save(sFileImageName, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
            else
            {
                sFileImageName += ".bmp";
                cmImage.Save(sFileImageName, System.Drawing.Imaging.ImageFormat.Bmp);
            }
            string sFilename = "";
            // Only the last backslash-separated part is passed to the report, so the report refers
            // to the sketch by file name alone.
            string[] astrPaths = sFileImageName.Split('\\');
            if (astrPaths.Length - 1 > -1)
                sFilename = astrPaths[astrPaths.Length - 1];
            if (sFilename != null)
                Report.AddPicture(sFilename);
            // Frees the resource library after the bitmap has been saved and added.
            FreeLibrary(hRelay);
        }

        /// <summary>
        /// Any modification made here to the calculation of End Plate Dimension has to be copiend in EC3Joints.h for the animation
        /// </summary>
        /// <param name="length"></param>
        /// <param name="width"></param>
        /// <param name="topProj"></param>
        /// <param name="bottomProj"></param>
        private void calculateEndPlateDimensions(out double length, out double width, out double topProj, out double bottomProj)
        {
            // All outputs start at 0. An EndPlateLengthChoice other than 0, 1 or 2 leaves both
            // projections at 0.
            length = 0.0;
            width = 0.0;
            topProj = 0.0;
            bottomProj = 0.0;
            ICS3d columnCS = new DSCGEOMCOMLib.CS3dClass() as ICS3d;
            ICS3d secBeamCS = new DSCGEOMCOMLib.CS3dClass() as ICS3d;
            ICS3d pCS = new DSCGEOMCOMLib.CS3dClass() as ICS3d;
            eBeamEnd columnEnd1 = default(eBeamEnd), columnEnd2 = default(eBeamEnd); eBeamEnd Beamend1 = default(eBeamEnd);
            IPlane planeEndPlateVect = new DSCGEOMCOMLib.planeClass() as IPlane;
            IPlane planeXRafter = new DSCGEOMCOMLib.planeClass() as IPlane;

            // This method reads its parameters itself with its own defaults, which differ from
            // readFillerData's. For example, EndPlateWidthChoice defaults to 0 here and 1 there,
            // and the thickness defaults to 10.
            int nHaunchPosition = (int)Utils.getJointParameter(m_joint, "HaunchPosition", (int)0);
            IBeam mainBeam = m_joint.InputObjects[0] as IBeam;
            IBeam secBeam = m_joint.InputObjects[1] as IBeam;
            // The same haunch-position handling as getPlateDirections picks the column cut and
            // flips its Z and Y for the second position.
            if (nHaunchPosition == (int)eHaunchPosition.eOnBeamAPositive)
            {
                // End 1 -> Meaning the downside one - same geometrical direction as for End -2 !!!
                mainBeam.getCutOuterCS(false, secBeam, ref columnCS, ref pCS, ref columnEnd2, ref columnEnd1, true);
            }
            else
            {
                // End 2 -> Meaning the upper side part
                mainBeam.getCutOuterCS(true, secBeam, ref columnCS, ref pCS, ref columnEnd2, ref columnEnd1, true);
                if (eBeamEnd.BeamEnd_START == columnEnd2)
                    columnEnd2 = eBeamEnd.BeamEnd_END;          // Make sure that the end plate is always directed down to the ground because in order to calculate the total lenghts of the haunche to be able to find the projected vertical distance from the end plate to the main profile clippin plane
                else
                    columnEnd2 = eBeamEnd.BeamEnd_START;
                IVector3d vxHaunch = columnCS.ZAxis;
                IVector3d xHaunch = columnCS.YAxis;
                vxHaunch.Multiply(-1.0);
                xHaunch.Multiply(-1.0);
                columnCS.ZAxis = vxHaunch;
                columnCS.YAxis = xHaunch;
            }
            secBeam.getCutOuterCS(true, mainBeam, ref secBeamCS, ref pCS, ref Beamend1, ref columnEnd1, true);
            IPoint3d PointColumn = columnCS.Origin;
            IPoint3d PointRafter = secBeamCS.Origin;
            IVector3d vxb = columnCS.ZAxis;
            IVector3d vx = secBeamCS.ZAxis;
            vx.Multiply(-1.0);
            planeXRafter.CreateFromPointAndNormal(PointRafter, vx);
            planeEndPlateVect.CreateFromPointAndNormal(PointColumn, vxb);
            // The cross products repeat the construction in getPlateDirections: vty is the common
            // perpendicular and vtxr lies in the rafter plane.
            IVector3d vcrossxb = vxb.CrossProduct(vx);
            IVector3d vty = vxb.CrossProduct(vx);
            IVector3d vtxr = vx.CrossProduct(vty);
            IVector3d vc = vcrossxb.CrossProduct(vxb);
            // The rafter point is projected onto its own plane and then onto the column plane,
            // giving the origin on the column face.
            PointRafter.Project(planeXRafter, vc);
            PointRafter.Project(planeEndPlateVect, vtxr);
            vx.Normalize(); vty.Normalize(); vtxr.Normalize(); vc.Normalize(); vcrossxb.Normalize(); vxb.Normalize();
            columnCS.Origin = PointRafter;
            columnCS.XAxis = vx;
            columnCS.YAxis = vty;
            columnCS.ZAxis = vtxr;
            ICS3d projCS1;
            IPoint3d ptTopCrossSystem = PointRafter;
            projCS1 = new DSCGEOMCOMLib.CS3dClass() as ICS3d;
            projCS1.Origin = ptTopCrossSystem;

            //Proj with Plate thickness
            IPlane planeTopBeamRelevantPlate = new DSCGEOMCOMLib.planeClass() as IPlane;
            IPoint3d ptTopEndJoint1 = secBeamCS.Origin;
            IVector3d EndPlateVectT = columnCS.XAxis;
            EndPlateVectT.Normalize();
            // The reference plane lies one plate thickness plus gap from the rafter cut, where the
            // rafter meets the plate face.
            EndPlateVectT.Multiply((double)Utils.getJointParameter(m_joint, "EndPlateThickness", 10.0) + (double)Utils.getJointParameter(m_joint, "ConstructionGap", 0.0));
            ptTopEndJoint1.Add(EndPlateVectT);
            EndPlateVectT = columnCS.XAxis;
            EndPlateVectT.Normalize();
            planeTopBeamRelevantPlate.CreateFromPointAndNormal(ptTopEndJoint1, EndPlateVectT);


            ICS3d phyCSSecBeam = secBeam.getSysCSMid();      // To obtain the projection coppled at the edge of the profile
            IPoint3d ptProjCSSecBeam = phyCSSecBeam.Origin;
            IPoint3d ptPointdOnPlane = planeTopBeamRelevantPlate.PointOnPlane;
            // The rafter system line is projected onto that plane, and the rafter's coordinate
            // system at that point gives the local axes used to clean vc and vxb.
            Utils.projectAlongBeam(secBeam, planeTopBeamRelevantPlate, ptPointdOnPlane, ref ptProjCSSecBeam);
            ICS3d jointProjCS = new DSCGEOMCOMLib.CS3dClass() as ICS3d;
            Utils.getBeamCSAtPoint(secBeam, ptProjCSSecBeam, ref jointProjCS);
            IVector3d VectProjCSTest = jointProjCS.XAxis;
            IVector3d tow = jointProjCS.YAxis;
            IVector3d Zab = jointProjCS.ZAxis;

            IPlane planeTest = new DSCGEOMCOMLib.planeClass() as IPlane;
            IPlane planeTest1 = new DSCGEOMCOMLib.planeClass() as IPlane;
            IPlane planeTest2 = new DSCGEOMCOMLib.planeClass() as IPlane;

            planeTest.CreateFromPointAndNormal(ptProjCSSecBeam, VectProjCSTest);
            planeTest1.CreateFromPointAndNormal(ptProjCSSecBeam, tow);
            planeTest2.CreateFromPointAndNormal(ptProjCSSecBeam, Zab);

            // Projecting vc onto the rafter's Y and Z planes leaves only its component along the
            // rafter axis before normalising.
            vc.Project(planeTest1);
            vc.Project(planeTest2);
            vc.Normalize();

            vxb.Project(planeTest);
            vxb.Normalize();
            projCS1.XAxis = vc;
            projCS1.YAxis = vcrossxb;
            projCS1.ZAxis = vxb;

            double angle_bw_connecting_cs_and_rafter_axis = 0.0;
            // The angle between the rafter cut direction and the cleaned vc gives the plate
            // inclination relative to the rafter.
            angle_bw_connecting_cs_and_rafter_axis = vx.GetAngle(vc);

            IProfType secProfile = secBeam.getProfType();
            double proj_rafter_height_H = secProfile.getGeometricalData(eProfCommonData.PROF_H);
            double FlangeWidth = secProfile.getGeometricalData(eProfCommonData.PROF_B);

            // Dividing the rafter height by the cosine gives its height measured along the plate.
            // For example, 400 at 10 degrees becomes 406.2.
            double dProjectedRafterHeight = proj_rafter_height_H / Math.Cos(angle_bw_connecting_cs_and_rafter_axis);

            // The haunch height comes from CalculatedHaunchHeight, with 150 as fallback, rather
            // than from m_dHaunchHeight.
            double HaunchHeight = (double)Utils.getJointParameter(m_joint, "CalculatedHaunchHeight", 150.0);

            int EndPlateLengthChoice = (int)Utils.getJointParameter(m_joint, "EndPlateLengthChoice", (int)0);
            int EndPlateWidthChoice = (int)Utils.getJointParameter(m_joint, "EndPlateWidthChoice", (int)0);

            double EndPlateProjectionTop = (double)Utils.getJointParameter(m_joint, "EndPlateProjTop", (double)0.0);
            double EndPlateProjectionBottom = (double)Utils.getJointParameter(m_joint, "EndPlateProjBottom", (double)0.0);
            double EndPlateProjectionLeft = (double)Utils.getJointParameter(m_joint, "EndPlateProjLeft", (double)0.0);
            double EndPlateProjectionRight = (double)Utils.getJointParameter(m_joint, "EndPlateProjRight", (double)0.0);
            double EndPlateLength = (double)Utils.getJointParameter(m_joint, "EndPlateLength", (double)200.0);
            double EndPlateWidth = (double)Utils.getJointParameter(m_joint, "EndPlateWidth", (double)100.0);

            // Choice 0 builds the length from projected height, haunch height and both
            // projections. For example, 406 + 300 + 20 + 10 = 736.
            if (EndPlateLengthChoice == 0)//0 -(1or2) depends on direction the haunch is directed to
            {
                length = dProjectedRafterHeight + HaunchHeight + EndPlateProjectionTop + EndPlateProjectionBottom;
                topProj = EndPlateProjectionTop;
                bottomProj = EndPlateProjectionBottom;
            }
            else
            {
                length = EndPlateLength;
                // User Defined
                if (1 == EndPlateLengthChoice)
                {
                    // Choice 1 fixes the top projection, and the bottom gets the remainder. For
                    // example, 800 - (406 + 300) - 20 = 74.
                    topProj = EndPlateProjectionTop;
                    bottomProj = length - (dProjectedRafterHeight + HaunchHeight) - topProj;
                }
                if (2 == EndPlateLengthChoice)
                {
                    // Choice 2 fixes the bottom projection, and the top gets the remainder.
                    bottomProj = EndPlateProjectionBottom;
                    topProj = length - (dProjectedRafterHeight + HaunchHeight) - bottomProj;
                }
            }
            // Automatic width is the rafter flange width plus both side projections; otherwise the
            // entered width is used.
            if (EndPlateWidthChoice == 0)//0 - automatically
            {
                width = FlangeWidth + EndPlateProjectionLeft + EndPlateProjectionRight;
            }
            else
            {
                width = EndPlateWidth;
            }
        }
        #endregion

        #region JointFillerData

        /// <summary>
        /// Flat copy of the joint parameters for one check. Being a struct, it is copied when
        /// passed by value, so only readFillerData (and checkBolts, by ref) can change CheckJoint's
        /// own variable.
        /// </summary>
        private struct JointFillerData
        {
            public double dEndPlateThickness;
            public double dConstructionGap;
            public int nEndPlateLengthChoice;  // 0 - Automatic, 1 - User defined
            public double dEndPlateLength;
            public double dEndPlateProjTop;
            public double dEndPlateProjBottom;
            public int nEndPlateWidthChoice;  // 0 - Automatic, 1 - User defined
            public double dEndPlateWidth;
            public double dEndPlateProjLeft;
            public double dEndPlateProjRight;
            public double dBoltsDiameter;
            /// <summary>
            /// Added to the bolt diameter for both hole dimensions in getBoltPattern.
            /// </summary>
            public double dHoleTolerance;
            public string sBoltsType;
            public string sBoltsGrade;
            public int nBoltsOnGaugeLine;
            public double dBoltsHorDistance;
            public int nBoltsNumberPerSide;
            public double dBoltsIntermDistance;
            public int nBoltsDistanceToPreviousBolt; // 0 - To the edge, 1 - To the previous line
            /// <summary>
            /// These distances mean gap-to-previous-line or distance-from-plate-top depending on
            /// nBoltsDistanceToPreviousBolt; see getBoltPattern.
            /// </summary>
            public double dBoltsGroup1Distance;
            public double dBoltsGroup1LinesDist;
            public int nBoltsGroup1LinesNumber;
            public double dBoltsGroup2Distance;
            public double dBoltsGroup2LinesDist;
            public int nBoltsGroup2LinesNumber;
            public double dBoltsGroup3Distance;
            public double dBoltsGroup3LinesDist;
            public int nBoltsGroup3LinesNumber;
            public double dBoltsGroup4Distance;
            public double dBoltsGroup4LinesDist;
            public int nBoltsGroup4LinesNumber;
            public int nBoltsGroup1Reinforcement;
            public int nBoltsGroup2Reinforcement;
            public int nBoltsGroup3Reinforcement;
            public int nBoltsGroup4Reinforcement;
            public double dBoltsReinforcementPlateThickness;
            public int nHaunchType; //  0 - No, 1 - Tapered Rolled, 2 - Tapered Plate, 3 - Plate
            public int nHaunchPosition; // 0 - Below, 1 - Above
            public int nHaunchLengthSettings; // 0 - Defined by user, 1 - Normal to beam A
            public int nHaunchHeightSettings; // 0 - Below beam B, 1 - Normal to beam B, 2 - Vertical to beam A, 3 - Identical to beam A
            public double dHaunchLength;
            public double dHaunchHeight;
            public string sHaunchClass;
            public string sHaunchSection;
            public double dHaunchWebPlateThickness;
            public double dHaunchFlangePlateThickness;
            public double dHaunchFlangePlateWidth;
            public double dChamfer1;
            public double dChamfer2;
            public double dChamfer3;
            public int nAdditionalPlateUnderHaunch;
            public double dAdditionalPlateThickness;
            public int nCapPlateType;  // 0 - Inside, 1 - outside, 2 - None
            public int nCapPlateHorizontal;  // 0 - Flange, 1 - Horizontal
            public double dCapPlateThickness;
            public int nContinuousColumn;  //0 - Extension, 1 - Continuous
            public double dColumnExtension;
            public int nOutsideStiffener_Rafter;
            public int nColumnStiffeningType; // 0 - Transversal, 1 - Morris, 2 - Web Plate, 3 - Sloped
            /// <summary>
            /// In the checks, type 0 means absent and type 3 a full stiffener. Type 4 on stiffener
            /// 4 means the entered length is used.
            /// </summary>
            public int nColumnStiff1Type; // 0 - None, 1 - ...
            public int nColumnStiff2Type;
            public int nColumnStiff3Type;
            public int nColumnStiff4Type;
            public double dColumnStiff1Thickness;
            public double dColumnStiff2Thickness;
            public double dColumnStiff3Thickness;
            public double dColumnStiff4Thickness;
            public double dColumnStiff1Length;
            public double dColumnStiff2Length;
            public double dColumnStiff3Length;
            public double dColumnStiff4Length;
            /// <summary>
            /// A value of 1 divides the computed length by the sine of the column-rafter angle when
            /// the lengths are computed rather than read.
            /// </summary>
            public int nColumnStiff1Sloped;
            public int nColumnStiff2Sloped;
            public int nColumnStiff3Sloped;
            public int nColumnStiff4Sloped;  // 0 - Horizontal, 1 - Perpendicular
            /// <summary>
            /// Value 1 shifts a stiffener by half its thickness and 2 by a full thickness; the
            /// direction depends on the stiffener.
            /// </summary>
            public int nJustification1;
            public int nJustification2;
            public int nJustification3;
            public int nJustification4;
            public int nS2Present;
            public int nS2Side;  // 0 = OnBeamA, 1 = OnBeamB, 2 = OnBoth
            public double dS2TopDistance;
            public double dS2Thickness;
            public double dS2RafterLength;
            public int nMorrisStartFrom; // 0 - Top Webplate, 1 - Firstboltindex+1
            public double dMorrisClearance;
            public double dMorrisWidth;
            public double dMorrisChamfer;
            public double dMorrisThickness;
            public double dRibThickness;
            public int nCreateRib; // 0 - No, 1 - Yes
            /// <summary>
            /// Gap index of the first rib; ribs then fill the next nRibNumber - 1 gaps.
            /// </summary>
            public int nRibStartFrom;
            public int nRibNumber;
            public int nWebDoublerSide;     // 0 - No Doubler, 1 - Inside, 2 - Outside, 3 - Inside outside
            public int nWebDoublerWidthSetting;
            public double dWebDoublerWidth;
            public int nWebDoublerHeightSetting;    // 0 - From stiffners + gaps, 1 - Defined by user
            public double dWebDoublerHeight;
            public double dWebDoublerThickness;
            public int nSlopedStiffDirection; // 0 - Upward, 1 - Downward
            public double dSlopedStiffThickness;
            public int nSlopedStiffLengthType; // 0 - Top to bottom column flange, 1 - Defined by user
            public double dSlopedStiffLengthValue;
            public int nSlopedStiffCornerFinishType;
            public double dSlopedStiffCornerFinishSize;
            public double dWeldStiffFlange;
            public double dWeldStiffWeb;
            public double dWeldCapPlateFlange;
            /// <summary>
            /// Read from the S2 corner finish parameters. Any non-zero type makes
            /// setValuesForStiffenersStrengthCheck apply the size as the stiffener corner.
            /// </summary>
            public int nColumnStiffChamferType;
            public double dColumnStiffChamferSize;
            public double dWeldRafterFlange;
            public double dWeldRafterWeb;
            public double dWeldHaunchWeb;
            public double dWeldHaunchFlange;
            public double dWeldHaunchRafter;
        }
        #endregion
    }
}
