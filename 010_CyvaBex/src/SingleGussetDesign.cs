/*
 * Designs a single gusset joint between a column (input object 0) and a brace (input object 1)
 * under LRFD or ASD. CheckJoint and PresizeJoint share one path. setDefaultValues loads the
 * standard, units, weld strength and load cases; readFillerData gathers the joint parameters;
 * getBoltPattern lays out the brace bolts; computeGussetEdgeForce splits each case's axial force
 * into Vc, Hc and Mc and measures the gusset length at the column. Each load case then runs bolt,
 * brace, gusset, weld and end-plate checks, and their statuses are OR-ed together. The presize
 * variants retry with larger welds or bolts, store the result with SetJointParam and keep only
 * their last report chapter.
 */
using AstSTEELAUTOMATIONLib;
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace CyvaBex
{
    #region Class SingleGussetDesign Definition Region

    /// <summary>
    /// Implements the three node-stress interfaces, so the host can ask it for pages, report names
    /// and check or presize runs. Most state lives in fields. setDefaultValues and then
    /// computeGussetEdgeForce must both run, in that order, before any private check method reads
    /// the per-case force arrays or the gusset length at the column.
    /// </summary>
    [ComVisible(true)]
    [Guid("53F20031-D410-4303-9C43-2453B11A957A")]
    public class SingleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        #region Variables Definition Region

        // Native imports used to read bitmap resources from a resource library
        [DllImport("kernel32.dll")]
        static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);

        /// <summary>
        /// Releases the handle that AddJointPicture gets from LoadLibraryEx. It is called once the
        /// bitmap has been read and saved to disk.
        /// </summary>
        [DllImport("kernel32.dll")]
        static extern bool FreeLibrary(IntPtr hModule);

        // This constant is used to specify loading of .dll in 
        // READ ONLY mode
        private const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;

        /// <summary>
        /// Created in setInputBeamData from the joint units. It is null until then, so anything
        /// that formats through GenericString, such as setConnectionCappacity or the load case
        /// headings, must run after setInputBeamData.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;

        /// <summary>
        /// Backing field for Joint, set by the host. Almost every method reaches the model through
        /// it, always taking InputObjects[0] as the column and InputObjects[1] as the brace.
        /// </summary>
        private StressModuleJoint m_joint;

        /// <summary>
        /// Dialog pages created by GetUserSettingsPages, GetUserPages and GetUserTorsorsPage.
        /// FreeUserPages and FreeUserTorsorsPage dispose them and set them back to null.
        /// </summary>
        private NAStandardDlg m_pSettingsPage;
        private TorsorsDlg m_pTorsorsPage;
        private SimpleTorsorsDlg m_SimpleTorsorsPage;

        /// <summary>
        /// Set by setDefaultValues: a module value of 0 gives LRFD and any other value gives ASD.
        /// The presize weld estimates use phi 0.75 for LRFD and omega 2.00 otherwise, and every
        /// checker object receives this value.
        /// </summary>
        private NAStandard m_NAStandard;
        private DesignSystem m_DesignSystem;
        /// <summary>
        /// N when the BoltThreadCondition module value is 0, X otherwise. Every BoltStrengthCheck
        /// built here gets it as ThreadCondition.
        /// </summary>
        private eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// Picks .rtf or .html for the detailed report and .jpg or .bmp for the joint picture. Both
        /// setDefaultValues and GetLastReportFilename set it.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat;

        /// <summary>
        /// Weld electrode strength, used by every WeldStrengthCheck and by the presize size
        /// estimates. setDefaultValues replaces the constructor value with Utils.getFEXXValue of
        /// the configured electrode.
        /// </summary>
        private double m_dfFEXX;

        /// <summary>
        /// Backing field of RecalculateSimpleMaxTorsor. It is only stored and returned here.
        /// </summary>
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// Filled from configuration by setDefaultValues, then overridden by the DefaultUniformLoad
        /// module value when the joint has one.
        /// </summary>
        private int m_nDefaultUniformLoad;
        /// <summary>
        /// Bolt check method from configuration or the BoltCheckMethod module value. It is passed
        /// as UseElasticMethod to every brace-to-gusset bolt check.
        /// </summary>
        private int m_nBoltCheckMethod;

        /// <summary>
        /// Length of the gusset edge along the column, measured by computeGussetEdgeForce. It stays
        /// 0.0 until that method runs. The column weld, gusset weld, plate shear and column bolt
        /// layout methods all use it as their length when the height layout is 0 or 2.
        /// </summary>
        private double m_dGussetLengthAtColumn;

        /// <summary>
        /// Guard of the PresizeJoint do-while loop. It is cleared before the loop and again at the
        /// start of each pass, so a pass repeats only if it is set true during that pass.
        /// </summary>
        private bool m_bRedoAllChecking;

        /// <summary>
        /// Materials built in setDefaultValues. Column and brace take the material names of their
        /// parts. The plate takes the C300_Material default, or, in a check run, the material of
        /// the first created object whose role name starts with Gusset.
        /// </summary>
        private Material m_ColumnMaterial;
        private Material m_DiagonalMaterial;
        private Material m_PlateMaterial;

        /// <summary>
        /// Capacities returned by Utils.getBeamUniformLoadEffort in setDefaultValues, together with
        /// the working moment and shear.
        /// </summary>
        private double m_dfTRPlastic;
        private double m_dfTRElastic;
        private double m_dfVR;

        /// <summary>
        /// Per-load-case data filled by setDefaultValues: the case names, the shear V and the axial
        /// force P. The three arrays have the same length, and m_sCaseName.Length drives every load
        /// case loop; nTorsorsIndex indexes them in all check methods.
        /// </summary>
        private string[] m_sCaseName;
        private double[] m_dfV;
        private double[] m_dfP;
        /// <summary>
        /// Components of each case's P, computed by computeGussetEdgeForce: Vc and Vb = P·cos θ, Hc
        /// and Hb = P·sin θ, Mc and Mb = H times the lever divided by 1000. The weld, bolt and
        /// plate checks read the column-side Vc, Hc and Mc.
        /// </summary>
        private double[] m_dVc;
        private double[] m_dHc;
        private double[] m_dVb;
        private double[] m_dHb;
        private double[] m_dMc;
        private double[] m_dMb;
        #endregion
        #region Constructors-Destructors Definition Region

        /// <summary>
        /// Fallback values so the fields are valid before any run. Each check or presize run
        /// replaces them: setDefaultValues sets the standard, design system, thread condition,
        /// format, electrode and case arrays, and computeGussetEdgeForce sets the component arrays
        /// and the gusset length.
        /// </summary>
        public SingleGussetDesign()
        {
            m_dfFEXX = 413.685; // E60 - MPa
            m_DesignSystem = DesignSystem.Metric;
            m_NAStandard = NAStandard.LRFD;
            m_BoltThreadCondition = eBoltThreadCondition.N;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_nBoltCheckMethod = 0;
            m_dGussetLengthAtColumn = 0.0;
            m_bRedoAllChecking = true;

            // One slot each, matching the single case that automatic values produce, so index 0
            // can be read even before setDefaultValues allocates real arrays.
            m_dfV = new double[1];
            m_dfP = new double[1];
            m_sCaseName = new string[1];
            m_dVc = new double[1];
            m_dHc = new double[1];
            m_dVb = new double[1];
            m_dHb = new double[1];
            m_dMc = new double[1];
            m_dMb = new double[1];
        }

        ~SingleGussetDesign()
        {
        }

        #endregion

        #region Struct Variables Definition Region

        /// <summary>
        /// Snapshot of the joint parameters, filled by readFillerData. Because it is a value type,
        /// check methods work on copies. Presize methods take it by ref, so a new bolt diameter or
        /// weld size reaches PresizeJoint and the later checks of the same and following load
        /// cases.
        /// </summary>
        private struct JointFillerData
        {
            /// <summary>
            /// Gusset plate thickness. It is the first connected thickness in the brace bolt, brace
            /// weld, gusset strength and Whitmore calculations.
            /// </summary>
            public double dPlateThickness;
            public double dDistBtwBeams;
            public double dGap;
            /// <summary>
            /// Value 3 makes the edge geometry slide points along the brace axis onto the cut plane
            /// instead of dropping them perpendicularly. It also turns off the Projection3
            /// extension.
            /// </summary>
            public int nChamfer;
            public int nGussetPlLayout;
            public double dProj2PointHeight;
            /// <summary>
            /// Value 2 doubles NumberOfIdenticalConnObjs in the brace bolt and brace weld checks.
            /// Any non-zero value centres the stiffener origin between the column faces and takes
            /// half the plate thickness off each stiffener width.
            /// </summary>
            public int nGussetPlCentered;
            /// <summary>
            /// Diameter, standard, material and set of the brace-to-gusset bolts that
            /// getBoltPattern lays out. presizeBolts steps the diameter up.
            /// </summary>
            public double dGDDiameter;
            public string sGDBoltsStandard;
            public string sGDBoltsMaterial;
            public string sGDBoltsSet;
            /// <summary>
            /// Row and column counts of the brace pattern. A zero in either gives an empty pattern,
            /// and the joint is then treated as a welded brace.
            /// </summary>
            public int nGDNoLines;
            public int nGDNoColumns;
            /// <summary>
            /// Row gaps of the brace pattern: the first gap, the gap repeated between lines, and
            /// the last gap.
            /// </summary>
            public double dDistBoltDiag;
            public double dIntermedDistLines;
            public double dDistBoltGusset;
            /// <summary>
            /// First column gap of the brace pattern. When the joint has no value, the default
            /// comes from the brace profile through computeDistToGaugeLines4Angles.
            /// </summary>
            public double dEdgeDist;
            public double dIntermedDistCols;
            /// <summary>
            /// computeGussetEdgeForce moves the gusset end points by Projection1 and Projection3.
            /// </summary>
            public double dProjection1;
            public double dProjection2;
            public double dProjection3;
            public double dProjection4;
            public double dUpperWidth;
            public double dHeight;
            public double dLowerWidth;
            /// <summary>
            /// Value 1 adds the column weld check when there is no end plate. Values 1 or 3 add the
            /// gusset-to-plate weld and plate checks when there is an end plate.
            /// </summary>
            public int nBGConnectionType;
            /// <summary>
            /// A non-zero value runs the brace tension, gusset and brace weld checks for a brace
            /// without bolts.
            /// </summary>
            public int nWeldLocationDiagonalGusset;
            /// <summary>
            /// Weld size on the column side. presizeWeldOnColumn and presizeWeldOnGusset raise it
            /// and write it back to BeamGussetWeldTh.
            /// </summary>
            public double dBeamGussetWeldTh;
            /// <summary>
            /// Weld size between brace and gusset. presizeWeldAtBrace raises it and writes it back
            /// to DiagGussetWeldTh.
            /// </summary>
            public double dDiagGussetWeldTh;
            /// <summary>
            /// Brace weld length, used when the brace pattern is empty for the weld check, the
            /// gusset edge and the Whitmore spread.
            /// </summary>
            public double dWeldLength;
            /// <summary>
            /// 0 skips the stiffener width calculation. 1 keeps only the first stiffener width and
            /// 2 keeps only the second; other values keep both.
            /// </summary>
            public int nStiffener;
            public double dStiffThickness;
            /// <summary>
            /// 0 means no end plate and 2 a bolted end plate on the column. Any other value is
            /// handled as a welded end plate.
            /// </summary>
            public int nCreateEndPlatePg9;
            public double dThicknessPg9;
            /// <summary>
            /// 0 takes the plate width from the column flange, 1 from WidthPg9, 2 from the flange
            /// less both weld offsets, and other values from the gauge and edge distances.
            /// getBoltPatternOnColumn_PlateConnection uses it to place the two bolt columns and to
            /// work out the overhangs.
            /// </summary>
            public int nWidthLayoutPg9;
            public double dWidthPg9;
            public double dWidthOffset1Pg9;
            public double dWidthOffset2Pg9;
            /// <summary>
            /// 0 takes the plate length from the gusset length at the column, 1 from HeightPg9, and
            /// 2 from the gusset length plus both offsets. In the column bolt pattern any other
            /// value builds the length from the edge distances and the bolt spacing.
            /// </summary>
            public int nHeightLayoutPg9;
            public double dHeightPg9;
            public double dHeightOffset1Pg9;
            public double dHeightOffset2Pg9;
            /// <summary>
            /// Read only when the width layout is 2. Value 1 centres the gauge in the reduced
            /// width; other values keep the bolts centred on the full column flange.
            /// </summary>
            public int nBoltLayout;
            /// <summary>
            /// 1 takes the gauge from the column's gauge lines via Utils.GetGaugeLinesDist; any
            /// other value uses Gauge.
            /// </summary>
            public int nBoltsOnGaugeLine;
            public double dGauge;
            public double dEdgeDistance1;
            public double dEdgeDistance2;
            public double dOffset1;
            /// <summary>
            /// Bolt rows on the column end plate. The column pattern always has two bolt columns.
            /// </summary>
            public int nNumberOfBolts;
            public double dIntermediateDistance;
            public double dEdgeDistance3;
            public double dEdgeDistance4;
            public double dOffset2;
            public double dBoltsDiameter;
            public string sBoltsStandard;
            public string sBoltsMaterial;
            public string sBoltsSet;
            /// <summary>
            /// Selects the slotted parts: index 0 is slotted for values 2 or 3, index 1 for values
            /// 1 or 3. SlotDirection 0 slots horizontally and any other value vertically.
            /// </summary>
            public int nSlottedParts;
            public int nSlotDirection;
            public double dSlotOffset;
            public double dSlotLength;
        };

        #endregion

        #region Property Definition Region

        /// <summary>
        /// Unit-aware formatter for report strings. It is null until setInputBeamData creates it.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get { return m_UnitFormattableString; }
        }

        #region INodeStressAppModule Members

        // interface INodeStressAppModule
        ///<summary>
        /// Currently analyzed structural module joint
        ///</summary>
        public StressModuleJoint Joint
        {
            set { m_joint = value; }
            get { return m_joint; }
        }

        // interface INodeStressAppModule
        ///<summary>
        /// Module Name value that is used as IMBaseCommand's CommandName too
        ///</summary>
        public string ModuleName
        {
            get { return "NA Design"; }
        }

        // interface INodeStressAppModule
        // Standard - International Norm code ex.EN1993 - From 7.3 this string influences the available settings tabs only, standard designation should be set from NA Design module.
        ///<summary>
        /// Standard property implemetation
        ///</summary>
        public string Standard
        {
            // The assigned value is discarded and the getter always returns the same constant.
            set { }
            get { return "Standard"; }
        }

        #endregion

        /// <summary>
        /// Plain stored value read and written by the host side.
        /// </summary>
        public int RecalculateSimpleMaxTorsor
        {
            set { m_nRecalculateSimpleMaxTorsor = value; }
            get { return m_nRecalculateSimpleMaxTorsor; }
        }

        #endregion

        #region Methods Definition Region

        #region checkWeldOnGusset

        /// <summary>
        /// Checks the weld between the gusset and the column end plate for one load case. For a
        /// bolted plate the weld length is the height of the column bolt pattern; otherwise it
        /// follows the height layout. Both branches use two weld lines. The result combines the
        /// minimum size, maximum size and elastic strength checks under that case's Hc, Vc and Mc.
        /// </summary>
        private eJointStatus checkWeldOnGusset(
          JointFillerData fillerData,
          JointDesignReport Report,
          RectangularBoltPattern BoltPattern,
          int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSOk;

            double dGussetThickness = 0.0;
            double dGussetLength = 0.0;
            double dWeldThickness = 0.0;
            int nNumberOfWeldFillers = 1;

            // Used for connection plate, and for gusset plate welded on column.
            dGussetThickness = fillerData.dThicknessPg9;
            // Starting length. Every branch below replaces it, except a bolted plate whose pattern
            // has no rows, which keeps the gusset length.
            dGussetLength = m_dGussetLengthAtColumn;
            dWeldThickness = fillerData.dBeamGussetWeldTh;

            // For a bolted end plate the length is the full height of the column bolt pattern.
            // Gaps [60, 80, 80, 80] give 300.
            if (fillerData.nCreateEndPlatePg9 == 2)
            {
                if (BoltPattern.IntermedDistRows.Length > 0)
                {
                    dGussetLength = 0.0;

                    for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    {
                        dGussetLength += BoltPattern.IntermedDistRows[i];
                    }
                }

                nNumberOfWeldFillers = 2;
            }
            else
            {
                // Layout 0 takes the measured gusset length and 1 takes HeightPg9; any other value
                // adds both offsets, e.g. 250 + 20 + 30 = 300.
                if (fillerData.nHeightLayoutPg9 == 0)
                {
                    // From the gusset plate
                    dGussetLength = m_dGussetLengthAtColumn;
                }
                else if (fillerData.nHeightLayoutPg9 == 1)
                {
                    // From Weld plate
                    dGussetLength = fillerData.dHeightPg9;
                }
                else
                {
                    // From Weld offset
                    dGussetLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
                }

                nNumberOfWeldFillers = 2;
            }

            // The gusset thickness is paired with the end plate thickness, and both sides use the
            // plate material's Fu.
            double[] arrThickness = { fillerData.dPlateThickness, dGussetThickness };
            double[] arrFu = { m_PlateMaterial.Fu, m_PlateMaterial.Fu };

            // Check weld between gusset and load-bearing member
            WeldStrengthCheck pGussetWeldCheck = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units), Report,
                m_NAStandard, m_DesignSystem, dGussetLength, dWeldThickness, m_dfFEXX,
                nNumberOfWeldFillers, arrThickness, arrFu, false);

            // One weld group. The presize counterpart uses the same count, so checked and presized
            // results match.
            pGussetWeldCheck.NumberOfIdenticalConnObjs = 1;

            // The later checks are combined with |=, so a failure in any of the three stays in the
            // returned status.
            nStatus = (pGussetWeldCheck.CheckMinWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            nStatus |= (pGussetWeldCheck.CheckMaxWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            nStatus |= (pGussetWeldCheck.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex],
                m_dMc[nTorsorsIndex]) == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            return nStatus;
        }

        /// <summary>
        /// Presize counterpart of checkWeldOnGusset, with the same length and thickness inputs. It
        /// estimates a starting size from the elastic stresses, then runs up to ten checks, adding
        /// 1.0 (metric) or 1.5875 after each failure. On success the size is stored in
        /// BeamGussetWeldTh and fillerData. Otherwise the original size is restored and checked
        /// once more so the report shows it. Only the last chapter of the temporary report reaches
        /// Report.
        /// </summary>
        private eJointStatus presizeWeldOnGusset(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSHadErrors;

            // Used for connection plate, and for gusset plate welded on column.
            double dGussetThickness = 0.0;
            double dGussetLength = 0.0;
            double dWeldThickness = 0.0;
            // Keeps the size read from the joint, so a failed search can restore it.
            double dOriginalWeldThickness = 0.0;
            int nNumberOfWeldFillers = 1;

            #region Welded on column

            dGussetThickness = fillerData.dThicknessPg9;
            dWeldThickness = fillerData.dBeamGussetWeldTh;

            if (fillerData.nCreateEndPlatePg9 == 2)
            {
                if (BoltPattern.IntermedDistRows.Length > 0)
                {
                    dGussetLength = 0.0;

                    for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    {
                        dGussetLength += BoltPattern.IntermedDistRows[i];
                    }
                }

                nNumberOfWeldFillers = 2;
            }
            else
            {
                if (fillerData.nHeightLayoutPg9 == 0)
                {
                    // From the gusset plate
                    dGussetLength = m_dGussetLengthAtColumn;
                }
                else if (fillerData.nHeightLayoutPg9 == 1)
                {
                    // From Weld plate
                    dGussetLength = fillerData.dHeightPg9;
                }
                else
                {
                    // From Weld offset
                    dGussetLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
                }

                nNumberOfWeldFillers = 2;
            }

            dOriginalWeldThickness = dWeldThickness;

            double[] arrThickness = { fillerData.dPlateThickness, dGussetThickness };
            double[] arrFu = { m_PlateMaterial.Fu, m_PlateMaterial.Fu };

            int nNumberOfIdenticalConnObjs = 1;

            // Check weld between gusset and load-bearing member

            double dfMomIx = dWeldThickness * Math.Pow(dGussetLength, 3) / 12;
            // Elastic stresses on the weld lines. Axial force and shear are spread over n·k·L·t.
            // Bending is 1000·Mc times L/2 over n·k·I, where I = t·L³/12 comes from the line
            // above; the factor 1000 undoes the /1000 used when Mc was derived. The three are
            // combined as sqrt((σn + σb)² + τ²).
            double dfNormalStress = m_dHc[nTorsorsIndex] / (nNumberOfIdenticalConnObjs * nNumberOfWeldFillers * dGussetLength * dWeldThickness);
            double dfShearStress = m_dVc[nTorsorsIndex] / (nNumberOfIdenticalConnObjs * nNumberOfWeldFillers * dGussetLength * dWeldThickness);
            double dfBendingStress = 1000 * m_dMc[nTorsorsIndex] / (nNumberOfIdenticalConnObjs * nNumberOfWeldFillers * dfMomIx) * dGussetLength * 0.5;
            double dfShearForce = Math.Pow(Math.Pow(dfNormalStress + dfBendingStress, 2) + Math.Pow(dfShearStress, 2), 0.5);

            // Turns the resultant into a size by dividing by the weld resistance per unit size.
            // For k = 2 and L = 200 with FEXX 413.685, the LRFD divisor is
            // 0.75·2·0.6·413.685·cos45°·200 ≈ 52,650, and the ASD divisor with omega 2 is about
            // 35,100.
            double dfRequiredArea = 0.0;
            if (m_NAStandard == NAStandard.LRFD)
            {
                double phi = 0.75;

                // for each strength element the load is divided by number of weld passes
                dfRequiredArea = dfShearForce / (phi * nNumberOfWeldFillers * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * dGussetLength);
            }
            else
            {
                double omega = 2.00;

                // for each strength element the load is divided by number of weld passes
                dfRequiredArea = dfShearForce / (nNumberOfWeldFillers * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * dGussetLength / omega);
            }
            // The estimate can only raise the starting size. A size read from the joint that is
            // already larger is kept.
            if (dWeldThickness < dfRequiredArea)
            {
                dWeldThickness = dfRequiredArea;
            }

            int x = 0;
            // One temporary report holds a chapter for each attempt. Capacities are reset before
            // each attempt, so only the values of the last attempt are copied out.
            JointDesignReport TempReport = new JointDesignReport(new UnitsManager(Joint.Units));
            TempReport.Name = Prompts.Instance["CurrentReport"];

            // At most ten attempts. Starting from 6.0 in metric, sizes 6 to 15 are tried before
            // the search gives up.
            while (nStatus != eJointStatus.eJSOk && x < 10)
            {
                // Each attempt appends a chapter with the same title; the main report later takes
                // only the final one.
                string sChapterName = Prompts.Instance["JCheck_ColumnGuss2"];

                TempReport.AddChapter(sChapterName);
                TempReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck pGussetWeldCheck = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units), TempReport,
                    m_NAStandard, m_DesignSystem, dGussetLength, dWeldThickness, m_dfFEXX,
                    nNumberOfWeldFillers, arrThickness, arrFu, false);

                pGussetWeldCheck.NumberOfIdenticalConnObjs = nNumberOfIdenticalConnObjs;

                nStatus = (pGussetWeldCheck.CheckMinWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatus |= (pGussetWeldCheck.CheckMaxWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatus |= (pGussetWeldCheck.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex],
                    m_dMc[nTorsorsIndex]) == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

                // The size grows only after a failure, so the size that passed is the one stored
                // below.
                if (nStatus != eJointStatus.eJSOk)
                {
                    // New weld size
                    if (m_DesignSystem == DesignSystem.Metric)
                    {
                        dWeldThickness = dWeldThickness + 1.0;
                    }
                    else
                    {
                        // Non-metric step of 1/16 in, expressed in the length unit the checks use.
                        dWeldThickness = dWeldThickness + 1.5875; // 1/16 in
                    }
                }

                x++;
            }

            // If ten steps are not enough, the stored parameter goes back to the original size,
            // and the final check reports that size.
            if (nStatus != eJointStatus.eJSOk)
            {
                // Writes the entry size back to the joint so the model keeps its original weld
                // after an unsuccessful search.
                Joint.SetJointParam(dOriginalWeldThickness, "BeamGussetWeldTh");
                fillerData.dBeamGussetWeldTh = dOriginalWeldThickness;

                string sChapterName = Prompts.Instance["JCheck_ColumnGuss2"];

                TempReport.AddChapter(sChapterName);
                TempReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck pGussetWeldCheck2 = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units), TempReport,
                    m_NAStandard, m_DesignSystem, dGussetLength, dOriginalWeldThickness, m_dfFEXX,
                    nNumberOfWeldFillers, arrThickness, arrFu, false);

                pGussetWeldCheck2.NumberOfIdenticalConnObjs = nNumberOfIdenticalConnObjs;

                nStatus = (pGussetWeldCheck2.CheckMinWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatus |= (pGussetWeldCheck2.CheckMaxWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatus |= (pGussetWeldCheck2.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex],
                    m_dMc[nTorsorsIndex]) == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            }
            else
            {
                // Stores the passing size both in the joint and in fillerData, so the plate check
                // that follows in PresizeJoint uses it.
                Joint.SetJointParam(dWeldThickness, "BeamGussetWeldTh");
                fillerData.dBeamGussetWeldTh = dWeldThickness;
            }

            // Copies the capacities of the last attempt first, then overwrites the chapter just
            // added with the last temporary chapter. Failed attempts therefore never reach the
            // main report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(TempReport.ConnectionCapacity);

            string sName = Prompts.Instance["JCheck_ColumnGuss2"];

            Report.AddChapter(sName);
            // The chapter is replaced by index, so it must be the one added on the line above.
            Report.Chapter[Report.Chapter.Length - 1] = TempReport.Chapter[TempReport.Chapter.Length - 1];

            #endregion

            return nStatus;
        }

        #endregion
        #region checkAxialLoadOnEndPlate

        /// <summary>
        /// Checks the column end plate under the normal force Hc of one case, with prying when
        /// bPryingCheck is set. Both callers run it only for a bolted end plate with a tensile P
        /// and a non-zero Hc. The end plate thickness is ThicknessPg9, and the gusset thickness
        /// goes in as the thickness of the connected part.
        /// </summary>
        private eJointStatus checkAxialLoadOnEndPlate(
            JointFillerData fillerData,
            JointDesignReport Report,
            RectangularBoltPattern BoltPattern,
            bool bPryingCheck,
            int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSOk;

            string sBoltStandard = fillerData.sBoltsStandard;
            double dPlateThickness = fillerData.dThicknessPg9;

            AxialLoadCheck pBracingCheck = new AxialLoadCheck(new UnitsManager(Joint.Units), Report, m_NAStandard, BoltPattern,
                null, m_DesignSystem, dPlateThickness, m_PlateMaterial, sBoltStandard, fillerData.dPlateThickness);
            pBracingCheck.PryingCheck = bPryingCheck;

            // Plate-only check without its own chapter title; the caller has already opened the
            // end plate chapter.
            pBracingCheck.ObjectStrengthOnAxialLoad = false;
            pBracingCheck.ObjectIsPlate = true;
            pBracingCheck.ShowChapterTitle = false;

            nStatus = pBracingCheck.Check(m_dHc[nTorsorsIndex]) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            return nStatus;
        }

        #endregion

        #region checkPlateOnColumn

        /// <summary>
        /// Shear check of the connection plate along the column under Vc. For a bolted plate the
        /// length is the height of the column bolt pattern, and it stays 0.0 if the pattern has no
        /// rows. Otherwise the height layout gives it. bWeldedAtMain set to true clears the
        /// direction flag passed to AngleStrengthCheck.
        /// </summary>
        private eJointStatus checkPlateOnColumn(
            JointFillerData fillerData,
            JointDesignReport Report,
            RectangularBoltPattern BoltPattern,
            bool bWeldedAtMain,
            int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSOk;

            double dPlateThickness = 0.0;
            double dPlateLength = 0.0;

            // Connection plate
            dPlateThickness = fillerData.dThicknessPg9;

            if (fillerData.nCreateEndPlatePg9 == 2)
            {
                // From the bolt pattern
                if (BoltPattern.IntermedDistRows.Length > 0)
                {
                    for (int j = 0; j < BoltPattern.IntermedDistRows.Length; j++)
                    {
                        dPlateLength += BoltPattern.IntermedDistRows[j];
                    }
                }
            }
            else
            {
                // Gusset plate welded on column
                if (fillerData.nHeightLayoutPg9 == 0)
                {
                    // From the gusset plate
                    dPlateLength = m_dGussetLengthAtColumn;
                }
                else if (fillerData.nHeightLayoutPg9 == 1)
                {
                    // From Weld plate
                    dPlateLength = fillerData.dHeightPg9;
                }
                else
                {
                    // From Weld offset
                    dPlateLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
                }
            }

            double dConPlFu = 0.0, dConPlFy = 0.0;

            dConPlFu = m_PlateMaterial.Fu;
            dConPlFy = m_PlateMaterial.Fy;

            // The column depth H is passed as the width argument of the plate check.
            double dColumnWidth = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeH);
            bool bMainBeamDirectionIsVertical = true;

            if (bWeldedAtMain == true) // If welds are on main beam
                bMainBeamDirectionIsVertical = false;

            // The section goes into the report's current chapter before the checker writes into
            // it.
            Report.AddSection(Prompts.Instance["JCheck_ShearStrengthOfThePlate"]);

            AngleStrengthCheck pConPlCheck = new AngleStrengthCheck(new UnitsManager(Joint.Units), Report, m_NAStandard,
                BoltPattern, m_DesignSystem, dPlateThickness, dColumnWidth, bMainBeamDirectionIsVertical,
                dPlateLength, dConPlFu, dConPlFy, true);

            pConPlCheck.NumberOfIdenticalConnObjs = 1;
            pConPlCheck.UseSubSections = true;

            nStatus = pConPlCheck.Check(m_dVc[nTorsorsIndex]) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            return nStatus;
        }

        #endregion
        #region checkBoltsOnColumn

        /// <summary>
        /// Checks the end-plate bolts on the column for one case. VerifyConditions covers bolt
        /// spacing, the moment end-plate check takes Mc, Hc and Vc, and a bearing check follows.
        /// computeBoltData4ColumnFlange_BeamSituation splits the rows into moment and shear groups.
        /// The offsets describe how far the plate extends past the column flange.
        /// </summary>
        private eJointStatus checkBoltsOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern,
            double dLeftOffset, double dRightOffset, double dAngleThickness, int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSOk;

            double[] Thickness = new double[2];
            double[] Fu = new double[2];

            Fu[0] = m_PlateMaterial.Fu;
            Fu[1] = m_ColumnMaterial.Fu;

            Thickness[0] = fillerData.dThicknessPg9;
            bool bMainBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated((IBeam)Joint.InputObjects[0], (IBeam)Joint.InputObjects[1], out bMainBeamDirectionIsVertical, true);
            bool bAdditionalBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated((IBeam)Joint.InputObjects[0], (IBeam)Joint.InputObjects[1], out bAdditionalBeamDirectionIsVertical, true);

            // The column is the second connected part: flange thickness when the column is not
            // rotated relative to the brace, web thickness otherwise.
            if (!bMainBeamDirectionIsVertical)
            {
                // Column Thickness
                Thickness[1] = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTf);
            }
            else
            {
                // Column Thickness
                Thickness[1] = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTw);
            }

            double dMomentHorizLength;
            int nNumberOfMomentCapableBolts;
            int nNumberOfShearCapableBolts;

            // Returns the distance between the moment and shear group centroids and both bolt
            // counts, already doubled for the two bolt columns.
            computeBoltData4ColumnFlange_BeamSituation(BoltPattern,
                                                       out dMomentHorizLength,
                                                       out nNumberOfMomentCapableBolts,
                                                       out nNumberOfShearCapableBolts);

            // Checking first the end plate
            BoltStrengthCheck_MomentEndPlate pBoltEndPlateCheck = new BoltStrengthCheck_MomentEndPlate(
                NAJoints.SingleGusset, new UnitsManager(Joint.Units), Report, m_NAStandard,
                m_DesignSystem, BoltPattern, Thickness, dMomentHorizLength,
                nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts, 0.0, !bAdditionalBeamDirectionIsVertical);

            // The second checker covers spacing and bearing on plate and column, using the plate
            // and column Fu values.
            BoltStrengthCheck pBoltAngleStrengthCheck = new BoltStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                Report, m_NAStandard, m_DesignSystem, BoltPattern, Fu, Thickness, true, 0.0);

            pBoltEndPlateCheck.BoltStandard = fillerData.sBoltsStandard;
            pBoltEndPlateCheck.SecBeamWidth = ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeB);
            // Index 1 receives the plate's overhang past the column flange as computed by the
            // width layout. Negative values mean the plate is narrower than the flange.
            pBoltEndPlateCheck.BoltHorizontalRightOffset[1] = dRightOffset;
            pBoltEndPlateCheck.BoltHorizontalLeftOffset[1] = dLeftOffset;

            pBoltAngleStrengthCheck.BoltCheckingOnAdditionalObject = true;
            pBoltAngleStrengthCheck.NumberOfIdenticalConnObjs = 1;
            // The spacing and bearing checker gets no extra edge offsets on either part.
            pBoltAngleStrengthCheck.BoltVerticalTopOffset[0] = 0.0;
            pBoltAngleStrengthCheck.BoltVerticalTopOffset[1] = 0.0;
            pBoltAngleStrengthCheck.BoltHorizontalLeftOffset[0] = 0.0;
            pBoltAngleStrengthCheck.BoltHorizontalLeftOffset[1] = 0.0;
            pBoltAngleStrengthCheck.ThreadCondition = m_BoltThreadCondition;

            pBoltAngleStrengthCheck.BoltStandard = fillerData.sBoltsStandard;

            nStatus = pBoltAngleStrengthCheck.VerifyConditions() == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            nStatus |= pBoltEndPlateCheck.Check(m_dMc[nTorsorsIndex], m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0
                ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            // Bolt bearing checking start
            nStatus |= pBoltAngleStrengthCheck.BoltBearingVerification(m_dVc[nTorsorsIndex], 0, m_dHc[nTorsorsIndex],
                                                            m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0
                ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            // Bolt bearing checking end

            return nStatus;
        }

        /// <summary>
        /// Presize counterpart of checkBoltsOnColumn. Each pass rebuilds the column pattern from
        /// fillerData and checks it into a temporary report. After a failure it takes the next size
        /// from Utils.getNextAvailableBoltDiameter and stores it in BoltsDiameter. The loop ends on
        /// success or when that call returns false through its out flag. On failure the original
        /// diameter is restored and checked again. BoltPattern and the offsets go back to the
        /// caller by ref for the plate checks that follow.
        /// </summary>
        private eJointStatus presizeBoltsOnColumn(ref JointFillerData fillerData, JointDesignReport Report,
            ref RectangularBoltPattern BoltPattern, ref double dLeftOffset, ref double dRightOffset, int nTorsorsIndex)
        {
            eJointStatus nStatusMoment = eJointStatus.eJSHadErrors;
            // First holds the spacing result, then that result OR-ed with the moment and bearing
            // results; this is what the method returns.
            eJointStatus nStatusShear = default(eJointStatus);

            // Bolt standard, set and material stay fixed during the search; only the diameter
            // changes.
            string sBoltStandard = fillerData.sBoltsStandard;
            string sBoltSet = fillerData.sBoltsSet;
            string sBoltMaterial = fillerData.sBoltsMaterial;
            double dBoltDiameter = fillerData.dBoltsDiameter;

            double[] Thickness = new double[2];
            double[] Fu = new double[2];

            Fu[0] = m_PlateMaterial.Fu;
            Fu[1] = m_ColumnMaterial.Fu;

            #region Set Variables

            bool bMainBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated((IBeam)Joint.InputObjects[0], (IBeam)Joint.InputObjects[1], out bMainBeamDirectionIsVertical, true);
            bool bAdditionalBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated((IBeam)Joint.InputObjects[0], (IBeam)Joint.InputObjects[1], out bAdditionalBeamDirectionIsVertical, true);

            if (!bMainBeamDirectionIsVertical)
            {
                // Column Thickness
                Thickness[1] = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTf);
            }
            else
            {
                // Column Thickness
                Thickness[1] = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTw);
            }

            // Loop guard. Only the out argument of Utils.getNextAvailableBoltDiameter changes it,
            // and the loop stops once that returns false.
            bool bIsColumnHot = true;

            double dMomentHorizLength;
            int nNumberOfMomentCapableBolts;
            int nNumberOfShearCapableBolts;

            #endregion

            JointDesignReport TempReport = new JointDesignReport(new UnitsManager(Joint.Units));
            TempReport.Name = Prompts.Instance["CurrentReport"];

            while (nStatusMoment != eJointStatus.eJSOk && bIsColumnHot == true)
            {
                string sChapterName = Prompts.Instance["JCheck_ColumnEp2"];

                TempReport.AddChapter(sChapterName);
                TempReport.ConnectionCapacity.resetValues();

                // Rebuilt on every pass because the failure branch writes a new diameter into
                // fillerData.
                getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);

                Thickness[0] = fillerData.dThicknessPg9;

                computeBoltData4ColumnFlange_BeamSituation(BoltPattern,
                                                           out dMomentHorizLength,
                                                           out nNumberOfMomentCapableBolts,
                                                           out nNumberOfShearCapableBolts);

                // Checking first the end plate
                BoltStrengthCheck_MomentEndPlate pBoltEndPlateCheck = new BoltStrengthCheck_MomentEndPlate(
                    NAJoints.SingleGusset, new UnitsManager(Joint.Units), TempReport, m_NAStandard,
                    m_DesignSystem, BoltPattern, Thickness, dMomentHorizLength,
                    nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts, 0.0, !bAdditionalBeamDirectionIsVertical);

                BoltStrengthCheck pBoltAngleStrengthCheck = new BoltStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                    TempReport, m_NAStandard, m_DesignSystem, BoltPattern, Fu, Thickness, true, 0.0);

                pBoltEndPlateCheck.BoltStandard = sBoltStandard;
                pBoltEndPlateCheck.SecBeamWidth = ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeB);
                pBoltEndPlateCheck.BoltHorizontalRightOffset[1] = dRightOffset;
                pBoltEndPlateCheck.BoltHorizontalLeftOffset[1] = dLeftOffset;

                pBoltAngleStrengthCheck.BoltCheckingOnAdditionalObject = true;
                pBoltAngleStrengthCheck.NumberOfIdenticalConnObjs = 1;
                // Marks these checkers as part of a sizing search.
                pBoltAngleStrengthCheck.UsedForChecking = false;
                pBoltAngleStrengthCheck.BoltVerticalTopOffset[0] = 0.0;
                pBoltAngleStrengthCheck.BoltVerticalTopOffset[1] = 0.0;
                pBoltAngleStrengthCheck.BoltHorizontalLeftOffset[0] = 0.0;
                pBoltAngleStrengthCheck.BoltHorizontalLeftOffset[1] = 0.0;
                pBoltAngleStrengthCheck.ThreadCondition = m_BoltThreadCondition;

                pBoltAngleStrengthCheck.BoltStandard = sBoltStandard;

                nStatusMoment = pBoltAngleStrengthCheck.VerifyConditions() == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatusShear = nStatusMoment;
                nStatusMoment = pBoltEndPlateCheck.Check(m_dMc[nTorsorsIndex], m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0
                    ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

                // Bolt bearing checking start
                nStatusMoment |= pBoltAngleStrengthCheck.BoltBearingVerification(m_dVc[nTorsorsIndex], 0, m_dHc[nTorsorsIndex],
                                                                      m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0
                    ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                // Bolt bearing checking end

                nStatusShear |= nStatusMoment;

                if (nStatusMoment != eJointStatus.eJSOk)
                {
                    // The next size is looked up from the diameter now in fillerData, not the
                    // entry value, so the sizes climb one step per failed pass.
                    double dBoltDiameter2 = fillerData.dBoltsDiameter;

                    // Must change size of bolt - get the next available.
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial,
                                                                                    dBoltDiameter2, out bIsColumnHot);

                    // Writes the trial size to the joint during the search. A later restore or the
                    // success branch overwrites it.
                    Joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");

                    fillerData.dBoltsDiameter = BoltPattern.BoltDiameter;
                }
            }

            // No diameter passed. The entry size is restored and checked once more, so the report
            // and the joint both show the stored size.
            if (nStatusMoment != eJointStatus.eJSOk)
            {
                Joint.SetJointParam(dBoltDiameter, "BoltsDiameter");
                fillerData.dBoltsDiameter = dBoltDiameter;

                #region Bolt Slipping Again

                string sChapterName = Prompts.Instance["JCheck_ColumnEp2"];

                TempReport.AddChapter(sChapterName);
                TempReport.ConnectionCapacity.resetValues();

                getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);

                Thickness[0] = fillerData.dThicknessPg9;

                computeBoltData4ColumnFlange_BeamSituation(BoltPattern,
                                                           out dMomentHorizLength,
                                                           out nNumberOfMomentCapableBolts,
                                                           out nNumberOfShearCapableBolts);

                // Checking first the end plate
                BoltStrengthCheck_MomentEndPlate pBoltEndPlateCheck2 = new BoltStrengthCheck_MomentEndPlate(
                    NAJoints.SingleGusset, new UnitsManager(Joint.Units), TempReport, m_NAStandard,
                    m_DesignSystem, BoltPattern, Thickness, dMomentHorizLength,
                    nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts, 0.0, !bAdditionalBeamDirectionIsVertical);

                BoltStrengthCheck pBoltAngleStrengthCheck2 = new BoltStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                    TempReport, m_NAStandard, m_DesignSystem, BoltPattern, Fu, Thickness, true, 0.0);

                pBoltEndPlateCheck2.BoltStandard = sBoltStandard;
                pBoltEndPlateCheck2.SecBeamWidth = ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeB);
                pBoltEndPlateCheck2.BoltHorizontalRightOffset[1] = dRightOffset;
                pBoltEndPlateCheck2.BoltHorizontalLeftOffset[1] = dLeftOffset;

                pBoltAngleStrengthCheck2.BoltCheckingOnAdditionalObject = true;
                pBoltAngleStrengthCheck2.NumberOfIdenticalConnObjs = 1;
                pBoltAngleStrengthCheck2.UsedForChecking = false;
                pBoltAngleStrengthCheck2.BoltVerticalTopOffset[0] = 0.0;
                pBoltAngleStrengthCheck2.BoltVerticalTopOffset[1] = 0.0;
                pBoltAngleStrengthCheck2.BoltHorizontalLeftOffset[0] = 0.0;
                pBoltAngleStrengthCheck2.BoltHorizontalLeftOffset[1] = 0.0;
                pBoltAngleStrengthCheck2.ThreadCondition = m_BoltThreadCondition;

                pBoltAngleStrengthCheck2.BoltStandard = sBoltStandard;

                nStatusMoment = pBoltAngleStrengthCheck2.VerifyConditions() == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatusShear = nStatusMoment;
                nStatusMoment |= pBoltEndPlateCheck2.Check(m_dMc[nTorsorsIndex], m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0
                    ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

                // Bolt bearing checking start
                nStatusMoment |= pBoltAngleStrengthCheck2.BoltBearingVerification(m_dVc[nTorsorsIndex], 0, m_dHc[nTorsorsIndex],
                                                                      m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0
                ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                // Bolt bearing checking end

                nStatusShear |= nStatusMoment;
                #endregion
            }
            else
            {
                // The passing diameter goes into fillerData and the joint, so the plate and axial
                // checks in PresizeJoint use it.
                fillerData.dBoltsDiameter = BoltPattern.BoltDiameter;
                Joint.SetJointParam(fillerData.dBoltsDiameter, "BoltsDiameter");
            }

            // Same merge as the weld presize methods: copy the capacities, then replace the new
            // chapter with the last temporary one.
            Report.ConnectionCapacity.setNecessaryValuesFrom(TempReport.ConnectionCapacity);

            string sChapterName2 = Prompts.Instance["JCheck_ColumnEp2"];

            Report.AddChapter(sChapterName2);
            Report.Chapter[Report.Chapter.Length - 1] = TempReport.Chapter[TempReport.Chapter.Length - 1];

            return nStatusShear;
        }

        #endregion
        #region checkWeldOnColumn

        /// <summary>
        /// Checks the two weld lines joining the gusset, or a welded end plate, to the column for
        /// one case under Hc, Vc and Mc. With a welded end plate (value 1) the plate thickness and
        /// height layout apply. Otherwise the gusset thickness and its measured length at the
        /// column are used. The second thickness is the column flange or web, chosen by
        /// orientation.
        /// </summary>
        private eJointStatus checkWeldOnColumn(
            JointFillerData fillerData,
            JointDesignReport Report,
            int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSOk;

            double dConnecPlateThickness = fillerData.dPlateThickness;
            double dConnecPlateLength = m_dGussetLengthAtColumn;
            double dWeldThickness = fillerData.dBeamGussetWeldTh;

            // Layout 0 keeps the gusset length, layout 1 uses HeightPg9, and layout 2 adds both
            // offsets, e.g. 250 + 20 + 30 = 300.
            if (fillerData.nCreateEndPlatePg9 == 1)
            {
                dConnecPlateThickness = fillerData.dThicknessPg9;

                if (fillerData.nHeightLayoutPg9 == 1)
                {
                    dConnecPlateLength = fillerData.dHeightPg9;
                }
                else if (fillerData.nHeightLayoutPg9 == 2)
                {
                    dConnecPlateLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
                }
            }

            bool bMainBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated((IBeam)Joint.InputObjects[0], (IBeam)Joint.InputObjects[1], out bMainBeamDirectionIsVertical, true);

            double dColumnWidth;
            // Flange thickness when the column is not rotated relative to the brace, web thickness
            // otherwise; it is paired with the column Fu.
            if (bMainBeamDirectionIsVertical == false)
            {
                dColumnWidth = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTf);
            }
            else
            {
                dColumnWidth = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTw);
            }

            double[] arrFu = { m_PlateMaterial.Fu, m_ColumnMaterial.Fu };
            double[] arrThickness = { dConnecPlateThickness, dColumnWidth };

            int nNumOfWeldFillers = 2;

            // Check Weld On Column
            WeldStrengthCheck pWeldChecker = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units), Report,
                m_NAStandard, m_DesignSystem, dConnecPlateLength, dWeldThickness, m_dfFEXX,
                nNumOfWeldFillers, arrThickness, arrFu, false);

            // Without an end plate, a gusset centred with value 2 counts as two identical weld
            // groups. With an end plate there is one.
            if (fillerData.nCreateEndPlatePg9 == 0)
            {
                pWeldChecker.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            }
            else
            {
                pWeldChecker.NumberOfIdenticalConnObjs = 1;
            }

            nStatus = (pWeldChecker.CheckMinWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            nStatus |= (pWeldChecker.CheckMaxWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            nStatus |= (pWeldChecker.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex],
                m_dMc[nTorsorsIndex]) == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            return nStatus;
        }

        /// <summary>
        /// Presize counterpart of checkWeldOnColumn. It uses the same starting estimate and the
        /// same ten-step growth as presizeWeldOnGusset, and on success or failure stores the result
        /// in BeamGussetWeldTh. bMemberConnection only selects the chapter title: the end plate
        /// title for a welded plate, the column weld title otherwise.
        /// </summary>
        private eJointStatus presizeWeldOnColumn(ref JointFillerData fillerData, JointDesignReport Report, bool bMemberConnection, int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSHadErrors;

            double dConnecPlateThickness = fillerData.dPlateThickness;
            double dConnecPlateLength = m_dGussetLengthAtColumn;
            double dWeldThickness = fillerData.dBeamGussetWeldTh;
            double dOriginalWeldThickness = dWeldThickness;

            if (fillerData.nCreateEndPlatePg9 == 1)
            {
                dConnecPlateThickness = fillerData.dThicknessPg9;

                if (fillerData.nHeightLayoutPg9 == 1)
                {
                    dConnecPlateLength = fillerData.dHeightPg9;
                }
                else if (fillerData.nHeightLayoutPg9 == 2)
                {
                    dConnecPlateLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
                }
            }

            bool bMainBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated((IBeam)Joint.InputObjects[0], (IBeam)Joint.InputObjects[1], out bMainBeamDirectionIsVertical, true);

            double dColumnWidth;
            if (bMainBeamDirectionIsVertical == false)
            {
                dColumnWidth = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTf);
            }
            else
            {
                dColumnWidth = ((IBeam)Joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTw);
            }

            int nNumOfWeldFillers = 2;
            // Two identical weld groups when the gusset is centred with value 2. The count enters
            // both the stress estimate and every WeldStrengthCheck below.
            int nNumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;

            double[] arrFu = { m_PlateMaterial.Fu, m_ColumnMaterial.Fu };
            double[] arrThickness = { dConnecPlateThickness, dColumnWidth };

            // Same stress estimate as presizeWeldOnGusset. With Hc = Mc = 0 only the shear term
            // remains, so the resultant is Vc/(n·2·L·t).
            double dfMomIx = dWeldThickness * Math.Pow(dConnecPlateLength, 3) / 12;
            double dfNormalStress = m_dHc[nTorsorsIndex] / (nNumberOfIdenticalConnObjs * nNumOfWeldFillers * dConnecPlateLength * dWeldThickness);
            double dfShearStress = m_dVc[nTorsorsIndex] / (nNumberOfIdenticalConnObjs * nNumOfWeldFillers * dConnecPlateLength * dWeldThickness);
            double dfBendingStress = 1000 * m_dMc[nTorsorsIndex] / (nNumberOfIdenticalConnObjs * nNumOfWeldFillers * dfMomIx) * dConnecPlateLength * 0.5;
            double dfShearForce = Math.Pow(Math.Pow(dfNormalStress + dfBendingStress, 2) + Math.Pow(dfShearStress, 2), 0.5);

            double dRequiredArea = 0.0;
            if (m_NAStandard == NAStandard.LRFD)
            {
                double phi = 0.75;

                // for each strength element the load is divided by number of weld passes
                dRequiredArea = dfShearForce / (phi * nNumOfWeldFillers * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * dConnecPlateLength);
            }
            else
            {
                double omega = 2.00;

                // for each strength element the load is divided by number of weld passes
                dRequiredArea = dfShearForce / (nNumOfWeldFillers * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * dConnecPlateLength / omega);
            }
            if (dWeldThickness < dRequiredArea)
            {
                dWeldThickness = dRequiredArea;
            }

            int x = 0;
            JointDesignReport TempReport = new JointDesignReport(new UnitsManager(Joint.Units));
            TempReport.Name = Prompts.Instance["CurrentReport"];

            // The chapter title is chosen once; every attempt and the final copy use it.
            string sChapterName;

            if (bMemberConnection == true)
            {
                sChapterName = Prompts.Instance["JCheck_ColumnEp2"];
            }
            else
            {
                sChapterName = Prompts.Instance["JCheck_WeldOnColumnGusset"];
            }
            
            // Ten attempts at most. The size grows by 1.0 in metric and by 1.5875 otherwise after
            // each failure.
            while (nStatus != eJointStatus.eJSOk && x < 10)
            {
                TempReport.AddChapter(sChapterName);
                TempReport.ConnectionCapacity.resetValues();

                // Check Weld On Column
                WeldStrengthCheck pWeldChecker = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units), TempReport,
                    m_NAStandard, m_DesignSystem, dConnecPlateLength, dWeldThickness, m_dfFEXX,
                    nNumOfWeldFillers, arrThickness, arrFu, false);

                pWeldChecker.NumberOfIdenticalConnObjs = nNumberOfIdenticalConnObjs;

                nStatus = (pWeldChecker.CheckMinWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatus |= (pWeldChecker.CheckMaxWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatus |= (pWeldChecker.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex],
                    m_dMc[nTorsorsIndex]) == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

                if (nStatus != eJointStatus.eJSOk)
                {
                    // New weld size
                    if (m_DesignSystem == DesignSystem.Metric)
                    {
                        dWeldThickness = dWeldThickness + 1.0;
                    }
                    else
                    {
                        dWeldThickness = dWeldThickness + 1.5875; // 1/16 in
                    }
                }

                x++;
            }
            
            // After ten failures the entry size is restored in the joint and in fillerData and
            // checked once more for the report.
            if (nStatus != eJointStatus.eJSOk)
            {
                Joint.SetJointParam(dOriginalWeldThickness, "BeamGussetWeldTh");
                fillerData.dBeamGussetWeldTh = dOriginalWeldThickness;

                TempReport.AddChapter(sChapterName);
                TempReport.ConnectionCapacity.resetValues();

                // Check Weld On Column
                WeldStrengthCheck pWeldChecker = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units), TempReport,
                    m_NAStandard, m_DesignSystem, dConnecPlateLength, dOriginalWeldThickness, m_dfFEXX,
                    nNumOfWeldFillers, arrThickness, arrFu, false);

                pWeldChecker.NumberOfIdenticalConnObjs = nNumberOfIdenticalConnObjs;

                nStatus = (pWeldChecker.CheckMinWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatus |= (pWeldChecker.CheckMaxWeldSize() == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
                nStatus |= (pWeldChecker.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex],
                    m_dMc[nTorsorsIndex]) == 0) ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            }
            else
            {
                Joint.SetJointParam(dWeldThickness, "BeamGussetWeldTh");
                fillerData.dBeamGussetWeldTh = dWeldThickness;
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(TempReport.ConnectionCapacity);

            Report.AddChapter(sChapterName);
            Report.Chapter[Report.Chapter.Length - 1] = TempReport.Chapter[TempReport.Chapter.Length - 1];

            return nStatus;
        }

        #endregion

        #region checkBraceAndGusset

        /// <summary>
        /// Checks brace tension, only for a bolted brace, and gusset strength for one case. The
        /// identical object count is the number of input objects less the column. The gusset check
        /// gets a width spread at 30 degrees, buckling lengths and stiffener widths from
        /// computeGussetBucklingLengths, and a Whitmore inertia from
        /// Utils.getInertialMoment4Bracing. The brace check receives |P|, while the gusset check
        /// receives signed P.
        /// </summary>
        private eJointStatus checkBraceAndGusset(
            JointFillerData fillerData,
            JointDesignReport Report,
            RectangularBoltPattern BoltPattern,
            int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSOk;

            // Brace profile data and gross area feed both checkers.
            ProfileData BracePD = new ProfileData();
            Utils.setProfileData((IBeam)Joint.InputObjects[1], ref BracePD);

            double dSectionalArea = Utils.getSectionalArea(((IBeam)Joint.InputObjects[1]).getProfType());

            // With one column and one brace this gives 1.
            int nNumberOfIdenticalConnObjs = (int)Joint.InputObjects.Count - 1; // Number of objects minus the column.

            // Brace strength check
            BraceStrengthCheck pBraceStrengthChecker;
            // Brace tension is checked only when the pattern has bolts in both directions.
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                Report.AddChapter(Prompts.Instance["JCheck_BraceTensionStrength"]);

                pBraceStrengthChecker = new BraceStrengthCheck(NAJoints.SingleGusset,
                                                         new UnitsManager(Joint.Units), 
                                                         Report, 
                                                         m_NAStandard,
                                                         m_DesignSystem, 
                                                         BoltPattern, 
                                                         BracePD, 
                                                         m_DiagonalMaterial);

                pBraceStrengthChecker.SectionalArea = dSectionalArea;
                pBraceStrengthChecker.NumberOfIdenticalConnObjs = nNumberOfIdenticalConnObjs;

                // The absolute value means the sign of the case does not change the brace check.
                nStatus = (pBraceStrengthChecker.Check(Math.Abs(m_dfP[nTorsorsIndex]))) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            }

            // Gusset strength check
            Report.AddChapter(Prompts.Instance["JCheck_GussetTensionStrength"]);

            GussetStrengthCheck pGussetStrengthChecker = new GussetStrengthCheck(NAJoints.SingleGusset, 
                                                            new UnitsManager(Joint.Units), 
                                                            Report, 
                                                            m_NAStandard,
                                                            m_DesignSystem, 
                                                            BoltPattern,
                                                            BracePD, 
                                                            m_PlateMaterial, 
                                                            fillerData.dPlateThickness);

            // Input properties for Tension check.
            pGussetStrengthChecker.SectionalArea = dSectionalArea;
            pGussetStrengthChecker.NumberOfIdenticalConnObjs = nNumberOfIdenticalConnObjs;
            pGussetStrengthChecker.WeldLength = fillerData.dWeldLength;

            double dWeldLength = 0.0;
            // Distance between weld or bolt lines (30 degrees spread)
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                // Bolted spread: nh = 3 with sh = 60 gives (3 − 1)·60·2·tan30° ≈ 138.6, to which
                // (nv − 1)·sv is added.
                dWeldLength = (BoltPattern.nh - 1) * BoltPattern.sh * 2.0 *
                            Math.Tan(0.5235987833333333) + (BoltPattern.nv - 1) * BoltPattern.sv;
            }
            else
            {
                // Welded spread: weld length 100 on a brace of depth H = 200 gives 2·100·0.57735 +
                // 200 ≈ 315.5.
                dWeldLength = 2.0 * fillerData.dWeldLength * Math.Tan(0.5235987833333333) + BracePD.H;
            }

            #region Calculate the buckling segment lengths and Whitmore section
            //		The function computeGussetBucklingLengths calculates distances from the edge (or free Edge) of gusset to
            //		midpoint of bolts along line normal to brace through midpoint of end connection.  
            //		The buckling segment lengths (L1,L2, L3) are calculated as the perpendicular distances from the midpoint of the bolts to brace centreline (2-point buckling coefficients assumed).
            //      Also, Whitmore section for net area calculations is calculated.
            //      Also, two stiffeners calculation.
            //

            double dL1, dL2, dL3;
            double dStiff1Width, dStiff2Width, dLWhitmore;

            computeGussetBucklingLengths(fillerData, dWeldLength, out dL1, out dL2, out dL3, out dStiff1Width, out dStiff2Width,
                out dLWhitmore);
            #endregion

            // Extends the Whitmore free length by the first column gap and half of the remaining
            // gaps, less half the stiffener thickness. Example: gaps 50 and 60 with nh = 3 and a
            // stiffener of 10 add 50 + 2·60/2 − 5 = 105.
            dLWhitmore += (BoltPattern.nh > 0 ? BoltPattern.IntermedDistCols[0] : 0) + (BoltPattern.nh > 1 ? (BoltPattern.nh - 1) * BoltPattern.IntermedDistCols[1] / 2 : 0) - fillerData.dStiffThickness / 2.0;

            // Inertia of the Whitmore section, built from the spread width, the free length, both
            // stiffener widths and the plate and stiffener thicknesses.
            pGussetStrengthChecker.Iy_Whitmore = Utils.getInertialMoment4Bracing(dWeldLength, dLWhitmore,
                dStiff1Width, dStiff2Width,
                fillerData.dPlateThickness, fillerData.dStiffThickness);

            pGussetStrengthChecker.Stiff1Width = dStiff1Width;
            pGussetStrengthChecker.Stiff2Width = dStiff2Width;
            pGussetStrengthChecker.StiffThickness = fillerData.dStiffThickness;

            pGussetStrengthChecker.L1 = dL1;
            pGussetStrengthChecker.L2 = dL2;
            pGussetStrengthChecker.L3 = dL3;

            // The gusset checker receives the signed P of the case.
            nStatus |= (pGussetStrengthChecker.Check(m_dfP[nTorsorsIndex])) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            return nStatus;
        }

        #endregion
    
        #region checkBolts

        /// <summary>
        /// Checks the brace-to-gusset bolts for one case, passing |P| as both force inputs and V as
        /// both shear inputs. A compressive or zero P sets OnlyShearForceExists. The connected
        /// thicknesses are the gusset and the brace web, with the plate and brace Fu values.
        /// </summary>
        private eJointStatus checkBolts(
            JointFillerData fillerData,
            JointDesignReport Report,
            RectangularBoltPattern BoltPattern,
            int nTorsorsIndex)
        {
            eJointStatus nStatus;

            double[] Thickness = new double[2];
            double[] Fu = new double[2];

            Thickness[0] = fillerData.dPlateThickness;
            Thickness[1] = ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTw);

            Fu[0] = m_PlateMaterial.Fu;
            Fu[1] = m_DiagonalMaterial.Fu;

            // A gusset centred with value 2 counts as two identical bolt groups.
            int nNumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;

            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);

            BoltStrengthCheck pBoltStregthCheck = new BoltStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                Report, m_NAStandard, m_DesignSystem, BoltPattern, Fu, Thickness, false, 0.0);

            pBoltStregthCheck.ThreadCondition = m_BoltThreadCondition;
            pBoltStregthCheck.BoltStandard = fillerData.sGDBoltsStandard;

            pBoltStregthCheck.NumberOfIdenticalConnObjs = nNumberOfIdenticalConnObjs;
            pBoltStregthCheck.UseElasticMethod = m_nBoltCheckMethod;

            // P = −50 or P = 0 (by Utils.Equals) sets the shear-only flag; P = 50 leaves it unset.
            if (m_dfP[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP[nTorsorsIndex], 0.0))
            {
                pBoltStregthCheck.OnlyShearForceExists = true;
            }

            nStatus = (pBoltStregthCheck.Check(Math.Abs(m_dfP[nTorsorsIndex]), Math.Abs(m_dfP[nTorsorsIndex]), m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex])) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            return nStatus;
        }

        /// <summary>
        /// Presize counterpart of checkBolts. Each pass rebuilds the pattern from fillerData. After
        /// a failure it steps GDDiameter to the next available size, until the check passes or the
        /// size lookup returns false. Afterwards it rebuilds the pattern with the kept or restored
        /// diameter and runs a final check with UsedForChecking set to true. BoltPattern goes back
        /// to PresizeJoint by ref, and the gusset check uses it.
        /// </summary>
        private eJointStatus presizeBolts(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSHadErrors;

            double[] Thickness = new double[2];
            double[] Fu = new double[2];

            Thickness[0] = fillerData.dPlateThickness;
            Thickness[1] = ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTw);

            Fu[0] = m_PlateMaterial.Fu;
            Fu[1] = m_DiagonalMaterial.Fu;

            // Entry diameter, restored if no size passes.
            double dBoltDiameter = fillerData.dGDDiameter;
            bool bIsColumnHot = true;
            string sBoltStandard = fillerData.sGDBoltsStandard;
            string sBoltSet = fillerData.sGDBoltsSet;
            string sBoltMaterial = fillerData.sGDBoltsMaterial;

            JointDesignReport TempReport = new JointDesignReport(new UnitsManager(Joint.Units));
            TempReport.Name = Prompts.Instance["CurrentReport"];

            #region Bolt Checking

            while (nStatus != eJointStatus.eJSOk && bIsColumnHot != false)
            {
                // getBoltPattern reads dGDDiameter from fillerData, and the failure branch below
                // updates that value.
                getBoltPattern(ref fillerData, out BoltPattern, false);

                TempReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                TempReport.ConnectionCapacity.resetValues();

                BoltStrengthCheck pBoltStregthCheck = new BoltStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                        TempReport, m_NAStandard, m_DesignSystem, BoltPattern, Fu, Thickness, false, 0.0);

                pBoltStregthCheck.UsedForChecking = false;

                pBoltStregthCheck.ThreadCondition = m_BoltThreadCondition;
                pBoltStregthCheck.BoltStandard = sBoltStandard;

                pBoltStregthCheck.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
                pBoltStregthCheck.UseElasticMethod = m_nBoltCheckMethod;

                if (m_dfP[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP[nTorsorsIndex], 0.0))
                {
                    pBoltStregthCheck.OnlyShearForceExists = true;
                }

                nStatus = (pBoltStregthCheck.Check(Math.Abs(m_dfP[nTorsorsIndex]), Math.Abs(m_dfP[nTorsorsIndex]), m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex])) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

                if (nStatus != eJointStatus.eJSOk)
                {
                    // The lookup starts from the current trial size, so each failed pass moves one
                    // size up.
                    double dBoltDiameter2 = fillerData.dGDDiameter;

                    // Next available diameter
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial,
                                                                                    dBoltDiameter2, out bIsColumnHot);

                    Joint.SetJointParam(BoltPattern.BoltDiameter, "GDDiameter");

                    fillerData.dGDDiameter = BoltPattern.BoltDiameter;
                }
            }
            #endregion

            // After the loop the joint holds either the passing size or the entry size.
            if (nStatus != eJointStatus.eJSOk)
            {
                Joint.SetJointParam(dBoltDiameter, "GDDiameter");
                fillerData.dGDDiameter = dBoltDiameter;
            }
            else
            {
                fillerData.dGDDiameter = BoltPattern.BoltDiameter;
                Joint.SetJointParam(fillerData.dGDDiameter, "GDDiameter");
            }

            // The final pattern always uses the diameter now in fillerData, so the returned
            // BoltPattern matches the stored parameter.
            getBoltPattern(ref fillerData, out BoltPattern, false);

            TempReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            TempReport.ConnectionCapacity.resetValues();

            BoltStrengthCheck pBoltStregthCheck2 = new BoltStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                TempReport, m_NAStandard, m_DesignSystem, BoltPattern, Fu, Thickness, false, 0.0);

            // The final run alone is flagged as a checking run.
            pBoltStregthCheck2.UsedForChecking = true;

            pBoltStregthCheck2.ThreadCondition = m_BoltThreadCondition;
            pBoltStregthCheck2.BoltStandard = sBoltStandard;

            pBoltStregthCheck2.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            pBoltStregthCheck2.UseElasticMethod = m_nBoltCheckMethod;

            if (m_dfP[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP[nTorsorsIndex], 0.0))
            {
                pBoltStregthCheck2.OnlyShearForceExists = true;
            }

            nStatus = (pBoltStregthCheck2.Check(Math.Abs(m_dfP[nTorsorsIndex]), Math.Abs(m_dfP[nTorsorsIndex]), m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex])) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            // Copies the capacities and the final chapter only; the chapters of the search stay in
            // the temporary report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(TempReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = TempReport.Chapter[TempReport.Chapter.Length - 1];

            return nStatus;
        }

        #endregion
        
        #region checkWeldAtBrace

        /// <summary>
        /// Checks the brace-to-gusset weld for one case under |P|. When bolts exist the weld length
        /// is the sum of the brace pattern's row gaps; otherwise it is WeldLength. Two passes are
        /// used when the first created object in the Weld role reports combi welding. The
        /// thicknesses are the gusset and the brace web or flange, depending on orientation.
        /// </summary>
        private eJointStatus checkWeldAtBrace(
            JointFillerData fillerData,
            JointDesignReport Report,
            RectangularBoltPattern BoltPattern,
            int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSOk;

            bool bMainBeamDirectionIsVertical = false;
            // The brace comes first here, the reverse of the column-side methods.
            Utils.isMainBeamRotated((IBeam)Joint.InputObjects[1], (IBeam)Joint.InputObjects[0], out bMainBeamDirectionIsVertical, true);

            double dWeldThickness = fillerData.dDiagGussetWeldTh;
            double dWeldLength = fillerData.dWeldLength;
            // For a bolted brace the weld spans the full pattern height: gaps [40, 70, 70, 40]
            // give 220.
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                dWeldLength = 0.0;

                for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                {
                    dWeldLength += BoltPattern.IntermedDistRows[i];
                }
            }

            int nWeldPass = 1;
            int nIndex = -1;

            // Only the first object whose role name is Weld is asked. Any index other than −1
            // means combined welding and two passes.
            for (int i = 0; i < (int)Joint.CreatedObjects.Count; i++)
            {
                // Combi weld - 2 weld passes
                if (Joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld")
                {
                    nIndex = ((IWeld)Joint.CreatedObjects[i]).IsCombiWelding();
                    break;
                }
            }

            if (nIndex != -1)
            {
                nWeldPass = 2;
            }

            double[] Thickness = new double[2];
            double[] Fu = new double[2];

            Thickness[0] = fillerData.dPlateThickness;
            // Web thickness when the brace is rotated relative to the column, flange thickness
            // otherwise.
            Thickness[1] = bMainBeamDirectionIsVertical == true ? ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTw) : ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTf);
            Fu[0] = m_PlateMaterial.Fu;
            Fu[1] = m_DiagonalMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld"]);

            WeldStrengthCheck pGussetWeldCheck = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                Report, m_NAStandard, m_DesignSystem, dWeldLength, dWeldThickness, m_dfFEXX,
                nWeldPass, Thickness, Fu, false);
            // A gusset centred with value 2 doubles the weld group. The additional count covers
            // all input objects except the column.
            pGussetWeldCheck.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            pGussetWeldCheck.NumberOfIdenticalConnObjsAdditional = (int)Joint.InputObjects.Count - 1;
            pGussetWeldCheck.WeldThicknessAdditional = dWeldThickness;
            pGussetWeldCheck.WeldLengthAdditional = dWeldLength;

            nStatus = pGussetWeldCheck.Check(Math.Abs(m_dfP[nTorsorsIndex])) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

            return nStatus;
        }

        /// <summary>
        /// Presize counterpart of checkWeldAtBrace with a single weld pass. The starting size is
        /// |P| divided by the weld resistance per unit size. Up to ten checks then raise it by 1.0
        /// in metric or 1.5875 otherwise. Success stores DiagGussetWeldTh; failure restores the
        /// entry size and checks it in a fresh temporary report.
        /// </summary>
        private eJointStatus presizeWeldAtBrace(ref JointFillerData fillerData, JointDesignReport Report,
            RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nStatus = eJointStatus.eJSHadErrors;

            bool bMainBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated((IBeam)Joint.InputObjects[1], (IBeam)Joint.InputObjects[0], out bMainBeamDirectionIsVertical, true);

            double dWeldThickness = fillerData.dDiagGussetWeldTh;
            double dOriginalWeldThickness = dWeldThickness;
            double dWeldLength = fillerData.dWeldLength;
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                dWeldLength = 0.0;

                for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                {
                    dWeldLength += BoltPattern.IntermedDistRows[i];
                }
            }

            int nWeldPass = 1;

            double[] Thickness = new double[2];
            double[] Fu = new double[2];

            Thickness[0] = fillerData.dPlateThickness;
            Thickness[1] = bMainBeamDirectionIsVertical == true ? ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTw) : ((IBeam)Joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeTf);
            Fu[0] = m_PlateMaterial.Fu;
            Fu[1] = m_DiagonalMaterial.Fu;

            // Example: one pass, L = 200 and LRFD give a divisor of 0.75·0.6·413.685·cos45°·200 ≈
            // 26,330, so |P| ≈ 263,300 asks for a size of about 10.
            double dRequiredArea = 0.0;
            if (m_NAStandard == NAStandard.LRFD)
            {
                double phi = 0.75;
                // for each strength element the load is divided by number of weld passes
                dRequiredArea = Math.Abs(m_dfP[nTorsorsIndex]) / (phi * nWeldPass * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * dWeldLength);
            }
            else
            {
                double omega = 2.00;
                // for each strength element the load is divided by number of weld passes
                dRequiredArea = Math.Abs(m_dfP[nTorsorsIndex]) / (nWeldPass * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * dWeldLength / omega);
            }
            // The estimate only raises the size read from the joint.
            if (dWeldThickness < dRequiredArea)
            {
                dWeldThickness = dRequiredArea;
            }

            int x = 0;
            JointDesignReport TempReport = new JointDesignReport(new UnitsManager(Joint.Units));
            TempReport.Name = Prompts.Instance["CurrentReport"];

            while (nStatus != eJointStatus.eJSOk && x < 10)
            {
                TempReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld"]);
                TempReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck pGussetWeldCheck = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                    TempReport, m_NAStandard, m_DesignSystem, dWeldLength, dWeldThickness, m_dfFEXX,
                    nWeldPass, Thickness, Fu, false);
                pGussetWeldCheck.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
                pGussetWeldCheck.NumberOfIdenticalConnObjsAdditional = (int)Joint.InputObjects.Count - 1;
                pGussetWeldCheck.WeldThicknessAdditional = dWeldThickness;
                pGussetWeldCheck.WeldLengthAdditional = dWeldLength;

                nStatus = pGussetWeldCheck.Check(Math.Abs(m_dfP[nTorsorsIndex])) == 0 ? eJointStatus.eJSOk : eJointStatus.eJSHadErrors;

                if (nStatus != eJointStatus.eJSOk)
                {
                    // New weld size
                    if (m_DesignSystem == DesignSystem.Metric)
                    {
                        dWeldThickness = dWeldThickness + 1.0;
                    }
                    else
                    {
                        dWeldThickness = dWeldThickness + 1.5875; // 1/16 in
                    }
                }

                x++;
            }

            if (nStatus != eJointStatus.eJSOk)
            {
                Joint.SetJointParam(dOriginalWeldThickness, "DiagGussetWeldTh");
                fillerData.dDiagGussetWeldTh = dOriginalWeldThickness;

                // A fresh temporary report replaces the one holding the failed attempts before the
                // final check.
                TempReport = new JointDesignReport(new UnitsManager(Joint.Units));
                TempReport.Name = Prompts.Instance["CurrentReport"];
                TempReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld"]);
                TempReport.ConnectionCapacity.resetValues();


                WeldStrengthCheck pGussetWeldCheck2 = new WeldStrengthCheck(NAJoints.SingleGusset, new UnitsManager(Joint.Units),
                    TempReport, m_NAStandard, m_DesignSystem, dWeldLength, fillerData.dDiagGussetWeldTh, m_dfFEXX,
                    nWeldPass, Thickness, Fu, false);
                pGussetWeldCheck2.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
                pGussetWeldCheck2.NumberOfIdenticalConnObjsAdditional = (int)Joint.InputObjects.Count - 1;
                pGussetWeldCheck2.WeldThicknessAdditional = fillerData.dDiagGussetWeldTh;
                pGussetWeldCheck2.WeldLengthAdditional = dWeldLength;

                nStatus = pGussetWeldCheck2.Check(Math.Abs(m_dfP[nTorsorsIndex])) == 0 ?
                    eJointStatus.eJSOk : eJointStatus.eJSHadErrors;
            }
            else
            {
                // Stores the passing size in the joint and fillerData for later cases.
                Joint.SetJointParam(dWeldThickness, "DiagGussetWeldTh");
                fillerData.dDiagGussetWeldTh = dWeldThickness;
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(TempReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld"]);
            Report.Chapter[Report.Chapter.Length - 1] = TempReport.Chapter[TempReport.Chapter.Length - 1];

            return nStatus;
        }

        #endregion

        #region getBoltPattern

        /// <summary>
        /// Builds the brace-to-gusset pattern from fillerData. Rows get the first gap, the repeated
        /// inner gap and the last gap: three lines with 40, 70 and 40 give [40, 70, 70, 40].
        /// Columns get the edge distance, the inner gaps and the rest of the brace size: size 200,
        /// edge 50 and two columns at 60 give [50, 60, 90]. Holes on both parts are round.
        /// bIncreaseNumberOfRows adds a line and writes it to the joint first.
        /// </summary>
        private void getBoltPattern(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows)
        {
            IBeam Column = (IBeam)Joint.InputObjects[0];
            IBeam Brace = (IBeam)Joint.InputObjects[1];

            if (bIncreaseNumberOfRows == true)
            {
                // Adds one bolt line and writes it back before the pattern is built.
                fillerData.nGDNoLines = fillerData.nGDNoLines + 1;

                Joint.SetJointParam(fillerData.nGDNoLines, "GDNoLines");
            }

            // A zero count yields an empty pattern and returns before any gap or hole is written.
            // Callers treat nv or nh equal to zero as a welded brace.
            if (fillerData.nGDNoLines != 0 && fillerData.nGDNoColumns != 0)
            {
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nGDNoLines,
                    fillerData.nGDNoColumns, fillerData.dGDDiameter, 2);
            }
            else
            {
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, fillerData.dGDDiameter, 2);

                return;
            }

            BoltPattern.IntermedDistRows[0] = fillerData.dDistBoltDiag;

            for (int i = 1; i < fillerData.nGDNoLines; i++)
            {
                BoltPattern.IntermedDistRows[i] = fillerData.dIntermedDistLines;
            }

            // Index nGDNoLines is written, so the pattern's row array must hold one more entry
            // than the number of lines.
            BoltPattern.IntermedDistRows[fillerData.nGDNoLines] = fillerData.dDistBoltGusset;

            bool bMainBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated(Brace, Column, out bMainBeamDirectionIsVertical, true);

            double dColumnHeight = 0;

            // Brace width B when the brace is rotated relative to the column, depth H otherwise.
            // The last column gap fills up to this size.
            if (bMainBeamDirectionIsVertical)
            {
                dColumnHeight = Brace.getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeB);
            }
            else
            {
                dColumnHeight = Brace.getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeH);
            }

            BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDist;

            for (int i = 1; i < fillerData.nGDNoColumns; i++)
            {
                BoltPattern.IntermedDistCols[i] = fillerData.dIntermedDistCols;
            }

            BoltPattern.IntermedDistCols[fillerData.nGDNoColumns] = dColumnHeight - fillerData.dEdgeDist -
                (fillerData.nGDNoColumns - 1) * fillerData.dIntermedDistCols;

            // Round holes on both connected parts
            double dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");

            // Round holes on both parts, sized as the bolt diameter plus the C401_HoleTolerance
            // default in both directions, with no offsets.
            for (int i = 0; i < 2; i++)
            {
                BoltPattern.Hole.HorizLength[i] = fillerData.dGDDiameter + dHoleTolerance;
                BoltPattern.Hole.VertLength[i] = fillerData.dGDDiameter + dHoleTolerance;
                BoltPattern.Hole.HorizOffset[i] = 0.0;
                BoltPattern.Hole.VertOffset[i] = 0.0;
            }
        }

        /// <summary>
        /// Builds the two-column bolt pattern of the end plate on the column and returns the
        /// plate's overhang past the flange on each side. The rows come from the height layout, the
        /// columns from the width layout and gauge, and the hole sizes from the slot settings.
        /// bIncreaseNumberOfRows adds a bolt row and writes NumberOfBolts first. Both offsets start
        /// at 0.0, and layout 0 leaves them there.
        /// </summary>
        private void getBoltPatternOnColumn_PlateConnection(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern,
            bool bIncreaseNumberOfRows, out double dLeftOffset, out double dRightOffset)
        {
            dLeftOffset = 0.0;
            dRightOffset = 0.0;

            IBeam Column = (IBeam)Joint.InputObjects[0];
            IBeam Brace = (IBeam)Joint.InputObjects[1];

            if (bIncreaseNumberOfRows)
            {
                fillerData.nNumberOfBolts = fillerData.nNumberOfBolts + 1;

                Joint.SetJointParam(fillerData.nNumberOfBolts, "NumberOfBolts");
            }

            // Always two bolt columns, so three column gaps are written below.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nNumberOfBolts,
                2, fillerData.dBoltsDiameter, 2);

            double dLength = 0.0;
            if (fillerData.nHeightLayoutPg9 == 0)
            {
                // From the gusset plate
                dLength = m_dGussetLengthAtColumn;
            }
            else if (fillerData.nHeightLayoutPg9 == 1)
            {
                // From Weld plate
                dLength = fillerData.dHeightPg9;
            }
            else if (fillerData.nHeightLayoutPg9 == 2)
            {
                // From Weld offset
                dLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
            }
            else
            {
                // Layout 3 builds the length from edge distances and spacing: 40 + 40 + 2·80 = 240
                // for three bolts.
                dLength = fillerData.dEdgeDistance3 + fillerData.dEdgeDistance4 + (fillerData.nNumberOfBolts - 1) * fillerData.dIntermediateDistance;
            }

            double dSum = 0.0;

            // Layouts 0 to 2 centre the bolt group in the length and shift it by Offset2. Example:
            // L = 300 with three bolts at 80 gives a centre gap of (300 − 160)/2 = 70. With
            // Offset2 = 10 the first gap is 60, then 80 and 80, and the last gap is 300 − 220 =
            // 80.
            if (fillerData.nHeightLayoutPg9 != 3)
            {
                double dCenter = (dLength - (fillerData.nNumberOfBolts - 1) * fillerData.dIntermediateDistance) / 2.0;
                dSum += dCenter - fillerData.dOffset2;

                BoltPattern.IntermedDistRows[0] = dCenter - fillerData.dOffset2;
            }
            else
            {
                dSum += fillerData.dEdgeDistance3;

                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3;
            }

            for (int i = 1; i < fillerData.nNumberOfBolts; i++)
            {
                dSum += fillerData.dIntermediateDistance;

                BoltPattern.IntermedDistRows[i] = fillerData.dIntermediateDistance;
            }

            // The last gap closes the length, so the gaps always add up to dLength.
            BoltPattern.IntermedDistRows[fillerData.nNumberOfBolts] = dLength - dSum;

            bool bIsColumnRotated = false;
            Utils.isMainBeamRotated(Column, Brace, out bIsColumnRotated, true);

            double dColumnWflange = 0.0;

            // The flange width is the column's H when the column is rotated relative to the brace,
            // B otherwise.
            if (bIsColumnRotated)
            {
                dColumnWflange = Column.getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeH);
            }
            else
            {
                dColumnWflange = Column.getProfType().getGeometricalData(eProfCommonData.kProfGeoSizeB);
            }

            double dWidth = 0.0;
            double dGauge = 0.0;

            if (fillerData.nBoltsOnGaugeLine == 1)
            {
                // from Gauge sizes
                double dGaugeLine;
                Utils.GetGaugeLinesDist(Column, out dGaugeLine, false);

                dGauge = dGaugeLine;
            }
            else
            {
                // from Gauge size
                dGauge = fillerData.dGauge;
            }

            // Layout 0 example: flange 200, gauge 100 and Offset1 0 give columns [50, 100, 50].
            // Offset1 shifts the group sideways without changing the total.
            if (fillerData.nWidthLayoutPg9 == 0)
            {
                // From the flange
                dWidth = dColumnWflange;

                BoltPattern.IntermedDistCols[0] = (dWidth - dGauge) / 2 + fillerData.dOffset1;
                BoltPattern.IntermedDistCols[1] = dGauge;
                BoltPattern.IntermedDistCols[2] = (dWidth - dGauge) / 2 - fillerData.dOffset1;
            }
            else if (fillerData.nWidthLayoutPg9 == 1)
            {
                // From Plate width
                dWidth = fillerData.dWidthPg9;

                // The plate is wider than the flange by the same amount on each side: width 240 on
                // a 200 flange gives 20 per side.
                dLeftOffset = (dWidth - dColumnWflange) / 2;
                dRightOffset = dLeftOffset;

                BoltPattern.IntermedDistCols[0] = (dWidth - dGauge) / 2 + fillerData.dOffset1;
                BoltPattern.IntermedDistCols[1] = dGauge;
                BoltPattern.IntermedDistCols[2] = (dWidth - dGauge) / 2 - fillerData.dOffset1;
            }
            else if (fillerData.nWidthLayoutPg9 == 2)
            {
                // From Weld offset
                dWidth = dColumnWflange - fillerData.dWidthOffset1Pg9 - fillerData.dWidthOffset2Pg9;

                // The weld offsets shrink the plate inside the flange, so both overhangs are
                // negative.
                dLeftOffset = (0.0) - (fillerData.dWidthOffset1Pg9);
                dRightOffset = (0.0) - (fillerData.dWidthOffset2Pg9);

                // BoltLayout 1 centres the gauge in the reduced width. Other values keep the bolts
                // where they sit on the full flange, measured from the plate edges.
                if (fillerData.nBoltLayout == 1)
                {
                    BoltPattern.IntermedDistCols[0] = (dWidth - dGauge) / 2 + fillerData.dOffset1;
                    BoltPattern.IntermedDistCols[1] = dGauge;
                    BoltPattern.IntermedDistCols[2] = (dWidth - dGauge) / 2 - fillerData.dOffset1;
                }
                else
                {
                    BoltPattern.IntermedDistCols[0] = (dColumnWflange - dGauge) / 2 - fillerData.dWidthOffset1Pg9 - fillerData.dOffset1;
                    BoltPattern.IntermedDistCols[1] = dGauge;
                    BoltPattern.IntermedDistCols[2] = (dColumnWflange - dGauge) / 2 - fillerData.dWidthOffset2Pg9 + fillerData.dOffset1;
                }
            }
            else
            {
                // From Bolt offset
                dWidth = dGauge + fillerData.dEdgeDistance1 + fillerData.dEdgeDistance2;

                // Bolt-offset layout: edge distance 40 with a 200 flange and gauge 100 gives an
                // overhang of 40 − 50 = −10.
                dLeftOffset = fillerData.dEdgeDistance1 - (dColumnWflange - dGauge) / 2.0;
                dRightOffset = fillerData.dEdgeDistance2 - (dColumnWflange - dGauge) / 2.0;

                BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDistance1;
                BoltPattern.IntermedDistCols[1] = dGauge;
                BoltPattern.IntermedDistCols[2] = fillerData.dEdgeDistance2;
            }

            double dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");

            #region Slotted Holes

            for (int i = 0; i < 2; i++)
            {
                // Part 0 is slotted for values 2 or 3 and part 1 for values 1 or 3. Value 3 slots
                // both parts and 0 slots neither.
                if ((i == 0 && (fillerData.nSlottedParts == 2 || fillerData.nSlottedParts == 3)) || (i == 1 &&
                    (fillerData.nSlottedParts == 1 || fillerData.nSlottedParts == 3)))
                {
                    // Direction 0 lengthens and offsets the hole horizontally; any other value
                    // does so vertically. The other direction keeps diameter plus tolerance.
                    if (fillerData.nSlotDirection == 0)
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + dHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0.0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + dHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0.0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffset;
                    }
                }
                else
                {
                    // Parts without slots get round holes of diameter plus tolerance.
                    BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + dHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + dHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0.0;
                    BoltPattern.Hole.VertOffset[i] = 0.0;
                }
            }

            #endregion

            // The offsets computed for each width layout are returned to the caller.
        }

        #endregion

        #region readFillerData

        /// <summary>
        /// Reads every joint parameter into fillerData, using the given default when the joint has
        /// none. Some defaults depend on earlier reads or on geometry. IntermedDistCols uses the
        /// GDDiameter read above. EdgeDist's default calls computeDistToGaugeLines4Angles on every
        /// call, because C# evaluates the argument before getJointParameter runs.
        /// </summary>
        private void readFillerData(ref JointFillerData fillerData)
        {
            fillerData.dPlateThickness = (double)Utils.getJointParameter(Joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness"));
            fillerData.dDistBtwBeams = (double)Utils.getJointParameter(Joint, "DistBtwBeams", 20.0);
            fillerData.dGap = (double)Utils.getJointParameter(Joint, "Gap", 0.0);
            fillerData.nChamfer = (int)Utils.getJointParameter(Joint, "Chamfer", 2);
            fillerData.nGussetPlLayout = (int)Utils.getJointParameter(Joint, "GussetPlLayout", 0);
            fillerData.dProj2PointHeight = (double)Utils.getJointParameter(Joint, "Proj2PointHeight", 0.0);
            fillerData.nGussetPlCentered = (int)Utils.getJointParameter(Joint, "GussetPlCentered", 0);
            fillerData.dGDDiameter = (double)Utils.getJointParameter(Joint, "GDDiameter", Utils.getDefaultDBL("C401_Diameter"));
            fillerData.sGDBoltsStandard = (string)Utils.getJointParameter(Joint, "GDBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            fillerData.sGDBoltsMaterial = (string)Utils.getJointParameter(Joint, "GDBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            fillerData.sGDBoltsSet = (string)Utils.getJointParameter(Joint, "GDBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            fillerData.nGDNoLines = (int)Utils.getJointParameter(Joint, "GDNoLines", 2);
            fillerData.nGDNoColumns = (int)Utils.getJointParameter(Joint, "GDNoColumns", 1);

            double dMinIntermedDistanceHoles = Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
            double dPatternDiameter = Utils.getDefaultDBL("C0_Pattern_Diameter");
            double dMinEdgeDistanceHoles = Utils.getDefaultDBL("C0_MinEdgeDistanceHoles");

            // The edge and spacing defaults multiply the configured factors by the pattern
            // diameter and pass the product through Utils.roundValueUp with 5.0.
            fillerData.dDistBoltDiag = (double)Utils.getJointParameter(Joint, "DistBoltDiag", Utils.roundValueUp(dMinEdgeDistanceHoles * dPatternDiameter, 5.0));
            fillerData.dIntermedDistLines = (double)Utils.getJointParameter(Joint, "IntermedDistLines", Utils.roundValueUp(dPatternDiameter * dMinIntermedDistanceHoles, 5.0));
            fillerData.dDistBoltGusset = (double)Utils.getJointParameter(Joint, "DistBoltGusset", Utils.roundValueUp(dMinEdgeDistanceHoles * dPatternDiameter, 5.0));
            fillerData.dEdgeDist = (double)Utils.getJointParameter(Joint, "EdgeDist", computeDistToGaugeLines4Angles());
            // Depends on dGDDiameter read above; that line must stay first.
            fillerData.dIntermedDistCols = (double)Utils.getJointParameter(Joint, "IntermedDistCols", Utils.roundValueUp(2 * fillerData.dGDDiameter, 5.0));

            fillerData.dProjection1 = (double)Utils.getJointParameter(Joint, "Projection1", 0.0);
            fillerData.dProjection2 = (double)Utils.getJointParameter(Joint, "Projection2", 0.0);
            fillerData.dProjection3 = (double)Utils.getJointParameter(Joint, "Projection3", 20.0);
            fillerData.dProjection4 = (double)Utils.getJointParameter(Joint, "Projection4", 0.0);
            fillerData.dUpperWidth = (double)Utils.getJointParameter(Joint, "UpperWidth", 0.0);
            fillerData.dHeight = (double)Utils.getJointParameter(Joint, "Height", 0.0);
            fillerData.dLowerWidth = (double)Utils.getJointParameter(Joint, "LowerWidth", 0.0);

            double dWET80DefaultThickness = Utils.getDefaultDBL("C800_Thickness");

            fillerData.nBGConnectionType = (int)Utils.getJointParameter(Joint, "BGConnectionType", 1);
            fillerData.nWeldLocationDiagonalGusset = (int)Utils.getJointParameter(Joint, "DiagGussetWeldLocation", 0);
            // Both weld sizes default to the C800_Thickness value.
            fillerData.dBeamGussetWeldTh = (double)Utils.getJointParameter(Joint, "BeamGussetWeldTh", dWET80DefaultThickness);
            fillerData.dDiagGussetWeldTh = (double)Utils.getJointParameter(Joint, "DiagGussetWeldTh", dWET80DefaultThickness);
            fillerData.dWeldLength = (double)Utils.getJointParameter(Joint, "WeldLength", 100.0);

            fillerData.dStiffThickness = (double)Utils.getJointParameter(Joint, "Thickness", Utils.getDefaultDBL("C300_Thickness"));
            fillerData.nStiffener = (int)Utils.getJointParameter(Joint, "Stiffener", 0);

            fillerData.nCreateEndPlatePg9 = (int)Utils.getJointParameter(Joint, "CreateEndPlatePg9", 0);
            fillerData.dThicknessPg9 = (double)Utils.getJointParameter(Joint, "ThicknessPg9", Utils.getDefaultDBL("C300_Thickness"));
            fillerData.nWidthLayoutPg9 = (int)Utils.getJointParameter(Joint, "WidthLayoutPg9", 0);
            fillerData.dWidthPg9 = (double)Utils.getJointParameter(Joint, "WidthPg9", 0.0);
            fillerData.dWidthOffset1Pg9 = (double)Utils.getJointParameter(Joint, "WidthOffset1Pg9", 0.0);
            fillerData.dWidthOffset2Pg9 = (double)Utils.getJointParameter(Joint, "WidthOffset2Pg9", 0.0);
            fillerData.nHeightLayoutPg9 = (int)Utils.getJointParameter(Joint, "HeightLayoutPg9", 0);
            fillerData.dHeightPg9 = (double)Utils.getJointParameter(Joint, "HeightPg9", 0.0);
            fillerData.dHeightOffset1Pg9 = (double)Utils.getJointParameter(Joint, "HeightOffset1Pg9", 0.0);
            fillerData.dHeightOffset2Pg9 = (double)Utils.getJointParameter(Joint, "HeightOffset2Pg9", 0.0);
            fillerData.nBoltLayout = (int)Utils.getJointParameter(Joint, "BoltLayout", 0);
            fillerData.nBoltsOnGaugeLine = (int)Utils.getJointParameter(Joint, "BoltsOnGaugeLine", 1);
            fillerData.dGauge = (double)Utils.getJointParameter(Joint, "Gauge", 0.0);
            double dDistWithRespectToBolts = Utils.getDefaultDBL("C0_Pattern_Wy");
            double dEdgeDistAndIntermedBoltDist = Utils.getDefaultDBL("C0_Pattern_Dx");

            fillerData.dEdgeDistance1 = (double)Utils.getJointParameter(Joint, "EdgeDistance1", dDistWithRespectToBolts);
            fillerData.dEdgeDistance2 = (double)Utils.getJointParameter(Joint, "EdgeDistance2", dDistWithRespectToBolts);
            fillerData.dOffset1 = (double)Utils.getJointParameter(Joint, "Offset1", 0.0);
            fillerData.nNumberOfBolts = (int)Utils.getJointParameter(Joint, "NumberOfBolts_New", 2);
            fillerData.dIntermediateDistance = (double)Utils.getJointParameter(Joint, "IntermediateDistance", dEdgeDistAndIntermedBoltDist);
            fillerData.dEdgeDistance3 = (double)Utils.getJointParameter(Joint, "EdgeDistance3", dDistWithRespectToBolts);
            fillerData.dEdgeDistance4 = (double)Utils.getJointParameter(Joint, "EdgeDistance4", dDistWithRespectToBolts);
            fillerData.dOffset2 = (double)Utils.getJointParameter(Joint, "Offset2", 0.0);
            fillerData.dBoltsDiameter = (double)Utils.getJointParameter(Joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            fillerData.sBoltsStandard = (string)Utils.getJointParameter(Joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            fillerData.sBoltsMaterial = (string)Utils.getJointParameter(Joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            fillerData.sBoltsSet = (string)Utils.getJointParameter(Joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            fillerData.nSlottedParts = (int)Utils.getJointParameter(Joint, "SlottedParts", 0);
            fillerData.nSlotDirection = (int)Utils.getJointParameter(Joint, "SlotDirection", 0);
            fillerData.dSlotOffset = (double)Utils.getJointParameter(Joint, "SlotOffset", 0.0);
            fillerData.dSlotLength = (double)Utils.getJointParameter(Joint, "SlotLength", 2.0 * Utils.getDefaultDBL("C401_Diameter"));
        }
        #endregion

        #region computeGussetEdgeForce

        /// <summary>
        /// Measures the gusset edge on the column and resolves each case's P at that edge. It finds
        /// the brace corner that reaches farthest toward the offset column face and intersects a
        /// line from it with the column body to get the far end. Both ends are then adjusted by
        /// Projection3, the weld length and Projection1, and projected onto a line along the column
        /// axis. Their distance becomes m_dGussetLengthAtColumn, and the distance from their
        /// midpoint to the brace axis point is the lever.
        /// </summary>
        private void computeGussetEdgeForce(JointFillerData fillerData, RectangularBoltPattern BoltPattern, out double[] Vc, out double[] Hc, out double[] Vb, out double[] Hb, out double[] Mc, out double[] Mb)
        {
            // One slot per load case. C# zero-initialises them, so an early return leaves every
            // component at zero.
            Vc = new double[m_sCaseName.Length];
            Vb = new double[m_sCaseName.Length];
            Hc = new double[m_sCaseName.Length];
            Hb = new double[m_sCaseName.Length];
            Mc = new double[m_sCaseName.Length];
            Mb = new double[m_sCaseName.Length];

            IStraightBeam Column = (IStraightBeam)Joint.InputObjects[0];
            IStraightBeam Brace = (IStraightBeam)Joint.InputObjects[1];

            IPoint3d ptBeamConnLacation = Brace.PhysicalCSMid.Origin;
            IVector3d ptBeamLongitudinalAxis = Brace.PhysicalCSMid.XAxis;

            ICS3d CutCS = null;
            ICS3d OuterCS = null;
            eBeamEnd Flag = default(eBeamEnd);
            eBeamEnd MasterEnd = default(eBeamEnd);

            // Gets the brace's cut and outer systems at the column, and which brace end is
            // connected.
            Brace.getCutOuterCS(true, (IBeam)Column, ref CutCS, ref OuterCS, ref Flag, ref MasterEnd, true);

            IVector3d vCutZ = CutCS.ZAxis;
            IPoint3d CutCSOrigin = CutCS.Origin;

            // At the start end the brace axis is reversed, so that later moves along it go the
            // same way for either end.
            if (Flag == eBeamEnd.eBeamEnd_Start)
            {
                ptBeamLongitudinalAxis.Multiply(-1.0);
            }

            IPlane plSymmetry = (IPlane)new DSCGEOMCOMLib.planeClass();

            bool bMainBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated(Brace, Column, out bMainBeamDirectionIsVertical, true);
            IVector3d vBeamLongAxis;
            IVector3d vBeamPlateSidesNormal;

            // Orientation decides which brace axis runs along the gusset and which is normal to
            // it. computeGussetBucklingLengths repeats the same choice.
            if (bMainBeamDirectionIsVertical == false)
            {
                vBeamLongAxis = Brace.PhysicalCSMid.ZAxis;
                vBeamPlateSidesNormal = Brace.PhysicalCSMid.YAxis;
            }
            else
            {
                vBeamLongAxis = Brace.PhysicalCSMid.YAxis;
                vBeamPlateSidesNormal = Brace.PhysicalCSMid.ZAxis;
            }

            // Offset the Column outer CS by fillerData.dDistBtwBeams and place a plane normal to the Vector3d vcHorz.
            IPoint3d ptOnOuterCS = OuterCS.Origin;

            // Moves the outer point by DistBtwBeams against the cut Z axis, then scales vCutZ back
            // to a unit vector pointing the original way.
            vCutZ.Normalize();
            vCutZ.Multiply(-fillerData.dDistBtwBeams);
            ptOnOuterCS.Add(vCutZ);

            vCutZ.Multiply(-1.0);
            vCutZ.Normalize();

            plSymmetry.CreateFromPointAndNormal(Column.PhysicalCSMid.Origin, ptBeamLongitudinalAxis);

            IPoint3d ptMidYQuadH = null;
            IPoint3d ptMidYQuadV = null;
            IPoint3d ptMidZQuadH = null;
            IPoint3d ptMidZQuadV = null;
            IVector3d vRefAxisDirection = null;

            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisMiddleLeft, ref ptMidYQuadH, ref vRefAxisDirection);
            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisMiddleRight, ref ptMidYQuadV, ref vRefAxisDirection);
            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisUpperMiddle, ref ptMidZQuadH, ref vRefAxisDirection);
            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisLowerMiddle, ref ptMidZQuadV, ref vRefAxisDirection);

            // The four mid-side reference points of the brace are first flattened onto a plane
            // through the column origin. Copies are then pushed along the brace axis to the offset
            // plane, and the point that travels farthest becomes the start of the gusset edge.
            ptMidYQuadH.orthoProject(plSymmetry);
            ptMidYQuadV.orthoProject(plSymmetry);
            ptMidZQuadH.orthoProject(plSymmetry);
            ptMidZQuadV.orthoProject(plSymmetry);

            // Get the point to offset the plane plSymmetryEnd.
            plSymmetry.CreateFromPointAndNormal(ptOnOuterCS, vCutZ);

            IPoint3d ptMidYQuadHProj = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptMidYQuadVProj = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptMidZQuadHProj = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptMidZQuadVProj = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            ptMidYQuadHProj.setFrom(ptMidYQuadH);
            // Project the ptMidYQuadHProj to the column end plane.
            ptMidYQuadHProj.Project(plSymmetry, ptBeamLongitudinalAxis);

            ptMidYQuadVProj.setFrom(ptMidYQuadV);
            // Project the ptMidYQuadVProj to the column end plane.
            ptMidYQuadVProj.Project(plSymmetry, ptBeamLongitudinalAxis);

            ptMidZQuadHProj.setFrom(ptMidZQuadH);
            // Project the ptMidZQuadHProj to the column end plane.
            ptMidZQuadHProj.Project(plSymmetry, ptBeamLongitudinalAxis);

            ptMidZQuadVProj.setFrom(ptMidZQuadV);
            // Project the ptMidZQuadVProj to the column end plane.
            ptMidZQuadVProj.Project(plSymmetry, ptBeamLongitudinalAxis);

            // Get the highest point in the plane of the column.
            double dMaxValue = double.MinValue;

            // The strict comparison keeps the first point when two travel the same distance.
            double dTemp = ptMidYQuadH.DistanceTo(ptMidYQuadHProj);

            if (dMaxValue < dTemp)
            {
                dMaxValue = dTemp;

                ptOnOuterCS = ptMidYQuadHProj;
            }

            dTemp = ptMidYQuadV.DistanceTo(ptMidYQuadVProj);

            if (dMaxValue < dTemp)
            {
                dMaxValue = dTemp;

                ptOnOuterCS = ptMidYQuadVProj;
            }

            dTemp = ptMidZQuadH.DistanceTo(ptMidZQuadHProj);

            if (dMaxValue < dTemp)
            {
                dMaxValue = dTemp;

                ptOnOuterCS = ptMidZQuadHProj;
            }

            dTemp = ptMidZQuadV.DistanceTo(ptMidZQuadVProj);

            if (dMaxValue < dTemp)
            {
                dMaxValue = dTemp;

                ptOnOuterCS = ptMidZQuadVProj;
            }

            // If the above projection fails, then compute the point using gauge and gauge i.
            // If this construct fails, use the half of the profile flange - but then cut
            // the beam with a rectangular profile.

            IPoint3d ptMaxOnPlConn = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            // plSymmetry is reused: it now passes through the chosen start point, normal to the
            // brace axis, and the brace origin is projected onto it below.
            plSymmetry.CreateFromPointAndNormal(ptOnOuterCS, ptBeamLongitudinalAxis);
            ILine3d l2 = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            l2.CreateFromVectorAndPoint(ptOnOuterCS, vBeamLongAxis);

            // Try if intersection via astModeler works.
            try
            {
                IPoint3dArray ptArray = Column.getAstModeler(eBodyContext.eAllBodies).intersectWithLine(l2);

                if ((int)ptArray.Count > 0)
                {
                    double dMinDistance = ptArray[0].DistanceTo(ptOnOuterCS);
                    double dMaxDistance = ptArray[(int)ptArray.Count - 1].DistanceTo(ptOnOuterCS);

                    // Of the first and last intersections, the one farther from the start point
                    // becomes the far end of the gusset edge.
                    if (dMinDistance > dMaxDistance)
                    {
                        ptMaxOnPlConn.setFrom(ptArray[0]);
                    }
                    else
                    {
                        ptMaxOnPlConn.setFrom(ptArray[(int)ptArray.Count - 1]);
                    }
                }
                else
                {
                    // No intersection: the force arrays stay zero and m_dGussetLengthAtColumn
                    // keeps its previous value.
                    return;
                }
            }
            catch (Exception)
            {
                // If the point is not on the solid modeler then the profile has be offseted prior creating the beam object, 
                // The astModeler fails to detect the intersection point. Use the old method... Project the profile on the upper and
                // lower lines and use ptOnOuterCS as a result point.

                // The profile of a beam end.
                IAugPolygon3d profile = Column.getProfType().getOuterAugPolygon(true, 0.0001, false,
                                                                                            false);
                // Fallback when the modeler throws. The column's outer profile is placed at the
                // brace's connected end, flattened, and intersected with the same line. The far
                // end is then replaced by the start point moved toward it by a brace web or flange
                // thickness.
                profile.TransformBy(Column.getMatSysAsXY2Sys());

                if (Flag == eBeamEnd.eBeamEnd_Start)
                {
                    profile.TransformBy(Column.PhysicalCSStart.Matrix3d);
                }
                else
                {
                    profile.TransformBy(Column.PhysicalCSEnd.Matrix3d);
                }

                IPlane plNormalOFGussetModel = (IPlane)new DSCGEOMCOMLib.planeClass();
                plNormalOFGussetModel.CreateFromPointAndNormal(ptOnOuterCS, Column.PhysicalCSMid.XAxis);

                profile.orthoProject(plNormalOFGussetModel);

                IPoint3dArray points = profile.IntersectWithCurve((ICurve3d)l2);

                if ((int)points.Count > 0)
                {
                    double dMinDistance = points[0].DistanceTo(ptOnOuterCS);
                    double dMaxDistance = points[(int)points.Count - 1].DistanceTo(ptOnOuterCS);

                    if (dMinDistance > dMaxDistance)
                    {
                        ptMaxOnPlConn.setFrom(points[0]);
                    }
                    else
                    {
                        ptMaxOnPlConn.setFrom(points[(int)points.Count - 1]);
                    }
                }
                else
                {
                    return;
                }

                // Use the half the flange of the beam to recalculate new end plane origin
                IVector3d dir = ptMaxOnPlConn.Subtract(ptOnOuterCS);

                IVector3d vColumnY = Column.PhysicalCSMid.YAxis;
                IVector3d vColumnZ = Column.PhysicalCSMid.ZAxis;

                IVector3d vHColumnY = Brace.PhysicalCSMid.YAxis;
                IVector3d vHColumnZ = Brace.PhysicalCSMid.ZAxis;

                // Web thickness when the column Y axis is parallel to either brace cross axis,
                // flange thickness otherwise.
                bool bScalarHValue = vColumnY.IsParallelWith(vHColumnY);
                bool bScalarHValue2 = vColumnY.IsParallelWith(vHColumnZ);

                IProfType prof = Brace.getProfType();
                double dOldValue;
                if (bScalarHValue == true || bScalarHValue2 == true)
                {
                    dOldValue = prof.getGeometricalData(eProfCommonData.kProfGeoSizeTw);
                }
                else
                {
                    dOldValue = prof.getGeometricalData(eProfCommonData.kProfGeoSizeTf);
                }

                ptMaxOnPlConn.setFrom(ptOnOuterCS);

                dir.Normalize();

                dir.Multiply(dOldValue);
                ptMaxOnPlConn.Add(dir);
            }

            vCutZ = CutCS.ZAxis;
            CutCSOrigin = CutCS.Origin;

            // The brace origin is flattened onto the plane through the start point, normal to the
            // brace axis.
            ptBeamConnLacation.orthoProject(plSymmetry);

            IPlane plZCutPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plTempYaxis = (IPlane)new DSCGEOMCOMLib.planeClass();
            plZCutPlane.CreateFromPointAndNormal(CutCSOrigin, vCutZ);

            IVector3d vecResult = ptMaxOnPlConn.Subtract(ptOnOuterCS);
            IVector3d vecResult2 = ptOnOuterCS.Subtract(ptMaxOnPlConn);

            // If gusset offset = 0:

            if (fillerData.nChamfer != 3 && Math.Abs(fillerData.dProjection3) > 1e-6)
            {
                // Projection3 extends the far end by its value along the edge direction inside the
                // cut plane. It is skipped for chamfer 3 and for values within 1e-6 of zero.
                vecResult.Project(plZCutPlane);
                vecResult.Normalize();

                vecResult.Multiply(fillerData.dProjection3);
                ptMaxOnPlConn.Add(vecResult);

                vecResult.Multiply(fillerData.dProjection3);

                vecResult.Normalize();
            }

            // Plane through the far end, normal to the edge direction. The start point is dropped
            // onto it below.
            plTempYaxis.CreateFromPointAndNormal(ptMaxOnPlConn, vecResult);

            // Compute Weld Length as function of Bolt Pattern
            double dWeldLength = 0.0;

            // The weld length is the total height of the brace bolt pattern when bolts exist,
            // WeldLength otherwise.
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                {
                    dWeldLength += BoltPattern.IntermedDistRows[i];
                }
            }
            else
            {
                dWeldLength = fillerData.dWeldLength;
            }

            // Start end: the flattened brace origin is dropped onto the edge plane and then onto
            // the cut plane.
            ptOnOuterCS.setFrom(ptBeamConnLacation);

            ptOnOuterCS.orthoProject(plTempYaxis);

            if (fillerData.nChamfer != 3)
            {
                ptOnOuterCS.orthoProject(plZCutPlane);
            }
            else
            {
                // gusset offset
                ptOnOuterCS.Project(plZCutPlane, Brace.PhysicalCSMid.XAxis);
            }

            // The far end moves by the weld length along the brace axis: rows [40, 70, 70, 40] add
            // 220.
            ptBeamLongitudinalAxis.Normalize();

            ptBeamLongitudinalAxis.Multiply(dWeldLength);

            ptMaxOnPlConn.Add(ptBeamLongitudinalAxis);

            // Projection1 moves the far end back toward the start point by its value.
            if (Math.Abs(fillerData.dProjection1) > 1e-6)
            {
                vecResult2.Normalize();
                vecResult2.Multiply(fillerData.dProjection1);
                ptMaxOnPlConn.Add(vecResult2);
            }

            // Chamfer 3 slides the point along the brace axis onto the cut plane instead of
            // dropping it perpendicularly.
            if (fillerData.nChamfer != 3)
            {
                ptMaxOnPlConn.orthoProject(plZCutPlane);
            }
            else
            {
                // gusset offset
                ptMaxOnPlConn.Project(plZCutPlane, Brace.PhysicalCSMid.XAxis);
            }

            // Project the ptBeamConnLocation onto X and Z axis planes of structural member to compute the p-M-s values.
            IPoint3d ptConnection = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            // Lever reference: where the brace axis meets the column face.
            ptConnection.setFrom(Brace.PhysicalCSMid.Origin);

            // Along the brace: the lever runs to where the brace's axis meets the column face.
            ptConnection.Project(plZCutPlane, Brace.PhysicalCSMid.XAxis);

            IPlane plOrthoProj = (IPlane)new DSCGEOMCOMLib.planeClass();

            // Projecting onto planes normal to the column Y and Z axes through the far end puts
            // all three points on one line along the column axis. The length and the lever below
            // are therefore measured along the column.
            plOrthoProj.CreateFromPointAndNormal(ptMaxOnPlConn, Column.PhysicalCSMid.YAxis);
            ptOnOuterCS.orthoProject(plOrthoProj);
            ptConnection.orthoProject(plOrthoProj);

            plOrthoProj.CreateFromPointAndNormal(ptMaxOnPlConn, Column.PhysicalCSMid.ZAxis);
            ptOnOuterCS.orthoProject(plOrthoProj);
            ptConnection.orthoProject(plOrthoProj);

            // Store the length of the column outside connection plate. This is the pure length of the beam  where shear/cut is performed.
            // to avoid verification of column flange/web to the moments producted from the axial load.
            m_dGussetLengthAtColumn = ptOnOuterCS.DistanceTo(ptMaxOnPlConn);

            IPoint3d ptMiddlePoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            Utils.getMiddlePoint(ptOnOuterCS, ptMaxOnPlConn, out ptMiddlePoint);

            // The lever is the offset along the column between the edge midpoint and the brace
            // axis point. Ends at 0 and 300 with the brace axis at 100 give 150 − 100 = 50.
            double dConnectionLever = ptMiddlePoint.DistanceTo(ptConnection);

            // The angle between the column and brace axes is folded into 0 to 90 degrees: 120°
            // becomes 60°.
            double dbCoef = Column.PhysicalCSMid.XAxis.GetAngle(Brace.PhysicalCSMid.XAxis);

            //If the angle is greater then 90 degrees, measure the normal component vector.
            if (dbCoef > Math.PI / 2)
            {
                dbCoef = Math.PI - dbCoef;
            }

            // Example: P = 100 at 60° gives Vc = 50 and Hc ≈ 86.6; with a lever of 150, Mc ≈
            // 86.6·150/1000 ≈ 13.0. Only H produces a moment, and the b arrays repeat the c
            // values.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                // D-M-V Multiplication coeficient for UDL
                Vc[i] = m_dfP[i] * Math.Cos(dbCoef);
                Vb[i] = m_dfP[i] * Math.Cos(dbCoef);
                Hc[i] = m_dfP[i] * Math.Sin(dbCoef);
                Hb[i] = m_dfP[i] * Math.Sin(dbCoef);

                Mc[i] = Hc[i] * dConnectionLever / 1000;
                Mb[i] = Hb[i] * dConnectionLever / 1000;
            }
        }
        #endregion

        #region computeGussetBucklingLengths

        /// <summary>
        /// Repeats the edge geometry of computeGussetEdgeForce without the weld length and
        /// Projection1 moves. It then measures from the projected connection point: L1 along the
        /// brace axis, and L2 and L3 as the shorter distances from the two ends of the Whitmore
        /// width to the gusset edge plane and to the cut plane. dLWhitmore is the free length from
        /// the end nearer the cut plane to the brace body. When nStiffener is non-zero, the
        /// stiffener widths across the column are also measured. Early returns leave every output
        /// at zero.
        /// </summary>
        private void computeGussetBucklingLengths(JointFillerData fillerData,
                                                    double dWhitmoreLength,
                                                    out double dL1,
                                                    out double dL2,
                                                    out double dL3,
                                                    out double dStiff1Width,
                                                    out double dStiff2Width,
                                                    out double dLWhitmore)
        {
            dStiff1Width = 0.0;
            dStiff2Width = 0.0;
            dLWhitmore = 0.0;
            dL1 = 0.0;
            dL2 = 0.0;
            dL3 = 0.0; // coef of end connection for parallel bolt configuration

            // Project the ptBeamConnLocation onto X and Z axis planes of structural member to compute the p-M-s values.

            IStraightBeam Column = (IStraightBeam)Joint.InputObjects[0];
            IStraightBeam Brace = (IStraightBeam)Joint.InputObjects[1];

            IPoint3d ptBeamConnLocation = Brace.PhysicalCSMid.Origin;
            IVector3d ptBeamLongitudinalAxis = Brace.PhysicalCSMid.XAxis;

            ICS3d CutCS = null;
            ICS3d OuterCS = null;
            eBeamEnd Flag = default(eBeamEnd);
            eBeamEnd MasterEnd = default(eBeamEnd);

            Brace.getCutOuterCS(true, (IBeam)Column, ref CutCS, ref OuterCS, ref Flag, ref MasterEnd, true);

            IVector3d vCutZ = CutCS.ZAxis;
            IPoint3d CutCSOrigin = CutCS.Origin;

            if (Flag == eBeamEnd.eBeamEnd_Start)
            {
                ptBeamLongitudinalAxis.Multiply(-1.0);
            }

            IPlane plSymmetry = (IPlane)new DSCGEOMCOMLib.planeClass();

            bool bMainBeamDirectionIsVertical = false;
            Utils.isMainBeamRotated(Brace, Column, out bMainBeamDirectionIsVertical, true);
            IVector3d vBeamLongAxis;
            IVector3d vBeamPlateSidesNormal;

            if (bMainBeamDirectionIsVertical == false)
            {
                vBeamLongAxis = Brace.PhysicalCSMid.ZAxis;
                vBeamPlateSidesNormal = Brace.PhysicalCSMid.YAxis;
            }
            else
            {
                vBeamLongAxis = Brace.PhysicalCSMid.YAxis;
                vBeamPlateSidesNormal = Brace.PhysicalCSMid.ZAxis;
            }

            // Offset the Column outer CS by fillerData.dDistBtwBeams and place a plane normal to the Vector3d vcHorz.
            IPoint3d ptOnOuterCS = OuterCS.Origin;
            // Used only by the stiffener width calculation further down.
            IPlane plOffsetEndPlane = (IPlane)new DSCGEOMCOMLib.planeClass();

            vCutZ.Normalize();
            vCutZ.Multiply(-fillerData.dDistBtwBeams);
            ptOnOuterCS.Add(vCutZ);

            vCutZ.Multiply(-1.0);
            vCutZ.Normalize();

            plSymmetry.CreateFromPointAndNormal(Column.PhysicalCSMid.Origin, ptBeamLongitudinalAxis);

            IPoint3d ptMidYQuadH = null;
            IPoint3d ptMidYQuadV = null;
            IPoint3d ptMidZQuadH = null;
            IPoint3d ptMidZQuadV = null;

            IVector3d ptTempValue = null;

            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisMiddleLeft, ref ptMidYQuadH, ref ptTempValue);
            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisMiddleRight, ref ptMidYQuadV, ref ptTempValue);
            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisUpperMiddle, ref ptMidZQuadH, ref ptTempValue);
            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisLowerMiddle, ref ptMidZQuadV, ref ptTempValue);

            ptMidYQuadH.orthoProject(plSymmetry);
            ptMidYQuadV.orthoProject(plSymmetry);
            ptMidZQuadH.orthoProject(plSymmetry);
            ptMidZQuadV.orthoProject(plSymmetry);

            // Get the point to offset the plane plSymmetryEnd.
            plSymmetry.CreateFromPointAndNormal(ptOnOuterCS, vCutZ);

            IPoint3d ptMidYQuadHProj = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptMidYQuadVProj = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptMidZQuadHProj = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptMidZQuadVProj = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            ptMidYQuadHProj.setFrom(ptMidYQuadH);
            // Project the ptMidYQuadHProj to the column end plane.
            ptMidYQuadHProj.Project(plSymmetry, ptBeamLongitudinalAxis);

            ptMidYQuadVProj.setFrom(ptMidYQuadV);
            // Project the ptMidYQuadVProj to the column end plane.
            ptMidYQuadVProj.Project(plSymmetry, ptBeamLongitudinalAxis);

            ptMidZQuadHProj.setFrom(ptMidZQuadH);
            // Project the ptMidZQuadHProj to the column end plane.
            ptMidZQuadHProj.Project(plSymmetry, ptBeamLongitudinalAxis);

            ptMidZQuadVProj.setFrom(ptMidZQuadV);
            // Project the ptMidZQuadVProj to the column end plane.
            ptMidZQuadVProj.Project(plSymmetry, ptBeamLongitudinalAxis);

            // Get the highest point in the plane of the column.
            double dMaxValue = double.MinValue;

            double dTemp = ptMidYQuadH.DistanceTo(ptMidYQuadHProj);

            if (dMaxValue < dTemp)
            {
                dMaxValue = dTemp;

                ptOnOuterCS = ptMidYQuadHProj;
            }

            dTemp = ptMidYQuadV.DistanceTo(ptMidYQuadVProj);

            if (dMaxValue < dTemp)
            {
                dMaxValue = dTemp;

                ptOnOuterCS = ptMidYQuadVProj;
            }

            dTemp = ptMidZQuadH.DistanceTo(ptMidZQuadHProj);

            if (dMaxValue < dTemp)
            {
                dMaxValue = dTemp;

                ptOnOuterCS = ptMidZQuadHProj;
            }

            dTemp = ptMidZQuadV.DistanceTo(ptMidZQuadVProj);

            if (dMaxValue < dTemp)
            {
                dMaxValue = dTemp;

                ptOnOuterCS = ptMidZQuadVProj;
            }

            // If the above projection fails, then compute the point using gauge and gauge i.
            // If this construct fails, use the half of the profile flange - but then cut
            // the beam with a rectangular profile.

            IPoint3d ptMaxOnPlConn = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            ILine3d l2 = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            l2.CreateFromVectorAndPoint(ptOnOuterCS, vBeamLongAxis);

            // Try if intersection via astModeler works.
            try
            {
                IPoint3dArray ptArray = Column.getAstModeler(eBodyContext.eAllBodies).intersectWithLine(l2);

                if ((int)ptArray.Count > 0)
                {
                    double dMinDistance = ptArray[0].DistanceTo(ptOnOuterCS);
                    double dMaxDistance = ptArray[(int)ptArray.Count - 1].DistanceTo(ptOnOuterCS);

                    if (dMinDistance > dMaxDistance)
                    {
                        ptMaxOnPlConn.setFrom(ptArray[0]);
                    }
                    else
                    {
                        ptMaxOnPlConn.setFrom(ptArray[(int)ptArray.Count - 1]);
                    }
                }
                else
                {
                    return;
                }
            }
            catch (Exception)
            {
                // If the point is not on the solid modeler then the profile has be offseted prior creating the beam object, 
                // The astModeler fails to detect the intersection point. Use the old method... Project the profile on the upper and
                // lower lines and use ptOnOuterCS as a result point.

                // The profile of a beam end.
                IAugPolygon3d profile = Column.getProfType().getOuterAugPolygon(true, 0.0001, false,
                                                                                            false);
                profile.TransformBy(Column.getMatSysAsXY2Sys());

                if (Flag == eBeamEnd.eBeamEnd_Start)
                {
                    profile.TransformBy(Column.PhysicalCSStart.Matrix3d);
                }
                else
                {
                    profile.TransformBy(Column.PhysicalCSEnd.Matrix3d);
                }

                IPlane plNormalOFGussetModel = (IPlane)new DSCGEOMCOMLib.planeClass();
                plNormalOFGussetModel.CreateFromPointAndNormal(ptOnOuterCS, Column.PhysicalCSMid.XAxis);

                profile.orthoProject(plNormalOFGussetModel);

                IPoint3dArray points = profile.IntersectWithCurve((ICurve3d)l2);

                if ((int)points.Count > 0)
                {
                    double dMinDistance = points[0].DistanceTo(ptOnOuterCS);
                    double dMaxDistance = points[(int)points.Count - 1].DistanceTo(ptOnOuterCS);

                    if (dMinDistance > dMaxDistance)
                    {
                        ptMaxOnPlConn.setFrom(points[0]);
                    }
                    else
                    {
                        ptMaxOnPlConn.setFrom(points[(int)points.Count - 1]);
                    }
                }
                else
                {
                    return;
                }

                // Use the half the flange of the beam to recalculate new end plane origin
                IVector3d dir = ptMaxOnPlConn.Subtract(ptOnOuterCS);

                IVector3d vColumnY = Column.PhysicalCSMid.YAxis;
                IVector3d vColumnZ = Column.PhysicalCSMid.ZAxis;

                IVector3d vHColumnY = Brace.PhysicalCSMid.YAxis;
                IVector3d vHColumnZ = Brace.PhysicalCSMid.ZAxis;

                bool bScalarHValue = vColumnY.IsParallelWith(vHColumnY);
                bool bScalarHValue2 = vColumnY.IsParallelWith(vHColumnZ);

                IProfType prof = Brace.getProfType();
                double dOldValue;
                if (bScalarHValue == true || bScalarHValue2 == true)
                {
                    dOldValue = prof.getGeometricalData(eProfCommonData.kProfGeoSizeTw);
                }
                else
                {
                    dOldValue = prof.getGeometricalData(eProfCommonData.kProfGeoSizeTf);
                }

                ptMaxOnPlConn.setFrom(ptOnOuterCS);

                dir.Normalize();

                dir.Multiply(dOldValue);
                ptMaxOnPlConn.Add(dir);
            }

            // Get L1 using the projection of the bolt/gusset centre of gravity on the structural member center line.

            vCutZ = CutCS.ZAxis;
            CutCSOrigin = CutCS.Origin;

            // In this method plSymmetry still passes through the offset outer point, normal to the
            // cut Z axis, when the brace origin is projected onto it.
            ptBeamConnLocation.orthoProject(plSymmetry);

            IPlane plZCutPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plTempYaxis = (IPlane)new DSCGEOMCOMLib.planeClass();
            plZCutPlane.CreateFromPointAndNormal(CutCSOrigin, vCutZ);

            IVector3d vecResult = ptMaxOnPlConn.Subtract(ptOnOuterCS);

            if (fillerData.nChamfer != 3 && Math.Abs(fillerData.dProjection3) > 1e-6)
            {
                // gusset offset
                vecResult.Project(plZCutPlane);
                vecResult.Normalize();

                vecResult.Multiply(fillerData.dProjection3);
                ptMaxOnPlConn.Add(vecResult);

                vecResult.Multiply(fillerData.dProjection3);

                vecResult.Normalize();
            }

            // gusset offset
            plTempYaxis.CreateFromPointAndNormal(ptMaxOnPlConn, vecResult);

            // Connection point: the projected brace origin is dropped onto the cut plane (along
            // the brace axis for chamfer 3) and then onto the gusset edge plane.
            IPoint3d ptOnPlane = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptOnPlane.setFrom(ptBeamConnLocation);

            // gusset offset
            if (fillerData.nChamfer != 3)
            {
                ptOnPlane.orthoProject(plZCutPlane);
            }
            else
            {
                // gusset offset
                ptOnPlane.Project(plZCutPlane, Brace.PhysicalCSMid.XAxis);
            }
            // gusset offset
            ptOnPlane.orthoProject(plTempYaxis);

            // This is the offset of the Vector3d normal to ptBeamLongitudinal and ptBeamConnLocation.
            plSymmetry.CreateFromPointAndNormal(ptBeamConnLocation, vBeamLongAxis);

            // Projecting onto two perpendicular planes through the brace origin leaves only the
            // offset along the brace axis, so dL1 is that distance.
            IPoint3d ptL1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            ptL1.setFrom(ptOnPlane);
            ptL1.orthoProject(plSymmetry);
            plSymmetry.CreateFromPointAndNormal(ptBeamConnLocation, vBeamLongAxis.CrossProduct(ptBeamLongitudinalAxis));
            ptL1.orthoProject(plSymmetry);

            dL1 = ptL1.DistanceTo(ptBeamConnLocation);

            IPoint3d pt11 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d pt12 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            pt11.setFrom(ptOnPlane);
            pt12.setFrom(ptOnPlane);

            // The two ends of the Whitmore width lie half of dWhitmoreLength on each side of the
            // connection point: 300 puts them 150 either way.
            vBeamPlateSidesNormal.Normalize();
            vBeamPlateSidesNormal.Multiply(dWhitmoreLength / 2);
            pt11.Add(vBeamPlateSidesNormal);

            vBeamPlateSidesNormal.Normalize();
            vBeamPlateSidesNormal.Multiply(-dWhitmoreLength / 2);
            pt12.Add(vBeamPlateSidesNormal);

            vBeamPlateSidesNormal.Multiply(-1.0);
            vBeamPlateSidesNormal.Normalize();

            IPoint3d pt21 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d pt22 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            pt21.setFrom(pt11);
            pt22.setFrom(pt12);

            pt21.Project(plTempYaxis, vCutZ);
            pt22.Project(plTempYaxis, vCutZ);

            // Each end is slid along the cut Z axis to the gusset edge plane, and the shorter of
            // the two distances is L2.
            dL2 = Math.Min(pt11.DistanceTo(pt21), pt12.DistanceTo(pt22));

            pt21.setFrom(pt11);
            pt22.setFrom(pt12);

            pt21.Project(plZCutPlane, vCutZ);
            pt22.Project(plZCutPlane, vCutZ);

            // The same measure to the cut plane gives L3.
            dL3 = Math.Min(pt11.DistanceTo(pt21), pt12.DistanceTo(pt22));

            // Check the free space
            IPoint3d ptTemp = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            // At this point pt21 and pt22 lie on the cut plane, so the end nearer the cut plane is
            // taken.
            if (pt11.DistanceTo(pt21) < pt12.DistanceTo(pt22))
            {
                ptTemp.setFrom(pt11);
            }
            else
            {
                ptTemp.setFrom(pt12);
            }

            ILine3d lWhitmore = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            IPoint3dArray ptsWhitmore = null;

            IVector3d vecRes = ptTemp.Subtract(ptBeamConnLocation);

            IAstModeler astBrace;

            // Try if intersection via astModeler works.
            try
            {
                // The free length runs from that end, away from the brace origin, to the first
                // brace-body hit after Utils.SortPoints.
                lWhitmore.CreateFromVectorAndPoint(ptTemp, vecRes);
                astBrace = Brace.getAstModeler(eBodyContext.eAllBodies);
                ptsWhitmore = astBrace.intersectWithLine(lWhitmore);
                if ((int)ptsWhitmore.Count > 0)
                {
                    Utils.SortPoints(ref ptsWhitmore, vecRes);

                    dLWhitmore = ptTemp.DistanceTo(ptsWhitmore[0]);
                }
            }
            catch (Exception)
            {
                // If the point is not on the solid modeler then the profile has be offseted prior creating the beam object, 
                // The astModeler fails to detect the intersection point. Use the old method... Project the profile on the upper and
                // lower lines and use ptOnOuterCS as a result point.
                ptsWhitmore = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                // Fallback: the two gusset edge points are the only candidates.
                ptsWhitmore.Add(ptOnOuterCS);
                ptsWhitmore.Add(ptMaxOnPlConn);

                Utils.SortPoints(ref ptsWhitmore, vecRes);

                dLWhitmore = ptTemp.DistanceTo(ptsWhitmore[0]);
            }

            // Without stiffeners both widths stay zero.
            if (fillerData.nStiffener == 0)
            {
                return;
            }
            // Stiffeners length need to be computed based on angle of intersection beam "profile-top-outline" and gusset.
            // Project the profile to the gusset

            Brace.getCutOuterCS(true, (IBeam)Column, ref CutCS, ref OuterCS, ref Flag, ref MasterEnd, true);
            // Reads the cut system again; the reversed cut Z axis is the reference direction for
            // the stiffeners.
            IVector3d vcZCSOuter = CutCS.ZAxis;
            vcZCSOuter.Multiply(-1.0);
            vcZCSOuter.Normalize();

            IPoint3d ptOnBraceAxis;
            if (Flag == eBeamEnd.eBeamEnd_End)
            {
                ptOnBraceAxis = Brace.EndPoint;
            }
            else
            {
                ptOnBraceAxis = Brace.StartPoint;
            }

            IVector3d vecDir = ptOnBraceAxis.Subtract(ptTemp);
            vecDir.Normalize();
            bool bIsParalel = vcZCSOuter.IsParallelWith(vecDir);

            // vecDir becomes normal to both the reversed cut direction and the line to the brace
            // end point. When those are parallel no such normal exists, and the widths stay zero.
            if (!bIsParalel)
            {
                vecDir = vcZCSOuter.CrossProduct(vecDir);
            }
            else
            {
                // Cant compute
                return;
            }

            vecDir.Normalize();
            // Normal of the stiffener plane, used below to place the stiffener origin on the
            // column.
            IVector3d XStiff1Axis = vecDir.CrossProduct(vcZCSOuter);
            XStiff1Axis.Normalize();

            IPoint3d ptIntersectionStiff1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptIntersectionStiff2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            ptIntersectionStiff1.setFrom(ptMaxOnPlConn);
            ptIntersectionStiff2.setFrom(ptOnOuterCS);
            ptIntersectionStiff1.orthoProject(plZCutPlane);
            ptIntersectionStiff2.orthoProject(plZCutPlane);

            vecRes = ptIntersectionStiff2.Subtract(ptIntersectionStiff1);

            IVector3d vecRes2 = ptIntersectionStiff2.Subtract(ptTemp);

            // pt11 is reused as the column origin, the base of the line crossing the column.
            pt11.setFrom(Column.PhysicalCSMid.Origin);

            IPoint3dArray ptsIntersection = null;
            IVector3d vecRes3;

            IVector3d vecRs = Column.PhysicalCSMid.ZAxis;
            vecRs.CrossProduct(vecRes);

            vecRes3 = vecRs.CrossProduct(vecRes2);
            ILine3d l6;

            try
            {
                l6 = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                l6.CreateFromVectorAndPoint(pt11, vBeamLongAxis);
                // The first intersection ignores non-physical bodies of the column; the second one
                // below uses all bodies.
                IAstModeler astColumn = Column.getAstModeler(eBodyContext.eIgnoreNoPhysical);
                ptsIntersection = astColumn.intersectWithLine(l6);
                if ((int)ptsIntersection.Count > 0)
                {
                    Utils.SortPoints(ref ptsIntersection, vecRes3);

                    ptIntersectionStiff1 = ptsIntersection[0];
                    ptIntersectionStiff2 = ptsIntersection[(int)ptsIntersection.Count - 1];

                    IPoint3d ptStiffOrigin = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IVector3d vHalfDistance;
                    double dHalfDistance;

                    // Any non-zero centring moves the first face point halfway toward the last
                    // one, to the midpoint between the faces.
                    if (fillerData.nGussetPlCentered != 0)
                    {
                        vHalfDistance = ptIntersectionStiff1.Subtract(ptIntersectionStiff2);
                        dHalfDistance = ptIntersectionStiff1.DistanceTo(ptIntersectionStiff2) / 2.0;
                        vHalfDistance.Normalize();
                        vHalfDistance.Multiply(-dHalfDistance);
                        ptIntersectionStiff1.Add(vHalfDistance);
                    }

                    // The origin is slid along the gusset axis onto the plane through the column
                    // origin, normal to the stiffener axis.
                    plOffsetEndPlane.CreateFromPointAndNormal(Column.PhysicalCSMid.Origin, XStiff1Axis);
                    ptIntersectionStiff1.Project(plOffsetEndPlane, vBeamLongAxis);
                    ptStiffOrigin.setFrom(ptIntersectionStiff1);

                    IAstModeler astColumnAll = Column.getAstModeler(eBodyContext.eAllBodies);
                    l6.CreateFromVectorAndPoint(ptIntersectionStiff1, vBeamLongAxis);
                    ptsIntersection = astColumnAll.intersectWithLine(l6);

                    if ((int)ptsIntersection.Count > 0)
                    {
                        Utils.SortPoints(ref ptsIntersection, vecRes3);

                        ptIntersectionStiff1 = ptsIntersection[0];
                        ptIntersectionStiff2 = ptsIntersection[(int)ptsIntersection.Count - 1];

                        // Widths are the distances from the stiffener origin to the two column
                        // faces, less the plate: half its thickness from each width when the
                        // gusset is centred, full thickness from width 1 otherwise. nStiffener 1
                        // drops the second width and 2 drops the first. Centred, with faces 100
                        // away and a plate of 20, this gives 90 and 90, or 90 and 0 for nStiffener
                        // 1.
                        dStiff1Width = ptIntersectionStiff1.DistanceTo(ptStiffOrigin);
                        dStiff2Width = ptIntersectionStiff2.DistanceTo(ptStiffOrigin);

                        if (fillerData.nGussetPlCentered != 0)
                        {
                            dStiff1Width = dStiff1Width - (fillerData.dPlateThickness / 2.0);
                            dStiff2Width = dStiff2Width - (fillerData.dPlateThickness / 2.0);

                            if (fillerData.nStiffener == 1)
                            {
                                dStiff2Width = 0.0;
                            }
                            else if (fillerData.nStiffener == 2)
                            {
                                dStiff1Width = 0.0;
                            }
                        }
                        else
                        {
                            if (fillerData.nStiffener == 1)
                            {
                                dStiff2Width = 0.0;
                                dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                            }
                            else if (fillerData.nStiffener == 2)
                            {
                                dStiff1Width = 0.0;
                            }
                            else
                            {
                                dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // If the point is not on the solid modeler then the profile has to be offseted prior creating the beam object, 
                // The astModeler fails to detect the intersection point. Use the old method... Project the profile on the upper and
                // lower lines and use ptIntersectionStiff(1&2) as a result point.
                IAugPolygon3d profileStiff = Column.getProfType().getOuterAugPolygon(true, 0.0001, false, false);
                // Profile fallback: the column's outer profile is placed at the connected end and
                // flattened onto a plane through the column origin.
                profileStiff.TransformBy(Column.getMatSysAsXY2Sys());

                if (Flag == eBeamEnd.eBeamEnd_Start)
                {
                    profileStiff.TransformBy(Column.PhysicalCSStart.Matrix3d);
                }
                else
                {
                    profileStiff.TransformBy(Column.PhysicalCSEnd.Matrix3d);
                }

                IPlane plNormalOFGussetModel = (IPlane)new DSCGEOMCOMLib.planeClass();
                plNormalOFGussetModel.CreateFromPointAndNormal(pt11, vecRes);

                profileStiff.orthoProject(plNormalOFGussetModel);

                l6 = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                l6.CreateFromVectorAndPoint(pt11, vBeamLongAxis);
                ptsIntersection = profileStiff.IntersectWithCurve((ICurve3d)l6);

                if ((int)ptsIntersection.Count > 0)
                {
                    Utils.SortPoints(ref ptsIntersection, vecRes3);

                    ptIntersectionStiff1 = ptsIntersection[0];
                    // The fallback takes the first two sorted intersections, so it needs at least
                    // two points.
                    ptIntersectionStiff2 = ptsIntersection[1];

                    IPoint3d ptStiffOrigin = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IVector3d vHalfDistance;
                    double dHalfDistance;

                    if (fillerData.nGussetPlCentered != 0)
                    {
                        vHalfDistance = ptIntersectionStiff1.Subtract(ptIntersectionStiff2);
                        dHalfDistance = ptIntersectionStiff1.DistanceTo(ptIntersectionStiff2) / 2.0;
                        vHalfDistance.Normalize();
                        vHalfDistance.Multiply(-dHalfDistance);
                        ptIntersectionStiff1.Add(vHalfDistance);
                    }

                    plOffsetEndPlane.CreateFromPointAndNormal(Column.PhysicalCSMid.Origin, XStiff1Axis);
                    ptIntersectionStiff1.Project(plOffsetEndPlane, vBeamLongAxis);
                    ptStiffOrigin.setFrom(ptIntersectionStiff1);

                    IPoint3d ptColumnOrigin = Column.PhysicalCSMid.Origin;
                    IVector3d vecYaxis = Brace.PhysicalCSMid.YAxis;
                    IVector3d vecZaxis = Brace.PhysicalCSMid.ZAxis;
                    IVector3d beamYaxis = Column.PhysicalCSMid.YAxis;
                    IVector3d beamZaxis = Column.PhysicalCSMid.ZAxis;
                    bool YaxisIsParallel = beamYaxis.IsParallelWith(vecYaxis);
                    bool ZaxisIsParallel = beamYaxis.IsParallelWith(vecZaxis);

                    IProfType profB = Column.getProfType();
                    double valueB;

                    // Flange edges at ± half of the column's web or flange thickness around its
                    // origin take the place of the body intersections.
                    if (YaxisIsParallel == true || ZaxisIsParallel == true)
                    {
                        valueB = profB.getGeometricalData(eProfCommonData.kProfGeoSizeTw);
                    }
                    else
                    {
                        valueB = profB.getGeometricalData(eProfCommonData.kProfGeoSizeTf);
                    }

                    plNormalOFGussetModel = (IPlane)new DSCGEOMCOMLib.planeClass();
                    plNormalOFGussetModel.CreateFromPointAndNormal(ptIntersectionStiff1, Column.PhysicalCSMid.XAxis);
                    ptColumnOrigin.orthoProject(plNormalOFGussetModel);

                    IPoint3d ptEdge1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IPoint3d ptEdge2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    ptEdge1.setFrom(ptColumnOrigin);
                    ptEdge2.setFrom(ptColumnOrigin);

                    beamZaxis.Normalize();
                    beamZaxis.Multiply((valueB / 2));
                    ptEdge1.Add(beamZaxis);

                    beamZaxis.Multiply(-1);
                    ptEdge2.Add(beamZaxis);

                    IPoint3dArray ptsFlangeEdges = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                    ptsFlangeEdges.Add(ptEdge2);
                    ptsFlangeEdges.Add(ptEdge1);

                    beamZaxis.Multiply(-1);

                    Utils.SortPoints(ref ptsFlangeEdges, vecRes3);
                    ptIntersectionStiff1 = ptsFlangeEdges[0];
                    ptIntersectionStiff2 = ptsFlangeEdges[1];

                    dStiff1Width = ptIntersectionStiff1.DistanceTo(ptStiffOrigin);
                    dStiff2Width = ptIntersectionStiff2.DistanceTo(ptStiffOrigin);

                    if (fillerData.nGussetPlCentered != 0)
                    {
                        dStiff1Width = dStiff1Width - (fillerData.dPlateThickness / 2.0);
                        dStiff2Width = dStiff2Width - (fillerData.dPlateThickness / 2.0);

                        if (fillerData.nStiffener == 1)
                        {
                            dStiff2Width = 0.0;
                        }
                        else if (fillerData.nStiffener == 2)
                        {
                            dStiff1Width = 0.0;
                        }
                    }
                    else
                    {
                        if (fillerData.nStiffener == 1)
                        {
                            dStiff2Width = 0.0;
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                        }
                        else if (fillerData.nStiffener == 2)
                        {
                            dStiff1Width = 0.0;
                        }
                        else
                        {
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                        }
                    }
                }
            }
        }

        #endregion

        #region computeDistToGaugeLines4Angles

        /// <summary>
        /// Default first column gap of the brace pattern, from the brace profile's draft lines. It
        /// builds the normal of the plane containing the column and brace axes and moves the draft
        /// points into model coordinates. It keeps the points past the brace centre plane as seen
        /// from the lower-left corner and takes the first of them along that normal. If the offset
        /// from the corner to that point runs along the brace cross axis, its length is the result.
        /// Otherwise the result is half the distance from the lower-left corner to an opposite
        /// corner.
        /// </summary>
        private double computeDistToGaugeLines4Angles()
        {
            double dEdgeDist = 0.0;

            // Get geometrical data from input objects
            IBeam Column = (IBeam)Joint.InputObjects[0];
            IBeam Brace = (IBeam)Joint.InputObjects[1];

            ICS3d X1axis = Column.PhysicalCSStart;
            ICS3d X2axis = Brace.PhysicalCSStart;

            ICS3d CutCS = null, OuterCS = null;
            IVector3d vector1X = X1axis.XAxis;
            IVector3d vector2X = X2axis.XAxis;
            IVector3d vector3X = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d vectorColY = X2axis.YAxis;
            IVector3d vectorColZ = X2axis.ZAxis;
            eBeamEnd Flag = default(eBeamEnd), MasterEnd = default(eBeamEnd);

            Brace.getCutOuterCS(false, Column, ref CutCS, ref OuterCS, ref Flag, ref MasterEnd, true);

            if (Flag == eBeamEnd.eBeamEnd_End)
            {
                vector2X.Multiply(-1);
            }

            IPoint3d Origin = CutCS.Origin;

            // vector3X is normal to both member axes. vector2X lies in their common plane,
            // perpendicular to the column.
            vector3X = vector1X.CrossProduct(vector2X);
            vector2X = vector1X.CrossProduct(vector3X);

            IPlane planeX = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plane2X = (IPlane)new DSCGEOMCOMLib.planeClass();

            // planeX normal Vector2 point CutCS.Origin
            planeX.CreateFromPointAndNormal(Origin, vector2X);

            vectorColY.Project(planeX);

            // True when the brace Y axis, flattened onto the plane normal to vector2X, runs along
            // vector3X. It decides whether the brace Z or Y axis orients the bounding planes.
            bool isParallel = vectorColY.IsParallelWith(vector3X);

            vectorColY = X2axis.YAxis;

            IProfType profile = Brace.getProfType();
            IPoint3dArray points = profile.getDraftLines();

            int length = (int)points.Count;

            for (int i = 0; i < length; i++)
            {
                IPoint3d point = points[i];

                // Each draft point from the indexer is moved by the profile-to-system matrix and
                // then by the brace start system.
                IMatrix3d matrix = Brace.getMatSysAsXY2Sys();
                point.TransformBy(matrix);
                IMatrix3d matrix2 = X2axis.Matrix3d;
                point.TransformBy(matrix2);
            }

            IVector3d vector = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IPoint3d point3DXBoundingBox = null;
            IPoint3d point3DXBoundingBox2 = null;
            IPlane planeXBoundingBox = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane plane2XBoundingBox = (IPlane)new DSCGEOMCOMLib.planeClass();

            Brace.getRefAxisWCS(eProfRefAxis.kRefAxisLowerLeft, ref point3DXBoundingBox, ref vector);

            if (isParallel == true)
            {
                Brace.getRefAxisWCS(eProfRefAxis.kRefAxisCenter, ref point3DXBoundingBox2, ref vector);

                // Planes through the lower-left corner and through the profile centre share one
                // normal. The centre plane splits the draft points.
                planeXBoundingBox.CreateFromPointAndNormal(point3DXBoundingBox, vectorColZ);
                plane2XBoundingBox.CreateFromPointAndNormal(point3DXBoundingBox2, vectorColZ);
            }

            else
            {
                Brace.getRefAxisWCS(eProfRefAxis.kRefAxisCenter, ref point3DXBoundingBox2, ref vector);

                planeXBoundingBox.CreateFromPointAndNormal(point3DXBoundingBox, vectorColY);
                plane2XBoundingBox.CreateFromPointAndNormal(point3DXBoundingBox2, vectorColY);
            }

            IPoint3d pointHigh = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            if ((int)points.Count > 0)
            {
                IPoint3dArray gaugePoints;

                splitGaugePoints(points, point3DXBoundingBox, plane2XBoundingBox, out gaugePoints);
                getHighestPt(gaugePoints, vector3X, out pointHigh);

                plane2X.CreateFromPointAndNormal(point3DXBoundingBox, vector2X);

                // The highest gauge point is slid along vector2X onto the plane through the
                // corner, and the offset from it to the corner is measured.
                pointHigh.Project(plane2X, vector2X);
                vector3X = point3DXBoundingBox.Subtract(pointHigh);
            }

            vector3X.Project(plane2XBoundingBox);
            bool isOmega;

            if (isParallel == false)
            {
                isOmega = vector3X.IsParallelWith(vectorColY);
            }
            else
            {
                isOmega = vector3X.IsParallelWith(vectorColZ);
            }

            if (isOmega)
            {
                dEdgeDist = vector3X.Length;
            }
            else
            {
                if (isParallel == false)
                {
                    Brace.getRefAxisWCS(eProfRefAxis.kRefAxisUpperLeft, ref pointHigh, ref vector);
                }
                else
                {
                    Brace.getRefAxisWCS(eProfRefAxis.kRefAxisLowerRight, ref pointHigh, ref vector);
                }

                vector3X = point3DXBoundingBox.Subtract(pointHigh);
                dEdgeDist = vector3X.Length;
                // Example fallback: corners 100 apart give an edge distance of 50.
                dEdgeDist *= 0.5;
            }

            return dEdgeDist;
        }

        #endregion
        #region splitGaugePoints

        /// <summary>
        /// Keeps the points that are not on the same side of plSplit as ptKLowLeft, collecting them
        /// in a new array without changing the input.
        /// </summary>
        private void splitGaugePoints(IPoint3dArray ptsGauge, IPoint3d ptKLowLeft, IPlane plSplit,
            out IPoint3dArray ptsGaugeSplitted)
        {
            ptsGaugeSplitted = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();

            int nCout = (int)ptsGauge.Count;

            for (int i = 0; i < nCout; i++)
            {
                IPoint3d ptTemp = ptsGauge[i];

                bool bSameSide;
                pointsOnSameSideOfPlane(plSplit, ptKLowLeft, ptTemp, out bSameSide);
                if (bSameSide == false)
                {
                    ptsGaugeSplitted.Add(ptTemp);
                }
            }
        }

        #endregion
        #region pointsOnSameSideOfPlane

        /// <summary>
        /// Compares the directions from each point's foot on the plane to the point, and calls them
        /// the same side when they are codirectional within 0.001. A point on the plane gives a
        /// zero vector, and the answer then rests on IsCodirectionalWithTol.
        /// </summary>
        private void pointsOnSameSideOfPlane(IPlane plane, IPoint3d pt1, IPoint3d pt2, out bool bPointsOnSameSide)
        {
            IVector3d v1 = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d v2 = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IPoint3d p1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d p2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            p1.setFrom(pt1);
            p2.setFrom(pt2);

            p1.orthoProject(plane);
            p2.orthoProject(plane);

            v1 = pt1.Subtract(p1);
            v2 = pt2.Subtract(p2);

            bool b2 = v1.IsCodirectionalWithTol(v2, 0.001);

            if (b2 == true)
            {
                bPointsOnSameSide = true;

                return;
            }
            bPointsOnSameSide = false;
        }

        #endregion
        #region getHighestPt

        /// <summary>
        /// Copies the points with setFrom into a new array before sorting, so the caller's array
        /// keeps its order. It returns the first point after Utils.SortPoints along the vector.
        /// </summary>
        private void getHighestPt(IPoint3dArray points, IVector3d vector, out IPoint3d ptHighest)
        {
            ptHighest = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3dArray ptsCopy = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();

            for (int i = 0; i < (int)points.Count; i++)
            {
                IPoint3d ptSource = points[i];
                IPoint3d ptCopy = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ptCopy.setFrom(ptSource);
                ptsCopy.Add(ptCopy);
            }

            Utils.SortPoints(ref ptsCopy, vector);
            ptHighest = ptsCopy[0];
        }

        #endregion

        #region computeBoltData4ColumnFlange_BeamSituation
        /// <summary>
        /// Splits the end-plate bolt rows into a moment group below the mean row position and a
        /// shear group above it, and returns the distance between the two group centroids.
        /// Positions are measured from the first bolt using the inner gaps; a row exactly on the
        /// mean belongs to neither group. Example: four rows 80 apart sit at 0, 80, 160 and 240
        /// with mean 120; groups {0, 80} and {160, 240} have centroids 40 and 200, giving 160. Both
        /// counts are doubled for the two bolt columns.
        /// </summary>
        private void computeBoltData4ColumnFlange_BeamSituation(RectangularBoltPattern BoltPattern,
                                                                out double dfDistBtwWeightCenters,
                                                                out int nNumberOfMomentCapableBolts,
                                                                out int nNumberOfShearCapableBolts)
        {
            dfDistBtwWeightCenters = 0.0;
            nNumberOfMomentCapableBolts = 0;
            nNumberOfShearCapableBolts = 0;

            // Holds up to 20 inner gaps, so at most 21 bolt rows fit.
            double[] dfDistBtwBolts = new double[20];
            int nCount = BoltPattern.IntermedDistRows.Length - 1;
            double dfDistFromColumnToBolt = 0.0;

            // Skips the edge gaps at both ends; only the spacings between bolts are kept, and
            // their sum is the span from first to last bolt.
            for (int i = 1; i < BoltPattern.IntermedDistRows.Length - 1; i++)
            {
                dfDistBtwBolts[i - 1] = BoltPattern.IntermedDistRows[i];
                dfDistFromColumnToBolt += BoltPattern.IntermedDistRows[i];
            }

            double dfTemp1 = 0.0;
            double dfTemp2 = 0.0;
            // Middle of endplate in the perpendicular direction along gusset's plane
            for (int i = 0; i < nCount - 1; i++)
            {
                dfTemp1 += dfDistBtwBolts[i] + dfTemp2;
                dfTemp2 += dfDistBtwBolts[i];
            }

            // Mean bolt position; the first bolt at 0 adds nothing. In the example (80 + 160 +
            // 240)/4 = 120.
            dfTemp1 = dfTemp1 / nCount;

            double dfSum = 0.0;
            double dfOldSum = 0.0;
            bool bOutOfBolts = false;
            dfTemp2 = 0.0;

            // Number of bolts for momemnt from the column
            for (int i = 0; i < nCount - 1; i++)
            {
                dfOldSum = dfSum;
                dfSum += dfDistBtwBolts[i] + dfTemp2;
                dfTemp2 += dfDistBtwBolts[i];

                // The first row at or past the mean stops the count. A row exactly on the mean
                // also removes one bolt from the shear group.
                if (dfTemp2 > dfTemp1 || Utils.Equals(dfTemp2, dfTemp1))
                {
                    dfSum = dfOldSum;
                    nNumberOfMomentCapableBolts = i + 1;

                    if (!Utils.Equals(dfTemp2, dfTemp1))
                        break;
                    else
                    {
                        bOutOfBolts = true;

                        break;
                    }
                }
            }

            // If no row reaches the centre, nNumberOfMomentCapableBolts stays 0 and the division
            // is skipped.
            if (nNumberOfMomentCapableBolts > 0)
            {
                // Mean position of the moment group. The sum excludes the stopping row, and bolt 0
                // counts at 0: (0 + 80)/2 = 40.
                dfSum = dfSum / nNumberOfMomentCapableBolts;
            }

            double dfMomAddition = 0.0;
            dfTemp2 = 0.0;
            // The remaining rows form the shear group: 4 − 2 = 2 in the example.
            nNumberOfShearCapableBolts = nCount - nNumberOfMomentCapableBolts;

            if (bOutOfBolts)
            {
                nNumberOfShearCapableBolts = nNumberOfShearCapableBolts - 1;
            }

            // Number of bolts that does nothig for beam column connection
            for (int i = nCount - 2; i >= nCount - nNumberOfShearCapableBolts; i--)
            {
                // Walks down from the top bolt, adding each shear bolt's distance below it, e.g.
                // 80 for the bolt at 160.
                dfMomAddition += dfDistBtwBolts[i] + dfTemp2;
                dfTemp2 += dfDistBtwBolts[i];
            }

            // Mean distance of the shear group below the top bolt. With no shear bolts this is
            // 0.0/0, which gives NaN in double arithmetic.
            dfMomAddition = dfMomAddition / nNumberOfShearCapableBolts;

            // The span less both offsets is the centroid distance: 240 − 40 − 40 = 160.
            dfDistBtwWeightCenters = dfDistFromColumnToBolt - dfSum - dfMomAddition;

            // Two bolt columns, so the 2 and 2 rows of the example become 4 and 4 bolts.
            nNumberOfMomentCapableBolts = nNumberOfMomentCapableBolts * 2;
            nNumberOfShearCapableBolts = nNumberOfShearCapableBolts * 2;
        }

        #endregion

        #region setSituationPresizeValues

        /// <summary>
        /// Marks the brace bolt and spacing parameters as taken from the situation, then reads
        /// GDDiameter and DistBtwBeams again. It must follow readFillerData, whose values for these
        /// two fields it replaces.
        /// </summary>
        private void setSituationPresizeValues(ref JointFillerData fillerData)
        {
            Utils.useSituationParameter(Joint, "GDBoltsStandard");
            Utils.useSituationParameter(Joint, "GDBoltsMaterial");
            Utils.useSituationParameter(Joint, "GDBoltsSet");
            Utils.useSituationParameter(Joint, "GDDiameter");

            Utils.useSituationParameter(Joint, "DistBtwBeams");

            fillerData.dGDDiameter = (double)Utils.getJointParameter(Joint, "GDDiameter", Utils.getDefaultDBL("C401_Diameter"));
            fillerData.dDistBtwBeams = (double)Utils.getJointParameter(Joint, "DistBtwBeams", 20.0);
        }

        #endregion
        #region setDefaultValues

        /// <summary>
        /// Loads the configuration and lets per-joint module data override each value. It then sets
        /// the standard, thread condition, report format, design system and electrode strength. It
        /// fills the load case arrays, either with one automatic case whose P is the working shear
        /// from getBeamUniformLoadEffort or with the computed efforts of the joint's load cases. It
        /// also builds the three materials, reading the gusset material from the model only when
        /// bUsedForChecking is true.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            string sWeldElectrode;
            int nNAStandard, nBoltThreadCondition;
            int nMomentType, uflType;
            // Configuration gives the base values; each one may be overridden per joint below.
            Utils.getConfigurationData(out sWeldElectrode, out nNAStandard, out m_nDefaultUniformLoad, out uflType, out nMomentType, out m_nBoltCheckMethod);

            nNAStandard = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "DefaultNAStandard", nNAStandard);

            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
            uflType = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "UFLType", uflType);
            sWeldElectrode = (string)Utils.getJointNSAModuleSpecificData(Joint, this, "WeldElectrode", sWeldElectrode);
            // The thread condition has no configuration value; 0 is used when the joint has none.
            nBoltThreadCondition = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "BoltThreadCondition", 0);
            nMomentType = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "MomentType", nMomentType);
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
            int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

            if (nBoltThreadCondition == 0)
            {
                m_BoltThreadCondition = eBoltThreadCondition.N;
            }
            else
            {
                m_BoltThreadCondition = eBoltThreadCondition.X;
            }

            if (nNAStandard == 0)
            {
                m_NAStandard = NAStandard.LRFD;
            }
            else
            {
                m_NAStandard = NAStandard.ASD;
            }

            if (nReportFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
            }

            // Metric unless Utils.getDesignSystem changes it for the joint. The choice also sets
            // the 1.0 or 1.5875 weld steps in the presize loops.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(Joint, ref m_DesignSystem);
            m_dfFEXX = Utils.getFEXXValue(sWeldElectrode);

            // Automatic values default to on unless the joint uses detailed torsors. The
            // AutomaticValues module value overrides either default.
            int nDefaultManuallyCreatedMethod = 1;

            if (Joint.UseDetailedTorsors == true)
            {
                nDefaultManuallyCreatedMethod = 0;
            }

            nDefaultManuallyCreatedMethod = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "AutomaticValues", nDefaultManuallyCreatedMethod);

            double dMoment;
            double dWorkingM;
            double dWorkingV;

            Utils.getBeamUniformLoadEffort((IStraightBeam)Joint.InputObjects[0],
                                                   (IStraightBeam)Joint.InputObjects[1],
                                                   m_NAStandard,
                                                   out m_dfTRPlastic,
                                                   out m_dfTRElastic,
                                                   out m_dfVR,
                                                   out dMoment,
                                                   out dWorkingM,
                                                   out dWorkingV);

            if (nDefaultManuallyCreatedMethod == 1)
            {
                bShowLoadCaseName = false;

                // Automatic mode: a single case with V = 0 and P equal to the working shear. The
                // unnamed case needs no heading.
                m_dfV = new double[1];
                m_dfP = new double[1];
                m_sCaseName = new string[1];

                m_dfV[0] = 0.0;
                m_dfP[0] = dWorkingV;
            }
            else
            {
                bShowLoadCaseName = true;

                double[] dummy;
                // Efforts come from the joint's load cases. The first output array is discarded,
                // and P, V and the case names replace the fields.
                Utils.computeTheEfforts(Joint, Joint.GetJointNSAModuleLoadingCases(this), Joint.UseDetailedTorsors, out dummy, out m_dfP, out m_dfV, out m_sCaseName, 1);

                // A single case whose name starts with SimpleMax is reported without a case
                // heading.
                if (m_sCaseName.Length == 1 && (m_sCaseName[0].StartsWith("SimpleMax") == true))
                {
                    bShowLoadCaseName = false;
                }
            }

            m_ColumnMaterial = new Material(((IEqualPartObject)Joint.InputObjects[0]).Material.ToString());
            m_DiagonalMaterial = new Material(((IEqualPartObject)Joint.InputObjects[1]).Material.ToString());

            if (bUsedForChecking == false)
            {
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
            }
            else
            {
                string sGussetMaterial = Utils.getDefaultSTR("C300_Material");
                // The first created object whose role name starts with Gusset supplies the
                // material. If none exists, the C300_Material default stays.
                for (int i = 0; i < (int)Joint.CreatedObjects.Count; i++)
                {
                    if (Joint.CreatedObjects[i].RoleObject.Name.ToString().StartsWith("Gusset") == true)
                    {
                        sGussetMaterial = ((IEqualPartObject)(Joint.CreatedObjects[i])).Material.ToString();

                        break;
                    }
                }

                m_PlateMaterial = new Material(sGussetMaterial);
            }
        }
        #endregion

        #region setConnectionCappacity

        /// <summary>
        /// Adds a capacity section to the first chapter, with one paragraph for each maximum P or V
        /// that is positive and not zero by Utils.Equals. It needs a first chapter and
        /// GenericString, which setInputBeamData provides.
        /// </summary>
        private void setConnectionCappacity(JointDesignReport Report)
        {
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);

            if (Report.ConnectionCapacity.MaxP > 0.0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0.0))
            {
                string Message = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"],
                                    Report.ConnectionCapacity.MaxP,
                                    Report.ConnectionCapacity.ChapterNameForMaxP);

                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(Message);
            }

            if (Report.ConnectionCapacity.MaxV > 0.0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0.0))
            {
                string Message = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV,
                                    Report.ConnectionCapacity.ChapterNameForMaxV);

                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(Message);
            }
        }

        #endregion
        #region setInputBeamData

        /// <summary>
        /// Creates the unit formatter, opens the report's first chapter titled after the standard,
        /// and adds one section each for the column and the brace with profile name, id and
        /// material.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(Joint.Units));

            if (m_NAStandard == NAStandard.LRFD)
            {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }

            string sID = "";
            string sName = "";

            sID = Utils.GetAstID(Joint, (IBeam)Joint.InputObjects[0]);
            sName = ((IBeam)Joint.InputObjects[0]).getProfType().getRunname();

            Report.AddSection(GenericString.Format(Prompts.Instance["Column"], sName, sID, m_ColumnMaterial.MaterialRunName));

            sID = Utils.GetAstID(Joint, (IBeam)Joint.InputObjects[1]);
            sName = ((IBeam)Joint.InputObjects[1]).getProfType().getRunname();

            Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal"], sName, sID, m_DiagonalMaterial.MaterialRunName));
        }
        #endregion

        #region AddJointPicture

        private void AddJointPicture(JointDesignReport Report)
        {
            // Opens the resource library as a data file only, to read the SINGLEGUSSET bitmap from
            // it.
            IntPtr h1Src = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            System.Drawing.Bitmap bitmap = System.Drawing.Bitmap.FromResource(h1Src, "SINGLEGUSSET");
            String sFileName = Joint.GetModuleOutputFileName(this);

            // RTF reports get a .jpg next to the module output, other reports a .bmp.
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                sFileName = sFileName + ".jpg";

                bitmap.Save(sFileName, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
            else
            {
                sFileName = sFileName + ".bmp";

                bitmap.Save(sFileName, System.Drawing.Imaging.ImageFormat.Bmp);
            }

            string PictureName = "";
            // Only the part after the last backslash is referenced in the report: dir\joint.jpg
            // gives joint.jpg.
            string[] sParts = sFileName.Split('\\');

            if (sParts.Length - 1 > -1)
            {
                PictureName = sParts[sParts.Length - 1];
            }

            if (PictureName != null)
            {
                Report.AddPicture(PictureName);
            }

            FreeLibrary(h1Src);
        }

        #endregion

        #region INodeStressAppModule Members

        // interface INodeStressAppModule
        ///<summary>
        /// Method should return True if the design engine is available, otherwise, it should return False.
        ///</summary>
        public bool DesignEngineAvailable()
        {
            // Returns true unconditionally; no engine is probed.
            return true;
        }

        // interface INodeStressAppModule
        ///<summary>
        /// In this method export processing flow should be implemented.
        /// Note: This method is never called by Ast, mainly because export is currently performed via
        /// GetModuleOutputFileName and NAExportLocalChange/NAExportPrepareOutput. When these two GlobalChange methods are called,
        /// the programmer should export the structure to the GetModuleOutputFileName name with the help from NAExportLocalChange/NAExportPrepareOutput methods.
        ///</summary>
        public eJointStatus ExportJoint()
        {
            return default(eJointStatus);
        }

        // interface INodeStressAppModule
        ///<summary>
        /// Called when it is time to free the pages given from joint module - implementation of this method are not required for new, .NET Nodes.
        ///</summary>
        public void FreeUserPages()
        {
            // Disposes both property pages and clears the fields, so a repeated call does nothing.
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

        // interface INodeStressAppModule
        ///<summary>
        /// Called when it is time to free the pages given from joint module - implementation of this method are not required for new, .NET Nodes.
        ///</summary>
        public void FreeUserTorsorsPage()
        {
            // Disposes the simple torsors page and clears the field.
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method should return FeatureName of specified module.
        ///</summary>
        public bool GetFeatureName(ref string FeatureName)
        {
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method should perform initialization if needed when feature is not available. 
        /// Usually such an action is asking user for password and setting it to module specific folder.
        ///</summary>
        public void InvalidFeature(int reserved)
        {

        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method returns name of the file that is used for export processing 
        /// (in the case of paramteric nodes, its file name in Ast CAD is returned).
        /// Since now, when a module switches to 2, 3 or 4 rich export, 
        /// this GetExportName should always return the name of the file prepared to be exported from the method NAExportPrepareOutput.
        ///</summary>
        public string GetExportName()
        {
            return "";
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method returns name of the file that is to be used for import processing 
        /// (in the case of paramteric nodes, its file name in Ast CAD is returned).
        ///</summary>
        public string GetImportName()
        {
            return "";
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method should be used to retrieve the output file name for text (XML) and detailed report.
        ///</summary>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            // The quick report is always the .txt file. The detailed name follows the ReportFormat
            // module value, 0 giving .rtf and anything else .html, and it also updates
            // m_DetailedReportFormat.
            if (bQuickReportFilename == true)
            {
                return Joint.GetModuleOutputFileName(this) + ".txt";
            }
            else
            {
                int docFormat = (int)Utils.getJointNSAModuleSpecificData(Joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

                if (docFormat == 0)
                {
                    m_DetailedReportFormat = eDetailedReportFormat.RTF;

                    return Joint.GetModuleOutputFileName(this) + ".rtf";
                }
                else
                {
                    m_DetailedReportFormat = eDetailedReportFormat.HTML;

                    return Joint.GetModuleOutputFileName(this) + ".html";
                }
            }
        }

        // interface INodeStressAppModule
        ///<summary>
        /// Multiple joint processing flags are returned from this method. 
        ///</summary>
        public void GetProcessingModes
            (out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
        {
            // Check mode on .. 
            bCheckAvailable = true;
            // Presize mode on ..
            bPresizeAvailable = true;
            // Import and Export cannot be performed by this module
            bImportAvailable = false;
            bExportAvailable = false;
            // Load cases are used only when the values are not computed automatically
            bUseLoadCasesAvailable = (int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues") == 0;
        }

        // interface INodeStressAppModule
        ///<summary>
        /// Method where user RulePage's are returned to the Joint module.
        /// In this sample application User Page is created and returned to the Joint module.
        /// In the RulePage arror there is one RulePage and in the PropertySheetData is it's data.
        ///</summary>
        public void GetUserPages(AstSTEELAUTOMATIONLib.RulePageArray pagesRet,
                      AstSTEELAUTOMATIONLib.PropertySheetData pPropSheetData)
        {
            // The page gets this module through setJoint. Its window handle is passed to the host
            // inside a rule page, and FreeUserPages disposes it.
            m_pTorsorsPage = new TorsorsDlg(false, false);
            m_pTorsorsPage.setJoint(this);

            AstSTEELAUTOMATIONLib.RulePage pPage = m_joint.CreateRulePage();

            pPage.title = 88136;  // "~Torsors"
            pPage.hWnd = m_pTorsorsPage.Handle.ToInt32();

            pagesRet.Add(pPage);
        }

        // interface INodeStressAppModule
        ///<summary>
        /// Method where user RulePage's are returned to the Joint module.
        /// In this sample application User Page is created and returned to the Joint module.
        /// In the RulePage arror there is one RulePage and in the PropertySheetData is it's data.
        ///</summary>
        public void GetUserSettingsPages(AstSTEELAUTOMATIONLib.RulePageArray pagesSettingsRet,
                      AstSTEELAUTOMATIONLib.PropertySheetData pPropSheetData)
        {
            pPropSheetData.SheetPrompt = 88140; // "~Settings"

            // The page gets this module through setJoint, and its window handle is registered as
            // the settings rule page.
            m_pSettingsPage = new NAStandardDlg(false);

            m_pSettingsPage.setJoint(this);

            AstSTEELAUTOMATIONLib.RulePage pPage = m_joint.CreateRulePage();

            pPage.title = 88140; // "~Settings"
            pPage.hWnd = m_pSettingsPage.Handle.ToInt32();

            pagesSettingsRet.Add(pPage);
        }

        // interface INodeStressAppModule
        ///<summary>
        /// Method is called when simple input torsors page is opened.
        ///</summary>
        public void GetUserTorsorsPage(AstSTEELAUTOMATIONLib.RulePage pageRet)
        {
            // Disposed by FreeUserTorsorsPage.
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false, false);
            m_SimpleTorsorsPage.setJoint(this);

            pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method could be implemeted in the case of stand alone nodes when only out processing should be performed by the StructuralJoint module
        /// out of MSAstGlobal.Ast.
        ///</summary>
        public eJointStatus ImportJoint()
        {
            return default(eJointStatus);
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method starts joint checking.
        ///</summary>
        public eJointStatus CheckJoint()
        {
            // Check flow: defaults with the gusset material read from the model, report header,
            // picture, parameters, brace bolt pattern and edge forces, then the per-case checks,
            // the capacities and the report files. Returns the OR of every check status.
            eJointStatus nStatus = eJointStatus.eJSOk;

            bool bShowLoadCaseName;
            setDefaultValues(true, out bShowLoadCaseName);

            // The main report's first chapter, added by setInputBeamData, later receives the
            // capacity section.
            JointDesignReport pMainReport = new JointDesignReport(new UnitsManager(Joint.Units));

            pMainReport.Name = Prompts.Instance["SingleGusset_ReportTitle"];
            setInputBeamData(pMainReport);
            try
            {
                AddJointPicture(pMainReport);
            }
            catch (Exception)
            {
                // Nothing should be done.
                // If there is not bitmap context then report will contains no pictures.
            }


            // **** STARTING WITH CHECK AND COMPUTING BOLT PATTERN
            JointFillerData fillerData = new JointFillerData();
            readFillerData(ref fillerData);

            RectangularBoltPattern BoltPattern;
            // The brace pattern must exist before computeGussetEdgeForce, which uses its row gaps
            // as the weld length.
            getBoltPattern(ref fillerData, out BoltPattern, false);

            nStatus = eJointStatus.eJSOk;

            // Fills the component arrays and m_dGussetLengthAtColumn that every column-side check
            // reads.
            computeGussetEdgeForce(fillerData, BoltPattern, out m_dVc, out m_dHc, out m_dVb, out m_dHb, out m_dMc, out m_dMb);

            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                if (bShowLoadCaseName == true)
                {
                    // Case headings appear only when setDefaultValues asks for them.
                    pMainReport.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
                }

                // Condition BoltPattern.nh != 0 is always true in this implementation of gusset plates - it has to be for 2 points at least
                // Condition bRow != 0 is always true
                if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
                {
                    #region Check for shear and moment end plates
                    nStatus |= checkBolts(fillerData, pMainReport, BoltPattern, i);
                    nStatus |= checkBraceAndGusset(fillerData, pMainReport, BoltPattern, i);
                    #endregion
                }
                else
                {
                    #region Only moment end plates
                    // A brace without bolts is checked only when a diagonal weld location is set.
                    if (fillerData.nWeldLocationDiagonalGusset != 0)
                    {
                        nStatus |= checkBraceAndGusset(fillerData, pMainReport, BoltPattern, i);
                        nStatus |= checkWeldAtBrace(fillerData, pMainReport, BoltPattern, i);
                    }
                    #endregion
                }


                // End plate choice: 0 means none, 2 a bolted plate, and any other value a welded
                // plate.
                if (fillerData.nCreateEndPlatePg9 == 0)
                {
                    // End plate model 1 (no end plate)
                    if (fillerData.nBGConnectionType == 1) // Move regardless!
                    {
                        // Met: Wet 30
                        pMainReport.AddChapter(Prompts.Instance["JCheck_WeldOnColumnGusset"]);
                        nStatus |= checkWeldOnColumn(fillerData, pMainReport, i); // Met: Wet 25
                    }
                }
                else
                {
                    // End plate model 2 or 3

                    pMainReport.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);

                    // Empty pattern, used as is for a welded plate, where the weld and plate
                    // lengths come from the height layout instead.
                    RectangularBoltPattern BoltPatternOnColumn = new RectangularBoltPattern(m_DesignSystem, 0, 0, 0.0, 2);

                    if (fillerData.nCreateEndPlatePg9 == 2)
                    {
                        // End plate model 2 - Using Bolts
                        double dLeftOffset, dRightOffset;
                        // The pattern and the overhangs on both sides feed the bolt, plate and
                        // axial checks of the bolted plate.
                        getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPatternOnColumn, false, out dLeftOffset, out dRightOffset);

                        #region Bolt checking
                        nStatus |= checkBoltsOnColumn(fillerData, pMainReport, BoltPatternOnColumn, dLeftOffset, dRightOffset, 0.0, i);
                        #endregion

                        #region Checking for prying

                        // Met: Wet 17, ?-8.7.3(i)
                        nStatus |= checkPlateOnColumn(fillerData, pMainReport, BoltPatternOnColumn, false, i);

                        // Prying and axial checks only under tension: P > 0 and not zero within
                        // tolerance, with a non-zero Hc.
                        if (m_dfP[i] > 0.0 && (!Utils.Equals(m_dfP[i], 0.0)) && (!Utils.Equals(m_dHc[i], 0.0)))
                        {
                            nStatus |= checkAxialLoadOnEndPlate(fillerData, pMainReport, BoltPatternOnColumn, true, i);
                        }
                        
                        #endregion
                    }
                    else
                    {
                        // End plate model 3 - No Bolts, only weld
                        // Met: Wet 25
                        nStatus |= checkWeldOnColumn(fillerData, pMainReport, i);

                        // Check shear force of the gusset
                        nStatus |= checkPlateOnColumn(fillerData, pMainReport, new RectangularBoltPattern(m_DesignSystem, 0, 0, 0.0, 2), true, i); // Met: Wet 17
                    }

                    // Gusset-to-plate weld and plate checks for connection types 1 and 3. Bolted
                    // plates pass false as the welded flag, welded plates true.
                    if (fillerData.nBGConnectionType == 1 || fillerData.nBGConnectionType == 3)
                    {
                        pMainReport.AddChapter(Prompts.Instance["JCheck_ColumnGuss2"]);

                        // Met: Wet 30
                        nStatus |= checkWeldOnGusset(fillerData, pMainReport, BoltPatternOnColumn, i);

                        // Met: Wet 17, ?-8.7.3(i)
                        nStatus |= checkPlateOnColumn(fillerData, pMainReport, BoltPatternOnColumn,
                            (fillerData.nCreateEndPlatePg9 == 2 ? false : true), i);
                    }
                }
            }

            // Report joint capacities into physical member
            Utils.SetParametersConnectionCapacity(Joint, this, pMainReport);

            setConnectionCappacity(pMainReport);

            #region Write report
            // Math markup is enabled before writing. The short text report is always written; the
            // detailed one is RTF or HTML according to m_DetailedReportFormat.
            pMainReport.SetSupportMathMl(true);

            pMainReport.GenerateShortReport(Joint.GetModuleOutputFileName(this) + ".txt");

            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                pMainReport.GenerateDetailedRTFReport(Joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                pMainReport.GenerateDetailedReport(Joint.GetModuleOutputFileName(this) + ".html");
            }
            #endregion

            return nStatus;
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method starts joint presizing.
        ///</summary>
        public eJointStatus PresizeJoint()
        {
            // Presize flow: it needs a column and a brace, loads defaults with the default plate
            // material, applies the situation values, and builds the brace pattern and edge forces
            // once. It then runs a report pass in which presize methods take the place of the bolt
            // and weld checks. Sizes found for one load case stay in fillerData, so later cases
            // start from them.
            eJointStatus status = eJointStatus.eJSOk;

            // if there is no column connected return
            if ((int)Joint.InputObjects.Count < 2)
            {
                // Fewer than two input objects: there is nothing to design, and the default status
                // is returned.
                return default(eJointStatus);
            }

            bool bShowLoadCaseName;
            setDefaultValues(false, out bShowLoadCaseName);

            JointFillerData fillerData = new JointFillerData();

            readFillerData(ref fillerData);

            // Must follow readFillerData, because it replaces two values read there.
            setSituationPresizeValues(ref fillerData);

            RectangularBoltPattern BoltPattern;

            getBoltPattern(ref fillerData, out BoltPattern, false);
            
            // Edge forces and the gusset length are computed once here, before any presizing.
            computeGussetEdgeForce(fillerData, BoltPattern, out m_dVc, out m_dHc, out m_dVb, out m_dHb, out m_dMc, out m_dMb);

            m_bRedoAllChecking = false;
            do
            {
                m_bRedoAllChecking = false;
                status = eJointStatus.eJSOk;

                // Each pass builds a fresh report, and a repeated pass rewrites the output files.
                JointDesignReport pMainReport = new JointDesignReport(new UnitsManager(Joint.Units));

                pMainReport.Name = Prompts.Instance["SingleGusset_ReportTitle"];
                setInputBeamData(pMainReport);
                try
                {
                    AddJointPicture(pMainReport);
                }
                catch (Exception)
                {
                    // Nothing should be done.
                    // If there is not bitmap context then report will contains no pictures.
                }

                for (int i = 0; i < m_sCaseName.Length; i++)
                {
                    if (bShowLoadCaseName == true)
                    {
                        pMainReport.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));
                    }

                    // Condition BoltPattern.nh != 0 is always true in this implementation of gusset plates - it has to be for 2 points at least
                    // Condition bRow != 0 is always true
                    if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
                    {
                        // Calculate bolt diameter
                        status |= presizeBolts(ref fillerData, pMainReport, ref BoltPattern, i);
                        status |= checkBraceAndGusset(fillerData, pMainReport, BoltPattern, i);
                    }
                    else
                    {
                        if (fillerData.nWeldLocationDiagonalGusset != 0)
                        {
                            status |= checkBraceAndGusset(fillerData, pMainReport, BoltPattern, i);
                            status |= presizeWeldAtBrace(ref fillerData, pMainReport, BoltPattern, i);
                        }
                    }

                    if (fillerData.nCreateEndPlatePg9 == 0)
                    {
                        // End plate model 1 (no end plate)
                        if (fillerData.nBGConnectionType == 1) // Move regardless!
                        {
                            // Met: Wet 30
                            status |= presizeWeldOnColumn(ref fillerData, pMainReport, false, i); // Met: Wet 25
                        }
                    }
                    else
                    {
                        // End plate model 2 or 3

                        RectangularBoltPattern BoltPatternOnColumn = new RectangularBoltPattern(m_DesignSystem, 0, 0, 0.0, 2);

                        if (fillerData.nCreateEndPlatePg9 == 2)
                        {
                            // End plate model 2 - Using Bolts
                            double dLeftOffset, dRightOffset;
                            // Starting pattern and offsets. presizeBoltsOnColumn rebuilds them and
                            // returns its final ones by ref for the plate checks.
                            getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPatternOnColumn, false, out dLeftOffset, out dRightOffset);

                            #region Bolt checking

                            status |= presizeBoltsOnColumn(ref fillerData, pMainReport, ref BoltPatternOnColumn, ref dLeftOffset, ref dRightOffset, i);

                            #endregion

                            #region Checking for prying

                            // Met: Wet 17, ?-8.7.3(i)
                            status |= checkPlateOnColumn(fillerData, pMainReport, BoltPatternOnColumn, false, i);

                            if (m_dfP[i] > 0.0 && (!Utils.Equals(m_dfP[i], 0.0)) && (!Utils.Equals(m_dHc[i], 0.0)))
                            {
                                status |= checkAxialLoadOnEndPlate(fillerData, pMainReport, BoltPatternOnColumn, true, i);
                            }

                            #endregion
                        }
                        else
                        {
                            // End plate model 3 - No Bolts, only weld
                            status |= presizeWeldOnColumn(ref fillerData, pMainReport, true, i);

                            // Check shear force of the gusset
                            status |= checkPlateOnColumn(fillerData, pMainReport, new RectangularBoltPattern(m_DesignSystem, 0, 0, 0.0, 2), true, i); // Met: Wet 17
                        }

                        if (fillerData.nBGConnectionType == 1 || fillerData.nBGConnectionType == 3)
                        {
                            // BoltPatternOnColumn is passed by ref but not rebuilt here; for a
                            // bolted plate its rows give the weld length.
                            status |= presizeWeldOnGusset(ref fillerData, pMainReport, ref BoltPatternOnColumn, i);

                            // Met: Wet 17, ?-8.7.3(i)
                            status |= checkPlateOnColumn(fillerData, pMainReport, BoltPatternOnColumn, (fillerData.nCreateEndPlatePg9 == 2 ? false : true), i);
                        }
                    }
                }

                // Report joint capacities into physical member
                Utils.SetParametersConnectionCapacity(Joint, this, pMainReport);

                setConnectionCappacity(pMainReport);

                #region Write report
                pMainReport.SetSupportMathMl(true);

                pMainReport.GenerateShortReport(Joint.GetModuleOutputFileName(this) + ".txt");

                if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                {
                    pMainReport.GenerateDetailedRTFReport(Joint.GetModuleOutputFileName(this) + ".rtf");
                }
                else
                {
                    pMainReport.GenerateDetailedReport(Joint.GetModuleOutputFileName(this) + ".html");
                }
                #endregion
            } while (m_bRedoAllChecking == true);

            return status;
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This perticullar joint module implements situations. Therefore a page for setting different situations is shown.
        ///</summary>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            // Modal dialog for the auto-connection situation parameters; bReadOnly is passed to
            // it.
            SingleGussetParametersDlg dlg = new SingleGussetParametersDlg();
            dlg.setJoint(this, bReadOnly);

            dlg.ShowDialog();
        }

        // interface INodeStressAppModule
        ///<summary>
        /// This method should return a string array of parameter names involved in determining the joint type.
        ///</summary>
        public void GetUsedParameters(ref Array pUsedParams)
        {
            // Names reported to the host; they match the keys read by readFillerData.
            string[] sUsedParams = new string[] 
            {"PlateThickness", "DistBtwBeams", "Chamfer" ,"GussetPlCentered" ,"GDDiameter",
            "GDNoLines","GDNoColumns","DistBoltDiag" ,"IntermedDistLines" ,"DistBoltGusset" ,"EdgeDist",
            "IntermedDistCols","Projection1","Projection3" ,"DiagGussetWeldLocation" ,"BeamGussetWeldTh",
            "DiagGussetWeldTh","WeldLength", "Thickness", "Stiffener", "CreateEndPlatePg9", "ThicknessPg9", 
            "WidthLayoutPg9", "WidthPg9","WidthOffset1Pg9", "WidthOffset2Pg9", "HeightLayoutPg9", "HeightPg9", 
            "HeightOffset1Pg9", "HeightOffset2Pg9", "BoltLayout", "BoltsOnGaugeLine", "Gauge", "EdgeDistance1",
            "EdgeDistance2", "Offset1", "NumberOfBolts_New", "IntermediateDistance", "EdgeDistance3", "EdgeDistance4",
            "Offset2", "BoltsDiameter", "SlottedParts", "SlotDirection", "SlotOffset", "SlotLength", "BGConnectionType"};

            pUsedParams = sUsedParams;
        }

        #endregion

        #endregion
    }
    #endregion
}
