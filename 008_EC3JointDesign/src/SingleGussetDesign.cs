/*
 * Checks a single-gusset bracing joint between a column (input object 0) and a diagonal (input
 * object 1), and writes a short text report and a detailed RTF or HTML report. The host drives the
 * class through the module interfaces: it assigns Joint, may ask for dialog pages, and calls
 * CheckJoint. CheckJoint loads load cases and materials (setDefaultValues), reads joint parameters
 * (readFillerData) and builds bolt patterns from the model geometry. Geometry routines then split
 * each case's diagonal axial force m_dfN into column-side moment, normal and shear arrays and
 * store the gusset length at the column in a shared field. Per load case, the bolt, weld, bracing,
 * gusset, end-plate and column checks read those shared values, so the geometry routines must run
 * after setDefaultValues and before the per-case loop.
 */
using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;

namespace EC3JointDesign
{
    /// <summary>
    /// Exposed to COM with a fixed GUID so the host can create the module by class identity; it
    /// implements both module interfaces. One instance keeps state between calls: the joint
    /// assigned through Joint, the per-case force arrays, the three materials, the dialog pages and
    /// the two gusset measurements. Every check works on whatever joint was assigned last.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    [System.Runtime.InteropServices.Guid("C8C31C44-DCB5-4566-86A0-55A2BA700D6D")]
    public class SingleGussetDesign : INodeStressAppModule, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Sets starting values so properties and report helpers work before CheckJoint runs:
        /// metric design system, threaded bolts, RTF detailed report, zero gusset measurements and
        /// single-slot force arrays.
        /// </summary>
        public SingleGussetDesign()
        {
            m_DesignSystem = DesignSystem.Metric;
            m_nRecalculateSimpleMaxTorsor = 0;
            m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;

            m_dGussetLengthAtColumn = 0;
            m_dDiagHeightAtGusset = 0;

            // Each array starts with one element so that index 0 exists before setDefaultValues
            // runs. setDefaultValues then sizes the three column-side arrays to the load-case
            // count, and m_dfN and m_sCaseName come back from computeTheEfforts through its out
            // parameters.
            m_dfMc = new double[1];
            m_dfNc = new double[1];
            m_dfVc = new double[1];

            m_dfN = new double[1];
            m_sCaseName = new string[1];
        }
        ~SingleGussetDesign()
        {
        }

        /// <summary>
        /// Windows loader calls used only by AddJointPicture. The bitmap resource library is mapped
        /// with LOAD_LIBRARY_AS_DATAFILE, so its resources can be read without running its code,
        /// and FreeLibrary releases it afterwards.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        private static extern bool FreeLibrary(IntPtr hModule);
        /// <summary>
        /// Unit-aware formatter behind GenericString. It is null until setInputBeamData creates it,
        /// so every GenericString.Format call in CheckJoint and its helpers must come after that
        /// method has run.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        /// <summary>
        /// Standard Windows flag value asking LoadLibraryEx to map the file only for resource
        /// access.
        /// </summary>
        private const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;

        #region INodeStressAppModule Members imlementation
        /// <summary>
        /// The host must assign the joint before any other call. Nearly every method reads input
        /// objects, parameters, units or output file names from m_joint without checking for null.
        /// </summary>
        public StressModuleJoint Joint
        {
            get { return m_joint; }
            set { m_joint = value; }
        }
        /// <summary>
        /// Fixed module name handed to the host.
        /// </summary>
        public string ModuleName
        {
            get { return "EC3 Design"; }
        }
        /// <summary>
        /// The getter returns a constant and the setter throws the value away, so a standard chosen
        /// by the host changes none of the checks here.
        /// </summary>
        public string Standard
        {
            get { return "Standard"; }
            set { }
        }
        /// <summary>
        /// Returns true unconditionally; nothing is probed.
        /// </summary>
        public bool DesignEngineAvailable()
        {
            return true;
        }
        /// <summary>
        /// GetProcessingModes reports export as unavailable, so this returns not processed and
        /// leaves the joint untouched.
        /// </summary>
        public eJointStatus ExportJoint()
        {
            eJointStatus eJStat = eJointStatus.eNotProcessed;
            return eJStat;
        }
        /// <summary>
        /// Disposes the torsor and settings dialogs made by GetUserPages and GetUserSettingsPages
        /// and nulls the fields. Calling it twice, or before the pages exist, does nothing.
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
        /// Counterpart of GetUserTorsorsPage: disposes the simple torsor dialog once and clears the
        /// field.
        /// </summary>
        public void FreeUserTorsorsPage()
        {
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }
        /// <summary>
        /// Hands the host a fixed feature name through the ref argument and reports success.
        /// </summary>
        public bool GetFeatureName(ref string FeatureName)
        {
            FeatureName = "JOINT_DESIGN_EC3";
            return true;
        }
        /// <summary>
        /// Required by the interface; the notice and its argument are ignored.
        /// </summary>
        public void InvalidFeature(int reserved)
        {
        }
        /// <summary>
        /// Import and export are unavailable, so both names are empty.
        /// </summary>
        public string GetExportName()
        {
            return "";
        }
        public string GetImportName()
        {
            return "";
        }
        /// <summary>
        /// Returns the report path the host should open: the module output base name plus .txt for
        /// the quick report, otherwise .rtf or .html. For example, base "joint" with stored format
        /// 1 gives "joint.html".
        /// </summary>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            if (bQuickReportFilename == true)
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            else
            {
                // Reads the report format stored with the joint for this module and falls back to
                // the global default; 0 selects RTF and any other value HTML. The choice is also
                // written to m_DetailedReportFormat, which CheckJoint and AddJointPicture read, so
                // this call changes later report output.
                int format = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", (object)Utils.getDefaultINT("C0_JointDesignReportFormat"));
                if (format == 0)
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
        /// Only checking with load cases is offered. Presizing, import and export are reported as
        /// unavailable, which matches the stub methods that return eNotProcessed.
        /// </summary>
        public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
        {
            bCheckAvailable = true; bPresizeAvailable = false; bImportAvailable = false; bExportAvailable = false;
            bUseLoadCasesAvailable = true;
        }
        /// <summary>
        /// Creates the torsor dialog, binds it to this module and passes its window handle to a new
        /// host rule page. The dialog lives until FreeUserPages disposes it. The page title is a
        /// host resource identifier.
        /// </summary>
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            m_TorsorsPage = new TorsorsDlg(false, false);
            m_TorsorsPage.setJoint(this);

            RulePage page = m_joint.CreateRulePage();
            page.title = 88136;

            page.hWnd = m_TorsorsPage.Handle.ToInt32();
            pagesRet.Add(page);
        }
        /// <summary>
        /// Same pattern for the settings dialog. The sheet prompt and the page title use a host
        /// resource identifier, and the dialog lives until FreeUserPages.
        /// </summary>
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            pPropSheetData.SheetPrompt = 88140;

            m_SettingsPage = new SettingsDlg();
            m_SettingsPage.setJoint(this);

            RulePage page1 = m_joint.CreateRulePage();
            page1.title = 88140;

            page1.hWnd = m_SettingsPage.Handle.ToInt32();
            pagesSettingsRet.Add(page1);
        }
        /// <summary>
        /// Puts the simple torsor dialog's handle into the page the host passes in;
        /// FreeUserTorsorsPage releases the dialog.
        /// </summary>
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            m_SimpleTorsorsPage.setJoint(this);

            pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
        }
        /// <summary>
        /// Import is unavailable; returns not processed without touching the model.
        /// </summary>
        public eJointStatus ImportJoint()
        {
            eJointStatus eJStat = eJointStatus.eNotProcessed;
            return eJStat;
        }
        /// <summary>
        /// Presizing is unavailable per GetProcessingModes; returns not processed without changing
        /// the joint.
        /// </summary>
        public eJointStatus PresizeJoint()
        {
            eJointStatus eJStat = eJointStatus.eNotProcessed;
            return eJStat;
        }
        /// <summary>
        /// Runs the whole design check and writes both reports. Order matters: setDefaultValues
        /// loads forces, case names and materials; readFillerData reads parameters;
        /// setInputBeamData creates the formatter; the pattern and geometry routines then fill the
        /// column-side force arrays and the gusset length before the per-case loop reads them. The
        /// result starts as eProcessedOk, and each check's status is ORed into it.
        /// </summary>
        public eJointStatus CheckJoint()
        {
            eJointStatus eJStat = eJointStatus.eNotProcessed;

            // At least two input objects are needed: index 0 is reported as the column and index 1
            // as the diagonal. With fewer, the method returns eNotProcessed and writes no report.
            int nInputObjs = m_joint.InputObjects.Count;
            if (nInputObjs < 2)
                return eJStat;

            eJStat = eJointStatus.eProcessedOk;

            //Generate the report
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["SingleGusset_ReportTitle"];

            bool bShowLoadCaseName = true;
            // Must run before anything that reads m_dfN, m_sCaseName, the column-side arrays or
            // the materials. It also decides whether case names become chapter titles.
            setDefaultValues(true, out bShowLoadCaseName);

            JointFillerData fillerData = new JointFillerData();
            // The struct starts with every field zero or null. Parameters that readFillerData
            // skips, such as the column bolt group when the connection type is 1 or less, stay
            // zero or null.
            readFillerData(ref fillerData);

            // Creates the formatter behind GenericString. The chapter titles inside the loop below
            // depend on it having run.
            setInputBeamData(Report);
            // The sketch comes from the host's bitmap library; without it the report goes on without the sketch.
            try { AddJointPicture(Report); } catch (Exception) { }

            // The column and end-plate patterns start as empty placeholders, so later calls always
            // receive an object. The pattern routines replace them through their out parameters
            // when that branch runs.
            RectangularBoltPattern BoltPattern;
            RectangularBoltPattern BoltPatternOnColumn = new RectangularBoltPattern(m_DesignSystem, 0, 0, 16.0, 2);
            RectangularBoltPattern BoltPatternOnEndPlate = new RectangularBoltPattern(m_DesignSystem, 0, 0, 16.0, 2);

            // The bracing pattern comes from the diagonal bolt parameters. With zero lines or zero
            // columns it holds no bolts, and that later selects the weld path.
            getBoltPattern(fillerData, out BoltPattern);
            double dLeftOffset = 0;
            double dRightOffset = 0;
            double dLeftOffset4EP = 0;
            double dRightOffset4EP = 0;
            // Bolted column connection (types 2 or 3) or bolted end plate: both pattern routines
            // run, in this order. Each writes m_dGussetLengthAtColumn and, when it reaches its
            // force loop, the three column-side arrays. The end-plate values therefore replace the
            // bolted ones whenever the second routine runs to its end.
            if (fillerData.nBGConnectionType == 2 || fillerData.nBGConnectionType == 3 || fillerData.nCreateEndPlatePg9 == 2)
            {
                getBoltPatternOnColumn_BoltedConnection(fillerData, BoltPattern, out BoltPatternOnColumn, out dLeftOffset, out dRightOffset);
                getBoltPatternOnColumn_EndPlateConnection(fillerData, BoltPattern, out BoltPatternOnEndPlate, out dLeftOffset4EP, out dRightOffset4EP);
            }
            else
            {
                //add forces values if there is no bolted connection
                computeForcesForWeldedConnection(fillerData, BoltPattern);
            }

            // One pass per load case. Index i picks the matching entries of m_dfN and the
            // column-side arrays, and the length of m_sCaseName fixes the count.
            int nCases = m_sCaseName.Length;
            for (int i = 0; i < nCases; i++)
            {
                // Case chapters are left out when setDefaultValues found a single SimpleMax case.
                if (bShowLoadCaseName == true)
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

                // Bracing-to-gusset connection: bolts are checked when the pattern has both counts
                // nonzero. Otherwise a weld is checked only if a weld location is set, so zero
                // bolts and a zero location add no connection check.
                if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
                    eJStat |= checkBolts(Report, BoltPattern, fillerData, i);
                else if (fillerData.nWeldLocationDiagonalGusset != 0)
                    eJStat |= checkWeldOnBracing(Report, BoltPattern, fillerData, i);
                // The bracing and gusset checks run for every case, whatever the connection type.
                eJStat |= checkBracing(Report, BoltPattern, fillerData, i);
                eJStat |= checkGusset(Report, BoltPattern, fillerData, i);

                //if the connection is modeled with endplate
                if (fillerData.nCreateEndPlatePg9 == 2)
                {
                    Report.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_EP"]);
                    addColumnForcesValues(Report, i);
                    eJStat |= checkBoltsOnEndPlate(Report, BoltPatternOnEndPlate, fillerData, dLeftOffset4EP, dRightOffset4EP, i);
                    eJStat |= checkEndPlate(Report, BoltPatternOnEndPlate, fillerData, i);
                }
                else if (fillerData.nCreateEndPlatePg9 == 1)
                {
                    Report.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_EPWeld"]);
                    addColumnForcesValues(Report, i);
                    eJStat |= checkWeldOnEndPlate(Report, fillerData, i);
                }
                else if (fillerData.nBGConnectionType > 1)
                {
                    Report.AddChapter(Prompts.Instance["JCheck_ColumnGussConnection_Bolted"]);
                    addColumnForcesValues(Report, i);
                    eJStat |= checkBoltsOnColumn(Report, BoltPatternOnColumn, fillerData, dLeftOffset, dRightOffset, i);
                    eJStat |= checkGussetAtColumn(Report, BoltPatternOnColumn, fillerData, i);
                }

                // The gusset weld is checked for types 1 and 3. Without an end plate, type 3
                // therefore gets both the bolted-column checks above and this weld check.
                if (fillerData.nBGConnectionType == 1 || fillerData.nBGConnectionType == 3)
                    eJStat |= checkWeldOnGusset(Report, fillerData, i);
            }

            // After all cases, capacity figures are stored on the joint and the reports are
            // written: the short .txt every time, then the detailed one in the format
            // setDefaultValues chose.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            Report.SetSupportMathMl(true);
            Report.SetSupportGreekLetters(true);
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            else
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

            return eJStat;
        }

        // recalculates the max torsor simple.
        private double[] m_dfN, m_dfMc, m_dfNc, m_dfVc;
        /// <summary>
        /// Load-case names from computeTheEfforts. The length fixes how many entries of m_dfN,
        /// m_dfMc, m_dfNc and m_dfVc every loop reads. setDefaultValues keeps all five the same
        /// length by sizing the three column arrays from it.
        /// </summary>
        private string[] m_sCaseName;
        /// <summary>
        /// Plain get and set over m_nRecalculateSimpleMaxTorsor, which the constructor sets to 0.
        /// </summary>
        public int RecalculateSimpleMaxTorsor
        {
            get { return m_nRecalculateSimpleMaxTorsor; }
            set { m_nRecalculateSimpleMaxTorsor = value; }
        }


        /// <summary>
        /// Tells the host which joint parameter names this module depends on, as a string array
        /// placed in the ref argument.
        /// </summary>
        public void GetUsedParameters(ref System.Array pUsedParams)
        {
            string[] strParams = { 
                                    "PlateThickness", 
                                    "DistBtwBeams",
                                    "Chamfer",
                                    "GussetPlCentered",
                                    "GDDiameter",
                                    "GDNoLines",
                                    "GDNoColumns",
                                    "DistBoltDiag",
                                    "IntermedDistLines",
                                    "DistBoltGusset",
                                    "EdgeDist",
                                    "IntermedDistCols",
                                    "Projection1",
                                    "Projection2",
                                    "Projection3",
                                    "DiagGussetWeldLocation",
                                    "BeamGussetWeldTh",
                                    "DiagGussetWeldTh",
                                    "WeldLength",
                                    "Thickness",
                                    "Stiffener",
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
                                    "NumberOfBolts_New",
                                    "IntermediateDistance",
                                    "EdgeDistance3",
                                    "EdgeDistance4",
                                    "Offset2",
                                    "BoltsDiameter",
                                    "SlottedParts",
                                    "SlotDirection",
                                    "SlotOffset",
                                    "SlotLength",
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
                                    "DistGussetBoltAcross"
                                 };
            pUsedParams = strParams;
        }
        #endregion

        /// <summary>
        /// Checks the gusset plate under the case's diagonal force. It sets how many plates share
        /// the load and the free distance between members. For welded bracing it adds weld and
        /// bracing-height data, and for compression it adds a buckling radius and area. It then
        /// calls the strength check with the signed force.
        /// </summary>
        private eJointStatus checkGusset(JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                JointFillerData fillerData,
                                                int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;
            GussetStrengthCheck gussetCheck = new GussetStrengthCheck(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                m_DesignSystem, BoltPattern, m_PlateMaterial, fillerData.dPlateThickness);

            // Two identical plates only when the centred setting is 2; any other value counts one.
            gussetCheck.NumberOfIdenticalConnObjs = (fillerData.nGussetPlCentered == 2) ? 2 : 1;
            // Measured from the model geometry rather than read from parameters; see
            // ComputeDistBtwBeams.
            gussetCheck.DistBtwMembers = ComputeDistBtwBeams(fillerData, BoltPattern);

            // Runs when nh is zero (no bracing bolts). The weld length given to the check is the
            // mean of the top and bottom seams, e.g. 120 and 100 give 110, and the bracing height
            // is W or H depending on orientation. ComputeWeldData4Bracing also updates both gusset
            // fields as a side effect.
            if (BoltPattern.nh == 0 || BoltPattern.nh == 0)
            {
                double dWeldLengthTop;
                double dWeldLengthBottom;
                double dEdgeDistTop;
                double dEdgeDistBottom;
                ComputeWeldData4Bracing(fillerData, BoltPattern, out dWeldLengthTop, out dWeldLengthBottom,
                                              out dEdgeDistTop, out dEdgeDistBottom);
                gussetCheck.WeldLength = (dWeldLengthTop + dWeldLengthBottom) / 2.0;

                bool bIsMainBeamRotated = false;
                // The diagonal is passed first and the column second, the same order checkBracing
                // and checkBolts use.
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[1], (IBeam)m_joint.InputObjects[0], out bIsMainBeamRotated, true);
                if (bIsMainBeamRotated == true)
                    gussetCheck.BracingHeightAtGusset = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.INSP_W);
                else
                    gussetCheck.BracingHeightAtGusset = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.INSP_H);
            }

            // Only a force below -1E-6 counts as compression. Tension and near-zero forces skip
            // the buckling inputs.
            if (m_dfN[nTorsorsIndex] < -1E-6)			// compression
            {
                double dStiff1Width, dStiff2Width;
                getStiffenerWidth(fillerData, out dStiff1Width, out dStiff2Width);
                double dGussetWidth = 0;

                bool isMainBeamRotated = false;
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out isMainBeamRotated, true);
                // When the column is rotated, its flange thickness comes off each stiffener width
                // and negative results are clamped: widths 80 and 5 with a flange of 12 give 68
                // and 0.
                if (isMainBeamRotated == true)
                {
                    dGussetWidth = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.INSP_tf);
                    dStiff1Width = Math.Max(0, dStiff1Width - dGussetWidth);
                    dStiff2Width = Math.Max(0, dStiff2Width - dGussetWidth);
                }

                double dArea;
                // Utils combines the buckling height from getBucklingHeight with the plate and
                // stiffener sizes to give the radius of gyration. The buckling area comes back
                // through the out argument.
                gussetCheck.GyrationRadius = Utils.getGyrationRadiusAndBucklingArea(getBucklingHeight(fillerData, BoltPattern,
                                                                                                            gussetCheck.DistBtwMembers, gussetCheck.WeldLength,
                                                                                                            gussetCheck.BracingHeightAtGusset),
                                                                                    fillerData.dPlateThickness, dStiff1Width, dStiff2Width, fillerData.dStiffThickness, out dArea);
                gussetCheck.BucklingArea = dArea;
            }

            // Any nonzero return from the strength check marks the case as a non-conformity.
            if (gussetCheck.Check(m_dfN[nTorsorsIndex]) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            return eJStat;
        }
        /// <summary>
        /// Returns the plate height used for buckling. Without stiffeners, it widens a base width
        /// by 30 degrees on each side over half the member gap plus the connection length. With
        /// stiffeners, it uses 30 times the root of 235 over the plate yield strength, plus the
        /// stiffener thickness.
        /// </summary>
        private double getBucklingHeight(JointFillerData fillerData, RectangularBoltPattern BoltPattern, double dDistBtwBeams, double dWeldLength, double BracingHeightAtGusset)
        {
            if (fillerData.nStiffener == 0)
            {
                double dBucklingHeight;
                double dDistBtwEndPlEndRow;
                // The base is the second column spacing, taken only when the pattern has more than
                // two column spacings; otherwise the base is 0.
                if (BoltPattern.IntermedDistCols.Length > 2)
                    dBucklingHeight = BoltPattern.IntermedDistCols[1];
                else
                    dBucklingHeight = 0.0;

                dDistBtwEndPlEndRow = 0.0;
                // Bolted: the connection length is the sum of all row spacings except the last,
                // e.g. rows 40, 70, 40 give 110.
                if (BoltPattern.nh != 0 && BoltPattern.nv != 0)
                {
                    for (int i = 0; i < BoltPattern.IntermedDistRows.Length - 1; i++)
                        dDistBtwEndPlEndRow += BoltPattern.IntermedDistRows[i];
                }
                else
                {
                    // Welded: the weld length is the connection length and the bracing height
                    // replaces the base.
                    dDistBtwEndPlEndRow = dWeldLength;
                    dBucklingHeight = BracingHeightAtGusset;
                }

                // Example: base 60, distance 100, connection length 60 gives 60 + 2*tan30°*(50 + 60) ≈ 60 + 127 = 187.
                return dBucklingHeight + 2.0 * Math.Tan(Math.PI / 6) * (dDistBtwBeams / 2.0 + dDistBtwEndPlEndRow);
            }
            else
            {
                // With stiffeners: Fy 355 gives 30 × √(235/355) = 30 × 0.814 ≈ 24.4, plus a
                // stiffener of 10, so 34.4. Fy 235 gives exactly 30 plus the thickness.
                return (30.0 * Math.Sqrt(235.0 / m_PlateMaterial.Fy) + fillerData.dStiffThickness);
            }
        }

        /// <summary>
        /// Checks the diagonal member itself against the case force. It uses the full outer section
        /// area and the thickness and height the diagonal presents to the gusset.
        /// </summary>
        private eJointStatus checkBracing(JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                    JointFillerData fillerData,
                                                    int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            bool isMainBeamRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[1], (IBeam)m_joint.InputObjects[0], out isMainBeamRotated, true);

            // The area is that of the profile's outer polygon.
            double dArea = ((DSCGEOMCOMLib.AugPolygon3d)((IBeam)m_joint.InputObjects[1]).getProfType().getOuterAugPolygon(true, 0, false, false)).Area;
            ProfileData profData = new ProfileData();
            Utils.setProfileData((IBeam)m_joint.InputObjects[1], ref profData);
            BracingStrengthCheck bracingCheck = new BracingStrengthCheck(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                            m_DesignSystem, BoltPattern, profData, m_DiagonalMaterial, dArea);
            // One identical object per input beyond the column: 2 inputs give 1, 3 inputs give 2.
            bracingCheck.NumberOfIdenticalConnObjs = m_joint.InputObjects.Count - 1;
            // Rotated: the flange thickness and the width W face the gusset; otherwise the web
            // thickness and the height H.
            if (isMainBeamRotated)
            {
                bracingCheck.BracingThicknessAtGusset = profData.tf;
                bracingCheck.BracingHeightAtGusset = profData.W;
            }
            else
            {
                bracingCheck.BracingThicknessAtGusset = profData.tw;
                bracingCheck.BracingHeightAtGusset = profData.H;
            }

            if (bracingCheck.Check(m_dfN[nTorsorsIndex]) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            return eJStat;
        }

        /// <summary>
        /// Checks the bolts joining the gusset to the column for the case's column-side moment,
        /// normal and shear forces. The two plies are the gusset plate and the column web, each
        /// with its own ultimate strength.
        /// </summary>
        private eJointStatus checkBoltsOnColumn(JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                JointFillerData fillerData, double dLeftOffset, double dRightOffset,
                                                int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            double[] dThickness = new double[2];
            double[] dFu = new double[2];

            double dTotalWidth = 0;
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                dTotalWidth += BoltPattern.IntermedDistRows[i];

            dThickness[0] = fillerData.dPlateThickness;
            dThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.INSP_tw);

            dFu[0] = m_PlateMaterial.Fu;
            dFu[1] = m_ColumnMaterial.Fu;

            BoltStrengthCheck boltCheck = new BoltStrengthCheck(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                m_DesignSystem, BoltPattern, dThickness, dFu);

            // The column ply takes the left offset computed with the bolt pattern; the plate ply
            // has none.
            boltCheck.BoltHorizontalLeftOffset[0] = 0;
            boltCheck.BoltHorizontalLeftOffset[1] = dLeftOffset;
            boltCheck.ThreadCondition = m_BoltThreadCondition;
            boltCheck.BoltStandard = fillerData.sBGBoltsStandard;
            boltCheck.BoltMaterial = fillerData.sBGBoltsMaterial;
            boltCheck.NumberOfIdenticalConnObjs = 1;
            // Bolts count as on both sides of the column only when CreateBoltsInside is 1.
            boltCheck.BoltsOnBothSidesOfTheColumn = (fillerData.nCreateBoltsInside == 1);
            boltCheck.BoltPositionForGussetJoints = (byte)1;

            // The check gets the signed forces, while the weld checks pass magnitudes.
            if (boltCheck.Check(m_dfMc[nTorsorsIndex], m_dfNc[nTorsorsIndex], m_dfVc[nTorsorsIndex]) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            return eJStat;
        }
        /// <summary>
        /// Checks the end-plate bolts on the column. Bearing and shear are checked with zero
        /// moment; combined shear and tension follow only when the column-side normal force is
        /// positive.
        /// </summary>
        private eJointStatus checkBoltsOnEndPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                    JointFillerData fillerData, double dLeftOffset, double dRightOffset,
                                                    int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            double[] dThickness = new double[2];
            double[] dFu = new double[2];

            dThickness[0] = fillerData.dPlateThickness;
            bool isMainBeamRotated = false;
            // Column first, diagonal second. If rotated, the second ply is the column web,
            // otherwise its flange, and ColumnSituation is set to the opposite of the flag.
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out isMainBeamRotated, true);
            if (isMainBeamRotated == true)
                dThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.INSP_tw);
            else
                dThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.INSP_tf);

            dFu[0] = m_PlateMaterial.Fu;
            dFu[1] = m_ColumnMaterial.Fu;

            BoltStrengthCheck boltCheck = new BoltStrengthCheck(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                m_DesignSystem, BoltPattern, dThickness, dFu);

            boltCheck.ColumnSituation = (!isMainBeamRotated);
            // All vertical offsets are zero. Only the horizontal offsets of the second ply carry
            // the plate overhangs from getBoltPatternOnColumn_EndPlateConnection.
            boltCheck.BoltVerticalTopOffset[0] = 0;
            boltCheck.BoltVerticalTopOffset[1] = 0;
            boltCheck.BoltVerticalBottomOffset[0] = 0;
            boltCheck.BoltVerticalBottomOffset[1] = 0;
            boltCheck.BoltVerticalBottomOffset[2] = 0;
            boltCheck.BoltHorizontalLeftOffset[0] = 0;
            boltCheck.BoltHorizontalLeftOffset[1] = dLeftOffset;
            boltCheck.BoltHorizontalRightOffset[0] = 0;
            boltCheck.BoltHorizontalRightOffset[1] = dRightOffset;
            boltCheck.ThreadCondition = m_BoltThreadCondition;
            boltCheck.BoltStandard = fillerData.sBoltsStandard;
            boltCheck.BoltMaterial = fillerData.sBoltsMaterial;
            boltCheck.NumberOfIdenticalConnObjs = 1;
            // Slot settings come straight from the parameters, so the check sees the same slotted
            // parts as the hole sizes built into the pattern.
            boltCheck.SlottedHoles = fillerData.nSlottedParts;
            boltCheck.SlottedDirection = fillerData.nSlotDirection;
            boltCheck.BoltCheckingOnMain = true;
            boltCheck.BoltPositionForGussetJoints = (byte)2;
            // The diagonal's web thickness is passed as the beam web.
            boltCheck.BeamWebThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.INSP_tw);

            // The moment is passed as 0.0; this bolt check uses only the normal and shear forces.
            if (boltCheck.Check(0.0, m_dfNc[nTorsorsIndex], m_dfVc[nTorsorsIndex]) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            // The interaction check runs for positive Nc only; zero or negative Nc skips it.
            if (m_dfNc[nTorsorsIndex] > 0)
            {
                if (boltCheck.BoltShearAndTensionVerification(m_dfNc[nTorsorsIndex], m_dfVc[nTorsorsIndex], 0.0) != 0)
                    eJStat = eJointStatus.eProcessedWithNonConformityOrError;
            }

            return eJStat;
        }
        /// <summary>
        /// Checks the gusset where it is bolted to the column in shear: once across the column with
        /// |Nc| and once along it with |Vc|.
        /// </summary>
        private eJointStatus checkGussetAtColumn(JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                JointFillerData fillerData,
                                                int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            // The height is the sum of all row spacings and the width the sum of all column
            // spacings of the column pattern. Both include the two edge distances.
            double dTotalHeight = 0.0;
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                dTotalHeight += BoltPattern.IntermedDistRows[i];

            double dTotalWidth = 0.0;
            for (int i = 0; i < BoltPattern.IntermedDistCols.Length; i++)
                dTotalWidth += BoltPattern.IntermedDistCols[i];

            ShearVerification ShearCheck = new ShearVerification(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                 m_DesignSystem, BoltPattern, dTotalWidth, fillerData.dPlateThickness, m_PlateMaterial);

            ShearCheck.NumberOfIdenticalConnObjs = 1;

            // First check: ShearCheckingOnMain is true, the direction is across, and the force is
            // the magnitude of Nc.
            ShearCheck.ShearCheckingOnMain = true;
            if (ShearCheck.CheckOnOtherDir(Math.Abs(m_dfNc[nTorsorsIndex])) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            // ObjectHeight is set only now and the flag is switched off. The second check with
            // |Vc| sees the height; the first did not.
            ShearCheck.ObjectHeight = dTotalHeight;
            ShearCheck.ShearCheckingOnMain = false;
            if (ShearCheck.Check(Math.Abs(m_dfVc[nTorsorsIndex])) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            return eJStat;
        }
        /// <summary>
        /// Checks the end plate in shear against |Vc|, with its height taken as the sum of the
        /// end-plate row spacings and the gusset plate's thickness and material.
        /// </summary>
        private eJointStatus checkEndPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                JointFillerData fillerData,
                                                int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            double dTotalHeight = 0.0;
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                dTotalHeight += BoltPattern.IntermedDistRows[i];

            ShearVerification ShearCheck = new ShearVerification(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                 m_DesignSystem, BoltPattern, dTotalHeight, fillerData.dPlateThickness, m_PlateMaterial);

            ShearCheck.NumberOfIdenticalConnObjs = 1;

            ShearCheck.ShearCheckingOnMain = true;
            if (ShearCheck.Check(Math.Abs(m_dfVc[nTorsorsIndex])) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            return eJStat;
        }
        /// <summary>
        /// Checks the bolts joining the diagonal to the gusset under the magnitude of the case
        /// axial force; moment and shear are passed as zero.
        /// </summary>
        private eJointStatus checkBolts(JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                JointFillerData fillerData,
                                                int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            double[] dThickness = new double[2];
            double[] dFu = new double[2];

            dThickness[0] = fillerData.dPlateThickness;
            bool isMainBeamRotated = false;
            // Diagonal first, column second. If rotated, the diagonal's flange faces the plate,
            // otherwise its web, and that thickness becomes the second ply.
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[1], (IBeam)m_joint.InputObjects[0], out isMainBeamRotated, true);
            if (isMainBeamRotated == true)
                dThickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.INSP_tf);
            else
                dThickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.INSP_tw);

            dFu[0] = m_PlateMaterial.Fu;
            dFu[1] = m_DiagonalMaterial.Fu;

            BoltStrengthCheck boltCheck = new BoltStrengthCheck(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                m_DesignSystem, BoltPattern, dThickness, dFu);

            boltCheck.ColumnSituation = true;
            // Shear planes are the larger of the input count minus one and the plate count: 2
            // inputs with centred setting 2 give max(1, 2) = 2.
            boltCheck.NumberOfShearPlanes = Math.Max(m_joint.InputObjects.Count - 1, (fillerData.nGussetPlCentered == 2) ? 2 : 1);
            boltCheck.ThreadCondition = m_BoltThreadCondition;
            boltCheck.BoltStandard = fillerData.sGDBoltsStandard;
            boltCheck.BoltMaterial = fillerData.sGDBoltsMaterial;
            boltCheck.NumberOfIdenticalConnObjs = 1;
            boltCheck.SlottedHoles = 0;
            boltCheck.BoltCheckingOnMain = true;
            boltCheck.SecBeamFlange = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.INSP_tf);
            boltCheck.BeamWebThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.INSP_tw);

            // The total plate thickness counts one or two plates: a 10 plate with centred setting
            // 2 gives 20.
            boltCheck.TiSum_OnPlate = ((fillerData.nGussetPlCentered == 2) ? 2 : 1) * fillerData.dPlateThickness;
            // For beam type "W" the diagonal ply counts once per input beyond the column; any
            // other type counts it twice.
            if (Utils.getBeamType((IBeam)m_joint.InputObjects[1]) == "W")
                boltCheck.TiSum_OnBeam = (m_joint.InputObjects.Count - 1) * dThickness[1];
            else
                boltCheck.TiSum_OnBeam = 2 * dThickness[1];
            boltCheck.BoltPositionForGussetJoints = 0;

            // Only the magnitude of the axial force reaches the check, so tension and compression
            // are treated alike here.
            if (boltCheck.Check(0.0, Math.Abs(m_dfN[nTorsorsIndex]), 0.0) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            return eJStat;
        }
        /// <summary>
        /// Checks the end-plate weld: one seam across the plate width plus two additional seams
        /// along its height. The plate thickness stands for every beam dimension, and the forces
        /// are the magnitudes of the column-side forces.
        /// </summary>
        private eJointStatus checkWeldOnEndPlate(JointDesignReport Report, JointFillerData fillerData,
                                                int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            double dWidth = 0.0;
            double dHeight = 0.0;
            // Height: 0 uses the gusset length at the column, 1 the entered height, and any other
            // value that length plus both height offsets, e.g. 300 + 20 + 30 = 350.
            if (fillerData.nHeightLayoutPg9 == 0)
                dHeight = m_dGussetLengthAtColumn;
            else if (fillerData.nHeightLayoutPg9 == 1)
                dHeight = fillerData.dHeightPg9;
            else
                dHeight = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;

            double dColumnWidth = 0.0;
            bool isMainBeamRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out isMainBeamRotated, true);
            // The column width is W when the column is not rotated, else H.
            if (isMainBeamRotated == false)
                dColumnWidth = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.INSP_W);
            else
                dColumnWidth = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.INSP_H);
            
            // Width: 0 uses the column width, 1 the entered width, and any other value the column
            // width minus both offsets, e.g. 200 − 10 − 15 = 175.
            if (fillerData.nWidthLayoutPg9 == 0)
                dWidth = dColumnWidth;
            else if (fillerData.nWidthLayoutPg9 == 1)
                dWidth = fillerData.dWidthPg9;
            else
                dWidth = dColumnWidth - fillerData.dWidthOffset1Pg9 - fillerData.dWidthOffset2Pg9;

            // Column material first, plate material second.
            Material[] Materials = { m_ColumnMaterial, m_PlateMaterial };
            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                m_DesignSystem, fillerData.dBeamGussetWeldTh, dWidth, Materials);
            WeldCheck.MomentFlangeCase = true;
            WeldCheck.NumberOfIdenticalConnObjs = 1;

            // One main seam runs along the width; two extra seams with the same throat run along
            // the height.
            WeldCheck.NumberOfWeldSeams = 1;
            WeldCheck.NumberOfWeldSeamsAdditional = 2;
            WeldCheck.WeldThicknessAdditional = fillerData.dBeamGussetWeldTh;
            WeldCheck.WeldLengthAdditional = dHeight;

            WeldCheck.BeamData.dHeight = fillerData.dPlateThickness;
            WeldCheck.BeamData.dFlange = fillerData.dPlateThickness;
            WeldCheck.BeamData.dWeb = fillerData.dPlateThickness;
            WeldCheck.BeamData.dWidth = fillerData.dPlateThickness;
            WeldCheck.WeldPosition = 3;

            // Magnitudes of Mc, Nc and Vc are passed, so the force signs do not matter here.
            if (WeldCheck.Check(Math.Abs(m_dfMc[nTorsorsIndex]),
                                Math.Abs(m_dfNc[nTorsorsIndex]),
                                Math.Abs(m_dfVc[nTorsorsIndex])) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;
            return eJStat;
        }
        /// <summary>
        /// Checks the weld of the gusset to its support along the gusset length at the column, with
        /// two seams.
        /// </summary>
        private eJointStatus checkWeldOnGusset(JointDesignReport Report, JointFillerData fillerData,
                                                int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            // The length is whatever m_dGussetLengthAtColumn held last: written by the pattern or
            // force routines before the loop, or by ComputeWeldData4Bracing during earlier checks
            // of the same case.
            double dWidth = m_dGussetLengthAtColumn;
            int nWeldSeams = 2;
            Material[] Materials = { null, m_PlateMaterial };
            // Without an end plate the gusset welds to the column, otherwise to the end plate.
            // WeldPosition follows the same choice, 1 or 2.
            if (fillerData.nCreateEndPlatePg9 == 0)
                Materials[0] = m_ColumnMaterial;
            else
                Materials[0] = m_PlateMaterial;

            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                m_DesignSystem, fillerData.dBeamGussetWeldTh, dWidth, Materials);
            WeldCheck.WeldPosition = fillerData.nCreateEndPlatePg9 == 0 ? 1 : 2;
            WeldCheck.NumberOfWeldSeams = nWeldSeams;

            if (WeldCheck.Check(Math.Abs(m_dfMc[nTorsorsIndex]),
                                Math.Abs(m_dfNc[nTorsorsIndex]),
                                Math.Abs(m_dfVc[nTorsorsIndex])) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            return eJStat;
        }
        /// <summary>
        /// Checks the weld joining the diagonal to the gusset under the magnitude of the case axial
        /// force. Seam lengths, edge distances and the diagonal height come from
        /// ComputeWeldData4Bracing, and the seam count from the first created weld.
        /// </summary>
        private eJointStatus checkWeldOnBracing(JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                JointFillerData fillerData,
                                                int nTorsorsIndex)
        {
            eJointStatus eJStat = eJointStatus.eProcessedOk;

            double dThickness = fillerData.dDiagGussetWeldTh, dWidth;
            double dWeldLengthTop, dWeldLengthBottom;
            double dEdgeDistTop, dEdgeDistBottom;
            // This call also sets m_dDiagHeightAtGusset, which is read below as the beam width for
            // the check.
            ComputeWeldData4Bracing(fillerData, BoltPattern, out dWeldLengthTop, out dWeldLengthBottom,
                                                          out dEdgeDistTop, out dEdgeDistBottom);
            // Centred setting 1 doubles both seams, e.g. 80 and 60 become 160 and 120.
            if (fillerData.nGussetPlCentered == 1)
            {
                dWeldLengthTop *= 2;
                dWeldLengthBottom *= 2;
            }

            // A diagonal whose type is not "W" is treated as an angle unless the centred setting
            // is 1. An angle uses the shorter seam as the width; other sections use the top seam.
            bool bIsBeamAnglek = (Utils.getBeamType((IBeam)m_joint.InputObjects[1]) != "W");
            if (fillerData.nGussetPlCentered == 1)
                bIsBeamAnglek = false;		//for angle welding to gusset plate.
            if (bIsBeamAnglek == true)
                dWidth = Math.Min(dWeldLengthTop, dWeldLengthBottom);
            else
                dWidth = dWeldLengthTop;

            int nWeldSeams = 1;
            int nSeams = -1;
            // Looks at the first created object whose role is Weld. If there is one, any
            // combi-welding result other than -1 gives two seams; no such object, or -1, keeps
            // one.
            for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
            {
                if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld")
                {
                    nSeams = ((IWeld)m_joint.CreatedObjects[i]).IsCombiWelding();
                    break;
                }
            }
            if (nSeams != -1)
                nWeldSeams = 2;

            Material[] Materials = { m_DiagonalMaterial, m_PlateMaterial };
            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(EC3Joints.SingleGusset, new UnitsManager(m_joint.Units), Report,
                                                                m_DesignSystem, dThickness, dWidth, Materials);
            WeldCheck.MomentFlangeCase = false;
            WeldCheck.NumberOfIdenticalConnObjs = 1;
            WeldCheck.NumberOfWeldSeams = nWeldSeams;

            // Only non-angle cases add the bottom seam as an additional weld with the same throat
            // and pass the top and bottom edge distances.
            if (bIsBeamAnglek == false)
            {
                double[] dEdgeDist = { dEdgeDistTop, dEdgeDistBottom };
                WeldCheck.WeldLengthAdditional = dWeldLengthBottom;
                WeldCheck.WeldThicknessAdditional = dThickness;
                WeldCheck.BracingEdgeDist = dEdgeDist;
            }

            // The diagonal's section dimensions go to the check, but the width is the measured
            // diagonal height at the gusset.
            IProfType Data = ((IStraightBeam)m_joint.InputObjects[1]).getProfType();
            WeldCheck.BeamData.dHeight = Data.getGeometricalData(eProfCommonData.INSP_H);
            WeldCheck.BeamData.dFlange = Data.getGeometricalData(eProfCommonData.INSP_tf);
            WeldCheck.BeamData.dWeb = Data.getGeometricalData(eProfCommonData.INSP_tw);
            WeldCheck.BeamData.dWidth = m_dDiagHeightAtGusset;

            // Only the magnitude of the axial force is passed; moment and shear are zero.
            if (WeldCheck.Check(0, Math.Abs(m_dfN[nTorsorsIndex]), 0) != 0)
                eJStat = eJointStatus.eProcessedWithNonConformityOrError;

            return eJStat;
        }
        /// <summary>
        /// Measures the free distance from the column face to the middle of the diagonal's end. It
        /// picks the diagonal reference axis farthest from the plate interface and follows a line
        /// across the diagonal to its far side, using the body or, if that throws, the profile
        /// outline. The midpoint of that span is projected along the diagonal's axis onto the
        /// column face. Returns 0 when no intersection is found.
        /// </summary>
        private double ComputeDistBtwBeams(JointFillerData fillerData, RectangularBoltPattern BoltPattern)
        {
            double dDistBtwBeams = 0.0;
            IStraightBeam mainBeam = (IStraightBeam)m_joint.InputObjects[0];
            IStraightBeam otherBeam = (IStraightBeam)m_joint.InputObjects[1];

            IVector3d vecDirOfOtherBeam = otherBeam.PhysicalCSMid.XAxis;
            ICS3d csMainBeamCutStart = null, csMainBeamCutEnd = null;
            eBeamEnd eMainBeamEndStart = default(eBeamEnd), eMainBeamEndEnd = default(eBeamEnd);
            // The diagonal's cut system against the column gives the face normal and origin. The
            // direction vector is reversed when the cut end is eEndEnd.
            otherBeam.getCutOuterCS(true, (IBeam)mainBeam, ref csMainBeamCutStart, ref csMainBeamCutEnd,
                                      ref eMainBeamEndStart, ref eMainBeamEndEnd, true);
            IVector3d vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            IPoint3d ptInterOfWeb = csMainBeamCutStart.Origin;
            if (eMainBeamEndStart == eBeamEnd.eEndEnd)
                vecDirOfOtherBeam.Multiply(-1.0);

            IPlane plMainBeamFace = (IPlane)new DSCGEOMCOMLib.planeClass();
            plMainBeamFace.CreateFromPointAndNormal(ptInterOfWeb, vecNormalOfMainBeam);
            bool bIsMainBeamRotated = false;
            Utils.isMainBeamRotated(otherBeam, mainBeam, out bIsMainBeamRotated, true);
            IVector3d vecNormalOfOtherBeam;
            if (bIsMainBeamRotated == false)
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.ZAxis;
            else
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.YAxis;

            // Moves the interface origin by dDistBtwBeams against the face normal, e.g. 20 back
            // from the cut origin. The next two steps turn the vector back into the unit normal,
            // which later code relies on.
            IPoint3d ptOrigin = csMainBeamCutStart.Origin;
            IPlane plPlateInterface = (IPlane)new DSCGEOMCOMLib.planeClass();
            vecNormalOfMainBeam.Normalize();
            vecNormalOfMainBeam.Multiply(-1.0 * fillerData.dDistBtwBeams);
            ptOrigin.Add(vecNormalOfMainBeam);
            vecNormalOfMainBeam.Multiply(-1.0);
            vecNormalOfMainBeam.Normalize();
                        
            // Four reference axes of the diagonal (both web faces, web top and web bottom) are
            // projected onto a plane through the column's middle, normal to the diagonal.
            plPlateInterface.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, vecDirOfOtherBeam);
            IPoint3d ptPointOnFullGaugeLine1 = null, ptPointOnFullGaugeLine2 = null, ptPointOnFullGaugeLine3 = null, ptPointOnFullGaugeLine4 = null;
            IVector3d vecAlongGaugeLineOfOtherBeam = null;
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebR, ref ptPointOnFullGaugeLine1, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebL, ref ptPointOnFullGaugeLine2, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebTop, ref ptPointOnFullGaugeLine3, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebBottom, ref ptPointOnFullGaugeLine4, ref vecAlongGaugeLineOfOtherBeam);
            ptPointOnFullGaugeLine1.orthoProject(plPlateInterface);
            ptPointOnFullGaugeLine2.orthoProject(plPlateInterface);
            ptPointOnFullGaugeLine3.orthoProject(plPlateInterface);
            ptPointOnFullGaugeLine4.orthoProject(plPlateInterface);

            // The same plane object is rebuilt as the plate interface, and each projected point is
            // carried along the diagonal onto it.
            plPlateInterface.CreateFromPointAndNormal(ptOrigin, vecNormalOfMainBeam);
            IPoint3d ptFullGaugeLine1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptFullGaugeLine1.setFrom(ptPointOnFullGaugeLine1);
            ptFullGaugeLine1.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine2.setFrom(ptPointOnFullGaugeLine2);
            ptFullGaugeLine2.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine3.setFrom(ptPointOnFullGaugeLine3);
            ptFullGaugeLine3.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine4.setFrom(ptPointOnFullGaugeLine4);
            ptFullGaugeLine4.Project(plPlateInterface, vecDirOfOtherBeam);

            // Keeps the reference point with the longest travel to the interface; the other
            // geometry routines keep the shortest.
            double dMaxDist = Double.MinValue;
            double dTmpDist = ptPointOnFullGaugeLine1.DistanceTo(ptFullGaugeLine1);
            if (dMaxDist < dTmpDist)
            {
                dMaxDist = dTmpDist;
                ptOrigin = ptFullGaugeLine1;
            }
            dTmpDist = ptPointOnFullGaugeLine2.DistanceTo(ptFullGaugeLine2);
            if (dMaxDist < dTmpDist)
            {
                dMaxDist = dTmpDist;
                ptOrigin = ptFullGaugeLine2;
            }
            dTmpDist = ptPointOnFullGaugeLine3.DistanceTo(ptFullGaugeLine3);
            if (dMaxDist < dTmpDist)
            {
                dMaxDist = dTmpDist;
                ptOrigin = ptFullGaugeLine3;
            }
            dTmpDist = ptPointOnFullGaugeLine4.DistanceTo(ptFullGaugeLine4);
            if (dMaxDist < dTmpDist)
            {
                dMaxDist = dTmpDist;
                ptOrigin = ptFullGaugeLine4;
            }

            IPoint3d ptIntWithColFlange = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptIntWithColFlange1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptIntWithColFlange1.setFrom(ptOrigin);
            // A line through that point across the diagonal is cut with its body. Of the first and
            // last hits, the one farther from the point marks the far side.
            ILine3d LineVert = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            LineVert.CreateFromVectorAndPoint(ptOrigin, vecNormalOfOtherBeam);
            try
            {
                IPoint3dArray pts = otherBeam.getAstModeler(eBodyContext.eCutBodyCont).intersectWithLine(LineVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);
                    if (dDist1 > dDist2)
                        ptIntWithColFlange.setFrom(pts[0]);
                    else
                        ptIntWithColFlange.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return dDistBtwBeams;
                }
            }
            catch (Exception exc)
            {
                // Fallback when the body intersection throws: the profile outline is placed at the
                // diagonal's start or end system, flattened onto a plane through the chosen point,
                // and cut with the same line.
                IProfType BeamData = otherBeam.getProfType();
                IAugPolygon3d augPoly = BeamData.getOuterAugPolygon(true, 0.0001, false, false);
                augPoly.TransformBy(otherBeam.getMatSysAsXY2Sys());
                if (eMainBeamEndStart == eBeamEnd.eEndStart)
                    augPoly.TransformBy(otherBeam.PhysicalCSStart.Matrix3d);
                else
                    augPoly.TransformBy(otherBeam.PhysicalCSEnd.Matrix3d);
                IPlane newPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                newPlane.CreateFromPointAndNormal(ptIntWithColFlange1, otherBeam.PhysicalCSMid.XAxis);
                augPoly.orthoProject(newPlane);
                IPoint3dArray pts = augPoly.IntersectWithCurve((ICurve3d)LineVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);
                    if (dDist1 > dDist2)
                        ptIntWithColFlange.setFrom(pts[0]);
                    else
                        ptIntWithColFlange.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return dDistBtwBeams;
                }

                // The fallback keeps only the direction to the outline hit and sets the far point
                // one profile dimension away. It uses W when the diagonal's Y axis is parallel to
                // either column cross axis, otherwise H.
                IVector3d vecToFlangeProf = ptIntWithColFlange.Subtract(ptIntWithColFlange1);
                IVector3d vecYAxis = otherBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis = mainBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis2 = mainBeam.PhysicalCSMid.ZAxis;
                bool bZAxisFlag = vecYAxis.IsParallelWith(vecZAxis);
                bool bZAxisFlag2 = vecYAxis.IsParallelWith(vecZAxis2);
                IProfType Data1 = otherBeam.getProfType();
                double dProfileDist;
                if (bZAxisFlag == true || bZAxisFlag2 == true)
                    dProfileDist = Data1.getGeometricalData(eProfCommonData.INSP_W);
                else
                    dProfileDist = Data1.getGeometricalData(eProfCommonData.INSP_H);

                ptIntWithColFlange.setFrom(ptIntWithColFlange1);
                vecToFlangeProf.Normalize();
                vecToFlangeProf.Multiply(dProfileDist);
                ptIntWithColFlange.Add(vecToFlangeProf);
            }

            // The distance runs from the span's midpoint to its projection, along the diagonal
            // axis, on the column face plane.
            IPoint3d ptMiddlePoint;
            Utils.getMiddlePoint(ptIntWithColFlange, ptIntWithColFlange1, out ptMiddlePoint);
            IPoint3d ptOnPlateFrontFace = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptOnPlateFrontFace.setFrom(ptMiddlePoint);
            ptOnPlateFrontFace.Project(plMainBeamFace, otherBeam.PhysicalCSMid.XAxis);
            dDistBtwBeams = ptMiddlePoint.DistanceTo(ptOnPlateFrontFace);
            return dDistBtwBeams;
        }
        /// <summary>
        /// Derives the welded bracing geometry: top and bottom weld lengths, top and bottom edge
        /// distances from the diagonal's middle, the diagonal height at the gusset
        /// (m_dDiagHeightAtGusset) and the gusset length at the column (m_dGussetLengthAtColumn).
        /// </summary>
        private void ComputeWeldData4Bracing(JointFillerData fillerData, RectangularBoltPattern BoltPattern,
                                                out double dWeldLengthTop, out double dWeldLengthBottom,
                                                out double dEdgeDistTop, out double dEdgeDistBottom)
        {
            // Outputs start at zero. An early return, when no far-side point is found, leaves them
            // at zero and both fields unchanged.
            dWeldLengthTop = 0.0; dWeldLengthBottom = 0.0;
            dEdgeDistTop = 0.0; dEdgeDistBottom = 0.0;

            IStraightBeam mainBeam = (IStraightBeam)m_joint.InputObjects[0];
            IStraightBeam otherBeam = (IStraightBeam)m_joint.InputObjects[1];

            IPoint3d ptOnMainBeam = otherBeam.PhysicalCSMid.Origin;
            IVector3d vecDirOfOtherBeam = otherBeam.PhysicalCSMid.XAxis;
            ICS3d csMainBeamCutStart = null, csMainBeamCutEnd = null;
            eBeamEnd eMainBeamEndStart = default(eBeamEnd), eMainBeamEndEnd = default(eBeamEnd);
            otherBeam.getCutOuterCS(true, (IBeam)mainBeam, ref csMainBeamCutStart, ref csMainBeamCutEnd,
                                      ref eMainBeamEndStart, ref eMainBeamEndEnd, true);
            IVector3d vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            IPoint3d ptInterOfWeb = csMainBeamCutStart.Origin;
            if (eMainBeamEndStart == eBeamEnd.eEndEnd)
                vecDirOfOtherBeam.Multiply(-1.0);

            IPlane plMainBeamFace = (IPlane)new DSCGEOMCOMLib.planeClass();
            bool bIsMainBeamRotated = false;
            Utils.isMainBeamRotated(otherBeam, mainBeam, out bIsMainBeamRotated, true);
            IVector3d vecNormalOfOtherBeam;
            if (bIsMainBeamRotated == false)
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.ZAxis;
            else
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.YAxis;

            IPoint3d ptOrigin = csMainBeamCutStart.Origin;
            IPlane plPlateInterface = (IPlane)new DSCGEOMCOMLib.planeClass();
            vecNormalOfMainBeam.Normalize();
            // Same origin shift as in ComputeDistBtwBeams: back by dDistBtwBeams, with the vector
            // restored to the unit normal afterwards.
            vecNormalOfMainBeam.Multiply(-1.0 * fillerData.dDistBtwBeams);
            ptOrigin.Add(vecNormalOfMainBeam);
            vecNormalOfMainBeam.Multiply(-1.0);
            vecNormalOfMainBeam.Normalize();
            
            // The plane goes through the diagonal end opposite the one the cut reports and is
            // normal to the diagonal.
            IPoint3d ptColumEndPlaneOrigin;
            if (eMainBeamEndStart == eBeamEnd.eEndStart)
                ptColumEndPlaneOrigin = otherBeam.PhysicalCSEnd.Origin;
            else
                ptColumEndPlaneOrigin = otherBeam.PhysicalCSStart.Origin;
            plMainBeamFace.CreateFromPointAndNormal(ptColumEndPlaneOrigin, vecDirOfOtherBeam);
            IPoint3d ptPointOnFullGaugeLine1 = null, ptPointOnFullGaugeLine2 = null, ptPointOnFullGaugeLine3 = null, ptPointOnFullGaugeLine4 = null;
            IVector3d vecAlongGaugeLineOfOtherBeam = null;
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebR, ref ptPointOnFullGaugeLine1, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebL, ref ptPointOnFullGaugeLine2, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebTop, ref ptPointOnFullGaugeLine3, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebBottom, ref ptPointOnFullGaugeLine4, ref vecAlongGaugeLineOfOtherBeam);
            ptPointOnFullGaugeLine1.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine2.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine3.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine4.orthoProject(plMainBeamFace);

            plPlateInterface.CreateFromPointAndNormal(ptOrigin, vecNormalOfMainBeam);
            IPoint3d ptFullGaugeLine1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptFullGaugeLine1.setFrom(ptPointOnFullGaugeLine1);
            ptFullGaugeLine1.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine2.setFrom(ptPointOnFullGaugeLine2);
            ptFullGaugeLine2.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine3.setFrom(ptPointOnFullGaugeLine3);
            ptFullGaugeLine3.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine4.setFrom(ptPointOnFullGaugeLine4);
            ptFullGaugeLine4.Project(plPlateInterface, vecDirOfOtherBeam);

            // The nearest reference point wins here, unlike in ComputeDistBtwBeams.
            double dMinDist = Double.MaxValue;
            double dTmpDist = ptPointOnFullGaugeLine1.DistanceTo(ptFullGaugeLine1);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine1;
            }
            dTmpDist = ptPointOnFullGaugeLine2.DistanceTo(ptFullGaugeLine2);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine2;
            }
            dTmpDist = ptPointOnFullGaugeLine3.DistanceTo(ptFullGaugeLine3);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine3;
            }
            dTmpDist = ptPointOnFullGaugeLine4.DistanceTo(ptFullGaugeLine4);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine4;
            }

            // The high point is the chosen reference point; the low point is the diagonal's far
            // side found below.
            IPoint3d ptHighHeightCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptLowHeightCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptHighHeightCopy1.setFrom(ptOrigin);
            plMainBeamFace.CreateFromPointAndNormal(ptOrigin, vecDirOfOtherBeam);
            ILine3d lnVert = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            lnVert.CreateFromVectorAndPoint(ptOrigin, vecNormalOfOtherBeam);

            // point of out gauge line is first computed along the direction normal to the column
            try
            {
                IPoint3dArray pts = otherBeam.getAstModeler(eBodyContext.eCutBodyCont).intersectWithLine(lnVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);

                    // now check which is the farthest distance to determine gauge line
                    if (dDist1 > dDist2)
                        ptLowHeightCopy1.setFrom(pts[0]);
                    else
                        ptLowHeightCopy1.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return;
                }
            }
            catch (Exception exc)
            {
                IProfType BeamData = otherBeam.getProfType();

                // the profile is duplicated and then scaled in both XAxis & ZAxis
                IAugPolygon3d augPoly = BeamData.getOuterAugPolygon(true, 0.0001, false, false);
                augPoly.TransformBy(otherBeam.getMatSysAsXY2Sys());
                if (eMainBeamEndStart == eBeamEnd.eEndStart)
                    augPoly.TransformBy(otherBeam.PhysicalCSStart.Matrix3d);
                else
                    augPoly.TransformBy(otherBeam.PhysicalCSEnd.Matrix3d);

                // create the project plane w.r.t flange normal to determine the gauge points
                IPlane newPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                newPlane.CreateFromPointAndNormal(ptHighHeightCopy1, otherBeam.PhysicalCSMid.XAxis);
                augPoly.orthoProject(newPlane);
                IPoint3dArray pts = augPoly.IntersectWithCurve((ICurve3d)lnVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);
                    if (dDist1 > dDist2)
                        ptLowHeightCopy1.setFrom(pts[0]);
                    else
                        ptLowHeightCopy1.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return;
                }

                IVector3d vecToFlangeProf = ptLowHeightCopy1.Subtract(ptOrigin);
                IVector3d vecYAxis = otherBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis = mainBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis2 = mainBeam.PhysicalCSMid.ZAxis;
                bool bZAxisFlag = vecYAxis.IsParallelWith(vecZAxis);
                bool bZAxisFlag2 = vecYAxis.IsParallelWith(vecZAxis2);
                IProfType MainBeamData = otherBeam.getProfType();
                double dProfileDist;
                if (bZAxisFlag == true || bZAxisFlag2 == true)
                    dProfileDist = MainBeamData.getGeometricalData(eProfCommonData.INSP_W);
                else
                    dProfileDist = MainBeamData.getGeometricalData(eProfCommonData.INSP_H);

                ptLowHeightCopy1.setFrom(ptOrigin);
                vecToFlangeProf.Normalize();
                vecToFlangeProf.Multiply(dProfileDist);
                ptLowHeightCopy1.Add(vecToFlangeProf);
            }
            // end of compute gauge lines

            vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            ptInterOfWeb = csMainBeamCutStart.Origin;
            // The diagonal's middle point is flattened onto the plane through the high point. The
            // edge distances run from it to the high and low points.
            ptOnMainBeam.orthoProject(plMainBeamFace);
            dEdgeDistTop = ptOnMainBeam.DistanceTo(ptHighHeightCopy1);
            dEdgeDistBottom = ptOnMainBeam.DistanceTo(ptLowHeightCopy1);

            double dBoltsDist = 0.0;						//the distance of the bolt lie between the top and the bottom; in Height Dir
            // Connection length: the sum of all row spacings when bolted, e.g. 40, 70, 40 give
            // 150, or the weld length parameter when welded.
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    dBoltsDist += BoltPattern.IntermedDistRows[i];
            }
            else
            {
                dBoltsDist = fillerData.dWeldLength;
            }

            //Compute height
            m_dDiagHeightAtGusset = ptHighHeightCopy1.DistanceTo(ptLowHeightCopy1);

            // m_dDiagHeightAtGusset has just been set to the high-to-low span. With any chamfer
            // setting other than 0, both weld lengths equal the connection length.
            if (fillerData.nChamfer != 0)
            {
                dWeldLengthTop = dBoltsDist;
                dWeldLengthBottom = dBoltsDist;
            }
            else
            {
                // No chamfer: both edge points are pushed along the diagonal by the connection
                // length and optionally moved apart by the projections. The weld lengths are read
                // where projections land on planes through those points.
                IPoint3d ptUpperStart = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                IPoint3d ptLowerStart = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ptUpperStart.setFrom(ptHighHeightCopy1);
                ptLowerStart.setFrom(ptLowHeightCopy1);
                vecDirOfOtherBeam.Normalize();
                vecDirOfOtherBeam.Multiply(dBoltsDist);
                ptUpperStart.Add(vecDirOfOtherBeam);
                ptLowerStart.Add(vecDirOfOtherBeam);
                IVector3d vecToEndPoint = ptLowerStart.Subtract(ptUpperStart);

                IPlane plBracingFlange = (IPlane)new DSCGEOMCOMLib.planeClass();
                IPlane plColumnFlange = (IPlane)new DSCGEOMCOMLib.planeClass();
                IPoint3d ptCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ptCopy1.setFrom(ptUpperStart);
                IPoint3d ptCopy2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ptCopy2.setFrom(ptLowerStart);
                // the following lines determine the angled start, end points of the weld
                if (Math.Abs(fillerData.dProjection2) > 1E-6)
                {
                    // Projection2 moves the lower copy further from the upper one, and Projection1
                    // moves the upper copy further from the lower one.
                    vecToEndPoint.Normalize();
                    vecToEndPoint.Multiply(fillerData.dProjection2);
                    ptCopy2.Add(vecToEndPoint);
                    vecToEndPoint.Multiply(fillerData.dProjection2);
                }
                if (Math.Abs(fillerData.dProjection1) > 1E-6)
                {
                    vecToEndPoint.Normalize();
                    vecToEndPoint.Multiply(-1.0 * fillerData.dProjection1);
                    ptCopy1.Add(vecToEndPoint);
                    vecToEndPoint.Multiply(-1.0 * fillerData.dProjection1);
                    vecToEndPoint.Normalize();
                }

                // The top plane is normal to the column axis through the upper copy; the
                // column-flange plane is normal to the face through the lower copy.
                plBracingFlange.CreateFromPointAndNormal(ptCopy1, mainBeam.PhysicalCSMid.XAxis);
                plColumnFlange.CreateFromPointAndNormal(ptCopy2, vecNormalOfMainBeam);

                IPoint3d ptEndStartOfTopWeld = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                IPoint3d ptEndStartOfBottomWeld = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ptEndStartOfTopWeld.setFrom(ptUpperStart);
                ptEndStartOfBottomWeld.setFrom(ptUpperStart);
                ptEndStartOfTopWeld.Project(plBracingFlange, otherBeam.PhysicalCSMid.XAxis);
                ptEndStartOfBottomWeld.Project(plColumnFlange, otherBeam.PhysicalCSMid.XAxis);
                double dDistTop = ptHighHeightCopy1.DistanceTo(ptEndStartOfTopWeld);
                double dDistBottom = ptHighHeightCopy1.DistanceTo(ptEndStartOfBottomWeld);

                // The top length takes the top distance when it is above 1E-6 and shorter than the
                // bottom one, otherwise the bottom one: 80 and 95 give 80; 0 and 95 give 95.
                if (dDistTop > 1E-6 && dDistTop < dDistBottom)
                    dWeldLengthTop = dDistTop;
                else
                    dWeldLengthTop = dDistBottom;

                IPoint3d ptEndEndOfTopWeld = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                IPoint3d ptEndEndOfBottomWeld = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ptEndEndOfTopWeld.setFrom(ptLowerStart);
                ptEndEndOfBottomWeld.setFrom(ptLowerStart);
                ptEndEndOfTopWeld.Project(plColumnFlange, otherBeam.PhysicalCSMid.XAxis);
                ptEndEndOfBottomWeld.Project(plColumnFlange, otherBeam.PhysicalCSMid.XAxis);

                // The bottom length follows the same rule for the lower point.
                dDistTop = ptLowHeightCopy1.DistanceTo(ptEndEndOfTopWeld);
                dDistBottom = ptLowHeightCopy1.DistanceTo(ptEndEndOfBottomWeld);
                if (dDistTop > 1E-6 && dDistTop < dDistBottom)
                    dWeldLengthBottom = dDistTop;
                else
                    dWeldLengthBottom = dDistBottom;
            }
            // end of not chamfered

            IPlane plColumnFlang = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plSplit = (IPlane)new DSCGEOMCOMLib.planeClass();

            // The column flange plane passes through the cut origin. Unless chamfer is 3, the low
            // point moves by Projection3 along the flange, and a split plane through it cuts the
            // diagonal's middle point to give the new low point.
            plColumnFlang.CreateFromPointAndNormal(ptInterOfWeb, vecNormalOfMainBeam);
            IVector3d vecToPoint1 = ptLowHeightCopy1.Subtract(ptOrigin);
            IVector3d vecToPoint2 = ptOrigin.Subtract(ptLowHeightCopy1);
            if (fillerData.nChamfer != 3 && Math.Abs(fillerData.dProjection3) > 1E-6)
            {
                vecToPoint1.Project(plColumnFlang);
                vecToPoint1.Normalize();
                vecToPoint1.Multiply(fillerData.dProjection3);
                ptLowHeightCopy1.Add(vecToPoint1);
                vecToPoint1.Multiply(fillerData.dProjection3);
                vecToPoint1.Normalize();
            }
            plSplit.CreateFromPointAndNormal(ptLowHeightCopy1, vecToPoint1);
            ptLowHeightCopy1.setFrom(ptOnMainBeam);
            ptLowHeightCopy1.orthoProject(plSplit);
            // Chamfer 3 projects along the diagonal's axis; other settings project straight onto
            // the flange plane.
            if (fillerData.nChamfer != 3)
                ptLowHeightCopy1.orthoProject(plColumnFlang);
            else
                ptLowHeightCopy1.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            // The high point moves along the diagonal by the connection length, then by
            // Projection1 in the low-to-high direction, and is placed on the flange plane the same
            // way.
            vecDirOfOtherBeam.Normalize();
            vecDirOfOtherBeam.Multiply(dBoltsDist);
            ptHighHeightCopy1.Add(vecDirOfOtherBeam);

            //description of the chamfer
            if (Math.Abs(fillerData.dProjection1) > 1E-6)
            {
                vecToPoint2.Normalize();
                vecToPoint2.Multiply(fillerData.dProjection1);
                ptHighHeightCopy1.Add(vecToPoint2);
            }
            if (fillerData.nChamfer != 3)
                ptHighHeightCopy1.orthoProject(plColumnFlang);
            else
                ptHighHeightCopy1.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            IPoint3d ptOfOtherBeamOrigin = otherBeam.PhysicalCSMid.Origin;

            //Projection to column flange plane
            ptOfOtherBeamOrigin.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            // Flattening the low point onto planes through the high point, normal to the column's
            // Y and then Z, leaves only their spacing along the column axis. That spacing becomes
            // the gusset length at the column.
            IPlane plUpperAndLowerWeldSeam = (IPlane)new DSCGEOMCOMLib.planeClass();
            plUpperAndLowerWeldSeam.CreateFromPointAndNormal(ptHighHeightCopy1, mainBeam.PhysicalCSMid.YAxis);
            ptLowHeightCopy1.orthoProject(plUpperAndLowerWeldSeam);
            ptOfOtherBeamOrigin.orthoProject(plUpperAndLowerWeldSeam);

            plUpperAndLowerWeldSeam.CreateFromPointAndNormal(ptHighHeightCopy1, mainBeam.PhysicalCSMid.ZAxis);
            ptLowHeightCopy1.orthoProject(plUpperAndLowerWeldSeam);
            ptOfOtherBeamOrigin.orthoProject(plUpperAndLowerWeldSeam);

            m_dGussetLengthAtColumn = ptLowHeightCopy1.DistanceTo(ptHighHeightCopy1);
        }
        /// <summary>
        /// Computes the two stiffener widths beside the gusset. A gusset line is placed through the
        /// diagonal, moved to its middle when centred, and carried onto the column's middle plane.
        /// The distances to the column body's outer hits along the gauge direction, less plate
        /// thickness, give the widths. Any early exit leaves both at zero.
        /// </summary>
        private void getStiffenerWidth(JointFillerData fillerData, out double dStiff1Width, out double dStiff2Width)
        {
            ICS3d csMainBeamCutStart = null, csMainBeamCutEnd = null;
            eBeamEnd eMainBeamEndStart = default(eBeamEnd), eMainBeamEndEnd = default(eBeamEnd);
            IPoint3d ptPointOnFullGaugeLine1 = null, ptPointOnFullGaugeLine2 = null, ptPointOnFullGaugeLine3 = null, ptPointOnFullGaugeLine4 = null;
            IVector3d vecRefAxisDir = null;
            dStiff1Width = 0;
            dStiff2Width = 0;

            // No stiffener: both widths stay zero.
            if (fillerData.nStiffener == 0)
                return;

            IStraightBeam mainBeam = (IStraightBeam)m_joint.InputObjects[0];
            IStraightBeam otherBeam = (IStraightBeam)m_joint.InputObjects[1];

            IPoint3d ptOnMainBeam = otherBeam.PhysicalCSMid.Origin;
            IVector3d vecDirOfOtherBeam = otherBeam.PhysicalCSMid.XAxis;
            otherBeam.getCutOuterCS(true, (IBeam)mainBeam, ref csMainBeamCutStart, ref csMainBeamCutEnd,
                                      ref eMainBeamEndStart, ref eMainBeamEndEnd, true);
            IVector3d vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            if (eMainBeamEndStart == eBeamEnd.eEndEnd)
                vecDirOfOtherBeam.Multiply(-1.0);

            IPlane plMainBeamFace = (IPlane)new DSCGEOMCOMLib.planeClass();
            bool bIsMainBeamRotated = false;
            Utils.isMainBeamRotated(otherBeam, mainBeam, out bIsMainBeamRotated, true);
            IVector3d vecNormalOfOtherBeam;
            IVector3d vecAlongGaugeLineOfOtherBeam;
            // Not rotated: Z is the normal and Y the gauge direction; rotated swaps them.
            if (bIsMainBeamRotated == false)
            {
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.ZAxis;
                vecAlongGaugeLineOfOtherBeam = otherBeam.PhysicalCSMid.YAxis;
            }
            else
            {
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.YAxis;
                vecAlongGaugeLineOfOtherBeam = otherBeam.PhysicalCSMid.ZAxis;
            }

            IPoint3d ptOrigin = csMainBeamCutStart.Origin;
            IPlane plPlateInterface = (IPlane)new DSCGEOMCOMLib.planeClass();
            vecNormalOfMainBeam.Normalize();
            vecNormalOfMainBeam.Multiply(-1.0 * fillerData.dDistBtwBeams);
            ptOrigin.Add(vecNormalOfMainBeam);
            vecNormalOfMainBeam.Multiply(-1.0);
            vecNormalOfMainBeam.Normalize();

            plMainBeamFace.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, vecDirOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebR, ref ptPointOnFullGaugeLine1, ref vecRefAxisDir);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebL, ref ptPointOnFullGaugeLine2, ref vecRefAxisDir);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebTop, ref ptPointOnFullGaugeLine3, ref vecRefAxisDir);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebBottom, ref ptPointOnFullGaugeLine4, ref vecRefAxisDir);
            ptPointOnFullGaugeLine1.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine2.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine3.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine4.orthoProject(plMainBeamFace);

            plPlateInterface.CreateFromPointAndNormal(ptOrigin, vecNormalOfMainBeam);

            IPoint3d ptFullGaugeLine1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptFullGaugeLine1.setFrom(ptPointOnFullGaugeLine1);
            ptFullGaugeLine1.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine2.setFrom(ptPointOnFullGaugeLine2);
            ptFullGaugeLine2.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine3.setFrom(ptPointOnFullGaugeLine3);
            ptFullGaugeLine3.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine4.setFrom(ptPointOnFullGaugeLine4);
            ptFullGaugeLine4.Project(plPlateInterface, vecDirOfOtherBeam);

            // Keeps the farthest reference point, as ComputeDistBtwBeams does.
            double dMaxDist = Double.MinValue;
            double dTmpDist = ptPointOnFullGaugeLine1.DistanceTo(ptFullGaugeLine1);
            if (dMaxDist < dTmpDist)
            {
                dMaxDist = dTmpDist;
                ptOrigin = ptFullGaugeLine1;
            }
            dTmpDist = ptPointOnFullGaugeLine2.DistanceTo(ptFullGaugeLine2);
            if (dMaxDist < dTmpDist)
            {
                dMaxDist = dTmpDist;
                ptOrigin = ptFullGaugeLine2;
            }
            dTmpDist = ptPointOnFullGaugeLine3.DistanceTo(ptFullGaugeLine3);
            if (dMaxDist < dTmpDist)
            {
                dMaxDist = dTmpDist;
                ptOrigin = ptFullGaugeLine3;
            }
            dTmpDist = ptPointOnFullGaugeLine4.DistanceTo(ptFullGaugeLine4);
            if (dMaxDist < dTmpDist)
            {
                dMaxDist = dTmpDist;
                ptOrigin = ptFullGaugeLine4;
            }

            plMainBeamFace.CreateFromPointAndNormal(ptOrigin, vecDirOfOtherBeam);
            ILine3d lnLow = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            lnLow.CreateFromVectorAndPoint(ptOrigin, vecNormalOfOtherBeam);
            IPoint3dArray ptArr;

            // This intersection only confirms that the line meets the diagonal (body or outline);
            // with no hits the widths stay zero.
            try
            {
                ptArr = otherBeam.getAstModeler(eBodyContext.eCutBodyCont).intersectWithLine(lnLow);
                if (ptArr.Count == 0)
                    return;
            }
            catch (Exception exc)
            {
                IProfType BeamData = otherBeam.getProfType();
                IAugPolygon3d augPoly = BeamData.getOuterAugPolygon(true, 0.0001, false, false);
                augPoly.TransformBy(otherBeam.getMatSysAsXY2Sys());
                if (eMainBeamEndStart == eBeamEnd.eEndStart)
                    augPoly.TransformBy(otherBeam.PhysicalCSStart.Matrix3d);
                else
                    augPoly.TransformBy(otherBeam.PhysicalCSEnd.Matrix3d);

                IPlane newPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                newPlane.CreateFromPointAndNormal(ptOrigin, otherBeam.PhysicalCSMid.XAxis);
                augPoly.orthoProject(newPlane);
                ptArr = augPoly.IntersectWithCurve((ICurve3d)lnLow);
                if (ptArr.Count == 0)
                    return;
            }

            vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            ptOnMainBeam.orthoProject(plMainBeamFace);

            if (fillerData.nStiffener == 0)
                return;

            // The cut system is fetched again and its Z reversed to build a frame with the
            // diagonal's direction. A diagonal parallel to that axis returns zero widths.
            otherBeam.getCutOuterCS(true, (IBeam)mainBeam, ref csMainBeamCutStart, ref csMainBeamCutEnd,
                                      ref eMainBeamEndStart, ref eMainBeamEndEnd, true);
            IVector3d csMainBeamCutStartZAxis = csMainBeamCutStart.ZAxis;
            csMainBeamCutStartZAxis.Multiply(-1.0);
            csMainBeamCutStartZAxis.Normalize();

            // if there is a bracing, let's start the computations for the width of the gusdset
            IPoint3d ptEndStart;
            IPoint3d ptEndEnd;
            // The direction runs between the diagonal's ends, with start and end swapped when the
            // cut reports eEndEnd.
            if (eMainBeamEndStart == eBeamEnd.eEndEnd)
            {
                ptEndStart = otherBeam.EndPoint;
                ptEndEnd = otherBeam.StartPoint;
            }
            else
            {
                ptEndEnd = otherBeam.EndPoint;
                ptEndStart = otherBeam.StartPoint;
            }
            IVector3d vecBeamDirection = ptEndEnd.Subtract(ptEndStart);
            vecBeamDirection.Normalize();
            bool bIsParallel = csMainBeamCutStartZAxis.IsParallelWith(vecBeamDirection);
            IVector3d vecNormAtAngle;				//vector normal to the surface at the angle
            if (bIsParallel != true)
                vecNormAtAngle = csMainBeamCutStartZAxis.CrossProduct(vecBeamDirection);
            else
                return;
            vecNormAtAngle.Normalize();
            IVector3d vecYAxisOfOtherBeam_OrthoVecDir = vecNormAtAngle.CrossProduct(vecBeamDirection);
            vecYAxisOfOtherBeam_OrthoVecDir.Normalize();
            IVector3d vecZAxisOfOtherBeam_ParallelVecDir = vecNormAtAngle.CrossProduct(csMainBeamCutStartZAxis);
            vecZAxisOfOtherBeam_ParallelVecDir.Normalize();
            IVector3d vecOrthoUnitAtAngle = csMainBeamCutStartZAxis.CrossProduct(vecZAxisOfOtherBeam_ParallelVecDir);
            vecOrthoUnitAtAngle.Normalize();

            lnLow = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            lnLow.CreateFromVectorAndPoint(ptOnMainBeam, vecAlongGaugeLineOfOtherBeam);
            vecYAxisOfOtherBeam_OrthoVecDir.Multiply(-1.0);
            try
            {
                // The diagonal body without fillets is cut by a line along the gauge direction
                // through the diagonal's middle point, and the hits are sorted along the frame
                // normal.
                IAstModeler modeler = otherBeam.getAstModeler(eBodyContext.eColumNoFillets);
                ptArr = modeler.intersectWithLine(lnLow);
                if (ptArr.Count > 0)
                {
                    Utils.SortPoints(ref ptArr, vecNormAtAngle);
                    ptPointOnFullGaugeLine1 = ptArr[0];
                    ptPointOnFullGaugeLine2 = ptArr[ptArr.Count - 1];

                    IPoint3d ptCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

                    // When the gusset is centred, the first hit moves to the middle of the first
                    // and last hits.
                    if (fillerData.nGussetPlCentered != 0)
                    {
                        IVector3d vecToStiffOrientation = ptPointOnFullGaugeLine1.Subtract(ptPointOnFullGaugeLine2);
                        double dHalfColumnThickness = ptPointOnFullGaugeLine1.DistanceTo(ptPointOnFullGaugeLine2) / 2.0;
                        vecToStiffOrientation.Normalize();
                        vecToStiffOrientation.Multiply(-1.0 * dHalfColumnThickness);
                        ptPointOnFullGaugeLine1.Add(vecToStiffOrientation);
                    }
                    // That point is carried along the diagonal onto the plane through the column's
                    // middle, giving the gusset line.
                    plMainBeamFace.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, vecNormalOfMainBeam);
                    ptPointOnFullGaugeLine1.Project(plMainBeamFace, vecDirOfOtherBeam);

                    ptCopy1.setFrom(ptPointOnFullGaugeLine1);

                    // A line through it along the gauge direction is cut with the column body. The
                    // distances to the first and last sorted hits are the raw widths.
                    IAstModeler modeler2 = mainBeam.getAstModeler(eBodyContext.eCutBodyCont);
                    lnLow.CreateFromVectorAndPoint(ptPointOnFullGaugeLine1, vecAlongGaugeLineOfOtherBeam);
                    ptArr = modeler2.intersectWithLine(lnLow);
                    if (ptArr.Count > 0)
                    {
                        Utils.SortPoints(ref ptArr, vecNormAtAngle);
                        ptPointOnFullGaugeLine1 = ptArr[0];
                        ptPointOnFullGaugeLine2 = ptArr[ptArr.Count - 1];

                        dStiff1Width = ptPointOnFullGaugeLine1.DistanceTo(ptCopy1);
                        dStiff2Width = ptPointOnFullGaugeLine2.DistanceTo(ptCopy1);

                        // Centred gusset: half the plate comes off both sides, e.g. 95 and 95 with
                        // a 10 plate give 90 and 90; stiffener 1 keeps only the first, 2 only the
                        // second. Off-centre: the full plate comes off the first side, stiffener 1
                        // zeroes the second and 2 zeroes the first.
                        if (fillerData.nGussetPlCentered != 0)
                        {
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness / 2.0;
                            dStiff2Width = dStiff2Width - fillerData.dPlateThickness / 2.0;

                            if (fillerData.nStiffener == 1)
                                dStiff2Width = 0;
                            else if (fillerData.nStiffener == 2)
                                dStiff1Width = 0;
                        }
                        else
                        {
                            if (fillerData.nStiffener == 1)
                            {
                                dStiff2Width = 0;
                                dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                            }
                            else if (fillerData.nStiffener == 2)
                            {
                                dStiff1Width = 0;
                            }
                            else
                            {
                                dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // in the case of a C or Z section, the line detection is based upon a trick  
                IProfType BeamData = otherBeam.getProfType();

                // the profile is duplicated and then scaled in both XAxis & ZAxis
                IAugPolygon3d augPoly = BeamData.getOuterAugPolygon(true, 0.0001, false, false);
                // Fallback: the outline replaces the diagonal's body, and the column extent is
                // taken as half its W or H on each side of the column's middle point.
                augPoly.TransformBy(otherBeam.getMatSysAsXY2Sys());
                if (eMainBeamEndStart == eBeamEnd.eEndStart)
                    augPoly.TransformBy(otherBeam.PhysicalCSStart.Matrix3d);
                else
                    augPoly.TransformBy(otherBeam.PhysicalCSEnd.Matrix3d);

                // create the project plane w.r.t flange normal to determine the gauge points
                IPlane newPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                newPlane.CreateFromPointAndNormal(ptOnMainBeam, vecDirOfOtherBeam);
                lnLow.CreateFromVectorAndPoint(ptOnMainBeam, vecAlongGaugeLineOfOtherBeam);
                augPoly.orthoProject(newPlane);
                ptArr = augPoly.IntersectWithCurve((ICurve3d)lnLow);
                if (ptArr.Count > 0)
                {
                    Utils.SortPoints(ref ptArr, vecNormAtAngle);
                    ptPointOnFullGaugeLine1 = ptArr[0];
                    ptPointOnFullGaugeLine2 = ptArr[ptArr.Count - 1];

                    // compute the distance between the web and top flange
                    IPoint3d ptBeamMiddle = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    if (fillerData.nGussetPlCentered != 0)
                    {
                        IVector3d vecBeamWebWeb = ptPointOnFullGaugeLine1.Subtract(ptPointOnFullGaugeLine2);
                        double dHalfColumnThickness = ptPointOnFullGaugeLine1.DistanceTo(ptPointOnFullGaugeLine2) / 2.0;
                        vecBeamWebWeb.Normalize();
                        vecBeamWebWeb.Multiply(-1.0 * dHalfColumnThickness);
                        ptPointOnFullGaugeLine1.Add(vecBeamWebWeb);
                    }
                    plMainBeamFace.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, vecNormalOfMainBeam);
                    ptPointOnFullGaugeLine1.Project(plMainBeamFace, vecDirOfOtherBeam);
                    ptBeamMiddle.setFrom(ptPointOnFullGaugeLine1);

                    // get the end point of the main beam, for computation of the distance between the top flange to the web
                    IPoint3d pt35mm = mainBeam.PhysicalCSMid.Origin;
                    IVector3d vecYAxisOfOtherBeam = otherBeam.PhysicalCSMid.YAxis;
                    IVector3d vecZAxisOfOtherBeam = otherBeam.PhysicalCSMid.ZAxis;
                    IVector3d vecYAxisOfMainBeam = mainBeam.PhysicalCSMid.YAxis;
                    bool bZAxisOfOtherBeamYFlag = vecYAxisOfMainBeam.IsParallelWith(vecYAxisOfOtherBeam);
                    bool bZAxisOfOtherBeamZFlag = vecYAxisOfMainBeam.IsParallelWith(vecZAxisOfOtherBeam);
                    IProfType profTypeOfMain = mainBeam.getProfType();
                    double dProfMainLength;
                    // W when the column's Y axis is parallel to either cross axis of the diagonal,
                    // otherwise H.
                    if (bZAxisOfOtherBeamYFlag == true || bZAxisOfOtherBeamZFlag == true)
                        dProfMainLength = profTypeOfMain.getGeometricalData(eProfCommonData.INSP_W);
                    else
                        dProfMainLength = profTypeOfMain.getGeometricalData(eProfCommonData.INSP_H);

                    // head to the gauge line starting points
                    IPlane newPlane2 = (IPlane)new DSCGEOMCOMLib.planeClass();
                    // Two points at plus and minus half that dimension along the gauge direction
                    // are sorted the same way. The last multiply restores the gauge vector's sign.
                    newPlane2.CreateFromPointAndNormal(ptPointOnFullGaugeLine1, mainBeam.PhysicalCSMid.XAxis);
                    pt35mm.orthoProject(newPlane2);
                    IPoint3d ptCopy2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IPoint3d ptCopy3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    ptCopy2.setFrom(pt35mm);
                    ptCopy3.setFrom(pt35mm);
                    vecAlongGaugeLineOfOtherBeam.Normalize();
                    vecAlongGaugeLineOfOtherBeam.Multiply(dProfMainLength / 2.0);
                    ptCopy2.Add(vecAlongGaugeLineOfOtherBeam);
                    vecAlongGaugeLineOfOtherBeam.Multiply(-1.0);
                    ptCopy3.Add(vecAlongGaugeLineOfOtherBeam);
                    ptArr = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                    ptArr.Add(ptCopy3);
                    ptArr.Add(ptCopy2);
                    vecAlongGaugeLineOfOtherBeam.Multiply(-1.0);

                    Utils.SortPoints(ref ptArr, vecNormAtAngle);
                    ptPointOnFullGaugeLine1 = ptArr[0];
                    ptPointOnFullGaugeLine2 = ptArr[1];
                    dStiff1Width = ptPointOnFullGaugeLine1.DistanceTo(ptBeamMiddle);
                    dStiff2Width = ptPointOnFullGaugeLine2.DistanceTo(ptBeamMiddle);

                    if (fillerData.nGussetPlCentered != 0)
                    {
                        dStiff1Width = dStiff1Width - fillerData.dPlateThickness / 2.0;
                        dStiff2Width = dStiff2Width - fillerData.dPlateThickness / 2.0;

                        if (fillerData.nStiffener == 1)
                            dStiff2Width = 0;
                        else if (fillerData.nStiffener == 2)
                            dStiff1Width = 0;
                    }
                    else
                    {
                        if (fillerData.nStiffener == 1)
                        {
                            dStiff2Width = 0;
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                        }
                        else if (fillerData.nStiffener == 2)
                        {
                            dStiff1Width = 0;
                        }
                        else
                        {
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                        }
                    }
                }
            }
        }// end of compute

        /// <summary>
        /// Builds the column-side bolt pattern for a bolted gusset-to-column connection and derives
        /// the column-side forces. The gusset edge points come from the same geometry as
        /// ComputeWeldData4Bracing. Rows run along the gusset length and columns across the column
        /// section, and the moment lever is the distance from the diagonal axis to the bolt group's
        /// centroid.
        /// </summary>
        private void getBoltPatternOnColumn_BoltedConnection(JointFillerData fillerData, RectangularBoltPattern BoltPatternOnBracing,
                                                out RectangularBoltPattern BoltPattern, out double dLeftOffset, out double dRightOffset)
        {
            ICS3d csMainBeamCutStart = null, csMainBeamCutEnd = null;
            eBeamEnd eMainBeamEndStart = default(eBeamEnd), eMainBeamEndEnd = default(eBeamEnd);
            IPoint3d ptPointOnFullGaugeLine1 = null, ptPointOnFullGaugeLine2 = null, ptPointOnFullGaugeLine3 = null, ptPointOnFullGaugeLine4 = null;
            IVector3d vecAlongGaugeLineOfOtherBeam = null;
            dLeftOffset = 0;
            dRightOffset = 0;
            // Empty default, so the out parameter is set on every early return.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, 16, 2);

            IStraightBeam mainBeam = (IStraightBeam)m_joint.InputObjects[0];
            IStraightBeam otherBeam = (IStraightBeam)m_joint.InputObjects[1];

            IPoint3d ptOnMainBeam = otherBeam.PhysicalCSMid.Origin;
            IVector3d vecDirOfOtherBeam = otherBeam.PhysicalCSMid.XAxis;
            otherBeam.getCutOuterCS(true, (IBeam)mainBeam, ref csMainBeamCutStart, ref csMainBeamCutEnd,
                                      ref eMainBeamEndStart, ref eMainBeamEndEnd, true);
            IVector3d vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            IPoint3d ptInterOfWeb = csMainBeamCutStart.Origin;
            if (eMainBeamEndStart == eBeamEnd.eEndEnd)
                vecDirOfOtherBeam.Multiply(-1.0);

            IPlane plMainBeamFace = (IPlane)new DSCGEOMCOMLib.planeClass();
            bool bIsMainBeamRotated = false;
            Utils.isMainBeamRotated(otherBeam, mainBeam, out bIsMainBeamRotated, true);
            IVector3d vecNormalOfOtherBeam;
            if (bIsMainBeamRotated == false)
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.ZAxis;
            else
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.YAxis;

            IPoint3d ptOrigin = csMainBeamCutStart.Origin;
            IPlane plPlateInterface = (IPlane)new DSCGEOMCOMLib.planeClass();
            vecNormalOfMainBeam.Normalize();
            vecNormalOfMainBeam.Multiply(-1.0 * fillerData.dDistBtwBeams);
            ptOrigin.Add(vecNormalOfMainBeam);
            vecNormalOfMainBeam.Multiply(-1.0);
            vecNormalOfMainBeam.Normalize();

            IPoint3d ptColumEndPlaneOrigin;
            if (eMainBeamEndStart == eBeamEnd.eEndStart)
                ptColumEndPlaneOrigin = otherBeam.PhysicalCSEnd.Origin;
            else
                ptColumEndPlaneOrigin = otherBeam.PhysicalCSStart.Origin;
            plMainBeamFace.CreateFromPointAndNormal(ptColumEndPlaneOrigin, vecDirOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebR, ref ptPointOnFullGaugeLine1, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebL, ref ptPointOnFullGaugeLine2, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebTop, ref ptPointOnFullGaugeLine3, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebBottom, ref ptPointOnFullGaugeLine4, ref vecAlongGaugeLineOfOtherBeam);
            ptPointOnFullGaugeLine1.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine2.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine3.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine4.orthoProject(plMainBeamFace);

            plPlateInterface.CreateFromPointAndNormal(ptOrigin, vecNormalOfMainBeam);
            IPoint3d ptFullGaugeLine1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptFullGaugeLine1.setFrom(ptPointOnFullGaugeLine1);
            ptFullGaugeLine1.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine2.setFrom(ptPointOnFullGaugeLine2);
            ptFullGaugeLine2.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine3.setFrom(ptPointOnFullGaugeLine3);
            ptFullGaugeLine3.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine4.setFrom(ptPointOnFullGaugeLine4);
            ptFullGaugeLine4.Project(plPlateInterface, vecDirOfOtherBeam);

            // Nearest reference point, as in ComputeWeldData4Bracing.
            double dMinDist = Double.MaxValue;
            double dTmpDist = ptPointOnFullGaugeLine1.DistanceTo(ptFullGaugeLine1);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine1;
            }
            dTmpDist = ptPointOnFullGaugeLine2.DistanceTo(ptFullGaugeLine2);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine2;
            }
            dTmpDist = ptPointOnFullGaugeLine3.DistanceTo(ptFullGaugeLine3);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine3;
            }
            dTmpDist = ptPointOnFullGaugeLine4.DistanceTo(ptFullGaugeLine4);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine4;
            }

            IPoint3d ptHighHeightCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptLowHeightCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptHighHeightCopy1.setFrom(ptOrigin);
            plMainBeamFace.CreateFromPointAndNormal(ptOrigin, vecDirOfOtherBeam);
            ILine3d lnVert = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            lnVert.CreateFromVectorAndPoint(ptOrigin, vecNormalOfOtherBeam);

            try
            {
                IPoint3dArray pts = otherBeam.getAstModeler(eBodyContext.eCutBodyCont).intersectWithLine(lnVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);
                    if (dDist1 > dDist2)
                        ptLowHeightCopy1.setFrom(pts[0]);
                    else
                        ptLowHeightCopy1.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return;
                }
            }
            catch (Exception exc)
            {
                IProfType BeamData = otherBeam.getProfType();
                IAugPolygon3d augPoly = BeamData.getOuterAugPolygon(true, 0.0001, false, false);
                augPoly.TransformBy(otherBeam.getMatSysAsXY2Sys());
                if (eMainBeamEndStart == eBeamEnd.eEndStart)
                    augPoly.TransformBy(otherBeam.PhysicalCSStart.Matrix3d);
                else
                    augPoly.TransformBy(otherBeam.PhysicalCSEnd.Matrix3d);

                IPlane newPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                newPlane.CreateFromPointAndNormal(ptHighHeightCopy1, otherBeam.PhysicalCSMid.XAxis);
                augPoly.orthoProject(newPlane);
                IPoint3dArray pts = augPoly.IntersectWithCurve((ICurve3d)lnVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);
                    if (dDist1 > dDist2)
                        ptLowHeightCopy1.setFrom(pts[0]);
                    else
                        ptLowHeightCopy1.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return;
                }

                IVector3d vecToFlangeProf = ptLowHeightCopy1.Subtract(ptOrigin);
                IVector3d vecYAxis = otherBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis = mainBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis2 = mainBeam.PhysicalCSMid.ZAxis;
                bool bZAxisFlag = vecYAxis.IsParallelWith(vecZAxis);
                bool bZAxisFlag2 = vecYAxis.IsParallelWith(vecZAxis2);
                IProfType MainBeamData = otherBeam.getProfType();
                double dProfileDist;
                if (bZAxisFlag == true || bZAxisFlag2 == true)
                    dProfileDist = MainBeamData.getGeometricalData(eProfCommonData.INSP_W);
                else
                    dProfileDist = MainBeamData.getGeometricalData(eProfCommonData.INSP_H);

                ptLowHeightCopy1.setFrom(ptOrigin);
                vecToFlangeProf.Normalize();
                vecToFlangeProf.Multiply(dProfileDist);
                ptLowHeightCopy1.Add(vecToFlangeProf);
            }
            // end of compute gauge lines

            vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            ptInterOfWeb = csMainBeamCutStart.Origin;
            ptOnMainBeam.orthoProject(plMainBeamFace);

            // Connection length along the diagonal: the bolt row spacings summed, or the weld
            // length when the bracing is welded.
            double dDistBetweenSussetAndMajorAxis = 0.0;						//the distance of the bolt lie between the top and the bottom; in Height Dir
            if (BoltPatternOnBracing.nv != 0 && BoltPatternOnBracing.nh != 0)
            {
                for (int i = 0; i < BoltPatternOnBracing.IntermedDistRows.Length; i++)
                    dDistBetweenSussetAndMajorAxis += BoltPatternOnBracing.IntermedDistRows[i];
            }
            else
            {
                dDistBetweenSussetAndMajorAxis = fillerData.dWeldLength;
            }

            IPlane plColumnFlang = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plSplit = (IPlane)new DSCGEOMCOMLib.planeClass();

            plColumnFlang.CreateFromPointAndNormal(ptInterOfWeb, vecNormalOfMainBeam);
            IVector3d vecToPoint1 = ptLowHeightCopy1.Subtract(ptOrigin);
            IVector3d vecToPoint2 = ptOrigin.Subtract(ptLowHeightCopy1);
            if (fillerData.nChamfer != 3 && Math.Abs(fillerData.dProjection3) > 1E-6)			//check "Slip Along Normal"
            {
                vecToPoint1.Project(plColumnFlang);
                vecToPoint1.Normalize();
                vecToPoint1.Multiply(fillerData.dProjection3);
                ptLowHeightCopy1.Add(vecToPoint1);
                vecToPoint1.Multiply(fillerData.dProjection3);
                vecToPoint1.Normalize();
            }
            plSplit.CreateFromPointAndNormal(ptLowHeightCopy1, vecToPoint1);
            ptLowHeightCopy1.setFrom(ptOnMainBeam);
            ptLowHeightCopy1.orthoProject(plSplit);
            if (fillerData.nChamfer != 3)
                ptLowHeightCopy1.orthoProject(plColumnFlang);
            else
                ptLowHeightCopy1.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            vecDirOfOtherBeam.Normalize();
            vecDirOfOtherBeam.Multiply(dDistBetweenSussetAndMajorAxis);
            ptHighHeightCopy1.Add(vecDirOfOtherBeam);

            if (Math.Abs(fillerData.dProjection1) > 1E-6)
            {
                vecToPoint2.Normalize();
                vecToPoint2.Multiply(fillerData.dProjection1);
                ptHighHeightCopy1.Add(vecToPoint2);
            }
            if (fillerData.nChamfer != 3)
                ptHighHeightCopy1.orthoProject(plColumnFlang);
            else
                ptHighHeightCopy1.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            // preparation for the projection of the middle beam on the gusset plane
            IPlane newPlane4 = (IPlane)new DSCGEOMCOMLib.planeClass();
            // After the low point is flattened onto the high point's Y and Z planes, all three
            // points go onto the plane through the column's middle. The gusset length and the
            // distances below therefore lie in that plane.
            newPlane4.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, vecNormalOfMainBeam);
            IPoint3d ptDirOnOtherBeam = otherBeam.PhysicalCSMid.Origin;
            ptDirOnOtherBeam.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            IPlane newPlane2 = (IPlane)new DSCGEOMCOMLib.planeClass();
            newPlane2.CreateFromPointAndNormal(ptHighHeightCopy1, mainBeam.PhysicalCSMid.YAxis);
            ptLowHeightCopy1.orthoProject(newPlane2);
            ptDirOnOtherBeam.orthoProject(newPlane2);
            IPlane newPlane3 = (IPlane)new DSCGEOMCOMLib.planeClass();
            newPlane3.CreateFromPointAndNormal(ptHighHeightCopy1, mainBeam.PhysicalCSMid.ZAxis);
            ptLowHeightCopy1.orthoProject(newPlane3);
            ptDirOnOtherBeam.orthoProject(newPlane3);

            ptDirOnOtherBeam.Project(newPlane4, otherBeam.PhysicalCSMid.XAxis);
            ptLowHeightCopy1.orthoProject(newPlane4);
            ptHighHeightCopy1.orthoProject(newPlane4);
            // m_dGussetLengthAtColumn is set here even when the method then returns for a
            // non-bolted type.
            m_dGussetLengthAtColumn = ptLowHeightCopy1.DistanceTo(ptHighHeightCopy1);

            double dLengthBeamWebWeb = ptHighHeightCopy1.DistanceTo(ptDirOnOtherBeam);		// distance on the gusset between the centre of the beam and the upper bound of the gusset

            // Connection types below 2 stop here: the pattern stays empty and the force arrays are
            // not written.
            if (fillerData.nBGConnectionType < 2)
                return;

            // Rows hold the bolts of both groups along the gusset. Columns hold the bolts across,
            // doubled when bolts are created on both sides.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nBoltsInGroup1Along + fillerData.nBoltsInGroup2Along,
                                                    (fillerData.nCreateBoltsInside == 1) ? (2 * fillerData.nNoBoltsAcross) : fillerData.nNoBoltsAcross,
                                                    fillerData.dBGDiameter, 2);
            // Along gusset, traced with groups 2 and 2, edge 40, spacings 70, gap 100 and gusset
            // 400: rows 40, 70, 100, 70, then 400 − 280 = 120. The row spacings add up to the
            // gusset length.
            if (fillerData.nBoltsPositionAlong == 1)			//along gusset
            {
                double dUpImpact = fillerData.dDistGussetBoltAlong;
                int j = 0;
                BoltPattern.IntermedDistRows[0] = fillerData.dDistGussetBoltAlong;
                for (int i = 1; i < fillerData.nBoltsInGroup1Along; i++)
                {
                    BoltPattern.IntermedDistRows[i] = fillerData.dDist4Gr1;
                    dUpImpact += fillerData.dDist4Gr1;
                    j++;
                }
                if (fillerData.nBoltsInGroup1Along > 0)
                {
                    BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along] = fillerData.dDistBtwGroups;
                    dUpImpact += fillerData.dDistBtwGroups;
                    j++;
                }
                else
                {
                    BoltPattern.IntermedDistRows[0] = fillerData.dDistBtwGroups - fillerData.dDist4Gr1 + fillerData.dDistGussetBoltAlong;
                    dUpImpact = BoltPattern.IntermedDistRows[0];
                }
                for (int i = 1; i < fillerData.nBoltsInGroup2Along; i++)
                {
                    j++;
                    BoltPattern.IntermedDistRows[j] = fillerData.dDist4Gr2;
                    dUpImpact += fillerData.dDist4Gr2;
                }
                j++;
                BoltPattern.IntermedDistRows[j] = m_dGussetLengthAtColumn - dUpImpact;
            }
            else								//between gusset middle
            {
                // Centred on the diagonal axis: the first row is the axis distance minus half the
                // gap and group 1's spacings. With axis 200, gap 100, groups of 2 and spacing 70,
                // rows are 80, 70, 100, 70, so the gap spans 150 to 250, centred on 200.
                int j = 0;
                double dDiagImpact = 0;
                double dGap2 = fillerData.dDistBtwGroups / 2.0 + (fillerData.nBoltsInGroup1Along - 1) * fillerData.dDist4Gr1;
                if (fillerData.nBoltsInGroup1Along > 0)
                {
                    BoltPattern.IntermedDistRows[0] = dLengthBeamWebWeb - dGap2;
                    dDiagImpact = BoltPattern.IntermedDistRows[0];
                    for (int i = 1; i < fillerData.nBoltsInGroup1Along; i++)
                    {
                        BoltPattern.IntermedDistRows[i] = fillerData.dDist4Gr1;
                        dDiagImpact += fillerData.dDist4Gr1;
                        j++;
                    }
                    BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along] = fillerData.dDistBtwGroups;
                    dDiagImpact += fillerData.dDistBtwGroups;
                    j++;
                    for (int i = 1; i < fillerData.nBoltsInGroup2Along; i++)
                    {
                        j++;
                        BoltPattern.IntermedDistRows[j] = fillerData.dDist4Gr2;
                        dDiagImpact += fillerData.dDist4Gr2;
                    }
                    j++;
                    BoltPattern.IntermedDistRows[j] = m_dGussetLengthAtColumn - dDiagImpact;
                }
                else						//second group bolt only, and bolt group in the middle of gusset plate.
                {
                    // With no first group the gap stays centred: axis 200 and gap 100 put the
                    // first bolt at 250.
                    BoltPattern.IntermedDistRows[0] = fillerData.dDistBtwGroups / 2.0 + dLengthBeamWebWeb;
                    dDiagImpact = BoltPattern.IntermedDistRows[0];
                    for (int i = 1; i < fillerData.nBoltsInGroup2Along; i++)
                    {
                        j++;
                        BoltPattern.IntermedDistRows[j] = fillerData.dDist4Gr2;
                        dDiagImpact += fillerData.dDist4Gr2;
                    }
                    j++;
                    BoltPattern.IntermedDistRows[j] = m_dGussetLengthAtColumn - dDiagImpact;
                }
            }

            double dHeightOfBeam;
            IAstModeler modeler;
            try
            {
                // Column depth along the face normal: the section height by default, replaced by
                // the span between the first and last body hits when there are at least two. If
                // the body query throws, H or W is chosen from axis parallelism.
                modeler = mainBeam.getAstModeler(eBodyContext.eCutBodyCont);
                ILine3d line = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                line.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin, vecNormalOfMainBeam);
                IPoint3dArray ptArr = modeler.intersectWithLine(line);
                dHeightOfBeam = mainBeam.getProfType().getGeometricalData(eProfCommonData.INSP_H);
                if (ptArr.Count > 1)
                    dHeightOfBeam = ptArr[0].DistanceTo(ptArr[ptArr.Count - 1]);
            }
            catch (Exception exc2)
            {
                IVector3d vecNormToZAxis = mainBeam.PhysicalCSMid.YAxis;
                IVector3d vecNormToZAxisTmp = otherBeam.PhysicalCSMid.YAxis;
                IVector3d vecNormalToXAxisTmp = otherBeam.PhysicalCSMid.ZAxis;
                bool flagForOrientation = vecNormToZAxis.IsParallelWith(vecNormToZAxisTmp);
                bool flagForOrientation2 = vecNormToZAxis.IsParallelWith(vecNormalToXAxisTmp);
                if (flagForOrientation == true || flagForOrientation2 == true)
                    dHeightOfBeam = mainBeam.getProfType().getGeometricalData(eProfCommonData.INSP_H);
                else
                    dHeightOfBeam = mainBeam.getProfType().getGeometricalData(eProfCommonData.INSP_W);
            }
            // end of dHeightOfBeam

            if (fillerData.nCreateBoltsInside == 1)
            {
                // Bolts on both sides: with depth 300, gauge value 50 and one bolt across, the
                // edge is (300 − 100)/2 = 100 and the columns are 100 + DistGussetBoltAcross, 100,
                // 100. The left offset is the negated across distance.
                double dEdge = 2.0 * fillerData.dTrusquinage + 2 * (fillerData.nNoBoltsAcross - 1) * fillerData.dDistBtwBoltsAcross;
                dEdge = (dHeightOfBeam - dEdge) / 2.0;

                dLeftOffset = -1.0 * fillerData.dDistGussetBoltAcross;

                int nCol = 0;
                BoltPattern.IntermedDistCols[0] = dEdge + fillerData.dDistGussetBoltAcross;
                for (int i = 1; i < fillerData.nNoBoltsAcross; i++)
                    BoltPattern.IntermedDistCols[++nCol] = fillerData.dDistBtwBoltsAcross;
                BoltPattern.IntermedDistCols[++nCol] = 2.0 * fillerData.dTrusquinage;
                for (int i = 1; i < fillerData.nNoBoltsAcross; i++)
                    BoltPattern.IntermedDistCols[++nCol] = fillerData.dDistBtwBoltsAcross;
                BoltPattern.IntermedDistCols[++nCol] = dEdge;
            }
            else
            {
                // Bolts on one side: the first column is the gauge value plus the across distance,
                // and the edge is the remainder. The left offset is half the depth less the across
                // distance.
                double dEdge = 2.0 * fillerData.dTrusquinage + 2 * (fillerData.nNoBoltsAcross - 1) * fillerData.dDistBtwBoltsAcross;
                dEdge = (dHeightOfBeam - dEdge) / 2.0;

                dLeftOffset = dHeightOfBeam / 2.0 - fillerData.dDistGussetBoltAcross;

                int nCol = 0;
                BoltPattern.IntermedDistCols[0] = fillerData.dTrusquinage + fillerData.dDistGussetBoltAcross;
                for (int i = 1; i < fillerData.nNoBoltsAcross; i++)
                    BoltPattern.IntermedDistCols[++nCol] = fillerData.dDistBtwBoltsAcross;

                BoltPattern.IntermedDistCols[++nCol] = dEdge;
            }

            // The group centroid is the mean bolt position from getWeightCenterCoordinateOnOneDir
            // plus the first row spacing, laid from the high point toward the low point. Its
            // distance to the projected diagonal axis is the moment lever.
            double dGaugeLineOffset = getWeightCenterCoordinateOnOneDir(BoltPattern.IntermedDistRows);
            IPoint3d ptBeamCenterForOffsetGaugeLine = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IVector3d vecDiff = ptLowHeightCopy1.Subtract(ptHighHeightCopy1);
            ptBeamCenterForOffsetGaugeLine.setFrom(ptHighHeightCopy1);
            vecDiff.Normalize();
            vecDiff.Multiply(dGaugeLineOffset + BoltPattern.IntermedDistRows[0]);
            ptBeamCenterForOffsetGaugeLine.Add(vecDiff);
            double dUpImpact11 = ptBeamCenterForOffsetGaugeLine.DistanceTo(ptDirOnOtherBeam);  // distance from the centroid of the beam to the centroid of the bolted group

            // The angle between the column and diagonal axes is folded into 0..π/2: 2.094 (120°)
            // becomes about 1.047 (60°).
            double dAngle = mainBeam.PhysicalCSMid.XAxis.GetAngle(otherBeam.PhysicalCSMid.XAxis);
            if (dAngle > 1.57079635)
                dAngle = 3.1415927 - dAngle;

            // Per case: Nc = N sin a, Vc = N cos a, and Mc = Nc × lever / 1000. With N = −200, a =
            // 30° and lever 150: Nc = −100, Vc ≈ −173.2, Mc = −15.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                m_dfNc[i] = m_dfN[i] * Math.Sin(dAngle);
                m_dfVc[i] = m_dfN[i] * Math.Cos(dAngle);
                m_dfMc[i] = m_dfN[i] * Math.Sin(dAngle) * dUpImpact11 / 1000.0;
            }
        }
        /// <summary>
        /// Builds the end-plate bolt pattern (the given number of rows, two columns) with its hole
        /// sizes and plate overhangs. It then re-derives the gusset geometry to set
        /// m_dGussetLengthAtColumn and the column-side forces, using the lever to the end-plate
        /// bolt centroid.
        /// </summary>
        private void getBoltPatternOnColumn_EndPlateConnection(JointFillerData fillerData, RectangularBoltPattern BoltPatternOnBracing,
                                                out RectangularBoltPattern BoltPattern, out double dLeftOffset, out double dRightOffset)
        {
            dLeftOffset = 0;
            dRightOffset = 0;
            // With no bolts, the method returns an empty-rowed pattern and leaves the forces and
            // gusset length from the earlier routine.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nNumberOfBolts, 2, fillerData.dBoltsDiameter, 2);
            if (fillerData.nNumberOfBolts == 0)
                return;

            double dTotalHeight = 0.0;
            // Plate height: 0 is the gusset length, 1 the entered height, 2 that length plus both
            // offsets, and 3 built from the bolts, e.g. edges 40 and 40 with 3 bolts at 80 give
            // 240.
            if (fillerData.nHeightLayoutPg9 == 0)
                dTotalHeight = m_dGussetLengthAtColumn;
            else if (fillerData.nHeightLayoutPg9 == 1)
                dTotalHeight = fillerData.dHeightPg9;
            else if (fillerData.nHeightLayoutPg9 == 2)
                dTotalHeight = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
            else
                dTotalHeight = fillerData.dEdgeDistance3 + fillerData.dEdgeDistance4 + (fillerData.nNumberOfBolts - 1) * fillerData.dIntermediateDistance;

            double dHeightSum = 0.0;
            double dEP_Margin;
            // Except for layout 3, the bolts are centred and shifted by Offset2: height 300, 3
            // bolts at 80 and Offset2 10 give a margin of 70 and rows 60, 80, 80, 80.
            if (fillerData.nHeightLayoutPg9 != 3)
            {
                dEP_Margin = (dTotalHeight - (fillerData.nNumberOfBolts - 1) * fillerData.dIntermediateDistance) / 2.0;
                dHeightSum += dEP_Margin - fillerData.dOffset2;
                BoltPattern.IntermedDistRows[0] = dEP_Margin - fillerData.dOffset2;
            }
            else
            {
                dHeightSum += fillerData.dEdgeDistance3;
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3;
            }
            for (int i = 1; i < fillerData.nNumberOfBolts; i++)
            {
                dHeightSum += fillerData.dIntermediateDistance;
                BoltPattern.IntermedDistRows[i] = fillerData.dIntermediateDistance;
            }
            // The last row spacing closes the total, so the row spacings add up to the plate
            // height.
            BoltPattern.IntermedDistRows[fillerData.nNumberOfBolts] = dTotalHeight - dHeightSum;

            bool bIsMainBeamRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsMainBeamRotated, true);
            double dColumnWidth = 0.0;
            // The column width is W when the column is not rotated, otherwise H.
            if (bIsMainBeamRotated == false)
                dColumnWidth = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.INSP_W);
            else
                dColumnWidth = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.INSP_H);

            double dProfileDist;
            // Bolts on the gauge line take the column's gauge distance from Utils; otherwise the
            // Gauge parameter.
            if (fillerData.nBoltsOnGaugeLine == 1)
                Utils.GetGaugeLinesDist((IBeam)(m_joint.InputObjects[0]), out dProfileDist, false);
            else
                dProfileDist = fillerData.dGauge;

            double dWidthSum = 0.0;
            // Layout 0 fits the column: width 200, gauge 100 and Offset1 5 give columns 55, 100,
            // 45 with no overhang. Layout 1 uses the entered width, with equal overhangs of (width
            // − column)/2.
            if (fillerData.nWidthLayoutPg9 == 0)
            {
                dWidthSum = dColumnWidth;		// total width
                BoltPattern.IntermedDistCols[0] = (dWidthSum - dProfileDist) / 2.0 + fillerData.dOffset1;
                BoltPattern.IntermedDistCols[1] = dProfileDist;
                BoltPattern.IntermedDistCols[2] = (dWidthSum - dProfileDist) / 2.0 - fillerData.dOffset1;
            }
            else if (fillerData.nWidthLayoutPg9 == 1)
            {
                dWidthSum = fillerData.dWidthPg9;
                dLeftOffset = (dWidthSum - dColumnWidth) / 2.0;
                dRightOffset = dLeftOffset;
                BoltPattern.IntermedDistCols[0] = (dWidthSum - dProfileDist) / 2.0 + fillerData.dOffset1;
                BoltPattern.IntermedDistCols[1] = dProfileDist;
                BoltPattern.IntermedDistCols[2] = (dWidthSum - dProfileDist) / 2.0 - fillerData.dOffset1;
            }
            else if (fillerData.nWidthLayoutPg9 == 2)
            {
                dWidthSum = dColumnWidth - fillerData.dWidthOffset1Pg9 - fillerData.dWidthOffset2Pg9;
                dLeftOffset = -1.0 * fillerData.dWidthOffset1Pg9;
                dRightOffset = -1.0 * fillerData.dWidthOffset2Pg9;
                // Layout 2 with BoltLayout 1 centres the gauge in the reduced plate. Other values
                // keep the gauge centred on the column and take each width offset off its own
                // side.
                if (fillerData.nBoltLayout == 1)
                {
                    BoltPattern.IntermedDistCols[0] = (dWidthSum - dProfileDist) / 2.0 + fillerData.dOffset1;
                    BoltPattern.IntermedDistCols[1] = dProfileDist;
                    BoltPattern.IntermedDistCols[2] = (dWidthSum - dProfileDist) / 2.0 - fillerData.dOffset1;
                }
                else
                {
                    BoltPattern.IntermedDistCols[0] = (dColumnWidth - dProfileDist) / 2.0 - fillerData.dWidthOffset1Pg9 - fillerData.dOffset1;
                    BoltPattern.IntermedDistCols[1] = dProfileDist;
                    BoltPattern.IntermedDistCols[2] = (dColumnWidth - dProfileDist) / 2.0 - fillerData.dWidthOffset2Pg9 + fillerData.dOffset1;
                }
            }
            else
            {
                // Otherwise the plate is the gauge plus both edge distances, and each overhang is
                // relative to the column's own edge: column 200, gauge 100 and edge 60 give 60 −
                // 50 = 10.
                dWidthSum = dProfileDist + fillerData.dEdgeDistance1 + fillerData.dEdgeDistance2;
                dLeftOffset = fillerData.dEdgeDistance1 - (dColumnWidth - dProfileDist) / 2.0;
                dRightOffset = fillerData.dEdgeDistance2 - (dColumnWidth - dProfileDist) / 2.0;
                BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDistance1;
                BoltPattern.IntermedDistCols[1] = dProfileDist;
                BoltPattern.IntermedDistCols[2] = fillerData.dEdgeDistance2;
            }

            // Index 0 is slotted for parts 2 or 3 and index 1 for parts 1 or 3. A slot lengthens
            // one direction, horizontal for direction 0 and vertical otherwise; every other size
            // is the diameter plus the default tolerance.
            double dTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            for (int i = 0; i < 2; i++)
            {
                if ((i == 0 && (fillerData.nSlottedParts == 2 || fillerData.nSlottedParts == 3)) ||
                    (i == 1 && (fillerData.nSlottedParts == 1 || fillerData.nSlottedParts == 3)))
                {
                    if (fillerData.nSlotDirection == 0)
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + dTolerance;
                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0.0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + dTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0.0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + dTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + dTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0.0;
                    BoltPattern.Hole.VertOffset[i] = 0.0;
                }
            }

            // The gusset edge points are recomputed with the same steps as
            // ComputeWeldData4Bracing, using the bracing pattern for the connection length.
            IStraightBeam mainBeam = (IStraightBeam)m_joint.InputObjects[0];
            IStraightBeam otherBeam = (IStraightBeam)m_joint.InputObjects[1];

            ICS3d csMainBeamCutStart = null, csMainBeamCutEnd = null;
            eBeamEnd eMainBeamEndStart = default(eBeamEnd), eMainBeamEndEnd = default(eBeamEnd);
            IPoint3d ptOnMainBeam = otherBeam.PhysicalCSMid.Origin;
            IVector3d vecDirOfOtherBeam = otherBeam.PhysicalCSMid.XAxis;
            otherBeam.getCutOuterCS(true, (IBeam)mainBeam, ref csMainBeamCutStart, ref csMainBeamCutEnd,
                                      ref eMainBeamEndStart, ref eMainBeamEndEnd, true);
            IVector3d vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            IPoint3d ptInterOfWeb = csMainBeamCutStart.Origin;
            if (eMainBeamEndStart == eBeamEnd.eEndEnd)
                vecDirOfOtherBeam.Multiply(-1.0);

            IPlane plMainBeamFace = (IPlane)new DSCGEOMCOMLib.planeClass();
            bool bIsOtherBeamRotated = false;
            Utils.isMainBeamRotated(otherBeam, mainBeam, out bIsOtherBeamRotated, true);
            IVector3d vecNormalOfOtherBeam;
            if (bIsOtherBeamRotated == false)
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.ZAxis;
            else
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.YAxis;

            IPoint3d ptOrigin = csMainBeamCutStart.Origin;
            IPlane plPlateInterface = (IPlane)new DSCGEOMCOMLib.planeClass();
            vecNormalOfMainBeam.Normalize();
            vecNormalOfMainBeam.Multiply(-1.0 * fillerData.dDistBtwBeams);
            ptOrigin.Add(vecNormalOfMainBeam);
            vecNormalOfMainBeam.Multiply(-1.0);
            vecNormalOfMainBeam.Normalize();

            IPoint3d ptColumEndPlaneOrigin;
            if (eMainBeamEndStart == eBeamEnd.eEndStart)
                ptColumEndPlaneOrigin = otherBeam.PhysicalCSEnd.Origin;
            else
                ptColumEndPlaneOrigin = otherBeam.PhysicalCSStart.Origin;
            plMainBeamFace.CreateFromPointAndNormal(ptColumEndPlaneOrigin, vecDirOfOtherBeam);
            IPoint3d ptPointOnFullGaugeLine1 = null, ptPointOnFullGaugeLine2 = null, ptPointOnFullGaugeLine3 = null, ptPointOnFullGaugeLine4 = null;
            IVector3d vecAlongGaugeLineOfOtherBeam = null;
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebR, ref ptPointOnFullGaugeLine1, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebL, ref ptPointOnFullGaugeLine2, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebTop, ref ptPointOnFullGaugeLine3, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebBottom, ref ptPointOnFullGaugeLine4, ref vecAlongGaugeLineOfOtherBeam);
            ptPointOnFullGaugeLine1.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine2.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine3.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine4.orthoProject(plMainBeamFace);

            plPlateInterface.CreateFromPointAndNormal(ptOrigin, vecNormalOfMainBeam);
            IPoint3d ptFullGaugeLine1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptFullGaugeLine1.setFrom(ptPointOnFullGaugeLine1);
            ptFullGaugeLine1.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine2.setFrom(ptPointOnFullGaugeLine2);
            ptFullGaugeLine2.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine3.setFrom(ptPointOnFullGaugeLine3);
            ptFullGaugeLine3.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine4.setFrom(ptPointOnFullGaugeLine4);
            ptFullGaugeLine4.Project(plPlateInterface, vecDirOfOtherBeam);

            double dMinDist = Double.MaxValue;
            double dTmpDist = ptPointOnFullGaugeLine1.DistanceTo(ptFullGaugeLine1);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine1;
            }
            dTmpDist = ptPointOnFullGaugeLine2.DistanceTo(ptFullGaugeLine2);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine2;
            }
            dTmpDist = ptPointOnFullGaugeLine3.DistanceTo(ptFullGaugeLine3);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine3;
            }
            dTmpDist = ptPointOnFullGaugeLine4.DistanceTo(ptFullGaugeLine4);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine4;
            }

            // 1. compute the highest height
            IPoint3d ptHighHeightCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptLowHeightCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptHighHeightCopy1.setFrom(ptOrigin);
            plMainBeamFace.CreateFromPointAndNormal(ptOrigin, vecDirOfOtherBeam);
            ILine3d lnVert = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            lnVert.CreateFromVectorAndPoint(ptOrigin, vecNormalOfOtherBeam);

            // point of out gauge line is first computed along the direction normal to the column
            try
            {
                IPoint3dArray pts = otherBeam.getAstModeler(eBodyContext.eCutBodyCont).intersectWithLine(lnVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);

                    // now check which is the farthest distance to determine gauge line
                    if (dDist1 > dDist2)
                        ptLowHeightCopy1.setFrom(pts[0]);
                    else
                        ptLowHeightCopy1.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return;
                }
            }
            catch (Exception exc)
            {
                IProfType BeamData = otherBeam.getProfType();

                // the profile is duplicated and then scaled in both XAxis & ZAxis
                IAugPolygon3d augPoly = BeamData.getOuterAugPolygon(true, 0.0001, false, false);
                augPoly.TransformBy(otherBeam.getMatSysAsXY2Sys());
                if (eMainBeamEndStart == eBeamEnd.eEndStart)
                    augPoly.TransformBy(otherBeam.PhysicalCSStart.Matrix3d);
                else
                    augPoly.TransformBy(otherBeam.PhysicalCSEnd.Matrix3d);

                // create the project plane w.r.t flange normal to determine the gauge points
                IPlane newPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                newPlane.CreateFromPointAndNormal(ptHighHeightCopy1, otherBeam.PhysicalCSMid.XAxis);
                augPoly.orthoProject(newPlane);
                IPoint3dArray pts = augPoly.IntersectWithCurve((ICurve3d)lnVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);
                    if (dDist1 > dDist2)
                        ptLowHeightCopy1.setFrom(pts[0]);
                    else
                        ptLowHeightCopy1.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return;
                }

                IVector3d vecToFlangeProf = ptLowHeightCopy1.Subtract(ptOrigin);
                IVector3d vecYAxis = otherBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis = mainBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis2 = mainBeam.PhysicalCSMid.ZAxis;
                bool bZAxisFlag = vecYAxis.IsParallelWith(vecZAxis);
                bool bZAxisFlag2 = vecYAxis.IsParallelWith(vecZAxis2);
                IProfType MainBeamData = otherBeam.getProfType();
                double dProfileDist2;
                if (bZAxisFlag == true || bZAxisFlag2 == true)
                    dProfileDist2 = MainBeamData.getGeometricalData(eProfCommonData.INSP_W);
                else
                    dProfileDist2 = MainBeamData.getGeometricalData(eProfCommonData.INSP_H);

                ptLowHeightCopy1.setFrom(ptOrigin);
                vecToFlangeProf.Normalize();
                vecToFlangeProf.Multiply(dProfileDist2);
                ptLowHeightCopy1.Add(vecToFlangeProf);
            }
            // end of compute gauge lines

            vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            ptInterOfWeb = csMainBeamCutStart.Origin;
            ptOnMainBeam.orthoProject(plMainBeamFace);

            double dDistBetweenSussetAndMajorAxis = 0.0;						//the distance of the bolt lie between the top and the bottom; in Height Dir
            if (BoltPatternOnBracing.nv != 0 && BoltPatternOnBracing.nh != 0)
            {
                for (int i = 0; i < BoltPatternOnBracing.IntermedDistRows.Length; i++)
                    dDistBetweenSussetAndMajorAxis += BoltPatternOnBracing.IntermedDistRows[i];
            }
            else
            {
                dDistBetweenSussetAndMajorAxis = fillerData.dWeldLength;
            }

            IPlane plColumnFlang = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plSplit = (IPlane)new DSCGEOMCOMLib.planeClass();
            plColumnFlang.CreateFromPointAndNormal(ptInterOfWeb, vecNormalOfMainBeam);
            IVector3d vecToPoint1 = ptLowHeightCopy1.Subtract(ptOrigin);
            IVector3d vecToPoint2 = ptOrigin.Subtract(ptLowHeightCopy1);
            if (fillerData.nChamfer != 3 && Math.Abs(fillerData.dProjection3) > 1E-6)			//check "Slip Along Normal"
            {
                vecToPoint1.Project(plColumnFlang);
                vecToPoint1.Normalize();
                vecToPoint1.Multiply(fillerData.dProjection3);
                ptLowHeightCopy1.Add(vecToPoint1);
                vecToPoint1.Multiply(fillerData.dProjection3);
                vecToPoint1.Normalize();
            }
            plSplit.CreateFromPointAndNormal(ptLowHeightCopy1, vecToPoint1);
            ptLowHeightCopy1.setFrom(ptOnMainBeam);
            ptLowHeightCopy1.orthoProject(plSplit);
            if (fillerData.nChamfer != 3)
                ptLowHeightCopy1.orthoProject(plColumnFlang);
            else
                ptLowHeightCopy1.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            vecDirOfOtherBeam.Normalize();
            vecDirOfOtherBeam.Multiply(dDistBetweenSussetAndMajorAxis);
            ptHighHeightCopy1.Add(vecDirOfOtherBeam);
            if (Math.Abs(fillerData.dProjection1) > 1E-6)
            {
                vecToPoint2.Normalize();
                vecToPoint2.Multiply(fillerData.dProjection1);
                ptHighHeightCopy1.Add(vecToPoint2);
            }
            if (fillerData.nChamfer != 3)
                ptHighHeightCopy1.orthoProject(plColumnFlang);
            else
                ptHighHeightCopy1.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            IPoint3d ptDirOnOtherBeam = otherBeam.PhysicalCSMid.Origin; 						// get the centroid of the connecting beam
            ptDirOnOtherBeam.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            IPlane tmpPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
            tmpPlane.CreateFromPointAndNormal(ptHighHeightCopy1, mainBeam.PhysicalCSMid.YAxis);
            ptLowHeightCopy1.orthoProject(tmpPlane);
            ptDirOnOtherBeam.orthoProject(tmpPlane);
            tmpPlane.CreateFromPointAndNormal(ptHighHeightCopy1, mainBeam.PhysicalCSMid.ZAxis);
            ptLowHeightCopy1.orthoProject(tmpPlane);
            ptDirOnOtherBeam.orthoProject(tmpPlane);
            // The gusset length is measured after flattening onto the high point's Y and Z planes,
            // without the extra projection the bolted routine applies.
            m_dGussetLengthAtColumn = ptLowHeightCopy1.DistanceTo(ptHighHeightCopy1);

            // Plate overhangs above and below the gusset: layout 1 splits the surplus, e.g. plate
            // 400 and gusset 300 give 50 each; layout 2 uses the two offsets. Other layouts take
            // the overhang from the row total and Offset2.
            double dUpImpact = 0;
            double dDownImpact = 0;
            if (fillerData.nHeightLayoutPg9 == 1)
            {
                dUpImpact = (fillerData.dHeightPg9 - m_dGussetLengthAtColumn) / 2.0;
                dDownImpact = dUpImpact;
            }
            else if (fillerData.nHeightLayoutPg9 == 2)
            {
                dUpImpact = fillerData.dHeightOffset1Pg9;
                dDownImpact = fillerData.dHeightOffset2Pg9;
            }
            else
            {
                double dRowsSum = 0.0;
                for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    dRowsSum += BoltPattern.IntermedDistRows[i];
                dUpImpact = dRowsSum - m_dGussetLengthAtColumn + fillerData.dOffset2;
                dDownImpact = -1.0 * fillerData.dOffset2;
            }
            // The high point moves away from the low point by the upper overhang and the low point
            // moves on past itself by the lower one, so the two points become the plate ends.
            IVector3d vecTmp = ptLowHeightCopy1.Subtract(ptHighHeightCopy1);
            vecTmp.Normalize();
            vecTmp.Multiply(-1.0 * dUpImpact);
            ptHighHeightCopy1.Add(vecTmp);			// new high height; actually plate bolt pattern starts
            vecTmp.Multiply(-1.0 * dUpImpact);
            vecTmp.Normalize();
            vecTmp.Multiply(dDownImpact);
            ptLowHeightCopy1.Add(vecTmp);
            vecTmp.Multiply(dDownImpact);
            vecTmp.Normalize();

            // The centroid offset is the mean bolt position plus the last row spacing, laid from
            // the new high point. Its distance to the projected diagonal axis is the lever.
            double dGaugeLineOffset = getWeightCenterCoordinateOnOneDir(BoltPattern.IntermedDistRows) + BoltPattern.IntermedDistRows[BoltPattern.IntermedDistRows.Length - 1];
            IPoint3d ptBeamCenterForOffsetGaugeLine = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptBeamCenterForOffsetGaugeLine.setFrom(ptHighHeightCopy1);
            vecTmp.Normalize();
            vecTmp.Multiply(dGaugeLineOffset);
            ptBeamCenterForOffsetGaugeLine.Add(vecTmp);
            double dUpImpact11 = ptBeamCenterForOffsetGaugeLine.DistanceTo(ptDirOnOtherBeam);

            double dAngle = mainBeam.PhysicalCSMid.XAxis.GetAngle(otherBeam.PhysicalCSMid.XAxis);
            if (dAngle > 1.57079635)
                dAngle = 3.1415927 - dAngle;
            // Same split as the bolted routine: Nc = N sin a, Vc = N cos a, Mc = Nc × lever /
            // 1000.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                m_dfNc[i] = m_dfN[i] * Math.Sin(dAngle);
                m_dfVc[i] = m_dfN[i] * Math.Cos(dAngle);
                m_dfMc[i] = m_dfN[i] * Math.Sin(dAngle) * dUpImpact11 / 1000.0;
            }
        }
        /// <summary>
        /// For welded bracing-to-column connections, derives the gusset length at the column and
        /// the column-side forces. The lever runs from the projected diagonal axis to the gusset's
        /// middle, or to the end plate's middle when its height layout adds offsets.
        /// </summary>
        private void computeForcesForWeldedConnection(JointFillerData fillerData, RectangularBoltPattern BoltPatternOnBracing)
        {
            IStraightBeam mainBeam = (IStraightBeam)m_joint.InputObjects[0];
            IStraightBeam otherBeam = (IStraightBeam)m_joint.InputObjects[1];

            IPoint3d ptOnMainBeam = otherBeam.PhysicalCSMid.Origin;
            IVector3d vecDirOfOtherBeam = otherBeam.PhysicalCSMid.XAxis;
            ICS3d csMainBeamCutStart = null, csMainBeamCutEnd = null;
            eBeamEnd eMainBeamEndStart = default(eBeamEnd), eMainBeamEndEnd = default(eBeamEnd);
            otherBeam.getCutOuterCS(true, (IBeam)mainBeam, ref csMainBeamCutStart, ref csMainBeamCutEnd,
                                      ref eMainBeamEndStart, ref eMainBeamEndEnd, true);
            IVector3d vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            IPoint3d ptInterOfWeb = csMainBeamCutStart.Origin;
            if (eMainBeamEndStart == eBeamEnd.eEndEnd)
                vecDirOfOtherBeam.Multiply(-1.0);

            IPlane plMainBeamFace = (IPlane)new DSCGEOMCOMLib.planeClass();
            bool bIsMainBeamRotated = false;
            Utils.isMainBeamRotated(otherBeam, mainBeam, out bIsMainBeamRotated, true);
            IVector3d vecNormalOfOtherBeam;
            if (bIsMainBeamRotated == false)
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.ZAxis;
            else
                vecNormalOfOtherBeam = otherBeam.PhysicalCSMid.YAxis;

            IPoint3d ptOrigin = csMainBeamCutStart.Origin;
            IPlane plPlateInterface = (IPlane)new DSCGEOMCOMLib.planeClass();
            vecNormalOfMainBeam.Normalize();
            vecNormalOfMainBeam.Multiply(-1.0 * fillerData.dDistBtwBeams);
            ptOrigin.Add(vecNormalOfMainBeam);
            vecNormalOfMainBeam.Multiply(-1.0);
            vecNormalOfMainBeam.Normalize();

            IPoint3d ptColumEndPlaneOrigin;
            if (eMainBeamEndStart == eBeamEnd.eEndStart)
                ptColumEndPlaneOrigin = otherBeam.PhysicalCSEnd.Origin;
            else
                ptColumEndPlaneOrigin = otherBeam.PhysicalCSStart.Origin;
            plMainBeamFace.CreateFromPointAndNormal(ptColumEndPlaneOrigin, vecDirOfOtherBeam);
            IPoint3d ptPointOnFullGaugeLine1 = null, ptPointOnFullGaugeLine2 = null, ptPointOnFullGaugeLine3 = null, ptPointOnFullGaugeLine4 = null;
            IVector3d vecAlongGaugeLineOfOtherBeam = null;
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebR, ref ptPointOnFullGaugeLine1, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceMiddleWebL, ref ptPointOnFullGaugeLine2, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebTop, ref ptPointOnFullGaugeLine3, ref vecAlongGaugeLineOfOtherBeam);
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_MiddleWebBottom, ref ptPointOnFullGaugeLine4, ref vecAlongGaugeLineOfOtherBeam);
            ptPointOnFullGaugeLine1.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine2.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine3.orthoProject(plMainBeamFace);
            ptPointOnFullGaugeLine4.orthoProject(plMainBeamFace);

            plPlateInterface.CreateFromPointAndNormal(ptOrigin, vecNormalOfMainBeam);
            IPoint3d ptFullGaugeLine1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptFullGaugeLine4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptFullGaugeLine1.setFrom(ptPointOnFullGaugeLine1);
            ptFullGaugeLine1.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine2.setFrom(ptPointOnFullGaugeLine2);
            ptFullGaugeLine2.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine3.setFrom(ptPointOnFullGaugeLine3);
            ptFullGaugeLine3.Project(plPlateInterface, vecDirOfOtherBeam);
            ptFullGaugeLine4.setFrom(ptPointOnFullGaugeLine4);
            ptFullGaugeLine4.Project(plPlateInterface, vecDirOfOtherBeam);

            double dMinDist = Double.MaxValue;
            double dTmpDist = ptPointOnFullGaugeLine1.DistanceTo(ptFullGaugeLine1);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine1;
            }
            dTmpDist = ptPointOnFullGaugeLine2.DistanceTo(ptFullGaugeLine2);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine2;
            }
            dTmpDist = ptPointOnFullGaugeLine3.DistanceTo(ptFullGaugeLine3);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine3;
            }
            dTmpDist = ptPointOnFullGaugeLine4.DistanceTo(ptFullGaugeLine4);
            if (dTmpDist < dMinDist)
            {
                dMinDist = dTmpDist;
                ptOrigin = ptFullGaugeLine4;
            }

            // 1. compute the highest height
            IPoint3d ptHighHeightCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptLowHeightCopy1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptHighHeightCopy1.setFrom(ptOrigin);
            plMainBeamFace.CreateFromPointAndNormal(ptOrigin, vecDirOfOtherBeam);
            ILine3d lnVert = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            lnVert.CreateFromVectorAndPoint(ptOrigin, vecNormalOfOtherBeam);

            // point of out gauge line is first computed along the direction normal to the column
            try
            {
                IPoint3dArray pts = otherBeam.getAstModeler(eBodyContext.eCutBodyCont).intersectWithLine(lnVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);

                    // now check which is the farthest distance to determine gauge line
                    if (dDist1 > dDist2)
                        ptLowHeightCopy1.setFrom(pts[0]);
                    else
                        ptLowHeightCopy1.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return;
                }
            }
            catch (Exception exc)
            {
                IProfType MainBeamData = otherBeam.getProfType();

                // the profile is duplicated and then scaled in both XAxis & ZAxis
                IAugPolygon3d augPoly = MainBeamData.getOuterAugPolygon(true, 0.0001, false, false);
                augPoly.TransformBy(otherBeam.getMatSysAsXY2Sys());
                if (eMainBeamEndStart == eBeamEnd.eEndStart)
                    augPoly.TransformBy(otherBeam.PhysicalCSStart.Matrix3d);
                else
                    augPoly.TransformBy(otherBeam.PhysicalCSEnd.Matrix3d);

                // create the project plane w.r.t flange normal to determine the gauge points
                IPlane newPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                newPlane.CreateFromPointAndNormal(ptHighHeightCopy1, otherBeam.PhysicalCSMid.XAxis);
                augPoly.orthoProject(newPlane);
                IPoint3dArray pts = augPoly.IntersectWithCurve((ICurve3d)lnVert);
                if (pts.Count > 0)
                {
                    double dDist1 = pts[0].DistanceTo(ptOrigin);
                    double dDist2 = pts[pts.Count - 1].DistanceTo(ptOrigin);
                    if (dDist1 > dDist2)
                        ptLowHeightCopy1.setFrom(pts[0]);
                    else
                        ptLowHeightCopy1.setFrom(pts[pts.Count - 1]);
                }
                else
                {
                    return;
                }

                IVector3d vecToFlangeProf = ptLowHeightCopy1.Subtract(ptOrigin);
                IVector3d vecYAxis = otherBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis = mainBeam.PhysicalCSMid.YAxis;
                IVector3d vecZAxis2 = mainBeam.PhysicalCSMid.ZAxis;
                bool bZAxisFlag = vecYAxis.IsParallelWith(vecZAxis);
                bool bZAxisFlag2 = vecYAxis.IsParallelWith(vecZAxis2);
                IProfType BeamData = otherBeam.getProfType();
                double dProfileDist;
                if (bZAxisFlag == true || bZAxisFlag2 == true)
                    dProfileDist = BeamData.getGeometricalData(eProfCommonData.INSP_W);
                else
                    dProfileDist = BeamData.getGeometricalData(eProfCommonData.INSP_H);

                ptLowHeightCopy1.setFrom(ptOrigin);
                vecToFlangeProf.Normalize();
                vecToFlangeProf.Multiply(dProfileDist);
                ptLowHeightCopy1.Add(vecToFlangeProf);
            }
            // end of compute gauge lines

            vecNormalOfMainBeam = csMainBeamCutStart.ZAxis;
            ptInterOfWeb = csMainBeamCutStart.Origin;
            ptOnMainBeam.orthoProject(plMainBeamFace);

            double dDistBetweenSussetAndMajorAxis = 0.0;						//the distance of the bolt lie between the top and the bottom; in Height Dir
            if (BoltPatternOnBracing.nv != 0 && BoltPatternOnBracing.nh != 0)
            {
                for (int i = 0; i < BoltPatternOnBracing.IntermedDistRows.Length; i++)
                    dDistBetweenSussetAndMajorAxis += BoltPatternOnBracing.IntermedDistRows[i];
            }
            else
            {
                dDistBetweenSussetAndMajorAxis = fillerData.dWeldLength;
            }

            IPlane plColumnFlang = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plSplit = (IPlane)new DSCGEOMCOMLib.planeClass();

            plColumnFlang.CreateFromPointAndNormal(ptInterOfWeb, vecNormalOfMainBeam);
            IVector3d vecToPoint1 = ptLowHeightCopy1.Subtract(ptOrigin);
            IVector3d vecToPoint2 = ptOrigin.Subtract(ptLowHeightCopy1);
            if (fillerData.nChamfer != 3 && Math.Abs(fillerData.dProjection3) > 1E-6)			//check "Slip Along Normal"
            {
                vecToPoint1.Project(plColumnFlang);
                vecToPoint1.Normalize();
                vecToPoint1.Multiply(fillerData.dProjection3);
                ptLowHeightCopy1.Add(vecToPoint1);
                vecToPoint1.Multiply(fillerData.dProjection3);
                vecToPoint1.Normalize();
            }
            plSplit.CreateFromPointAndNormal(ptLowHeightCopy1, vecToPoint1);
            ptLowHeightCopy1.setFrom(ptOnMainBeam);
            ptLowHeightCopy1.orthoProject(plSplit);
            if (fillerData.nChamfer != 3)
                ptLowHeightCopy1.orthoProject(plColumnFlang);
            else
                ptLowHeightCopy1.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            vecDirOfOtherBeam.Normalize();
            vecDirOfOtherBeam.Multiply(dDistBetweenSussetAndMajorAxis);
            ptHighHeightCopy1.Add(vecDirOfOtherBeam);

            if (Math.Abs(fillerData.dProjection1) > 1E-6)
            {
                vecToPoint2.Normalize();
                vecToPoint2.Multiply(fillerData.dProjection1);
                ptHighHeightCopy1.Add(vecToPoint2);
            }
            if (fillerData.nChamfer != 3)
                ptHighHeightCopy1.orthoProject(plColumnFlang);
            else
                ptHighHeightCopy1.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            IPoint3d ptOfOtherBeamOrigin = otherBeam.PhysicalCSMid.Origin;

            //Projection to column flange plane
            ptOfOtherBeamOrigin.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);

            IPlane plUpperAndLowerWeldSeam = (IPlane)new DSCGEOMCOMLib.planeClass();
            plUpperAndLowerWeldSeam.CreateFromPointAndNormal(ptHighHeightCopy1, mainBeam.PhysicalCSMid.YAxis);
            ptLowHeightCopy1.orthoProject(plUpperAndLowerWeldSeam);
            ptOfOtherBeamOrigin.orthoProject(plUpperAndLowerWeldSeam);

            plUpperAndLowerWeldSeam.CreateFromPointAndNormal(ptHighHeightCopy1, mainBeam.PhysicalCSMid.ZAxis);
            ptLowHeightCopy1.orthoProject(plUpperAndLowerWeldSeam);
            ptOfOtherBeamOrigin.orthoProject(plUpperAndLowerWeldSeam);

            // A final projection onto the column flange plane puts all three points in one plane
            // before measuring.
            ptOfOtherBeamOrigin.Project(plColumnFlang, otherBeam.PhysicalCSMid.XAxis);
            ptLowHeightCopy1.orthoProject(plColumnFlang);
            ptHighHeightCopy1.orthoProject(plColumnFlang);

            // The gusset middle is the midpoint of the two edge points at the column.
            IPoint3d ptGussetMiddlePoint;
            Utils.getMiddlePoint(ptHighHeightCopy1, ptLowHeightCopy1, out ptGussetMiddlePoint);
            m_dGussetLengthAtColumn = ptLowHeightCopy1.DistanceTo(ptHighHeightCopy1);
            double dUpImpact = 0;
            double dAngle = mainBeam.PhysicalCSMid.XAxis.GetAngle(otherBeam.PhysicalCSMid.XAxis);
            if (dAngle > 1.57079635)
                dAngle = 3.1415927 - dAngle;

            // The lever runs to the gusset middle without an end plate or with height layout 0 or
            // 1. Any other layout shifts the ends by the two height offsets first, e.g. a 300
            // gusset with offsets 20 and 40 moves the middle 10 toward the low end.
            if (fillerData.nCreateEndPlatePg9 == 0)
            {
                dUpImpact = ptOfOtherBeamOrigin.DistanceTo(ptGussetMiddlePoint);
            }
            else
            {
                if (fillerData.nHeightLayoutPg9 == 0 || fillerData.nHeightLayoutPg9 == 1)
                {
                    dUpImpact = ptOfOtherBeamOrigin.DistanceTo(ptGussetMiddlePoint);
                }
                else
                {
                    IVector3d vecTmp = ptLowHeightCopy1.Subtract(ptHighHeightCopy1);
                    vecTmp.Normalize();
                    vecTmp.Multiply(-1.0 * fillerData.dHeightOffset1Pg9);
                    ptHighHeightCopy1.Add(vecTmp);
                    vecTmp.Multiply(-1.0 * fillerData.dHeightOffset1Pg9);
                    vecTmp.Normalize();
                    vecTmp.Multiply(1.0 * fillerData.dHeightOffset2Pg9);
                    ptLowHeightCopy1.Add(vecTmp);
                    vecTmp.Multiply(1.0 * fillerData.dHeightOffset2Pg9);
                    vecTmp.Normalize();
                    Utils.getMiddlePoint(ptHighHeightCopy1, ptLowHeightCopy1, out ptGussetMiddlePoint);
                    dUpImpact = ptOfOtherBeamOrigin.DistanceTo(ptGussetMiddlePoint);
                }
            }

            // Same force split as the pattern routines, with this lever.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                m_dfNc[i] = m_dfN[i] * Math.Sin(dAngle);
                m_dfVc[i] = m_dfN[i] * Math.Cos(dAngle);
                m_dfMc[i] = m_dfN[i] * Math.Sin(dAngle) * dUpImpact / 1000.0;
            }
        }

        /// <summary>
        /// Builds the bracing bolt pattern from the diagonal bolt parameters. With zero lines or
        /// zero columns it returns an empty pattern, which CheckJoint treats as a welded bracing.
        /// </summary>
        private void getBoltPattern(JointFillerData fillerData, out RectangularBoltPattern BoltPattern)
        {
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam otherBeam = (IBeam)m_joint.InputObjects[1];
            if (fillerData.nGDNoLines != 0 && fillerData.nGDNoColumns != 0)
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nGDNoLines, fillerData.nGDNoColumns, fillerData.dGDDiameter, 2);
            else
            {
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, fillerData.dGDDiameter, 2);
                return;
            }

            // Rows: end distance to the diagonal, line spacings, then distance to the gusset, e.g.
            // 2 lines give 40, 70, 40.
            BoltPattern.IntermedDistRows[0] = fillerData.dDistBoltDiag;
            for (int i = 1; i < fillerData.nGDNoLines; i++)
                BoltPattern.IntermedDistRows[i] = fillerData.dIntermedDistLines;
            BoltPattern.IntermedDistRows[fillerData.nGDNoLines] = fillerData.dDistBoltGusset;

            bool bIsMainBeamRotated = false;
            Utils.isMainBeamRotated(otherBeam, mainBeam, out bIsMainBeamRotated, true);
            double dWidth = 0.0;
            // The diagonal's W is used when rotated, otherwise H; it bounds the column spacings.
            if (bIsMainBeamRotated == true)
                dWidth = otherBeam.getProfType().getGeometricalData(eProfCommonData.INSP_W);
            else
                dWidth = otherBeam.getProfType().getGeometricalData(eProfCommonData.INSP_H);
            // Columns: edge distance, spacings, then the remainder of the width, e.g. width 100,
            // edge 30 and 2 columns at 40 give 30, 40, 30.
            BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDist;
            for (int i = 1; i < fillerData.nGDNoColumns; i++)
                BoltPattern.IntermedDistCols[i] = fillerData.dIntermedDistCols;
            BoltPattern.IntermedDistCols[fillerData.nGDNoColumns] = dWidth - fillerData.dEdgeDist - (fillerData.nGDNoColumns - 1) * fillerData.dIntermedDistCols;
            // Every hole is round: the diameter plus the default tolerance in both directions,
            // with no offset.
            double dTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            for (int i = 0; i < 2; i++)
            {
                BoltPattern.Hole.HorizLength[i] = fillerData.dGDDiameter + dTolerance;
                BoltPattern.Hole.VertLength[i] = fillerData.dGDDiameter + dTolerance;
                BoltPattern.Hole.HorizOffset[i] = 0.0;
                BoltPattern.Hole.VertOffset[i] = 0.0;
            }
        }

        /// <summary>
        /// Reads each joint parameter into the struct and falls back to a default when it is
        /// absent. Several defaults come from global settings or from geometry.
        /// </summary>
        private void readFillerData(ref JointFillerData fillerData)
        {
            fillerData.dPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", (double)Utils.getDefaultDBL("C300_Thickness"));
            fillerData.dDistBtwBeams = (double)Utils.getJointParameter(m_joint, "DistBtwBeams", (double)20.0);
            fillerData.dGap = (double)Utils.getJointParameter(m_joint, "Gap", (double)0);
            fillerData.nChamfer = (int)Utils.getJointParameter(m_joint, "Chamfer", (int)2);
            fillerData.nGussetPlLayout = (int)Utils.getJointParameter(m_joint, "GussetPlLayout", (int)0);
            fillerData.dProj2PointHeight = (double)Utils.getJointParameter(m_joint, "Proj2PointHeight", (double)0);
            fillerData.nGussetPlCentered = (int)Utils.getJointParameter(m_joint, "GussetPlCentered", (int)0);
            fillerData.dGDDiameter = (double)Utils.getJointParameter(m_joint, "GDDiameter", (double)Utils.getDefaultDBL("C401_Diameter"));
            fillerData.sGDBoltsStandard = (string)Utils.getJointParameter(m_joint, "GDBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            fillerData.sGDBoltsMaterial = (string)Utils.getJointParameter(m_joint, "GDBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            fillerData.sGDBoltsSet = (string)Utils.getJointParameter(m_joint, "GDBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            fillerData.nGDNoLines = (int)Utils.getJointParameter(m_joint, "GDNoLines", (int)2);
            fillerData.nGDNoColumns = (int)Utils.getJointParameter(m_joint, "GDNoColumns", (int)1);
            // Spacing defaults use these ratios times the pattern diameter, rounded through
            // Utils.roundValueUp with step 5.
            double dRatio = Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
            double dDiamClearance = Utils.getDefaultDBL("C0_Pattern_Diameter");
            double dRatioEdge = (double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles");
            fillerData.dDistBoltDiag = (double)Utils.getJointParameter(m_joint, "DistBoltDiag", (double)Utils.roundValueUp(dRatioEdge * dDiamClearance, 5));
            fillerData.dIntermedDistLines = (double)Utils.getJointParameter(m_joint, "IntermedDistLines", (double)Utils.roundValueUp(dDiamClearance * dRatio, 5));
            fillerData.dDistBoltGusset = (double)Utils.getJointParameter(m_joint, "DistBoltGusset", (double)Utils.roundValueUp(dRatioEdge * dDiamClearance, 5));
            // The default argument is evaluated before the call, so the angle gauge geometry runs
            // even when EdgeDist is stored.
            fillerData.dEdgeDist = (double)Utils.getJointParameter(m_joint, "EdgeDist", (double)computeDistToGaugeLines4Angles());
            fillerData.dIntermedDistCols = (double)Utils.getJointParameter(m_joint, "IntermedDistCols", (double)Utils.roundValueUp(2.0 * fillerData.dGDDiameter, 5));
            fillerData.dProjection1 = (double)Utils.getJointParameter(m_joint, "Projection1", (double)0.0);
            fillerData.dProjection2 = (double)Utils.getJointParameter(m_joint, "Projection2", (double)0.0);
            fillerData.dProjection3 = (double)Utils.getJointParameter(m_joint, "Projection3", (double)20.0);
            fillerData.dProjection4 = (double)Utils.getJointParameter(m_joint, "Projection4", (double)0.0);
            fillerData.dUpperWidth = (double)Utils.getJointParameter(m_joint, "UpperWidth", (double)0.0);
            fillerData.dHeight = (double)Utils.getJointParameter(m_joint, "Height", (double)0.0);
            fillerData.dLowerWidth = (double)Utils.getJointParameter(m_joint, "LowerWidth", (double)0.0);
            double d800Thick = Utils.getDefaultDBL("C800_Thickness");
            fillerData.nWeldLocationDiagonalGusset = (int)Utils.getJointParameter(m_joint, "DiagGussetWeldLocation", (int)0);
            fillerData.dBeamGussetWeldTh = (double)Utils.getJointParameter(m_joint, "BeamGussetWeldTh", (double)d800Thick);
            fillerData.dDiagGussetWeldTh = (double)Utils.getJointParameter(m_joint, "DiagGussetWeldTh", (double)d800Thick);
            fillerData.dWeldLength = (double)Utils.getJointParameter(m_joint, "WeldLength", (double)100.0);
            fillerData.dStiffThickness = (double)Utils.getJointParameter(m_joint, "Thickness", (double)Utils.getDefaultDBL("C300_Thickness"));
            fillerData.nStiffener = (int)Utils.getJointParameter(m_joint, "Stiffener", (int)0);
            fillerData.nCreateEndPlatePg9 = (int)Utils.getJointParameter(m_joint, "CreateEndPlatePg9", (int)0);
            fillerData.dThicknessPg9 = (double)Utils.getJointParameter(m_joint, "ThicknessPg9", (double)Utils.getDefaultDBL("C300_Thickness"));
            fillerData.nWidthLayoutPg9 = (int)Utils.getJointParameter(m_joint, "WidthLayoutPg9", (int)0);
            fillerData.dWidthPg9 = (double)Utils.getJointParameter(m_joint, "WidthPg9", (double)0.0);
            fillerData.dWidthOffset1Pg9 = (double)Utils.getJointParameter(m_joint, "WidthOffset1Pg9", (double)0.0);
            fillerData.dWidthOffset2Pg9 = (double)Utils.getJointParameter(m_joint, "WidthOffset2Pg9", (double)0.0);
            fillerData.nHeightLayoutPg9 = (int)Utils.getJointParameter(m_joint, "HeightLayoutPg9", (int)0);
            fillerData.dHeightPg9 = (double)Utils.getJointParameter(m_joint, "HeightPg9", (double)0.0);
            fillerData.dHeightOffset1Pg9 = (double)Utils.getJointParameter(m_joint, "HeightOffset1Pg9", (double)0.0);
            fillerData.dHeightOffset2Pg9 = (double)Utils.getJointParameter(m_joint, "HeightOffset2Pg9", (double)0.0);
            fillerData.nBoltLayout = (int)Utils.getJointParameter(m_joint, "BoltLayout", (int)0);
            fillerData.nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", (int)1);
            fillerData.dGauge = (double)Utils.getJointParameter(m_joint, "Gauge", (double)0.0);
            fillerData.dEdgeDistance1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1", (double)Utils.getDefaultDBL("C0_Pattern_Wy"));
            fillerData.dEdgeDistance2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2", (double)Utils.getDefaultDBL("C0_Pattern_Wy"));
            fillerData.dOffset1 = (double)Utils.getJointParameter(m_joint, "Offset1", (double)0.0);
            fillerData.nNumberOfBolts = (int)Utils.getJointParameter(m_joint, "NumberOfBolts_New", (int)2);
            fillerData.dIntermediateDistance = (double)Utils.getJointParameter(m_joint, "IntermediateDistance", (double)Utils.getDefaultDBL("C0_Pattern_Dx"));
            fillerData.dEdgeDistance3 = (double)Utils.getJointParameter(m_joint, "EdgeDistance3", (double)Utils.getDefaultDBL("C0_Pattern_Wy"));
            fillerData.dEdgeDistance4 = (double)Utils.getJointParameter(m_joint, "EdgeDistance4", (double)Utils.getDefaultDBL("C0_Pattern_Wy"));
            fillerData.dOffset2 = (double)Utils.getJointParameter(m_joint, "Offset2", (double)0.0);
            fillerData.dBoltsDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", (double)Utils.getDefaultDBL("C401_Diameter"));
            fillerData.sBoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            fillerData.sBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            fillerData.sBoltsSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            fillerData.nSlottedParts = (int)Utils.getJointParameter(m_joint, "SlottedParts", (int)0);
            fillerData.nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", (int)0);
            fillerData.dSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", (double)0.0);
            fillerData.dSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", (double)(2.0 * Utils.getDefaultDBL("C401_Diameter")));
            fillerData.nBGConnectionType = (int)Utils.getJointParameter(m_joint, "BGConnectionType", (int)1);
            // The column bolt group is read only for connection types above 1; for others these
            // fields keep their zero or null defaults.
            if (fillerData.nBGConnectionType > 1)           
            {
                fillerData.dBGDiameter = (double)Utils.getJointParameter(m_joint, "BGDiameter", (double)Utils.getDefaultDBL("C401_Diameter"));
                fillerData.sBGBoltsStandard = (string)Utils.getJointParameter(m_joint, "BGBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
                fillerData.sBGBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BGBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
                fillerData.sBGBoltsSet = (string)Utils.getJointParameter(m_joint, "BGBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
                fillerData.nBoltsInGroup1Along = (int)Utils.getJointParameter(m_joint, "BoltsInGroup1Along", (int)2);
                fillerData.dDist4Gr1 = (double)Utils.getJointParameter(m_joint, "Dist4Gr1", (double)Utils.roundValueUp(dRatio * dDiamClearance, 5));
                fillerData.nBoltsInGroup2Along = (int)Utils.getJointParameter(m_joint, "BoltsInGroup2Along", (int)2);
                fillerData.dDist4Gr2 = (double)Utils.getJointParameter(m_joint, "Dist4Gr2", (double)Utils.roundValueUp(dRatio * dDiamClearance, 5));
                fillerData.nBoltsPositionAlong = (int)Utils.getJointParameter(m_joint, "BoltsPositionAlong", (int)0);
                fillerData.dDistBtwGroups = (double)Utils.getJointParameter(m_joint, "DistBtwGroups", (double)100.0);
                fillerData.dDistGussetBoltAlong = (double)Utils.getJointParameter(m_joint, "DistGussetBoltAlong", (double)Utils.roundValueUp(dRatioEdge * dDiamClearance, 5));
                fillerData.dOffset = (double)Utils.getJointParameter(m_joint, "Offset", (double)0.0);
                fillerData.nCreateBoltsInside = (int)Utils.getJointParameter(m_joint, "CreateBoltsInside", (int)1);
                double dProfileDist1 = 0.0;
                Utils.GetGaugeLinesDist((IBeam)(m_joint.InputObjects[0]), out dProfileDist1, false);
                // The default is the column's gauge distance when positive, otherwise 30.0.
                fillerData.dTrusquinage = (double)Utils.getJointParameter(m_joint, "Trusquinage", (double)((dProfileDist1 > 0.0) ? dProfileDist1 : 30.0));
                fillerData.nNoBoltsAcross = (int)Utils.getJointParameter(m_joint, "NoBoltsAcross", (int)1);
                fillerData.dDistBtwBoltsAcross = (double)Utils.getJointParameter(m_joint, "DistBtwBoltsAcross", (double)50.0);
                fillerData.dDistGussetBoltAcross = (double)Utils.getJointParameter(m_joint, "DistGussetBoltAcross", (double)(0.0));
            }            
        }
        /// <summary>
        /// Loads the design system, bolt thread condition, report format, per-case forces and case
        /// names, and the column, diagonal and plate materials. CheckJoint passes true, so the
        /// plate material is looked up among the created objects.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            bShowLoadCaseName = true;

            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            // Stored value 0 means threaded and any other value unthreaded.
            int nBoltCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", (object)0);
            if (nBoltCondition == 0)
                m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            else
                m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;

            // Same format rule as GetLastReportFilename: 0 is RTF, any other value HTML.
            int nFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", (object)Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nFormat == 0)
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
                m_DetailedReportFormat = eDetailedReportFormat.HTML;

            double[] dfMxWCS, dfMxGCS;
            // Fills m_dfN with each case's axial force and m_sCaseName with the case names. The
            // other two result arrays are not kept.
            Utils.computeTheEfforts(m_joint, (IJointLoadingCases)(m_joint.GetJointNSAModuleLoadingCases(this)),
                                    m_joint.UseDetailedTorsors, out dfMxWCS, out m_dfN, out dfMxGCS, out m_sCaseName
                                    , 1);

            // A single case whose name starts with "SimpleMax" hides the case chapter titles.
            if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith("SimpleMax"))
                bShowLoadCaseName = false;
            // The three column-side arrays are reallocated to the case count and start at zero, so
            // a welded case whose geometry returns early reports zero column forces.
            int nCasesCount = m_sCaseName.Length;
            m_dfMc = new double[nCasesCount];
            m_dfNc = new double[nCasesCount];
            m_dfVc = new double[nCasesCount];

            // Materials come from the column and diagonal objects' material names.
            m_ColumnMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_DiagonalMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());
            // Takes the material of the first created object whose role starts with "Gusset",
            // falling back to the default plate material when none is found.
            if (bUsedForChecking == true)
            {
                string gussetMaterial = Utils.getDefaultSTR("C300_Material");
                for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
                {
                    if (m_joint.CreatedObjects[i].RoleObject.Name.ToString().StartsWith("Gusset") == true)
                    {
                        gussetMaterial = ((IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        break;
                    }
                }
                m_PlateMaterial = new Material(gussetMaterial);
            }
            else
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
        }
        /// <summary>
        /// Estimates the default bolt edge distance on the diagonal from its profile's top face and
        /// either its bottom face, a draft-line point or a corner. It uses the full distance when
        /// the difference lies along the relevant axis, otherwise half the distance to the corner.
        /// </summary>
        private double computeDistToGaugeLines4Angles()
        {
            double dEdgeDistance = 0.0;
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam otherBeam = (IBeam)m_joint.InputObjects[1];
            ICS3d csMainBeamStart = mainBeam.PhysicalCSStart;
            ICS3d csOtherBeamStart = otherBeam.PhysicalCSStart;
            ICS3d csMBCutStart = null, csMBCutEnd = null;
            // By the code, vecXAxisOfOtherBeam holds the column's X axis and vecXAxisOfMainBeam
            // the diagonal's.
            IVector3d vecXAxisOfOtherBeam = csMainBeamStart.XAxis;
            IVector3d vecXAxisOfMainBeam = csOtherBeamStart.XAxis;
            IVector3d vecNormalToBothXAxis = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d vecXAxisOfMainBeamAlongFlange = csOtherBeamStart.XAxis;
            IVector3d vecYAxisOfMainBeamAlongWeb = csOtherBeamStart.YAxis;
            IVector3d vecZAxisOfMainBeamAlongPlate = csOtherBeamStart.ZAxis;
            eBeamEnd eMBCutStart = default(eBeamEnd), eMBCutEnd = default(eBeamEnd);
            otherBeam.getCutOuterCS(false, mainBeam, ref csMBCutStart, ref csMBCutEnd,
                                     ref eMBCutStart, ref eMBCutEnd, true);
            if (eMBCutStart == eBeamEnd.eEndEnd)
                vecXAxisOfMainBeam.Multiply(-1.0);
            IPoint3d ptOnMainBeam = csMBCutStart.Origin;
            // The cross product gives the normal to both axes, and a second cross product gives an
            // in-plane direction perpendicular to the column axis.
            vecNormalToBothXAxis = vecXAxisOfOtherBeam.CrossProduct(vecXAxisOfMainBeam);
            vecXAxisOfMainBeam = vecXAxisOfOtherBeam.CrossProduct(vecNormalToBothXAxis);

            IPlane plMainBeamFlangeStart = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plSplit = (IPlane)new DSCGEOMCOMLib.planeClass();
            // The diagonal's Y axis is projected onto the plane normal to that direction. If it is
            // parallel to the common normal, the other set of reference faces and planes is used
            // below.
            plMainBeamFlangeStart.CreateFromPointAndNormal(ptOnMainBeam, vecXAxisOfMainBeam);

            vecYAxisOfMainBeamAlongWeb.Project(plMainBeamFlangeStart);
            bool bWebParallelForce = vecYAxisOfMainBeamAlongWeb.IsParallelWith(vecNormalToBothXAxis);

            vecYAxisOfMainBeamAlongWeb = csOtherBeamStart.YAxis;
            IProfType Data = otherBeam.getProfType();
            // Each draft-line point is moved by the profile-to-system matrix and then by the
            // diagonal's middle coordinate system.
            IPoint3dArray pts = Data.getDraftLines();
            IPoint3dArray ptsOnWeb = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            int nPts = pts.Count;
            for (int i = 0; i < nPts; i++)
            {
                IPoint3d ptJoinPoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ptJoinPoint = pts[i];
                IMatrix3d csMainBeamStartMat = otherBeam.getMatSysAsXY2Sys();
                ptJoinPoint.TransformBy(csMainBeamStartMat);
                IMatrix3d csOtherBeamStartMat = otherBeam.PhysicalCSMid.Matrix3d;
                ptJoinPoint.TransformBy(csOtherBeamStartMat);
            }

            IVector3d vecDiff = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IPoint3d ptOnFirstFlange = null, ptOnSecFlange = null;
            IPlane plColumnFlang1 = (IPlane)new DSCGEOMCOMLib.planeClass(), plColumnFlange2 = (IPlane)new DSCGEOMCOMLib.planeClass();
            // The top face point is the fixed reference, paired with a bottom face plane and a
            // second plane whose normals depend on the flag.
            otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceTop, ref ptOnFirstFlange, ref vecDiff);

            if (bWebParallelForce == true)
            {
                otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceBottom, ref ptOnSecFlange, ref vecDiff);
                plColumnFlang1.CreateFromPointAndNormal(ptOnSecFlange, vecZAxisOfMainBeamAlongPlate);
                otherBeam.getRefAxisWCS(eProfRefAxis.eRef_BottomRight, ref ptOnSecFlange, ref vecDiff);
                plColumnFlange2.CreateFromPointAndNormal(ptOnFirstFlange, vecYAxisOfMainBeamAlongWeb);
            }
            else
            {
                otherBeam.getRefAxisWCS(eProfRefAxis.eRef_FaceBottom, ref ptOnSecFlange, ref vecDiff);
                plColumnFlang1.CreateFromPointAndNormal(ptOnSecFlange, vecYAxisOfMainBeamAlongWeb);
                otherBeam.getRefAxisWCS(eProfRefAxis.eRef_TopLeft, ref ptOnSecFlange, ref vecDiff);
                plColumnFlange2.CreateFromPointAndNormal(ptOnFirstFlange, vecZAxisOfMainBeamAlongPlate);
            }
            vecDiff = ptOnSecFlange.Subtract(ptOnFirstFlange);
            // With draft lines, the lines past the bottom face plane are kept, the first after
            // sorting along the face-to-face direction is taken, and the difference is rebuilt
            // from it.
            if (nPts > 0)
            {
                splitGaugePoints(pts, ptOnFirstFlange, plColumnFlang1, out ptsOnWeb);
                getHighestPt(ptsOnWeb, vecDiff, out ptOnSecFlange);

                plSplit.CreateFromPointAndNormal(ptOnFirstFlange, vecXAxisOfMainBeamAlongFlange);			//translate to a point on custom plane
                ptOnSecFlange.Project(plSplit, vecXAxisOfMainBeamAlongFlange);
                vecDiff = ptOnFirstFlange.Subtract(ptOnSecFlange);
            }

            // The difference is projected onto the second plane and tested for parallelism with
            // the axis the flag picks.
            vecDiff.Project(plColumnFlange2);
            bool isParallel;
            if (bWebParallelForce == false)
                isParallel = vecDiff.IsParallelWith(vecYAxisOfMainBeamAlongWeb);
            else
                isParallel = vecDiff.IsParallelWith(vecZAxisOfMainBeamAlongPlate);

            // Parallel: the edge distance is the full length. Otherwise it is half the distance
            // from the top face to the chosen corner, e.g. 90 gives 45.
            if (isParallel == true)				//parallel to the web
                dEdgeDistance = vecDiff.Length;
            else
            {
                if (bWebParallelForce == true)
                    otherBeam.getRefAxisWCS(eProfRefAxis.eRef_BottomRight, ref ptOnSecFlange, ref vecDiff);
                else
                    otherBeam.getRefAxisWCS(eProfRefAxis.eRef_TopLeft, ref ptOnSecFlange, ref vecDiff);
                vecDiff = ptOnSecFlange.Subtract(ptOnFirstFlange);
                dEdgeDistance = vecDiff.Length;
                dEdgeDistance *= 0.5;
            }
            return dEdgeDistance;
        }
        /// <summary>
        /// Keeps the gauge points that lie on the opposite side of the plane from the reference
        /// point; points on its side are dropped.
        /// </summary>
        private void splitGaugePoints(IPoint3dArray ptsGauge, IPoint3d ptKLowLeft, IPlane plSplit, out IPoint3dArray ptsGaugeSplitted)
        {
            ptsGaugeSplitted = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            bool bPointsOnSameSide;
            int nTotalPt = ptsGauge.Count;
            for (int i = 0; i < nTotalPt; i++)
            {
                IPoint3d ptSplit = ptsGauge[i];
                pointsOnSameSideOfPlane(plSplit, ptKLowLeft, ptSplit, out bPointsOnSameSide);
                if (bPointsOnSameSide == false)
                    ptsGaugeSplitted.Add(ptSplit);
            }
        }
        /// <summary>
        /// Projects both points onto the plane and compares the two offset vectors: codirectional
        /// within 1E-3 means the same side.
        /// </summary>
        private void pointsOnSameSideOfPlane(IPlane plane, IPoint3d pt1, IPoint3d pt2, out bool bPointsOnSameSide)
        {
            IVector3d vec1 = (IVector3d)new DSCGEOMCOMLib.Vector3dClass(), vec2 = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IPoint3d ptPrj1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass(), ptPrj2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptPrj1.setFrom(pt1);
            ptPrj2.setFrom(pt2);
            ptPrj1.orthoProject(plane);
            ptPrj2.orthoProject(plane);
            vec1 = pt1.Subtract(ptPrj1);
            vec2 = pt2.Subtract(ptPrj2);
            bool codirection = vec1.IsCodirectionalWithTol(vec2, 1E-3);
            if (codirection == true)
                bPointsOnSameSide = true;
            else
                bPointsOnSameSide = false;
        }

        /// <summary>
        /// Copies the points so sorting leaves the input untouched, sorts them along the vector
        /// with Utils.SortPoints and returns the first.
        /// </summary>
        private void getHighestPt(IPoint3dArray points, IVector3d vector, out IPoint3d ptHighest)
        {
            ptHighest = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3dArray ptArr = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            for (int i = 0; i < points.Count; i++)
            {
                IPoint3d ptCenterOfConnection = points[i];
                IPoint3d ptCenterForArrayAdd = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ptCenterForArrayAdd.setFrom(ptCenterOfConnection);
                ptArr.Add(ptCenterForArrayAdd);
            }
            Utils.SortPoints(ref ptArr, vector);
            ptHighest = (IPoint3d)ptArr[0];
        }
        /// <summary>
        /// Mean bolt offset from the first bolt, for spacings that start with an edge distance and
        /// end with one. Spacings 40, 70, 70, 40 give bolts at 0, 70, 140 and return 210 / 3 = 70.
        /// Arrays of two entries or fewer return 0.
        /// </summary>
        private double getWeightCenterCoordinateOnOneDir(double[] dist)
        {
            double dWeightCenter = 0;
            double dSumOfDist = 0;
            int nEnd = dist.Length - 1;
            if (nEnd <= 1)
                return 0;
            for (int i = 1; i < dist.Length - 1; i++)
            {
                dSumOfDist += dist[i];
                dWeightCenter += dSumOfDist;
            }
            return dWeightCenter / nEnd;
        }

        /// <summary>
        /// Prints the case's column-side moment, normal and shear forces under one section; the
        /// arrays must already be filled for that index.
        /// </summary>
        private void addColumnForcesValues(JointDesignReport Report, int nTorsorsIndex)
        {
            Report.AddSection(Prompts.Instance["JColumnEfforts"]);
            Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_M"], m_dfMc[nTorsorsIndex]));
            Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_N"], m_dfNc[nTorsorsIndex]));
            Report.AddParagraph(GenericString.Format(Prompts.Instance["JColumnEfforts_V"], m_dfVc[nTorsorsIndex]));
        }

        /// <summary>
        /// Creates the unit formatter, then writes the column and diagonal sections with profile
        /// name, identifier and material. It needs the materials from setDefaultValues.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));

            Report.AddChapter(Prompts.Instance["Standard"]);
            string str = "", strID = "";

            strID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
            str = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Column"], str, strID, m_ColumnMaterial.MaterialRunName));

            strID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
            str = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal"], str, strID, m_DiagonalMaterial.MaterialRunName));
        }
        /// <summary>
        /// Returns the formatter that setInputBeamData created; null before that.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// Extracts the joint sketch bitmap from the host's resource library, saves it next to the
        /// report output, and adds it to the report by file name.
        /// </summary>
        private void AddJointPicture(JointDesignReport Report)
        {
            // Maps the library for resources only. The resource is read by name and the library is
            // released at the end.
            IntPtr ptrLibrary = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            System.Drawing.Bitmap bm = System.Drawing.Bitmap.FromResource(ptrLibrary, "SINGLEGUSSET");
            string strTempFilePath = m_joint.GetModuleOutputFileName(this);
            // JPEG for the RTF report, BMP for HTML; the file shares the module output base name.
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                strTempFilePath += ".jpg";
                bm.Save(strTempFilePath, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
            else
            {
                strTempFilePath += ".bmp";
                bm.Save(strTempFilePath, System.Drawing.Imaging.ImageFormat.Bmp);
            }

            string strFileName = "";
            // Only the last path segment is added, so the report refers to the picture by name
            // within the output folder.
            string[] strElems = strTempFilePath.Split('\\');
            if (strElems.Length - 1 > -1)
                strFileName = strElems[strElems.Length - 1];

            if (strFileName != null)
                Report.AddPicture(strFileName);
            // Releases the mapped library once the bitmap has been saved.
            FreeLibrary(ptrLibrary);
        }

        #region Private Attributes
        /// <summary>
        /// The joint assigned by the host; read by nearly every method.
        /// </summary>
        private StressModuleJoint m_joint;

        /// <summary>
        /// Refreshed from the joint by setDefaultValues and passed to every pattern and check.
        /// </summary>
        DesignSystem m_DesignSystem;
        /// <summary>
        /// Dialog pages created on the host's request and disposed by the matching Free methods.
        /// </summary>
        private TorsorsDlg m_TorsorsPage;
        private SimpleTorsorsDlg m_SimpleTorsorsPage;
        private SettingsDlg m_SettingsPage;

        /// <summary>
        /// Set by setDefaultValues from the stored module data and passed to every bolt check.
        /// </summary>
        private eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// Chooses the detailed report file type and the sketch image type. Both setDefaultValues
        /// and GetLastReportFilename write it.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat;

        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// Column, diagonal and gusset plate materials, set by setDefaultValues before any check
        /// reads them.
        /// </summary>
        private Material m_ColumnMaterial;
        private Material m_DiagonalMaterial;
        private Material m_PlateMaterial;

        /// <summary>
        /// Gusset length at the column, shared between the geometry routines and the weld checks.
        /// The last writer before a check decides its value.
        /// </summary>
        private double m_dGussetLengthAtColumn;
        /// <summary>
        /// Diagonal height at the gusset. ComputeWeldData4Bracing writes it, and checkWeldOnBracing
        /// reads it right after that call.
        /// </summary>
        private double m_dDiagHeightAtGusset;

        #endregion

        // Filler Conversion Data structure that is used for simplifing the exchange between the filler & the joint
        private struct JointFillerData
        {
            /// <summary>
            /// Gusset plate thickness, used for plies, buckling, weld data and stiffener widths.
            /// </summary>
            public double dPlateThickness;
            /// <summary>
            /// Gap stored as a parameter; the geometry routines shift the plate interface by it.
            /// </summary>
            public double dDistBtwBeams;
            public double dGap;
            /// <summary>
            /// Chamfer: any value other than 0 makes both bracing weld lengths equal the connection
            /// length; 3 projects edge points along the diagonal's axis and ignores Projection3.
            /// </summary>
            public int nChamfer;
            public int nGussetPlLayout;
            public double dProj2PointHeight;
            /// <summary>
            /// Centred setting: 2 counts two plates and shear planes, 1 doubles the bracing welds
            /// and turns off angle handling, and any nonzero value removes half the plate from each
            /// stiffener width.
            /// </summary>
            public int nGussetPlCentered;
            public double dGDDiameter;
            public string sGDBoltsStandard;
            public string sGDBoltsMaterial;
            public string sGDBoltsSet;
            /// <summary>
            /// Bracing bolt lines and columns; a zero in either leaves the bracing pattern empty,
            /// which selects the weld path.
            /// </summary>
            public int nGDNoLines;
            public int nGDNoColumns;
            public double dDistBoltDiag;
            public double dIntermedDistLines;
            public double dDistBoltGusset;
            /// <summary>
            /// Edge distance of the bracing bolt columns; its default comes from
            /// computeDistToGaugeLines4Angles.
            /// </summary>
            public double dEdgeDist;
            public double dIntermedDistCols;
            /// <summary>
            /// Projections of the gusset corners; 1 and 2 move edge points apart and 3 slides the
            /// low point along the flange.
            /// </summary>
            public double dProjection1;
            public double dProjection2;
            public double dProjection3;
            public double dProjection4;
            public double dUpperWidth;
            public double dHeight;
            public double dLowerWidth;
            /// <summary>
            /// Weld location between diagonal and gusset; zero with no bracing bolts skips the
            /// bracing connection check.
            /// </summary>
            public int nWeldLocationDiagonalGusset;
            public double dBeamGussetWeldTh;
            public double dDiagGussetWeldTh;
            /// <summary>
            /// Connection length when the bracing is welded, used wherever the pattern has no
            /// bolts.
            /// </summary>
            public double dWeldLength;
            /// <summary>
            /// Stiffener: 0 none, 1 first side only, 2 second side only, and any other value both
            /// sides.
            /// </summary>
            public int nStiffener;
            public double dStiffThickness;
            /// <summary>
            /// End plate: 2 bolted, 1 welded, 0 none; chooses the column-side checks in CheckJoint.
            /// </summary>
            public int nCreateEndPlatePg9;
            public double dThicknessPg9;
            /// <summary>
            /// Width layout: 0 column width, 1 entered width, 2 column width less both offsets, and
            /// other values built from the gauge and edge distances.
            /// </summary>
            public int nWidthLayoutPg9;
            public double dWidthPg9;
            public double dWidthOffset1Pg9;
            public double dWidthOffset2Pg9;
            /// <summary>
            /// Height layout: 0 gusset length, 1 entered height, 2 gusset length plus both offsets,
            /// and 3 built from the bolts in the end-plate pattern.
            /// </summary>
            public int nHeightLayoutPg9;
            public double dHeightPg9;
            public double dHeightOffset1Pg9;
            public double dHeightOffset2Pg9;
            /// <summary>
            /// Only matters for width layout 2: 1 centres the gauge in the plate, other values keep
            /// it centred on the column.
            /// </summary>
            public int nBoltLayout;
            /// <summary>
            /// 1 takes the gauge from the column's gauge lines; otherwise Gauge is used.
            /// </summary>
            public int nBoltsOnGaugeLine;
            public double dGauge;
            public double dEdgeDistance1;
            public double dEdgeDistance2;
            public double dOffset1;
            /// <summary>
            /// Number of end-plate bolt rows; 0 leaves the end-plate pattern empty.
            /// </summary>
            public int nNumberOfBolts;
            public double dIntermediateDistance;
            public double dEdgeDistance3;
            public double dEdgeDistance4;
            /// <summary>
            /// Shifts the end-plate bolt rows within the plate height and changes the upper
            /// overhang.
            /// </summary>
            public double dOffset2;
            public double dBoltsDiameter;
            public string sBoltsStandard;
            public string sBoltsMaterial;
            public string sBoltsSet;
            /// <summary>
            /// Slotted parts: 1 slots the second ply, 2 the first, 3 both.
            /// </summary>
            public int nSlottedParts;
            /// <summary>
            /// Slot direction: 0 horizontal, any other value vertical.
            /// </summary>
            public int nSlotDirection;
            public double dSlotOffset;
            public double dSlotLength;
            /// <summary>
            /// Gusset-to-column connection type: above 1 reads the column bolt group and enables
            /// the bolted checks; 1 or 3 adds the gusset weld check.
            /// </summary>
            public int nBGConnectionType;
            public double dBGDiameter;
            public string sBGBoltsStandard;
            public string sBGBoltsMaterial;
            public string sBGBoltsSet;
            /// <summary>
            /// Bolt counts and spacings of the two groups along the gusset; either group may be
            /// zero.
            /// </summary>
            public int nBoltsInGroup1Along;
            public double dDist4Gr1;
            public int nBoltsInGroup2Along;
            public double dDist4Gr2;
            /// <summary>
            /// 1 lays the groups from the gusset edge; any other value centres the gap on the
            /// diagonal axis.
            /// </summary>
            public int nBoltsPositionAlong;
            public double dDistBtwGroups;
            public double dDistGussetBoltAlong;
            public double dOffset;
            /// <summary>
            /// 1 doubles the bolts across and places them on both sides of the column.
            /// </summary>
            public int nCreateBoltsInside;
            /// <summary>
            /// Gauge value across the column; its default is the column gauge distance or 30.0.
            /// </summary>
            public double dTrusquinage;
            public int nNoBoltsAcross;
            public double dDistBtwBoltsAcross;
            /// <summary>
            /// Across offset of the bolt group from the gusset, used for the first column and the
            /// left offset.
            /// </summary>
            public double dDistGussetBoltAcross;
        };
    }
}
