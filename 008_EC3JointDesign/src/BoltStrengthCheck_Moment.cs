/*
 * Checks the bolts and T-stub tension resistances of a moment joint, either an end plate or a
 * flange haunch, and writes every step into a JointDesignReport. Check is the only public entry.
 * It reads bolt data, passes the basic bolt check to a BoltStrengthCheck, verifies tension,
 * punching and combined shear, and then fills the IndividualBoltRows and GroupOfBoltRows records
 * before checking each of them. The fill steps write shared state that the later checks read back:
 * the bColumnEndCase flag, per-row result arrays, and forces and web resistances stored in the
 * StiffenerInspector. Callers set the properties and the StiffenerInspector before calling Check.
 */
using System;
using System.Windows.Forms;
namespace EC3JointDesign
{
	/// <summary>
	/// Bolt strength check for moment joints.
	/// </summary>
	internal class BoltStrengthCheck_Moment
	{
        #region Bolt Strength Check data structures
        /// <summary>
        /// Weld sizes used to shorten geometric distances: each use multiplies a thickness by
        /// 0.8·√2 and subtracts the result. The web weld enters the end-plate m, the flange weld
        /// enters mx and the alpha distances next to the beam flange, and the stiffener weld enters
        /// the stiffened end-plate column lengths.
        /// </summary>
        public struct WeldData
        {
            public double dWebWeldThickness;
            public double dFlangeWeldThickness;
            public double dStiffWeldThickness;
        }
        /// <summary>
        /// Inputs and results for checking groups of adjacent rows in tension. Each entry of
        /// nRowsIndexes is one group, a run of consecutive row numbers. The four effective-length
        /// arrays hold one value per group at the same index. The scalar fields hold the column
        /// geometry (m, e, emin, n, e1) and the end-plate geometry (the _pl fields), computed by
        /// the same methods as for single rows.
        /// </summary>
        public struct GroupOfBoltRowsData
        {
            public bool bSkipCheck;
            /// <summary>
            /// Indexed by row number, with index 0 unused. A row is true when its design tension
            /// from the individual pass is negative, and any group that holds such a row is neither
            /// reported nor checked.
            /// </summary>
            public bool[] bIgnoredBoltRow;
            /// <summary>
            /// Number of groups. For L usable rows the window builder makes 1+2+…+(L−1) groups, so
            /// L = 5 gives 10. The flange-haunch filter then lowers it to the number of groups it
            /// keeps.
            /// </summary>
            public int nArrayDimension;
            /// <summary>
            /// First row number a group may start from: 1 by default, or 2 when the joint has top
            /// stiffeners, so that row 1 never joins a group.
            /// </summary>
            public int nStartIndex;
            /// <summary>
            /// Jagged array of groups. Each inner array lists ascending row numbers, for example
            /// {2, 3, 4}. The group label used in reports and in routing to the stiffener inspector
            /// is built by joining these with dashes.
            /// </summary>
            public int[][] nRowsIndexes;
            public double m;
            public double e;
            public double emin;
            public double n;
            public double e1;
            /// <summary>
            /// Pitch per row number, filled only when the geometry is computed for groups. The
            /// group effective-length formulas read it by row number, and index 0 stays unused.
            /// </summary>
            public double[] p;
            public double m_pl;
            public double e_pl;
            public double emin_pl;
            public double n_pl;
            public double ex_pl;
            public double mx_pl;
            public double w_pl;
            public double emin_b_pl;
            public double n_b_pl;
            /// <summary>
            /// Per group, the sum over its rows of the smaller of the circular and non-circular
            /// contributions. It is passed as Σleff,1 to the T-stub bending check.
            /// </summary>
            public double[] dLeff1;
            /// <summary>
            /// Per group, the sum of the non-circular contributions alone. The column tension
            /// resistance uses the smaller of this and dLeff1 as the effective width.
            /// </summary>
            public double[] dLeff2;
            /// <summary>
            /// End-plate counterparts of the two column arrays. A group that reaches into the
            /// extension rows gets double.MaxValue in both, which the report shows as not
            /// calculated.
            /// </summary>
            public double[] dLeff1_endPlate;
            public double[] dLeff2_endPlate;

        }
        /// <summary>
        /// Inputs and results for rows checked one at a time. The arrays are indexed by row number,
        /// leave index 0 unused, and share the length of dHr. dHr holds each row's lever arm,
        /// dHr_sum the sum of the squared arms, nNht the number of rows that have an arm, and
        /// dFtrEd the resulting design tension per row.
        /// </summary>
        public struct IndividualBoltRowsData
        {
            /// <summary>
            /// Set when every considered row has a negative force. IndividualBoltRowsCheck then
            /// returns kOK without writing anything.
            /// </summary>
            public bool bSkipCheck;
            public double[] dHr;
            public double dHr_sum;
            public int nNht;
            /// <summary>
            /// A negative value marks a row in compression. The individual check skips it, and the
            /// group fill marks it as ignored. The group fill receives this array as its input
            /// forces.
            /// </summary>
            public double[] dFtrEd;
            public double m;
            public double e;
            public double emin;
            public double n;
            public double e1;
            public double[] p;
            public double m_pl;
            public double e_pl;
            public double emin_pl;
            public double n_pl;
            public double ex_pl;
            public double mx_pl;
            public double w_pl;
            public double emin_b_pl;
            public double n_b_pl;
            /// <summary>
            /// Effective lengths for each row on the column side and, in the _endPlate pair, on the
            /// end plate. Index 1 of the end-plate pair uses the extension formulas.
            /// </summary>
            public double[] dLeff1;
            public double[] dLeff2;
            public double[] dLeff1_endPlate;
            public double[] dLeff2_endPlate;

        }
        /// <summary>
        /// Supplied by the caller before Check. A new WeldData has all three thicknesses at zero,
        /// so no weld reduction applies until they are set.
        /// </summary>
        public WeldData Welds;
        /// <summary>
        /// Check passes this field by ref to the fill method, so the parameter and this field are
        /// the same storage. Code that names the field directly sees values written through the
        /// parameter.
        /// </summary>
        public IndividualBoltRowsData IndividualBoltRows;
        /// <summary>
        /// Also filled through a ref argument from Check. It depends on IndividualBoltRows.dFtrEd
        /// being filled first.
        /// </summary>
        public GroupOfBoltRowsData GroupOfBoltRows;

        #endregion
        #region Members
        /// <summary>
        /// Formats report values with units from the UnitsManager given to the constructor.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        private JointDesignReport m_Report;
        private RectangularBoltPattern m_BoltPattern;
        private DesignSystem m_DesignSystem;
        private eBoltThreadCondition m_ThreadCondition;
        private EC3Joints m_EC3Joint;
        private UnitsManager m_UM;
        /// <summary>
        /// Thickness per connected object. Index 0 is used as the end plate in end-plate bending.
        /// Index 2 is used as a backing plate, and a zero value there removes its term in
        /// TStubCheck. TStubCheck reads the first three entries for the grip length.
        /// </summary>
        private double[] m_ConnObjThickness;
        /// <summary>
        /// Same order as the thicknesses. The punching check reads the entry belonging to the
        /// thinnest nonzero object, and the first two entries go to the delegated bolt check.
        /// </summary>
        private double[] m_ConnObjTensileStrength;
        /// <summary>
        /// Index 1 feeds column web tension and column flange bending. Index 0 feeds end-plate and
        /// backing-plate bending. Index 2 feeds the beam web tension resistance.
        /// </summary>
        private double[] m_ConnObjYieldingStrength;
        private bool m_bOutsideTopStiffener;
        /// <summary>
        /// Only indexes 1 and 2 are read. Index 1 is added to the first row spacing to form e1.
        /// Index 2 is compared with cumulative row spacings to count rows above it, and it enters
        /// mx and the alpha distances.
        /// </summary>
        private double[] m_BoltVerticalTopOffset;
        /// <summary>
        /// Index 2, plus half a flange thickness, sets the level from which row lever arms are
        /// measured in ComputeHorizontalDistances and in the shear and tension verification.
        /// </summary>
        private double[] m_BoltVerticalBottomOffset;
        /// <summary>
        /// Index 1 is subtracted from the half-width when locating m, and added to the outer column
        /// spacing when forming e on the column side.
        /// </summary>
        private double[] m_BoltHorizontalLeftOffset;
        private double[] m_BoltHorizontalRightOffset;
        /// <summary>
        /// Added to the grip length in TStubCheck, so a larger clearance lengthens the grip and
        /// makes the prying case less likely.
        /// </summary>
        private double m_dPlateClearance;
        /// <summary>
        /// Stiffener indexes compared against row numbers. They are read on paths taken when the
        /// joint is not MomentEndPlate, where an empty list selects the unstiffened column
        /// formulas. With a top haunch the lookup is mirrored as nv minus the row, or row count
        /// minus the row.
        /// </summary>
        private System.Collections.ArrayList m_StiffenerIndexesOnColumn;
        /// <summary>
        /// End-plate stiffener indexes. ContainsAnInnerStiffener reads them for side 1, using the
        /// same mirroring under a top haunch as the column list.
        /// </summary>
        private System.Collections.ArrayList m_StiffenerIndexesOnEndPlate;
        /// <summary>
        /// Indexed by stiffener index. Column 1 is halved and column 2 is multiplied by 0.8·√2, and
        /// both are subtracted from column 0 to give the distance passed to Utils.getAlpha.
        /// </summary>
        private double[,] m_StiffenerDistancesOnColumn;
        /// <summary>
        /// Index 0 counts rows in the top extension; a nonzero value adds the extension block to
        /// the report. Indexes 1 and 2 are subtracted from nv to leave rows out at the bottom.
        /// Index 2 is subtracted only in the haunch cases.
        /// </summary>
        private int[] m_NumberOfOuterBolts;
        /// <summary>
        /// Divisor for sharing axial force and shear between identical connected objects in every
        /// per-bolt and per-row force.
        /// </summary>
        private int m_nNumberOfIdenticalConnObjs;
        private string m_sBoltStandard;
        private string m_sBoltMaterial;
        private double m_dSecBeamWidth;
        private double m_dSecBeamFlange;
        private double m_dBeamWebThickness;
        private ProfileData m_MainBeamProfData;
        private int m_nNumberOfConnObjs;
        private int m_nSlottedHoles;
        private int m_nSlotDirection;
        /// <summary>
        /// Stays zero until Check fetches it from the bolt standard and material. Every tension and
        /// shear resistance in this class is built from it afterwards.
        /// </summary>
        private double m_dFub;
        /// <summary>
        /// Written by Fill_IndividualBoltRowsData, then again by Fill_GroupOfBoltRowsData, each
        /// from its own e1, m and e. The effective-length methods read whichever value was set
        /// last, so the fill order in Check decides which geometry they see.
        /// </summary>
        private bool bColumnEndCase;
        /// <summary>
        /// Filled in Check together with the nut and head thicknesses. All three enter the grip
        /// length in TStubCheck: the washer in full, the nut and head by half.
        /// </summary>
        private double m_dWaserThicknes;
        private double m_dNutThickness;
        private double m_dBoltHeadThickness;
        /// <summary>
        /// Allocated to the length of dHr by Fill_IndividualBoltRowsData, so this array is null
        /// before Check runs. Only single-row calls to the column tension method write it, which
        /// leaves index 0 unwritten.
        /// </summary>
        private double[] m_dBeffTrWc;
        /// <summary>
        /// Per-row minimum of the two column effective lengths. IndividualBoltRowsCheck fills it
        /// for every row from 1, including rows in compression.
        /// </summary>
        private double[] m_dMinLeff_col;
        private double[] m_dMinLeff_plate;
        /// <summary>
        /// Per-row governing tension resistance. It is written only for rows with positive force;
        /// other entries stay zero.
        /// </summary>
        private double[] m_dFtrRd;
        /// <summary>
        /// Must be assigned before Check. Its Haunch and Stiffeners flags drive branches
        /// throughout. This class reads the stiffener resistances from it and writes row forces and
        /// column web resistances into it.
        /// </summary>
        private StiffenersStrengthCheck m_StiffenerInspector;
        #endregion
        #region Constructor
        /// <summary>
        /// Stores the joint context and the connected-object data, and sets defaults. The defaults
        /// are the bolt standard and material strings, threaded bolts, one identical object, a beam
        /// web thickness of 10, and zero offsets, slots and clearance. The vertical offsets and
        /// outer-bolt counts get three entries each; the horizontal offsets get one more than the
        /// object count.
        /// </summary>
        public BoltStrengthCheck_Moment( EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem,
                                        RectangularBoltPattern pattern,
                                        double[] Thicknesses, double[] TensileStrengths, double[] YieldingStrengths, ProfileData _MainBeamProfData )
		{	
			m_EC3Joint          = _EC3Joint;
			m_Report            = Report;
			m_BoltPattern		= pattern;
			m_UM                = UM;
			m_ConnObjThickness  = Thicknesses;
            m_ConnObjTensileStrength = TensileStrengths;
            m_ConnObjYieldingStrength = YieldingStrengths;
			m_UnitFormattableString = new UnitFormattableString( UM );
            // The object count comes from the thickness array length and sizes the two horizontal
            // offset arrays.
            m_nNumberOfConnObjs = Thicknesses.Length;
            m_nNumberOfIdenticalConnObjs = 1;
            m_BoltVerticalTopOffset = new double[3];
            m_BoltVerticalBottomOffset = new double[3];
            m_BoltHorizontalLeftOffset = new double[m_nNumberOfConnObjs + 1];
            m_BoltHorizontalRightOffset = new double[m_nNumberOfConnObjs + 1];
            m_NumberOfOuterBolts = new int[3];
            m_DesignSystem = _DesignSystem;
            for (int i = 0; i < m_nNumberOfConnObjs; i++) 
            {
                m_BoltVerticalTopOffset[i] = 0.0; 
                m_BoltVerticalBottomOffset[i] = 0.0;
                m_BoltHorizontalLeftOffset[i] = 0.0; 
            }
            // Default lookup keys, kept until the BoltStandard and BoltMaterial properties replace
            // them. Check and the resistance methods pass them to Utils to read strength,
            // thicknesses, areas and head widths.
            m_sBoltStandard = "6914";
            m_sBoltMaterial = "10.9";
            m_ThreadCondition = eBoltThreadCondition.Threaded;
            m_dSecBeamWidth = 0.0;
            m_dSecBeamFlange = 0.0;
            m_nSlottedHoles = 0;
            m_nSlotDirection = 0;
            m_dFub = 0.0;
            // Default beam web thickness used by the beam web tension resistance until
            // BeamWebThickness is set.
            m_dBeamWebThickness = 10;
            m_dPlateClearance = 0.0;
            Welds = new WeldData();
            IndividualBoltRows = new IndividualBoltRowsData();
            GroupOfBoltRows = new GroupOfBoltRowsData();
            m_bOutsideTopStiffener = false;
            m_MainBeamProfData = _MainBeamProfData;
            bColumnEndCase = false;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Divisor in every force share, so a caller using several identical objects spreads axial
        /// force and shear over all of them.
        /// </summary>
        public int NumberOfIdenticalConnObjs
        {
            get { return m_nNumberOfIdenticalConnObjs; }
            set { m_nNumberOfIdenticalConnObjs = value; }
        }
        public int SlottedHoles
        {
            get { return m_nSlottedHoles; }
            set { m_nSlottedHoles = value; }
        }
        public int SlottedDirection
        {
            get { return m_nSlotDirection; }
            set { m_nSlotDirection = value; }
        }
        public string BoltStandard
        {
            get { return m_sBoltStandard; }
            set { m_sBoltStandard = value; }
        }
        public string BoltMaterial
        {
            get { return m_sBoltMaterial; }
            set { m_sBoltMaterial = value; }
        }
        public double[] BoltVerticalTopOffset
        {
            get { return m_BoltVerticalTopOffset; }
            set { m_BoltVerticalTopOffset = value; }
        }
        public double[] BoltVerticalBottomOffset
        {
            get { return m_BoltVerticalBottomOffset; }
            set { m_BoltVerticalBottomOffset = value; }
        }
        /// <summary>
        /// Per-row effective width of the column web in tension, filled during Check and meant to
        /// be read after it returns.
        /// </summary>
        public double[] BeffTrWc
        {
            get { return m_dBeffTrWc; }
            set { m_dBeffTrWc = value; }
        }
        public double[] MinLeff_col
        {
            get { return m_dMinLeff_col; }
            set { m_dMinLeff_col = value; }
        }
        public double[] MinLeff_plate
        {
            get { return m_dMinLeff_plate; }
            set { m_dMinLeff_plate = value; }
        }
        public double[] FtrRd
        {
            get { return m_dFtrRd; }
            set { m_dFtrRd = value; }
        }
        public double[] BoltHorizontalLeftOffset
        {
            get { return m_BoltHorizontalLeftOffset; }
            set { m_BoltHorizontalLeftOffset = value; }
        }
        public double[] BoltHorizontalRightOffset
        {
            get { return m_BoltHorizontalRightOffset; }
            set { m_BoltHorizontalRightOffset = value; }
        }
        public System.Collections.ArrayList StiffenerIndexesOnColumn
        {
            get { return m_StiffenerIndexesOnColumn; }
            set { m_StiffenerIndexesOnColumn = value; }
        }
        public System.Collections.ArrayList StiffenerIndexesOnEndPlate
        {
            get { return m_StiffenerIndexesOnEndPlate; }
            set { m_StiffenerIndexesOnEndPlate = value; }
        }
        public double[,] StiffenerDistancesOnColumn
        {
            get { return m_StiffenerDistancesOnColumn; }
            set { m_StiffenerDistancesOnColumn = value; }
        }
        public double BeamWebThickness
        {
            get { return m_dBeamWebThickness; }
            set { m_dBeamWebThickness = value; }
        }
        public double BeamFlangeThickness
        {
            get { return m_dSecBeamFlange; }
            set { m_dSecBeamFlange = value; }
        }
        public double BeamWidth
        {
            get { return m_dSecBeamWidth; }
            set { m_dSecBeamWidth = value; }
        }
        public eBoltThreadCondition ThreadCondition
        {
            get { return m_ThreadCondition; }
            set { m_ThreadCondition = value; }
        }
        public int[] NumberOfOuterBolts
        {
            get { return m_NumberOfOuterBolts; }
            set { m_NumberOfOuterBolts = value; }
        }
        public double PlateClearance
        {
            get { return m_dPlateClearance; }
            set { m_dPlateClearance = value; }
        }
        /// <summary>
        /// When true, the end-plate extension rows use only the two plain circular and non-circular
        /// terms. The terms based on w and half the plate width are dropped.
        /// </summary>
        public bool OutsideTopStiffener
        {
            get { return m_bOutsideTopStiffener; }
            set { m_bOutsideTopStiffener = value; }
        }
        public StiffenersStrengthCheck StiffenerInspector
        {
            get { return m_StiffenerInspector; }
            set { m_StiffenerInspector = value; }
        }
        #endregion        
        #region Public methods
        /// <summary>
        /// Runs the stages in a fixed order and merges their CheckState results with bitwise OR.
        /// The bolt data must be read first. The individual fill must come before the group fill,
        /// which takes its row forces, and both fills must come before the checks. The fills also
        /// compute the column web resistances stored in StiffenerInspector, which the checks
        /// compare against when deciding on stiffener contributions.
        /// </summary>
        public CheckState Check(double dN, double dV, double dM )
        {
            CheckState eRetVal = CheckState.kOK;
            // -- Get Bolt diameter and Area
            Utils.getBoltNominalUltimateTensileStrength( m_sBoltStandard, m_sBoltMaterial, out m_dFub );
            // The nominal ultimate strength and the washer, nut and head thicknesses are stored in
            // fields here. Later stages read them, so this step has to come before any resistance
            // is computed.
            Utils.getBoltThicknesses( m_sBoltStandard, m_sBoltMaterial, m_BoltPattern.BoltDiameter, out m_dWaserThicknes, out m_dNutThickness, out m_dBoltHeadThickness);
            // -- Call Bolt Strength Check   
            AstSTEELAUTOMATIONLib.eJointStatus eBoltStrength = Call_BoltStrengthCheckOnMain( dN, dV, dM );
            // Only an eJS_NotOK result from the delegated check changes the result. Every later
            // stage still runs and reports whatever this one returns.
            if ( eBoltStrength == AstSTEELAUTOMATIONLib.eJointStatus.eJS_NotOK )
                eRetVal = CheckState.kNotOK;
            // -- Bolt shear and tension check
            eRetVal |= BoltShearAndTensionVerification( dN, dV, dM );
            // -- Fill individual bolt rows data
            Fill_IndividualBoltRowsData( dN, dM, ref IndividualBoltRows );
            // -- Fill group of bolt rows data
            Fill_GroupOfBoltRowsData( dN, dM, IndividualBoltRows.dFtrEd, ref GroupOfBoltRows );
            // -- Perform individual bolt rows check
            eRetVal |= IndividualBoltRowsCheck( dN, dM );
            // -- Perform group of bolt rows check
            eRetVal |= GroupOfBoltRowsCheck( dN, dM, IndividualBoltRows.dFtrEd );
            // --
            return eRetVal;
        }
        #endregion
        #region Private properties
        /// <summary>
        /// Shared formatter for every report line that prints values with units.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        #endregion
        #region Report methods
        /// <summary>
        /// Thin wrappers that send sections, paragraphs, bold paragraphs and subsections to the
        /// report given to the constructor.
        /// </summary>
        private void AddReportSection( string Line )
        {
            m_Report.AddSection( Line );
        }
        private void AddReportLine( string Line )
        {
            m_Report.AddParagraph( Line );
        }
        private void AddReportLineBold( string Line )
        {
            m_Report.AddParagraphBold( Line );
        }
        private void AddReportSubSection( string Line )
        {
            m_Report.AddSubSection( Line );
        }
        #endregion
        #region Calculations
        /// <summary>
        /// Delegates the standard bolt checks to a BoltStrengthCheck built with only the first two
        /// connected objects. It copies the offsets, thread condition, bolt keys and slot settings,
        /// writes into the same report, and maps a kOK result to eJS_OK and anything else to
        /// eJS_NotOK.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus Call_BoltStrengthCheckOnMain( double dN, double dV, double dM )
        {
            AstSTEELAUTOMATIONLib.eJointStatus eRetVal;

            double[] Thicknesses = new double[2];
            double[] TensileStrengths = new double[2];
            Thicknesses[0] = m_ConnObjThickness[0];
            Thicknesses[1] = m_ConnObjThickness[1];
            TensileStrengths[0] = m_ConnObjTensileStrength[0];
            TensileStrengths[1] = m_ConnObjTensileStrength[1];
            // Initialize BoltStrengthCheck
            BoltStrengthCheck boltCheck = new BoltStrengthCheck( m_EC3Joint, m_UM, m_Report, m_DesignSystem, m_BoltPattern, Thicknesses, TensileStrengths);
            boltCheck.BoltVerticalTopOffset[0] = 0.0;
            boltCheck.BoltVerticalTopOffset[1] = m_BoltVerticalTopOffset[1];
            boltCheck.BoltVerticalBottomOffset[0] = 0.0;
            boltCheck.BoltVerticalBottomOffset[1] = m_BoltVerticalBottomOffset[1];
            // bottom Stiffener dimension is ignored on the bolts above plate offset
            if (m_EC3Joint == EC3Joints.MomentEndPlate)
            {
                boltCheck.BoltVerticalBottomOffset[2] = m_BoltVerticalBottomOffset[2];
            }
            else if (m_EC3Joint == EC3Joints.FlangeHaunch)
            {
                // For a flange haunch with a bottom haunch, the haunch height is subtracted from
                // the bottom offset. For example, an offset of 300 with a haunch height of 200
                // passes 100 to the delegated check.
                if (StiffenerInspector.Haunch.bBottomHaunch)
                {
                    boltCheck.BoltVerticalBottomOffset[2] = m_BoltVerticalBottomOffset[2] - StiffenerInspector.Haunch.dBottomHaunchHeight;
                }
                else
                {
                    boltCheck.BoltVerticalBottomOffset[2] = m_BoltVerticalBottomOffset[2];
                }
            }
            boltCheck.BoltHorizontalLeftOffset[0] = 0.0;
            boltCheck.BoltHorizontalLeftOffset[1] = m_BoltHorizontalLeftOffset[1];
            boltCheck.BoltHorizontalRightOffset[0] = 0.0;
            boltCheck.BoltHorizontalRightOffset[1] = m_BoltHorizontalRightOffset[1];
            boltCheck.ThreadCondition = m_ThreadCondition;
            boltCheck.BoltStandard = m_sBoltStandard;
            boltCheck.BoltMaterial = m_sBoltMaterial;
            // Set to one here, whatever NumberOfIdenticalConnObjs holds on this object.
            boltCheck.NumberOfIdenticalConnObjs = 1;
            boltCheck.SlottedHoles = m_nSlottedHoles;
            boltCheck.SlottedDirection = m_nSlotDirection;
            boltCheck.BoltCheckingOnMain = true;
            boltCheck.ColumnSituation = true;
            boltCheck.SecBeamFlange = m_dSecBeamFlange;
            // The first argument is zero and is followed by the axial force and the shear. The
            // moment is not passed to the delegated check.
            if (boltCheck.Check(0, dN, dV) == CheckState.kOK)
            {
                eRetVal = AstSTEELAUTOMATIONLib.eJointStatus.eJS_OK;
            }
            else
            {
                eRetVal = AstSTEELAUTOMATIONLib.eJointStatus.eJS_NotOK;
            }
            return eRetVal;
        }
        /// <summary>
        /// Checks the most loaded bolt in tension, then punching through the thinnest connected
        /// object, then the combined shear and tension interaction, adding each inequality to the
        /// report. The top-row lever arm and the sum of squared arms come from the same row scan as
        /// ComputeHorizontalDistances. Here the row count is multiplied by nh to give a bolt count.
        /// </summary>
        private CheckState BoltShearAndTensionVerification(double dN, double dV, double dM)
        {
            // Set eRetVal to Unity Check OK
            CheckState eRetVal = CheckState.kOK;
            // --  
            double dGammaMb = 1.25;
            Utils.getPartialSafetyFactors( "gammaMb", out dGammaMb );
            // --
            int vC = m_BoltPattern.IntermedDistCols.Length - 1;
            // vC and vR are one less than the column and row spacing array lengths. Their product
            // shares the shear evenly in the interaction check.
            int vR = m_BoltPattern.IntermedDistRows.Length - 1;
            // --
            double dAs = 0;
            double diCFactor = 0.9;
            Utils.getBoltTensileStressArea(m_sBoltStandard, m_BoltPattern.BoltDiameter, out dAs);
            // Tension resistance per bolt: 0.9 · fub · As / γMb. For example, fub 1000, As 245 and
            // γMb 1.25 give 0.9·1000·245/1.25 = 176400.
            double dVrd1 = diCFactor * m_dFub * (dAs) / (dGammaMb);
            double dH1 = 0.0;
            double dHiSquare = 0.0;
            int nNhti = 0;
            double dMinHorDist = 0.0;
            double dHorDist = 0;
            // Same case split as ComputeHorizontalDistances. The plain scan covers end plates,
            // joints without a haunch, and haunches whose side matches the sign of the moment. Any
            // other haunched case goes to the second scan, which uses a haunch flange or the beam
            // flange for the reference level and a row limit.
            if (m_EC3Joint == EC3Joints.MomentEndPlate || (!StiffenerInspector.Haunch.bTopHaunch && !StiffenerInspector.Haunch.bBottomHaunch) || (m_EC3Joint == EC3Joints.FlangeHaunch && dM < 0.0 && StiffenerInspector.Haunch.bBottomHaunch)
                || (m_EC3Joint == EC3Joints.FlangeHaunch && dM > 0.0 && StiffenerInspector.Haunch.bTopHaunch))
            {
                // Lever arms are measured from the bottom offset plus half the beam flange. For
                // example, offset 40 and flange 20 give a reference of 50.
                dMinHorDist = BoltVerticalBottomOffset[2] + (m_dSecBeamFlange / 2.0);
                // Walks from the bottom spacing upward and never adds index 0. With bottom
                // spacings 100, 100, 100 and a reference of 50, rows 3, 2 and 1 get arms 50, 150
                // and 250. That makes Σh² = 87500, with h1 = 250 taken only from row 1.
                for (int i = m_BoltPattern.IntermedDistRows.Length - 1; i > 0; i--)
                {
                    dHorDist += m_BoltPattern.IntermedDistRows[i];
                    if (dHorDist >= dMinHorDist)
                    {
                        double dHi = dHorDist - dMinHorDist;
                        nNhti++;
                        dHiSquare += dHi * dHi;
                        if (i == 1)
                        {
                            dH1 = dHi;
                        }
                    }
                }
                // Converts the row count into a bolt count. For example, three rows with nh = 2
                // give 6 bolts sharing the axial force.
                nNhti = nNhti * m_BoltPattern.nh;
            }
            else
            {
                if (StiffenerInspector.Haunch.bBottomHaunch)
                {
                    dMinHorDist = BoltVerticalBottomOffset[2];
                    if (dM > 0)
                    {
                        dMinHorDist = dMinHorDist + (StiffenerInspector.Haunch.dBottomHaunchFlange / 2.0);
                    }
                    else
                    {
                        dMinHorDist = dMinHorDist + ( m_dSecBeamFlange / 2.0);
                    }
                }
                else 
                {
                    dMinHorDist = BoltVerticalBottomOffset[2];
                    if (dM > 0)
                    {
                        dMinHorDist = dMinHorDist + (StiffenerInspector.Haunch.dTopHaunchFlange / 2.0);
                    }
                    else
                    {
                        dMinHorDist = dMinHorDist + (m_dSecBeamFlange / 2.0);
                    }
                }
                // Rows with an index above this limit are skipped. For example, a spacing array of
                // length 6 with one outer row in each of indexes 1 and 2 of NumberOfOuterBolts
                // gives a limit of 3.
                int nMinIndex = m_BoltPattern.IntermedDistRows.Length - 1 -
                    NumberOfOuterBolts[1] - NumberOfOuterBolts[2];
                for (int i = m_BoltPattern.IntermedDistRows.Length - 1; i > 0; i--)
                {
                    dHorDist += m_BoltPattern.IntermedDistRows[i];
                    if (dHorDist >= dMinHorDist && i <= nMinIndex)
                    {
                        double dHi = dHorDist - dMinHorDist;
                        nNhti++;
                        dHiSquare += dHi * dHi;
                        if (i == 1)
                        {
                            dH1 = dHi;
                        }
                    }
                }
                nNhti = nNhti * m_BoltPattern.nh;
            }
            // The moment enters as a magnitude. Its sign has already chosen the scan, so both
            // tension formulas use |M|.
            dM = Math.Abs(dM);
            // Moment share of the top bolt: 1000·M·h1/(nh·Σh²). With the example above, M = 100
            // and nh = 2 give 1000·100·250/(2·87500) ≈ 142.9. An axial force of 60 over one object
            // and 6 bolts gives dN2 = 10.
            double dN1 = 1000.0 * dM * dH1 / (m_BoltPattern.nh * dHiSquare);
            double dN2 = Math.Abs(dN) / (m_nNumberOfIdenticalConnObjs * nNhti);
            // --
			double dActual = 0.0;
            // Positive axial force adds to the moment share and non-positive force subtracts from
            // it. In both branches a total below 1e-6 returns kOK at once, so no tension, punching
            // or interaction check is reported.
            if (dN > 0.0)
			{
                // -- Total force ( tension )
                dActual = dN1 + dN2;

                if (dActual < 0.000001)
                {
                    return eRetVal;
                }

                AddReportSection(Prompts.Instance["JCheckBolts_TensionVerification"]);
                AddReportLine(Prompts.Instance["JCheckBolts_TensionVerification_Formula"]);
                AddReportLine(Prompts.Instance["JCheckBolts_TensionVerification_MomentPos"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBolts_TensionVerification_MomentPos_Vals"], 
                    Math.Abs(dM), dH1, m_BoltPattern.nh, dHiSquare, Math.Abs(dN), m_nNumberOfIdenticalConnObjs, 
                    nNhti, diCFactor, m_dFub, dAs, dGammaMb));	
                // --
                eRetVal |= m_Report.Inequality("Inequality_Force", dActual, dVrd1);
            }
            else
            {
                // -- Total force ( compression )
                dActual = dN1 - dN2;

                if (dActual < 0.000001)
                {
                    return eRetVal;
                }

                AddReportSection(Prompts.Instance["JCheckBolts_TensionVerification"]);
                AddReportLine(Prompts.Instance["JCheckBolts_TensionVerification_Formula"]);
                AddReportLine(Prompts.Instance["JCheckBolts_TensionVerification_MomentNeg"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBolts_TensionVerification_MomentNeg_Vals"], 
                    Math.Abs(dM), dH1, m_BoltPattern.nh, dHiSquare, Math.Abs(dN), m_nNumberOfIdenticalConnObjs, 
                    nNhti, diCFactor, m_dFub, dAs, dGammaMb));
                eRetVal |= m_Report.Inequality("Inequality_Force", dActual, dVrd1);
            }

            // -- Print Report and process condition 
            AddReportSection(Prompts.Instance["JCheckBolts_PunchingVerification"]);
            double dNutHeadWidth = Utils.getNutHeadWidth(m_sBoltStandard, m_sBoltMaterial, m_BoltPattern.BoltDiameter);
            double dBoltHeadWidth = Utils.getBoltHeadWidth(m_sBoltStandard, m_sBoltMaterial, m_BoltPattern.BoltDiameter);
            double min_HW_NW = Math.Min(dNutHeadWidth, dBoltHeadWidth);

            // Index 0 is the first candidate even when its thickness is zero. A later entry
            // replaces it only when it is both thinner and nonzero.
            double minThickness = m_ConnObjThickness[0];
            int indexMinThick = 0;
            // --
            for (int i = 1; i < m_ConnObjThickness.Length; i++)
            {
                if (minThickness > m_ConnObjThickness[i] && Math.Abs(m_ConnObjThickness[i]) > 0.000001)
                {
                    indexMinThick = i;
                    minThickness = m_ConnObjThickness[i];
                }
            }

            // Punching resistance combines the smaller of nut and bolt head width, the chosen
            // thickness and that object's tensile strength, divided by γMb. It is then compared
            // with the same bolt force used in the tension check.
            double dPunchingRd = 1.88495562 * min_HW_NW * minThickness * m_ConnObjTensileStrength[indexMinThick] / dGammaMb;
            // --
            AddReportLine(Prompts.Instance["JCheckBolts_PunchingVerification_Formula"]);
            AddReportLine(Prompts.Instance["JCheckBolts_PunchingVerification_Formula_Extended"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBolts_PunchingVerification_Formula_Extended_Vals"], 
                dActual, Math.PI, min_HW_NW, minThickness,  m_ConnObjTensileStrength[indexMinThick], dGammaMb ));

            eRetVal |= m_Report.Inequality("Inequality_Force", dActual, dPunchingRd);
            // -- Print Report and process condition ( m_ConnObjThickness[i] != 0.0 goes for plates)
            AddReportSection(Prompts.Instance["JCheckBolts_ShearTensionVerification"]);
            //  --
            double dVx = dV / (vC * vR * NumberOfIdenticalConnObjs);
            // Shear per bolt is V/(vC·vR·identical objects); for example, 120 over 2·3·1 gives 20.
            // αv comes from getAlphaV.
            double dAlphaV = getAlphaV();
            //
            double dAs2 = 0.0;
            // Threaded bolts use the tensile stress area from the standard. Unthreaded bolts use
            // the full shank area πd²/4, which is 314.16 for d = 20.
            if (m_ThreadCondition == eBoltThreadCondition.Threaded)
            {
                Utils.getBoltTensileStressArea(m_sBoltStandard, m_BoltPattern.BoltDiameter, out dAs2);
            }
            else
            {
                // -- combined tensile-shear resistance is calculated using the same algorithms as if shank area was used.
                dAs2 = Math.PI * Math.Pow(m_BoltPattern.BoltDiameter, 2.0) / 4.0;
            }

            // 'fp' is defined as earlier coefficents.
			int fp = 1;  
            // Shear resistance per bolt: αv · fub · A / γMb, with fp fixed at 1.
            double dVrd2 = fp * dAlphaV * m_dFub * (dAs2) / dGammaMb;
            // --
            AddReportLine(Prompts.Instance["JCheckBolts_ShearTensionVerification_Formula"] );
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBolts_ShearTensionVerification_Formula_Vals"], dVx, dVrd2, dActual, dVrd1 ));
            // Combined interaction: shear over shear resistance plus tension over 1.4 times
            // tension resistance must not exceed 1. For example, 40/98 + 150/(1.4·176.4) ≈ 0.41 +
            // 0.61 = 1.02 fails.
            eRetVal |= m_Report.Inequality( "Inequality", dVx / dVrd2 + dActual/( 1.4 * dVrd1),  1);
 
            return eRetVal;
        }
        /// <summary>
        /// Turns lever arms into a design tension per row and marks rows in compression. It then
        /// computes column and end-plate geometry and effective lengths for
        /// IndividualBoltRowsCheck. Along the way it copies row forces into StiffenerInspector and
        /// computes column web resistances for the rows next to stiffeners, with bOnlyComputeVals
        /// set, so the later check can decide whether stiffener shares apply.
        /// </summary>
        private void Fill_IndividualBoltRowsData(double dN, double dM, ref IndividualBoltRowsData BoltRowsData)
        {
            double dGammaMO = 1.0;
            Utils.getPartialSafetyFactors("gammaM0", out dGammaMO);
            BoltRowsData.bSkipCheck = false;
            // --
            int nNumberCalcRow = m_BoltPattern.nh - NumberOfOuterBolts[1] + 1;
            // With NumberOfOuterBolts[1] bottom rows removed, the row array keeps index 0 plus one
            // slot per remaining row.
            if (nNumberCalcRow > 0)
            {
                BoltRowsData.dHr = new double[nNumberCalcRow];
            }
            else
            {
                BoltRowsData.dHr = new double[0];
            }
            BoltRowsData.dHr_sum = 0.0;
            BoltRowsData.nNht = 0;
            // Returns the lever arms, their sum of squares and the count of rows with an arm.
            // Every per-row array below is sized to this dHr.
            ComputeHorizontalDistances(dM, out BoltRowsData.dHr, out BoltRowsData.dHr_sum, out BoltRowsData.nNht);
            BoltRowsData.dFtrEd = new double[BoltRowsData.dHr.Length];
            m_dBeffTrWc = new double[BoltRowsData.dHr.Length];
            m_dMinLeff_col = new double[BoltRowsData.dHr.Length];
            m_dMinLeff_plate = new double[BoltRowsData.dHr.Length];
            m_dFtrRd = new double[BoltRowsData.dHr.Length];
            // computing bolt force for i-th row
            int nNumberOfIgnoredRows = 0;
            int nNumberOfConsideredRows = 0;
            // --
            for (int i = 1; i < BoltRowsData.dHr.Length; i++)
            {
                // Row force is the moment shared in proportion to the row's arm over Σh², plus or
                // minus an equal share of the axial force. With arms 250, 150 and 50 (Σh² =
                // 87500), M = 100 and N = 30 over 3 rows, row 1 gets 285.7 + 10 and row 3 gets
                // 57.1 + 10.
                double dN1 = 1000.0 * Math.Abs(dM) * BoltRowsData.dHr[i] / BoltRowsData.dHr_sum;
                double dN2 = Math.Abs(dN) / (m_nNumberOfIdenticalConnObjs * BoltRowsData.nNht);
                if (dN > 0)
                {
                    BoltRowsData.dFtrEd[i] = dN1 + dN2;
                }
                else
                {
                    BoltRowsData.dFtrEd[i] = dN1 - dN2;
                }
                // Every row from 1 counts as considered. Those with negative force also count as
                // ignored, and the two counts decide whether any check remains.
                nNumberOfConsideredRows++;
                // the bolt is inactive
                if (BoltRowsData.dFtrEd[i] < 0.0)
                {
                    nNumberOfIgnoredRows++;
                }
                // copy Ft1ed and Ft2ed in stiffener strength inspector
                if (i == 1 && BoltRowsData.dFtrEd[1] > 0.0)
                {
                    // The forces of rows 1 and 2 are copied only when positive. A row in
                    // compression leaves the inspector's previous value unchanged.
                    StiffenerInspector.Ft1Ed = BoltRowsData.dFtrEd[i];
                }
                else if (i == 2 && BoltRowsData.dFtrEd[2] > 0.0)
                {
                    StiffenerInspector.Ft2Ed = BoltRowsData.dFtrEd[i];
                }

                // copy Fti1ed and Fti2ed in stiffener strength inspector
                if (BoltRowsData.dFtrEd[i] > 0.0 && StiffenerInspector.Stiffeners.bMorrisStiffeners 
                    && StiffenerInspector.Stiffeners.bTensionMorrisStiffener)
                {
                    // Only for a tension Morris stiffener: the row at its index feeds Fti1Ed and
                    // the next row feeds Fti2Ed. The intermediate stiffener fills its _interm pair
                    // the same way just below.
                    if (i == StiffenerInspector.Stiffeners.nMorrisStiffIndex)
                    {
                        StiffenerInspector.Fti1Ed = BoltRowsData.dFtrEd[i];
                    }
                    else if (i == StiffenerInspector.Stiffeners.nMorrisStiffIndex + 1)
                    {
                        StiffenerInspector.Fti2Ed = BoltRowsData.dFtrEd[i];
                    } 
                }
                // copy Fti1ed and Fti2ed in interm stiffener strength inspector
                if (BoltRowsData.dFtrEd[i] > 0.0 && StiffenerInspector.Stiffeners.bIntermStiffener)
                {
                    if (i == StiffenerInspector.Stiffeners.nIntermStiffIndex)
                    {
                        StiffenerInspector.Fti1Ed_interm = BoltRowsData.dFtrEd[i];
                    }
                    else if (i == StiffenerInspector.Stiffeners.nIntermStiffIndex + 1)
                    {
                        StiffenerInspector.Fti2Ed_interm = BoltRowsData.dFtrEd[i];
                    }
                }
            }
            // When every row is in compression, the check is flagged to skip. The method returns
            // before computing any geometry or effective lengths.
            if (nNumberOfIgnoredRows == nNumberOfConsideredRows)
            {
                BoltRowsData.bSkipCheck = true;
                return;
            }
            // computing geometrical parameters
            ComputeGeometricalParameters4Column(true, out BoltRowsData.m, out BoltRowsData.e,
                out BoltRowsData.emin, out BoltRowsData.n, out BoltRowsData.e1,
                out BoltRowsData.p);
            // The individual flag leaves p as zeros. The end-plate call returns both the extension
            // values (mx, ex, w) and the between-rows values (emin_b, n_b).
            ComputeGeometricalParameters4EndPlate(out BoltRowsData.m_pl, out BoltRowsData.e_pl,
                out BoltRowsData.emin_pl, out BoltRowsData.n_pl, out BoltRowsData.ex_pl,
                out BoltRowsData.mx_pl, out BoltRowsData.w_pl, out BoltRowsData.emin_b_pl,
                out BoltRowsData.n_b_pl);
            // The column end case holds when e1 does not exceed 2m + 0.625e, with 1e-4 tolerance
            // on equality. For m 30 and e 40 the limit is 85: e1 = 70 sets the flag and e1 = 90
            // clears it.
            if (BoltRowsData.e1 < (2 * BoltRowsData.m + 0.625 * BoltRowsData.e) || Math.Abs(BoltRowsData.e1 - 2 * BoltRowsData.m - 0.625 * BoltRowsData.e) < 0.0001 )
            {
                bColumnEndCase = true;
            }
            else
            {
                bColumnEndCase = false;
            }
            // These arrays land in the same storage as BoltRowsData, because Check passes this
            // field by ref. The effective-length calls below assign new arrays through out.
            IndividualBoltRows.dLeff1 = new double[BoltRowsData.dHr.Length];
            IndividualBoltRows.dLeff2 = new double[BoltRowsData.dHr.Length];
            IndividualBoltRows.dLeff1_endPlate = new double[BoltRowsData.dHr.Length];
            IndividualBoltRows.dLeff2_endPlate = new double[BoltRowsData.dHr.Length];

            // -- new algorithms          
            if ((m_EC3Joint == EC3Joints.MomentEndPlate && !StiffenerInspector.Stiffeners.bTopStiffeners && !StiffenerInspector.Stiffeners.bBottomStiffeners) ||
                (m_EC3Joint == EC3Joints.FlangeHaunch && StiffenerIndexesOnColumn.Count == 0))
            {
                // Unstiffened column formulas apply to an end plate with neither top nor bottom
                // stiffeners, or to a flange haunch whose column stiffener list is empty. Every
                // other case uses the stiffened formulas.
                ComputeEffectiveLengths_Unstiffened(BoltRowsData.m, BoltRowsData.e, BoltRowsData.e1, BoltRowsData.dHr.Length, out BoltRowsData.dLeff1, out BoltRowsData.dLeff2);
            }
            else
            {
                ComputeEffectiveLengths_Stiffened(BoltRowsData.m, BoltRowsData.e, BoltRowsData.e1, BoltRowsData.dHr.Length, out BoltRowsData.dLeff1, out BoltRowsData.dLeff2);
            }
            // End-plate lengths are computed for every case, whether or not the column is
            // stiffened.
            ComputeEffectiveLengths_EndPlate(BoltRowsData.m_pl, BoltRowsData.mx_pl, BoltRowsData.e_pl, BoltRowsData.ex_pl, BoltRowsData.w_pl, BoltRowsData.dHr.Length, out BoltRowsData.dLeff1_endPlate, out BoltRowsData.dLeff2_endPlate);
            // -- device minimum parameters   
            if (1 < BoltRowsData.dFtrEd.Length && BoltRowsData.dFtrEd[1] > 0.0)
            {
                // Stores the column web resistances of rows 1 and 2 in the inspector before the
                // check pass. The length tests keep the index within short row arrays.
                ComputeDesignTensionResistance_ColumnTension(1, dGammaMO, BoltRowsData.dLeff1, BoltRowsData.dLeff2, "1", true);
            }
            if (2 < BoltRowsData.dFtrEd.Length && BoltRowsData.dFtrEd[2] > 0.0)
            {
                ComputeDesignTensionResistance_ColumnTension(2, dGammaMO, BoltRowsData.dLeff1, BoltRowsData.dLeff2, "2", true);
            }
            // --
            if (StiffenerInspector.Stiffeners.bMorrisStiffeners && StiffenerInspector.Stiffeners.bTensionMorrisStiffener 
                && StiffenerInspector.Stiffeners.nMorrisStiffIndex > 1)
            {
                // --
                if (StiffenerInspector.Stiffeners.nMorrisStiffIndex != 2 && 
                    StiffenerInspector.Stiffeners.nMorrisStiffIndex < BoltRowsData.dFtrEd.Length &&
                    BoltRowsData.dFtrEd[StiffenerInspector.Stiffeners.nMorrisStiffIndex] > 0.0)
                {
                    // Runs only when a tension Morris stiffener's index exceeds 1. Index 2 is left
                    // out of this first call because row 2 was already computed above. The row
                    // after the stiffener index is always tried, within the array length.
                    ComputeDesignTensionResistance_ColumnTension(StiffenerInspector.Stiffeners.nMorrisStiffIndex, dGammaMO, 
                        BoltRowsData.dLeff1, BoltRowsData.dLeff2, StiffenerInspector.Stiffeners.nMorrisStiffIndex.ToString(), true);
                }
                if (StiffenerInspector.Stiffeners.nMorrisStiffIndex + 1 < BoltRowsData.dFtrEd.Length &&
                    BoltRowsData.dFtrEd[StiffenerInspector.Stiffeners.nMorrisStiffIndex + 1] > 0.0)
                {
                    ComputeDesignTensionResistance_ColumnTension(StiffenerInspector.Stiffeners.nMorrisStiffIndex + 1, dGammaMO,
                        BoltRowsData.dLeff1, BoltRowsData.dLeff2, ( StiffenerInspector.Stiffeners.nMorrisStiffIndex + 1 ).ToString(), true);
                }
            }
            // -- interm stiffeners
            if (StiffenerInspector.Stiffeners.bIntermStiffener && StiffenerInspector.Stiffeners.nIntermStiffIndex > 1)
            {
                // --
                if (StiffenerInspector.Stiffeners.nIntermStiffIndex != 2 &&
                    StiffenerInspector.Stiffeners.nIntermStiffIndex < BoltRowsData.dFtrEd.Length &&
                    BoltRowsData.dFtrEd[StiffenerInspector.Stiffeners.nIntermStiffIndex] > 0.0)
                {
                    // Same scheme for the intermediate stiffener. It fills Fti1WcRd_interm and
                    // Fti2WcRd_interm in the inspector for the rows at and after its index.
                    ComputeDesignTensionResistance_ColumnTension(StiffenerInspector.Stiffeners.nIntermStiffIndex, dGammaMO,
                        BoltRowsData.dLeff1, BoltRowsData.dLeff2, StiffenerInspector.Stiffeners.nIntermStiffIndex.ToString(), true);
                }
                // --
                if (StiffenerInspector.Stiffeners.nIntermStiffIndex + 1 < BoltRowsData.dFtrEd.Length &&
                    BoltRowsData.dFtrEd[StiffenerInspector.Stiffeners.nIntermStiffIndex + 1] > 0.0)
                {
                    ComputeDesignTensionResistance_ColumnTension(StiffenerInspector.Stiffeners.nIntermStiffIndex + 1, dGammaMO,
                        BoltRowsData.dLeff1, BoltRowsData.dLeff2, (StiffenerInspector.Stiffeners.nIntermStiffIndex + 1).ToString(), true);
                }
            }
        }
        /// <summary>
        /// Reports the geometry, then, for each row with positive force, computes four resistances:
        /// column web tension, column flange bending, end-plate bending and beam web tension. A
        /// second pass checks each row force against their minimum and stores that minimum in
        /// FtrRd. Row 1 gets double.MaxValue for beam web tension, so it never governs the minimum.
        /// </summary>
        private CheckState IndividualBoltRowsCheck(double dN, double dM)
        {
            CheckState eRetVal = CheckState.kOK; // Set eRetVal to Unity Check OK
            double dGammaMO = 1.0;
            Utils.getPartialSafetyFactors("gammaM0", out dGammaMO);
            double[] dTensionsColumn = new double[IndividualBoltRows.dHr.Length];
            double[] dTensionsColumnBending = new double[IndividualBoltRows.dHr.Length];
            double[] dTensionsEndPlateBending = new double[IndividualBoltRows.dHr.Length];
            double[] dTensionsBeam = new double[IndividualBoltRows.dHr.Length];
            // Skipped rows leave the result at kOK, and no section is added to the report.
            if (IndividualBoltRows.bSkipCheck)
            {
                return eRetVal;
            }
            // --
            AddReportSection( Prompts.Instance["JCheck_IndividualTensionResistance"] );
            AddReportLine( Prompts.Instance["JCheck_IndividualTensionResistance_GeneralFormula"] );
            if (dN > 0)
            {
                AddReportLine( Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos_General"] );
            }
            else
            {
                AddReportLine( Prompts.Instance["JCheckIndividualTensionResistance_FormulaNeg_General"] );
            }
            // --
            if ((m_EC3Joint == EC3Joints.MomentEndPlate && !StiffenerInspector.Stiffeners.bTopStiffeners && 
                !StiffenerInspector.Stiffeners.bBottomStiffeners) ||
                (m_EC3Joint == EC3Joints.FlangeHaunch && StiffenerIndexesOnColumn.Count == 0))
            {
                AddReportSubSection( Prompts.Instance["JCheck_GeomParam"] );
            }
            else
            {
                AddReportSubSection( Prompts.Instance["JCheck_GeomParam_Stiff"] );
            }
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_m"], IndividualBoltRows.m ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_e"], IndividualBoltRows.e ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_emin"], IndividualBoltRows.emin ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_n"], IndividualBoltRows.n ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_e1"], IndividualBoltRows.e1 ) );
            AddReportSubSection( Prompts.Instance["JCheck_GeomParam_EndPlate"] );
            // The extension block appears only when there are top outer rows. The between-rows
            // values are always reported.
            if (NumberOfOuterBolts[0] != 0)
            {
                AddReportLine(Prompts.Instance["JCheck_ExtensionAbove"]);
                AddReportLine(GenericString.Format( Prompts.Instance["JCheck_m"], IndividualBoltRows.m_pl));
                AddReportLine(GenericString.Format( Prompts.Instance["JCheck_e"], IndividualBoltRows.e_pl));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_emin"], IndividualBoltRows.emin_pl));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_n"], IndividualBoltRows.n_pl));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ex"], IndividualBoltRows.ex_pl));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_mx"], IndividualBoltRows.mx_pl));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_w"], IndividualBoltRows.w_pl));
            }
            AddReportLine( Prompts.Instance["JCheck_Between"] );
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_m"], IndividualBoltRows.m_pl));
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_e"], IndividualBoltRows.e_pl));
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_emin"], IndividualBoltRows.emin_b_pl));
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_n"], IndividualBoltRows.n_b_pl));
            // -- skip bolt row 0
            for (int i = 1; i < IndividualBoltRows.dHr.Length; i++)
            {
                // avoid ignored bolt row
                if (IndividualBoltRows.dFtrEd[i] > 0.0)
                {
                    // --
                    AddReportLine("");
                    AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_BoltRow_n"], i.ToString()));
                    // --
                    if ((m_EC3Joint == EC3Joints.MomentEndPlate && !StiffenerInspector.Stiffeners.bTopStiffeners && !StiffenerInspector.Stiffeners.bBottomStiffeners) ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch && StiffenerIndexesOnColumn.Count == 0))  
                    {
                        AddReportLine(Prompts.Instance["JCheck_EffLen"]);
                    }
                    else
                    {
                        AddReportLine(Prompts.Instance["JCheck_EffLen_Stiff"]);
                    }
                    // -- column data
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_EffLenLeff1_Formula"], IndividualBoltRows.dLeff1[i]));
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_EffLenLeff2_Formula"], IndividualBoltRows.dLeff2[i]));
                    // -- end plate data
                    AddReportLine(Prompts.Instance["JCheck_EffLen_EndPlate"]);
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_EffLenLeff1_Formula"], IndividualBoltRows.dLeff1_endPlate[i]));
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_EffLenLeff2_Formula"], IndividualBoltRows.dLeff2_endPlate[i]));
                    // -- computing tension resistance for column
                    dTensionsColumn[i] = ComputeDesignTensionResistance_ColumnTension(i, dGammaMO, IndividualBoltRows.dLeff1, IndividualBoltRows.dLeff2, i.ToString(), false);
                    // Column tension just above runs with bOnlyComputeVals false, so it adds any
                    // stiffener shares and writes its own report lines. The bending resistances
                    // come from TStubCheck on the column flange and on the end plate.
                    dTensionsColumnBending[i] = ComputeDesignTensionResistance_ColumnBending(IndividualBoltRows.m, IndividualBoltRows.n, i, IndividualBoltRows.dLeff1, i.ToString());
                    dTensionsEndPlateBending[i] = ComputeDesignTensionResistance_EndPlateBending(IndividualBoltRows.m_pl, IndividualBoltRows.n_pl, i, IndividualBoltRows.dLeff1_endPlate, i.ToString());
                    // Beam web tension is computed from row 2 down. Row 1's double.MaxValue keeps
                    // it out of the minimum.
                    if (i != 1)
                    {
                        dTensionsBeam[i] = ComputeDesignTensionResistance_BeamTension(i, dGammaMO, IndividualBoltRows.dLeff1_endPlate, IndividualBoltRows.dLeff2_endPlate, i.ToString());
                    }
                    else
                    {
                        dTensionsBeam[i] = double.MaxValue;
                    }
                }
                // Minimum effective lengths are stored for every row from 1, including rows
                // skipped above for negative force.
                m_dMinLeff_col[i] = Math.Min(IndividualBoltRows.dLeff1[i], IndividualBoltRows.dLeff2[i]);
                m_dMinLeff_plate[i] = Math.Min(IndividualBoltRows.dLeff1_endPlate[i], IndividualBoltRows.dLeff2_endPlate[i]);
            }

            AddReportLine("");
            // Second pass: all resistances are already reported, so this loop writes only the
            // force formulas and the inequalities, row by row.
            for (int i = 1; i < IndividualBoltRows.dHr.Length; i++)
            {
                // avoid ignored bolt row
                if (IndividualBoltRows.dFtrEd[i] > 0.0)
                {
                    // if necessary change the considered value of stiffeners and weld device
                    AddReportSubSection( GenericString.Format( Prompts.Instance["JCheck_BoltRow_n"], i.ToString() ) );
                    if (i != 1)
                    {
                        if (dN > 0.0)
                        {
                            AddReportLine(GenericString.Format( Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos"],
                                i.ToString(), i.ToString(), i.ToString(), i.ToString(), i.ToString() ) );
                            AddReportLine(GenericString.Format( Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos_Vals"],
                                Math.Abs(dM), IndividualBoltRows.dHr[i], IndividualBoltRows.dHr_sum / 1000.0, Math.Abs(dN), m_nNumberOfIdenticalConnObjs,
                                IndividualBoltRows.nNht, dTensionsColumn[i], dTensionsColumnBending[i], dTensionsEndPlateBending[i], dTensionsBeam[i]));
                            // The governing resistance is the smallest of the four. The force is
                            // checked against it and the value is saved for the FtrRd property.
                            m_dFtrRd[i] = Math.Min(Math.Min(dTensionsColumn[i], dTensionsColumnBending[i]), Math.Min(dTensionsEndPlateBending[i], dTensionsBeam[i]));
                            eRetVal |= m_Report.Inequality("Inequality_Force", IndividualBoltRows.dFtrEd[i], m_dFtrRd[i]);
                        }
                        else
                        {
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaNeg"],
                                i.ToString(), i.ToString(), i.ToString(), i.ToString(), i.ToString()));
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaNeg_Vals"],
                                Math.Abs(dM), IndividualBoltRows.dHr[i], IndividualBoltRows.dHr_sum / 1000.0, Math.Abs(dN), m_nNumberOfIdenticalConnObjs,
                                IndividualBoltRows.nNht, dTensionsColumn[i], dTensionsColumnBending[i], dTensionsEndPlateBending[i], dTensionsBeam[i]));
                            m_dFtrRd[i] = Math.Min(Math.Min(dTensionsColumn[i], dTensionsColumnBending[i]), Math.Min(dTensionsEndPlateBending[i], dTensionsBeam[i]));
                            eRetVal |= m_Report.Inequality("Inequality_Force", IndividualBoltRows.dFtrEd[i], m_dFtrRd[i]);
                        }
                    }
                    else
                    {
                        if (dN > 0.0)
                        {
                            AddReportLine( GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos2"],
                                i.ToString(), i.ToString(), i.ToString(), i.ToString()));
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos2_Vals"],
                                Math.Abs(dM), IndividualBoltRows.dHr[i], IndividualBoltRows.dHr_sum / 1000.0, Math.Abs(dN), 
                                m_nNumberOfIdenticalConnObjs, IndividualBoltRows.nNht, dTensionsColumn[i], 
                                dTensionsColumnBending[i], dTensionsEndPlateBending[i]));
                            m_dFtrRd[i] = Math.Min(Math.Min(dTensionsColumn[i], dTensionsColumnBending[i]), 
                                Math.Min(dTensionsEndPlateBending[i], dTensionsBeam[i]));
                            eRetVal |= m_Report.Inequality("Inequality_Force", IndividualBoltRows.dFtrEd[i], m_dFtrRd[i]);
                        }
                        else
                        {
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaNeg2"],
                                i.ToString(), i.ToString(), i.ToString(), i.ToString()));
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaNeg2_Vals"],
                                Math.Abs(dM), IndividualBoltRows.dHr[i], IndividualBoltRows.dHr_sum / 1000.0, Math.Abs(dN),
                                m_nNumberOfIdenticalConnObjs, IndividualBoltRows.nNht, dTensionsColumn[i],
                                dTensionsColumnBending[i], dTensionsEndPlateBending[i]));
                            m_dFtrRd[i] = Math.Min(Math.Min(dTensionsColumn[i], dTensionsColumnBending[i]),
                                Math.Min(dTensionsEndPlateBending[i], dTensionsBeam[i]));
                            eRetVal |= m_Report.Inequality("Inequality_Force", IndividualBoltRows.dFtrEd[i], m_dFtrRd[i]);
                        }
                    }
                }
            }
            return eRetVal;
        }
        /// <summary>
        /// Marks rows with negative force and builds every run of two or more consecutive usable
        /// rows. For flange haunches it filters those runs, then computes group geometry and
        /// effective lengths. It skips checking when fewer than two rows are in tension, fewer than
        /// two rows are usable, or filtering leaves no group. Finally it stores the first group's
        /// column web resistance in the inspector.
        /// </summary>
        private void Fill_GroupOfBoltRowsData(double dN, double dM, double[] dFtrEd, ref GroupOfBoltRowsData BoltRowsData)
        {
            double dGammaMO = 1.0;
            Utils.getPartialSafetyFactors("gammaM0", out dGammaMO);
            BoltRowsData.bSkipCheck = false;
            // computing bolt force for i-th row
            int nNumberOfIgnoredRows = 0;
            int nNumberOfConsideredRows = 0;
            BoltRowsData.bIgnoredBoltRow = new bool[dFtrEd.Length];
            for (int i = 1; i < dFtrEd.Length; i++)
            {
                nNumberOfConsideredRows++;
                // the bolt is inactive
                if (dFtrEd[i] < 0.0)
                {
                    BoltRowsData.bIgnoredBoltRow[i] = true;
                    nNumberOfIgnoredRows++;
                }
                else BoltRowsData.bIgnoredBoltRow[i] = false;
            }
            // Fewer than two rows in tension leaves nothing to group. For example, forces 120, 15
            // and −30 leave two active rows, so the method goes on.
            if (nNumberOfConsideredRows == nNumberOfIgnoredRows || 
                nNumberOfConsideredRows - nNumberOfIgnoredRows == 1)
            {
                BoltRowsData.bSkipCheck = true;
                return;
            }
            // --
            BoltRowsData.nStartIndex = 1; // bolt row from which to start considering bolt rows
            // Groups start with two rows, and the size grows by one after each full sweep.
            int nWindowDim = 2;
            // -- determine the array dimension
            if (StiffenerInspector.Stiffeners.bTopStiffeners) BoltRowsData.nStartIndex = 2;
            // --
            int nWindowIterations = NumberOfOuterBolts[1];
            // Bottom outer rows are left out of grouping. For a flange haunch with a bottom
            // haunch, the rows counted in NumberOfOuterBolts[2] are left out as well.
            if (m_EC3Joint == EC3Joints.FlangeHaunch && StiffenerInspector.Haunch.bBottomHaunch) 
                nWindowIterations = nWindowIterations + NumberOfOuterBolts[2];
            // --
            BoltRowsData.nArrayDimension = 1;
            // Counts the groups in advance. With L = nv − excluded rows − nStartIndex + 1 usable
            // rows, the total is 1+2+…+(L−1). For example, nv 5 with no exclusions and start 1
            // gives L = 5 and 10 groups.
            for (int i = 2; i < m_BoltPattern.nv - nWindowIterations - BoltRowsData.nStartIndex + 1; i++)
            {
                BoltRowsData.nArrayDimension = BoltRowsData.nArrayDimension + i;
            }
            // --
            BoltRowsData.nRowsIndexes = new int[BoltRowsData.nArrayDimension][];
            int nRowsSetIndex = 0;
            int nStartRowValue = BoltRowsData.nStartIndex;
            // Fewer than two usable rows means no group can be formed.
            if (nWindowDim > m_BoltPattern.nv - nWindowIterations - BoltRowsData.nStartIndex + 1)
            {
                BoltRowsData.bSkipCheck = true;
                return;
            }
            // Builds groups of size 2 first, moving the start one row at a time until a group
            // would pass the last usable row, then grows the size and restarts. For L 5 from row 1
            // this gives 1-2, 2-3, 3-4, 4-5, then 1-2-3, 2-3-4, 3-4-5, then two groups of four and
            // one of five.
            while (nWindowDim <= m_BoltPattern.nv - nWindowIterations - BoltRowsData.nStartIndex + 1)
            {
                int nCounter = 0;
                BoltRowsData.nRowsIndexes[nRowsSetIndex] = new int[nWindowDim];
                for (int i = nStartRowValue; i < nStartRowValue + nWindowDim; i++)
                {
                    BoltRowsData.nRowsIndexes[nRowsSetIndex][nCounter++] = i;
                }
                nRowsSetIndex++;
                if (nStartRowValue == m_BoltPattern.nv - nWindowIterations 
                    || nStartRowValue + nWindowDim > m_BoltPattern.nv - nWindowIterations)
                {
                    nStartRowValue = BoltRowsData.nStartIndex;
                    nWindowDim++;
                }
                else nStartRowValue++;
            }
            // Flange haunches keep a group unless it has an inner stiffener on both the column
            // side and the end-plate side. The kept groups are packed in order and the count is
            // updated.
            if (m_EC3Joint == EC3Joints.FlangeHaunch)
            {
                int[][] nArrTemp = new int[BoltRowsData.nRowsIndexes.Length][];
                int nCounter = 0;
                for (int i = 0; i < BoltRowsData.nRowsIndexes.Length; i++)
                {
                    // ContainsAnInnerStiffener ignores the last row of a group. A stiffener index
                    // equal to that last row therefore does not remove the group.
                    if (!ContainsAnInnerStiffener(BoltRowsData.nRowsIndexes[i], 0) || !ContainsAnInnerStiffener(BoltRowsData.nRowsIndexes[i], 1) )
                    {
                        nArrTemp[nCounter++] = BoltRowsData.nRowsIndexes[i];
                    }
                }
                BoltRowsData.nRowsIndexes = new int[nCounter][];
                for (int i = 0; i < nCounter; i++)
                {
                    BoltRowsData.nRowsIndexes[i] = nArrTemp[i];
                }
                BoltRowsData.nArrayDimension = nCounter;
                if (nCounter == 0)
                {
                    BoltRowsData.bSkipCheck = true;
                    return;
                }
            }
            // -- computing geometrical parameters
            ComputeGeometricalParameters4Column(false, out BoltRowsData.m, out BoltRowsData.e, 
                out BoltRowsData.emin, out BoltRowsData.n, out BoltRowsData.e1,
                out BoltRowsData.p);
            // The field name aliases BoltRowsData through the ref argument, so this reads the
            // values just computed. It also overwrites the flag set by the individual fill before
            // the group lengths are built.
            if (GroupOfBoltRows.e1 < (2 * GroupOfBoltRows.m + 0.625 * GroupOfBoltRows.e) || 
                Math.Abs(GroupOfBoltRows.e1 - 2 * GroupOfBoltRows.m - 0.625 * GroupOfBoltRows.e) < 0.0001 )
            {
                bColumnEndCase = true;
            }
            else
            {
                bColumnEndCase = false;
            }
            ComputeGeometricalParameters4EndPlate(out BoltRowsData.m_pl, out BoltRowsData.e_pl, 
                out BoltRowsData.emin_pl, out BoltRowsData.n_pl, out BoltRowsData.ex_pl, 
                out BoltRowsData.mx_pl, out BoltRowsData.w_pl, out BoltRowsData.emin_b_pl, 
                out BoltRowsData.n_b_pl);
            // These arrays are replaced by the out calls below, which size theirs by the number of
            // groups.
            BoltRowsData.dLeff1 = new double[BoltRowsData.nArrayDimension];
            BoltRowsData.dLeff2 = new double[BoltRowsData.nArrayDimension];
            BoltRowsData.dLeff1_endPlate = new double[BoltRowsData.nArrayDimension];
            BoltRowsData.dLeff2_endPlate = new double[BoltRowsData.nArrayDimension];
            ComputeEffectiveLengths_Column_Group(BoltRowsData.p, BoltRowsData.m, BoltRowsData.e, BoltRowsData.e1, 
                BoltRowsData.nRowsIndexes, out BoltRowsData.dLeff1, out BoltRowsData.dLeff2);
            ComputeEffectiveLengths_EndPlate_Group(BoltRowsData.p, BoltRowsData.m_pl, BoltRowsData.e_pl, 
                BoltRowsData.nRowsIndexes, out BoltRowsData.dLeff1_endPlate, out BoltRowsData.dLeff2_endPlate);
            // -- device minimum parameters
            if (ContainsIgnoredBolt(BoltRowsData.nRowsIndexes[0], BoltRowsData.bIgnoredBoltRow) == false)
            {
                // Only the first group is computed here, and only when none of its rows is
                // ignored. Its label joins row numbers with dashes, for example 1-2, and the
                // column tension method routes the value into the inspector by that label.
                string s = "";
                for (int i = 0; i < BoltRowsData.nRowsIndexes[0].Length; i++)
                {
                    if (i != BoltRowsData.nRowsIndexes[0].Length - 1)
                    {
                        s = s + BoltRowsData.nRowsIndexes[0][i].ToString() + "-";
                    }
                    else
                    {
                        s += BoltRowsData.nRowsIndexes[0][i].ToString();
                    }
                }
                // With bOnlyComputeVals set, nothing is reported. For the label 1-2 this stores
                // Ft12WcRd; single-row slots of the width array are not touched for multi-row
                // labels.
                ComputeDesignTensionResistance_ColumnTension(0, dGammaMO, GroupOfBoltRows.dLeff1, 
                    GroupOfBoltRows.dLeff2, s, true);
            }
        }
        /// <summary>
        /// Reports group geometry, then computes for each group without ignored rows the
        /// resistances that apply to it, and finally checks the sum of the group's row forces
        /// against the governing resistance. Groups that reach the extension rows are checked on
        /// the column side only. Flange-haunch groups with an inner stiffener get double.MaxValue
        /// on that side so it never governs.
        /// </summary>
        private CheckState GroupOfBoltRowsCheck(double dN, double dM, double[] dFtrEd)
        {
            CheckState eRetVal = CheckState.kOK;
            if (GroupOfBoltRows.bSkipCheck)
            {
                return eRetVal;
            }
            // --
            int nIterationValue = 0;

            // Highest row number treated as part of the extension: always 1 for an end plate. For
            // a haunch it counts rows whose cumulative spacing stays below top offset[2]; spacings
            // 40, 60, 90 with offset 120 give 2.
            if (m_EC3Joint == EC3Joints.MomentEndPlate)
            {
                nIterationValue = 1;
            }
            else
            {
                double fTmp = 0;
                for (int i = 0; i < m_BoltPattern.IntermedDistRows.Length; i++)
                {
                    fTmp += m_BoltPattern.IntermedDistRows[i];
                    if (!(fTmp < m_BoltVerticalTopOffset[2])) break;
                    nIterationValue++;
                }
            }
            // --
            double dGammaMO = 1.0;
            Utils.getPartialSafetyFactors("gammaM0", out dGammaMO);
            AddReportSection( Prompts.Instance["JCheck_GroupTensionResistance"] );
            AddReportLine( Prompts.Instance["JCheck_IndividualTensionResistance_GeneralFormula2"] );
            AddReportLine( Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos_General2"] );
            // --
            int nIterVal = GroupOfBoltRows.p.Length;
            // Pitches are reported from nStartIndex up to the pitch array length for end plates,
            // or up to the individual row count for haunches.
            if (m_EC3Joint == EC3Joints.FlangeHaunch)
            {
                nIterVal = IndividualBoltRows.dHr.Length;
            }
            // --
            if ((m_EC3Joint == EC3Joints.MomentEndPlate && !StiffenerInspector.Stiffeners.bTopStiffeners && 
                !StiffenerInspector.Stiffeners.bBottomStiffeners) ||
                (m_EC3Joint == EC3Joints.FlangeHaunch && StiffenerIndexesOnColumn.Count == 0)) 
            {
                AddReportSubSection( Prompts.Instance["JCheck_GeomParam"] );
            }
            else
            {
                AddReportSubSection( Prompts.Instance["JCheck_GeomParam_Stiff"] );
            }
            // --
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_m"], GroupOfBoltRows.m ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_e"], GroupOfBoltRows.e ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_emin"], GroupOfBoltRows.emin ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_n"], GroupOfBoltRows.n ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_e1"], GroupOfBoltRows.e1 ) );
            for (int i = GroupOfBoltRows.nStartIndex; i < nIterVal; i++)
            {
                AddReportLine( GenericString.Format( Prompts.Instance["JCheck_p"], i.ToString(), GroupOfBoltRows.p[i] ) );
            }
            AddReportSubSection( Prompts.Instance["JCheck_GeomParam_EndPlate"] );
            AddReportLine( Prompts.Instance["JCheck_Between"] );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_m"], GroupOfBoltRows.m_pl ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_e"], GroupOfBoltRows.e_pl ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_emin"], GroupOfBoltRows.emin_b_pl ) );
            AddReportLine( GenericString.Format( Prompts.Instance["JCheck_n"], GroupOfBoltRows.n_b_pl ) );
            for (int i = GroupOfBoltRows.nStartIndex; i < nIterVal; i++)
            {
                AddReportLine( GenericString.Format( Prompts.Instance["JCheck_p"], i.ToString(), GroupOfBoltRows.p[i] ) );
            }
            // --
            double[] dTensionsColumn = new double[GroupOfBoltRows.nArrayDimension];
            double[] dTensionsColumnBending = new double[GroupOfBoltRows.nArrayDimension];
            double[] dTensionsEndPlateBending = new double[GroupOfBoltRows.nArrayDimension];
            double[] dTensionsBeam = new double[GroupOfBoltRows.nArrayDimension];
            // --
            for (int j = 0; j < GroupOfBoltRows.nArrayDimension; j++)
            {
                // --
                bool bInvolvesEndPlate = false;
                // --
                bool bIgnored = ContainsIgnoredBolt(GroupOfBoltRows.nRowsIndexes[j],GroupOfBoltRows.bIgnoredBoltRow);
                // Groups holding a row in compression are left out of both the resistance pass and
                // the unity pass.
                if (bIgnored == false)
                {
                    AddReportLine("");
                    string s = "";
                    for (int i = 0; i < GroupOfBoltRows.nRowsIndexes[j].Length; i++)
                    {
                        if (i != GroupOfBoltRows.nRowsIndexes[j].Length - 1)
                        {
                            s = s + GroupOfBoltRows.nRowsIndexes[j][i].ToString() + "-";
                        }
                        else
                        {
                            s += GroupOfBoltRows.nRowsIndexes[j][i].ToString();
                        }
                        // A group with any row at or below the extension limit is marked as
                        // involving the end plate. Its end-plate bending and beam web values are
                        // then not computed.
                        if (GroupOfBoltRows.nRowsIndexes[j][i] <= nIterationValue)
                        {
                            bInvolvesEndPlate = true;
                        }
                    }
                    AddReportLineBold( GenericString.Format( Prompts.Instance["JCheck_BoltRows_n"], s) );
                    // Column effective lengths are reported for every end-plate group. For a
                    // haunch they are reported only when the group has no inner column stiffener.
                    if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch && ! ContainsAnInnerStiffener(GroupOfBoltRows.nRowsIndexes[j], 0 ) ) )
                    {
                        if ((m_EC3Joint == EC3Joints.MomentEndPlate && !StiffenerInspector.Stiffeners.bTopStiffeners && 
                            !StiffenerInspector.Stiffeners.bBottomStiffeners) ||
                            (m_EC3Joint == EC3Joints.FlangeHaunch && StiffenerIndexesOnColumn.Count == 0))
                        {
                            AddReportLine( Prompts.Instance["JCheck_EffLen"] );
                        }
                        else
                        {
                            AddReportLine(Prompts.Instance["JCheck_EffLen_Stiff"]);
                        }
                        AddReportLine( GenericString.Format(Prompts.Instance["JCheck_EffLenLeff1_Formula"], GroupOfBoltRows.dLeff1[j]));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_EffLenLeff2_Formula"],GroupOfBoltRows.dLeff2[j]));
                    }
                    if (m_EC3Joint == EC3Joints.MomentEndPlate && !bInvolvesEndPlate ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch && ! ContainsAnInnerStiffener( GroupOfBoltRows.nRowsIndexes[j], 1)))
                    {
                        AddReportLine(Prompts.Instance["JCheck_EffLen_EndPlate"]);
                        // End-plate lengths of double.MaxValue mark a group that includes an
                        // extension row. The report shows such groups as not calculated.
                        if (Math.Abs(GroupOfBoltRows.dLeff1_endPlate[j] - double.MaxValue) > 0.01 &&
                            Math.Abs(GroupOfBoltRows.dLeff2_endPlate[j] - double.MaxValue) > 0.01)
                        {
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_EffLenLeff1_Formula"], GroupOfBoltRows.dLeff1_endPlate[j]));
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_EffLenLeff2_Formula"], GroupOfBoltRows.dLeff2_endPlate[j]));
                        }
                        else
                        {
                            AddReportLine(Prompts.Instance["VerificationRatio_NotCalculated"]);
                        }
                    }
                    // -- computing tension resistance for column
                    if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch && !ContainsAnInnerStiffener( GroupOfBoltRows.nRowsIndexes[j], 0 ) ))
                    {
                        // For a haunch group with an inner column stiffener, column tension and
                        // bending are set to double.MaxValue so that any minimum taken with them
                        // ignores them.
                        dTensionsColumn[j] = ComputeDesignTensionResistance_ColumnTension(j, dGammaMO,
                            GroupOfBoltRows.dLeff1, GroupOfBoltRows.dLeff2, s, false);
                    }
                    else
                    {
                        dTensionsColumn[j] = double.MaxValue;
                    }
                    if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch && !ContainsAnInnerStiffener(GroupOfBoltRows.nRowsIndexes[j], 0 ) ))
                    {
                        dTensionsColumnBending[j] = ComputeDesignTensionResistance_ColumnBending(GroupOfBoltRows.m, GroupOfBoltRows.n,
                            j, GroupOfBoltRows.dLeff1, s);
                    }
                    else
                    {
                        dTensionsColumnBending[j] = double.MaxValue;
                    }
                    // Groups involving the end plate keep zeros in the end-plate and beam arrays.
                    // The unity pass takes its column-only branch for them and does not read those
                    // arrays.
                    if (!bInvolvesEndPlate)
                    {
                        if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch && !ContainsAnInnerStiffener(GroupOfBoltRows.nRowsIndexes[j], 1 ) ))
                        {
                            dTensionsEndPlateBending[j] = ComputeDesignTensionResistance_EndPlateBending( GroupOfBoltRows.m_pl, 
                                GroupOfBoltRows.n_pl, j, GroupOfBoltRows.dLeff1_endPlate, s );
                        }
                        else
                        {
                            dTensionsEndPlateBending[j] = double.MaxValue;
                        }
                        if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch && ! ContainsAnInnerStiffener( GroupOfBoltRows.nRowsIndexes[j], 1 ) ))
                        {
                            dTensionsBeam[j] = ComputeDesignTensionResistance_BeamTension(j, dGammaMO, 
                                GroupOfBoltRows.dLeff1_endPlate, GroupOfBoltRows.dLeff2_endPlate, s);
                        }
                        else
                        {
                            dTensionsBeam[j] = double.MaxValue;
                        }
                    }
                }
            }
            // -- computing unity checks
            AddReportLine( "" );
            // Rebuilds each label and extension flag the same way as the resistance pass, and sums
            // the row forces to form the group force.
            for (int j = 0; j < GroupOfBoltRows.nArrayDimension; j++)
            {
                bool bInvolvesEndPlate = false;
                double dForce = 0.0;
                // --
                bool bIgnored = ContainsIgnoredBolt(GroupOfBoltRows.nRowsIndexes[j],GroupOfBoltRows.bIgnoredBoltRow);
                if (bIgnored == false)
                {
                    string s = "";
                    for (int i = 0; i < GroupOfBoltRows.nRowsIndexes[j].Length; i++)
                    {
                        if (i != GroupOfBoltRows.nRowsIndexes[j].Length - 1)
                        {
                            s = s + GroupOfBoltRows.nRowsIndexes[j][i].ToString() + "-";
                        }
                        else
                        {
                            s = s + GroupOfBoltRows.nRowsIndexes[j][i];
                        }
                        if (GroupOfBoltRows.nRowsIndexes[j][i] <= nIterationValue)
                        {
                            bInvolvesEndPlate = true;
                        }
                        // Only rows inside the force array add to the sum. For example, rows 2-3
                        // with forces 80 and 60 give 140.
                        if (dFtrEd.Length > GroupOfBoltRows.nRowsIndexes[j][i])
                        {
                            dForce = dForce + dFtrEd[GroupOfBoltRows.nRowsIndexes[j][i]];
                        }
                    }
                    AddReportSubSection( GenericString.Format( Prompts.Instance["JCheck_BoltRows_n"], s ) );                        
                    // Groups clear of the extension, with both end-plate values computed, are
                    // checked against all four resistances. If the column values are
                    // double.MaxValue, only the end-plate pair is used.
                    if (!bInvolvesEndPlate && Math.Abs(dTensionsEndPlateBending[j] - double.MaxValue) > 0.01
                        && Math.Abs(dTensionsBeam[j] - double.MaxValue) > 0.01)
                    {
                        if ( Math.Abs( dTensionsColumn[j] - double.MaxValue ) > 0.01 && 
                            Math.Abs( dTensionsColumnBending[j] - double.MaxValue ) > 0.01 )
                        {
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos4"],
                                s, s, s, s));
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos4_Vals"],
                                dForce, dTensionsColumn[j], dTensionsColumnBending[j], dTensionsEndPlateBending[j],
                                dTensionsBeam[j]));
                            eRetVal |= m_Report.Inequality("Inequality_Force", dForce, Math.Min(Math.Min(dTensionsColumn[j], dTensionsColumnBending[j]),
                                Math.Min( dTensionsEndPlateBending[j], dTensionsBeam[j] ) ) );
                        }
                        else
                        {
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos5"],
                                s, s));
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos3_Vals"],
                                dForce, dTensionsEndPlateBending[j], dTensionsBeam[j]));
                            eRetVal |= m_Report.Inequality("Inequality_Force", dForce, Math.Min( dTensionsEndPlateBending[j], dTensionsBeam[j] ));
                        }
                    }
                    else if (bInvolvesEndPlate || Math.Abs(dTensionsEndPlateBending[j] - double.MaxValue) < 0.01
                        && Math.Abs(dTensionsBeam[j] - double.MaxValue) < 0.01)
                    {
                        // Groups touching the extension, or with both end-plate values at
                        // double.MaxValue, are checked against column tension and column bending
                        // alone.
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos3"],
                                s, s));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheckIndividualTensionResistance_FormulaPos3_Vals"],
                            dForce, dTensionsColumn[j], dTensionsColumnBending[j]));
                        eRetVal |= m_Report.Inequality("Inequality_Force", dForce, Math.Min(dTensionsColumn[j],dTensionsColumnBending[j]));
                    }
                    // --
                    if (s == "1-2") StiffenerInspector.Ft12Ed = dForce;
                }
            }
            // --
            return eRetVal;
        }
        private void ComputeEffectiveLengths_Column_Group(double[] dP, double dM, double dE, double dE1, 
                                                        int[][] nRowsIndexes,
                                                        out double[] dLeff1, out double[] dLeff2)
        {
            // Fills one total per group for leff,1 and leff,2. End rows of a group use edge
            // formulas and inner rows use 2p and p. leff,1 adds the smaller term per row, while
            // leff,2 adds the non-circular term alone. There are three branches: unstiffened,
            // stiffened end plate, and flange haunch with column stiffeners.
            int nArrDim = nRowsIndexes.Length;
            dLeff1 = new double[nArrDim];
            dLeff2 = new double[nArrDim];
            double dMin1, dMin2, dMin, d;
            // unstiffened joint - analytic model
            if ( ( m_EC3Joint == EC3Joints.MomentEndPlate && 
                   !StiffenerInspector.Stiffeners.bTopStiffeners && !StiffenerInspector.Stiffeners.bBottomStiffeners ) ||
                 ( m_EC3Joint == EC3Joints.FlangeHaunch && StiffenerIndexesOnColumn.Count == 0)  )
            {
                for (int i = 0; i < nArrDim; i++)
                {
                    dMin1 = 0.0;
                    dMin2 = 0.0;
                    dMin = 0.0;
                    d = 0.0;
                    for (int j = 0; j < nRowsIndexes[i].Length; j++)
                    {
                        if (nRowsIndexes[i][j] == 1 && j == 0)
                        {
                            // Row 1 at the start of a group is limited by e1 as well when the end
                            // case holds. Otherwise it uses the plain edge formulas.
                            if (bColumnEndCase)
                            {
                                dMin1 = Math.Min ( Math.PI * dM + dP[1], 2 * dE1 + dP[1] );
                                dMin2 = Math.Min( 2 * dM + 0.625 * dE + 0.5 * dP[1], dE1 + 0.5 * dP[1] );
                            }
                            else
                            {
                                dMin1 = Math.PI * dM + dP[1];
                                dMin2 = 2 * dM + 0.625 * dE + 0.5 * dP[1];
                            }
                        }
                        else if (j == 0 || j == nRowsIndexes[i].Length - 1)
                        {
                            // Edge row of a group: πm + p against 2m + 0.625e + 0.5p. With m 30, e
                            // 40 and p 90 this is 184.2 against 130, so 130 is added to both
                            // totals.
                            dMin1 = Math.PI * dM + dP[nRowsIndexes[i][j]];
                            dMin2 = 2 * dM + 0.625 * dE + 0.5 * dP[nRowsIndexes[i][j]];
                        }
                        else
                        {
                            // Inner row of a group: 2p against p. With p 110, 110 is added to both
                            // totals. The group 2-3-4 with edge pitch 120 then totals 130 + 110 +
                            // 145 = 385.
                            dMin1 = 2 * dP[nRowsIndexes[i][j]];
                            dMin2 = dP[nRowsIndexes[i][j]];
                        }
                        dMin += Math.Min(dMin1, dMin2);
                        d += dMin2;
                    }
                    dLeff1[i] = dMin;
                    dLeff2[i] = d;
                }
                return;
            }
            // --
            double dAlpha = 0.0;
            if (m_EC3Joint == EC3Joints.MomentEndPlate)
            {
                if (m_BoltPattern.IntermedDistRows.Length > 1)
                {
                    // Alpha distance: the first two spacings minus top offset[2], the beam flange
                    // and the flange weld times 0.8·√2. It stays zero when there is only one
                    // spacing.
                    dAlpha = m_BoltPattern.IntermedDistRows[0] + m_BoltPattern.IntermedDistRows[1] - m_BoltVerticalTopOffset[2] - m_dSecBeamFlange -
                        0.8 * Math.Sqrt(2.0) * Welds.dFlangeWeldThickness;
                }
                // The coefficient from Utils.getAlpha takes the ratios m/(m+e) and α/(m+e). Rows
                // next to a stiffener then use α·m in their non-circular term.
                double dAlphaCoeff = Utils.getAlpha(dM / (dM + dE), dAlpha / (dM + dE));
                // --
                for (int i = 0; i < nArrDim; i++)
                {
                    dMin1 = 0.0;
                    dMin2 = 0.0;
                    dMin = 0.0;
                    d = 0.0;
                    for (int j = 0; j < nRowsIndexes[i].Length; j++)
                    {
                        // Rows next to a stiffener are: the first row after the top extension,
                        // when it starts a group and top stiffeners exist; or the last usable row
                        // when bottom stiffeners exist. They take πm + 2p against p + α·m − (2m +
                        // 0.625e).
                        if (((nRowsIndexes[i][j] == (NumberOfOuterBolts[0] + 1)) && (j == 0) && StiffenerInspector.Stiffeners.bTopStiffeners) ||
                            ((nRowsIndexes[i][j] == (m_BoltPattern.nv - NumberOfOuterBolts[1])) && (StiffenerInspector.Stiffeners.bBottomStiffeners)))
                        {
                            dMin1 = Math.PI * dM + 2 * dP[nRowsIndexes[i][j]];
                            dMin2 = ( dP[nRowsIndexes[i][j]] + dAlphaCoeff * dM) - ( 2 * dM + 0.625 * dE );
                        }
                        else if (j == 0 && nRowsIndexes[i][j] != (NumberOfOuterBolts[0] + 1) ||
                            (j == nRowsIndexes[i].Length - 1 && (nRowsIndexes[i][j] != (m_BoltPattern.nv - NumberOfOuterBolts[1]) || (nRowsIndexes[i][j] == (m_BoltPattern.nv - NumberOfOuterBolts[1]) && !StiffenerInspector.Stiffeners.bBottomStiffeners ))))
                        {
                            dMin1 = Math.Min( Math.PI * dM + dP[nRowsIndexes[i][j]], 2 * dE1 + dP[nRowsIndexes[i][j]]);
                            dMin2 = Math.Min( 2 * dM + 0.625 * dE + 0.5 * dP[nRowsIndexes[i][j]], dE1 + 0.5 * dP[nRowsIndexes[i][j]]);
                        }
                        else
                        {
                            dMin1 = 2 * dP[nRowsIndexes[i][j]];
                            dMin2 = dP[nRowsIndexes[i][j]];
                        }
                        dMin += Math.Min(dMin1, dMin2);
                        d += dMin2;
                    }
                    dLeff1[i] = dMin;
                    dLeff2[i] = d;
                }
                return;
            }
            // -- flange haunch with stiffeners on column
            int nBoltRowsCount = IndividualBoltRows.dHr.Length;
            for (int i = 0; i < nArrDim; i++)
            {
                dMin1 = 0.0;
                dMin2 = 0.0;
                dMin = 0.0;
                d = 0.0;
                for (int j = 0; j < nRowsIndexes[i].Length; j++)
                {
                    int nRow = nRowsIndexes[i][j];
                    if (j == 0 || j == nRowsIndexes[i].Length - 1)
                    {
                        // An end row that sits at a stiffener index, or directly after one, uses a
                        // distance built from StiffenerDistancesOnColumn. Other end rows use the
                        // e1-limited edge formulas.
                        if (!StiffenerInspector.Haunch.bTopHaunch && (StiffenerIndexesOnColumn.Contains(nRow) || StiffenerIndexesOnColumn.Contains(nRow - 1)) ||
                            (StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(nBoltRowsCount - nRow) || StiffenerIndexesOnColumn.Contains(nBoltRowsCount - nRow - 1)))
                        {
                            double diDistance = 0.0;
                            if (!StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(nRow))
                            {
                                diDistance = StiffenerDistancesOnColumn[nRow, 0] - StiffenerDistancesOnColumn[nRow, 1] / 2.0 - 0.8 *
                                    Math.Sqrt(2.0) * StiffenerDistancesOnColumn[nRow, 2];
                            }
                            else if (StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(nBoltRowsCount - nRow))
                            {
                                diDistance = StiffenerDistancesOnColumn[nBoltRowsCount - nRow, 0] - StiffenerDistancesOnColumn[nBoltRowsCount - nRow, 1] / 2.0 - 0.8 *
                                    Math.Sqrt(2.0) * StiffenerDistancesOnColumn[nBoltRowsCount - nRow, 2];
                            }
                            if (!StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(nRow - 1))
                            {
                                double diDiff2 = m_BoltPattern.IntermedDistRows[nRow - 1] - StiffenerDistancesOnColumn[nRow - 1, 0] - StiffenerDistancesOnColumn[nRow - 1, 1] / 2.0 -
                                    0.8 * Math.Sqrt(2.0) * StiffenerDistancesOnColumn[nRow - 1, 2];
                                // A distance below 1e-6 counts as unset, so the second candidate
                                // is taken as it is. Otherwise the smaller of the two distances is
                                // used.
                                if (diDistance < 0.000001)
                                {
                                    diDistance = diDiff2;
                                }
                                else
                                {
                                    diDistance = Math.Min(diDistance, diDiff2);
                                }
                            }
                            else if (StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(nBoltRowsCount - nRow - 1))
                            {
                                double diDiff2 = m_BoltPattern.IntermedDistRows[nRow] - StiffenerDistancesOnColumn[nBoltRowsCount - nRow - 1, 0] - StiffenerDistancesOnColumn[nBoltRowsCount - nRow - 1, 1] / 2.0 -
                                    0.8 * Math.Sqrt(2.0) * StiffenerDistancesOnColumn[nBoltRowsCount - nRow - 1, 2];
                                if (diDistance < 0.000001)
                                {
                                    diDistance = diDiff2;
                                }
                                else
                                {
                                    diDistance = Math.Min(diDistance, diDiff2);
                                }
                            }
                            // The non-circular term here is 0.5p + α·m − (2m + 0.625e). The
                            // circular term stays πm + p.
                            double dAlphaCoefficent = Utils.getAlpha(dM / (dM + dE), diDistance / (dM + dE));
                            dMin1 = Math.PI * dM + dP[nRow];
                            dMin2 = 0.5 * dP[nRow] + dAlphaCoefficent * dM - (2 * dM + 0.625 * dE);
                        }
                        else
                        {
                            dMin1 = Math.Min(Math.PI * dM + dP[nRow], 2 * dE1 + dP[nRow]);
                            dMin2 = Math.Min(2 * dM + 0.625 * dE + 0.5 * dP[nRow], dE1 + 0.5 * dP[nRow]);
                        }
                    }
                    else
                    {
                        dMin1 = 2 * dP[nRow];
                        dMin2 = dP[nRow];
                    }
                    dMin += Math.Min(dMin1, dMin2);
                    d += dMin2;
                }
                dLeff1[i] = dMin;
                dLeff2[i] = d;
            }
        }
        private void ComputeEffectiveLengths_EndPlate_Group ( double[] dP, double dM, double dE, int[][] nRowsIndexes, 
                                                            out double[] dLeff1, out double[] dLeff2)
        {
            // End-plate group lengths. Any group containing an extension row gets double.MaxValue
            // for both totals and stops summing. The extension rows are row 1 for an end plate, or
            // rows up to the outer-row count for a haunch. Other rows follow the same edge and
            // inner pattern as the column.
            int nArrDim = nRowsIndexes.Length;
            dLeff1 = new double[nArrDim];
            dLeff2 = new double[nArrDim];
            double dAlpha = 0.0;
            int nNumberOuterBolts = m_NumberOfOuterBolts[0];
            if (m_BoltPattern.IntermedDistRows.Length > 1)
            {
                if ( m_EC3Joint == EC3Joints.MomentEndPlate )
                {
                    dAlpha = m_BoltPattern.IntermedDistRows[0] + m_BoltPattern.IntermedDistRows[1] - m_BoltVerticalTopOffset[2] - m_dSecBeamFlange -
                        0.8 * Math.Sqrt(2.0) * Welds.dFlangeWeldThickness;
                }
                else
                {
                    double dAlpha2 = m_BoltPattern.IntermedDistRows[0];
                    if (StiffenerInspector.Haunch.bTopHaunch)
                    {
                        // Under a top haunch, the outer-row count is rebuilt by counting rows
                        // whose cumulative spacing stays below top offset[2], replacing
                        // NumberOfOuterBolts[0].
                        nNumberOuterBolts = 0;
                        double fTmp = 0;
                        for (int i = 0; i < m_BoltPattern.IntermedDistRows.Length; i++)
                        {
                              fTmp += m_BoltPattern.IntermedDistRows[i];
                              if (!(fTmp < m_BoltVerticalTopOffset[2] )) break;
                              nNumberOuterBolts++; 
                        }
                    }
                    for (int i = 0; i < nNumberOuterBolts; i++)
                    {
                        dAlpha2 = dAlpha2 + m_BoltPattern.IntermedDistRows[i];
                    }
                    dAlpha = dAlpha2  - m_BoltVerticalTopOffset[2] - m_dSecBeamFlange - 0.8 * Math.Sqrt(2.0) * Welds.dFlangeWeldThickness;
                }  
            }

            double dAlphaCoeff = Utils.getAlpha(dM / (dM + dE), dAlpha / (dM + dE));
            for (int i = 0; i < nArrDim; i++)
            {
                double dMin1 = 0.0;
                double dMin2 = 0.0;
                double dMin = 0.0;
                double d = 0.0;
                for (int j = 0; j < nRowsIndexes[i].Length; j++)
                {
                    // The loop breaks with both totals at double.MaxValue. The report and the
                    // checks recognise that value and skip the end-plate side for this group.
                    if ( ( m_EC3Joint == EC3Joints.MomentEndPlate  && nRowsIndexes[i][j] == 1 )   ||
                        ( m_EC3Joint == EC3Joints.FlangeHaunch && nRowsIndexes[i][j] <= nNumberOuterBolts ) )
                    {
                        dMin = Double.MaxValue;
                        d = Double.MaxValue;
                        break;
                    }
                    else if (nRowsIndexes[i][j] == ( nNumberOuterBolts + 1 ) && j == 0)
                    {
                        // The row just below the extension, when it starts a group, uses πm + 2p
                        // against p + α·m − (2m + 0.625e), with α taken from the flange-side
                        // distance.
                        dMin1 = Math.PI * dM + 2 * dP[nRowsIndexes[i][j]];
                        dMin2 = (dP[nRowsIndexes[i][j]] + dAlphaCoeff * dM) - (2 * dM + 0.625 * dE);
                    }
                    else if (m_EC3Joint == EC3Joints.MomentEndPlate &&
                         (   j == 0  && nRowsIndexes[i][j] != ( NumberOfOuterBolts[0] + 1 ) ||
                        (    j == nRowsIndexes[i].Length - 1 && ( nRowsIndexes[i][j] != (m_BoltPattern.nv  - NumberOfOuterBolts[1]) 
                        || (  nRowsIndexes[i][j] == ( m_BoltPattern.nv - NumberOfOuterBolts[1] ) && !StiffenerInspector.Stiffeners.bBottomStiffeners )))) ||
                        ( m_EC3Joint == EC3Joints.FlangeHaunch && ( j == 0 || j == nRowsIndexes[i].Length - 1) ))
                    {
                        dMin1 = Math.PI * dM + dP[nRowsIndexes[i][j]];
                        dMin2 = 2 * dM + 0.625 * dE + 0.5 * dP[nRowsIndexes[i][j]];
                    }
                    else
                    {
                        dMin1 = 2 * dP[nRowsIndexes[i][j]];
                        dMin2 = dP[nRowsIndexes[i][j]];
                    }
                    dMin += Math.Min(dMin1, dMin2);
                    d += dMin2;
                }
                dLeff1[i] = dMin;
                dLeff2[i] = d;
            }
        }
        /// <summary>
        /// Equivalent T-stub resistance for one row or group. First it compares the bolt grip
        /// length with a limit to decide whether prying develops. With prying it returns mode 1
        /// (flange yield, with an optional backing plate), mode 2 (yield plus bolt failure) and
        /// mode 3 (bolts alone). Without prying it returns the combined mode 1-2 value and mode 3.
        /// Callers take the minimum of the outputs that apply.
        /// </summary>
        private void TStubCheck(double dM, double dN, double dSumLeff1, double dTf, double dFy, double dTbp,
            double dFyBp, int nNumberOfConsideredBoltRows, out bool bDevelopedPryingEffect,
            out double dFt1Rd, out double dFt2Rd, out double dFt3Rd, out double dFt12Rd)
        {
            dFt1Rd = 0.0;
            dFt2Rd = 0.0;
            dFt3Rd = 0.0;
            dFt12Rd = 0.0;
            bDevelopedPryingEffect = true;
            double dAs = 0.0;
            double dGammaM0 = 1.0;
            double dGammaMb = 1.25;
            Utils.getBoltTensileStressArea(m_sBoltStandard, m_BoltPattern.BoltDiameter, out dAs);
            Utils.getPartialSafetyFactors("gammaM0", out dGammaM0);
            Utils.getPartialSafetyFactors("gammaMb", out dGammaMb);

            // Grip length: three object thicknesses, plate clearance, washer, half the nut and
            // half the head. For example, 20 + 15 + 0 + 0 + 4 + 16/2 + 13/2 = 53.5.
            double dL_prying = m_ConnObjThickness[0] + m_ConnObjThickness[1] + m_ConnObjThickness[2] + m_dPlateClearance +
            m_dWaserThicknes + m_dNutThickness / 2.0 + m_dBoltHeadThickness / 2.0;

            // Limit length 8.8·m³·As/(Σleff,1·tf³). For m 30, As 245, Σleff 170 and tf 15 it is
            // about 101.5, so the grip of 53.5 is within it and prying develops.
            double dL_star = 8.8 * Math.Pow(dM, 3.0) * dAs / (dSumLeff1 * Math.Pow(dTf, 3.0));
            if (dL_prying < dL_star || Math.Abs(dL_prying - dL_star) < 0.000001)
            {
                bDevelopedPryingEffect = true;
                // minor section failure
                if (Math.Abs(m_ConnObjThickness[2]) < 0.000001)
                {
                    // With a zero backing plate thickness, mode 1 is 4·M1/m.
                    double dM1 = dSumLeff1 * dTf * dTf * dFy / dGammaM0;
                    dFt1Rd = 4 * dM1 / dM;
                }
                else
                {
                    // With a backing plate, its moment M2 uses a quarter of Σleff·tbp²·fyBp and is
                    // added as (4·M1 + 2·M2)/m.
                    double dM1 = dSumLeff1 * dTf * dTf * dFy / dGammaM0;
                    double dM2 = 0.25 * dSumLeff1 * dTbp * dTbp * dFyBp / dGammaM0;
                    dFt1Rd = (4.0 * dM1 + 2.0 * dM2) / dM;
                }
                // collapse of bolted connection
                double diCFactor = 0.9;
                // Bolt tension resistance, 0.9·fub·As/γMb, as in the shear and tension
                // verification.
                double dB_Rd1 = diCFactor * m_dFub * dAs / dGammaMb;
                double dMpl = dSumLeff1 * dTf * dTf * dFy / dGammaM0;
                // Mode 2 is (2·Mpl + n·ΣBt)/(m + n), where ΣBt counts nh bolts per row times the
                // rows in the label. Mode 3 is ΣBt.
                dFt2Rd = (2 * dMpl + dN * (m_BoltPattern.nh * nNumberOfConsideredBoltRows) * dB_Rd1) / (dM + dN);
                // shear
                dFt3Rd = m_BoltPattern.nh * nNumberOfConsideredBoltRows * dB_Rd1;
            }
            else
            {
                // major section failure
                bDevelopedPryingEffect = false;
                double diCFactor = 0.9;
                double dM1 = dSumLeff1 * dTf * dTf * dFy / dGammaM0;
                // Without prying, the combined mode is 2·M1/m and mode 3 is computed as before.
                // The modes 1, 2 and 1-2 outputs not used in this case stay zero.
                dFt12Rd = (2.0 * dM1) / dM;
                double dB_Rd = diCFactor * m_dFub * dAs / dGammaMb;
                dFt3Rd = m_BoltPattern.nh * nNumberOfConsideredBoltRows * dB_Rd;
            }
        }
        private double ComputeDesignTensionResistance_ColumnTension(int nBoltRowIndex, double dGammaMO, 
                            double[] dLeff1, double[] dLeff2, string sBoltRowIndex, bool bOnlyComputeVals)
        {
            double dAttVal = 0.0;
            // An index outside the array returns 0 without reporting. Group index 0 and row
            // indexes from 1 both work, because the caller passes the matching array.
            if (nBoltRowIndex < dLeff1.Length)
            {
                // Effective web width is the smaller of the two effective lengths. Only single-row
                // labels store it in the BeffTrWc array.
                double dMin = Math.Min(dLeff1[nBoltRowIndex], dLeff2[nBoltRowIndex]);
                string[] s = sBoltRowIndex.Split('-');
                if (s.Length == 1)
                {
                    m_dBeffTrWc[nBoltRowIndex] = dMin;
                }
                // -- Column Web Transverse Tension
                double dHc = m_MainBeamProfData.H * m_MainBeamProfData.tw + 
                    StiffenerInspector.Stiffeners.dWidthWebPl * StiffenerInspector.Stiffeners.dThicknessWebPl;
                // Shear reduction ω = 1/√(1 + 1.3(beff·twc/Avc)²). For beff 130, twc 8 and Avc
                // 2400 it is 0.8965. The resistance ω·beff·twc·fy/γM0 with fy 275 is then about
                // 256400.
                double dOmega = 1.0 / Math.Sqrt(1.0 + 1.3 * Math.Pow( dMin*m_MainBeamProfData.tw* 
                    StiffenerInspector.twc_WebDoublerInfluence / dHc, 2.0));
                // --
                dAttVal = dOmega * dMin * m_MainBeamProfData.tw * StiffenerInspector.twc_WebDoublerInfluence * m_ConnObjYieldingStrength[1] / dGammaMO;
                // In compute-only mode the value goes into the inspector slot that matches the
                // label: 1, 2, 1-2, or the rows at and after a Morris or intermediate stiffener
                // index. Nothing is reported in this mode.
                if (bOnlyComputeVals)
                {
                    if (sBoltRowIndex == "1")
                    {
                        StiffenerInspector.Ft1WcRd = dAttVal;
                    }
                    else if (sBoltRowIndex == "2")
                    {
                        StiffenerInspector.Ft2WcRd = dAttVal;
                    }
                    else if (sBoltRowIndex == "1-2")
                    {
                        StiffenerInspector.Ft12WcRd = dAttVal;
                    }
                    if (StiffenerInspector.Stiffeners.bMorrisStiffeners && StiffenerInspector.Stiffeners.bTensionMorrisStiffener)
                    {
                        if (sBoltRowIndex == StiffenerInspector.Stiffeners.nMorrisStiffIndex.ToString())
                        {
                            StiffenerInspector.Fti1WcRd = dAttVal;
                        }
                        else if (sBoltRowIndex == ( StiffenerInspector.Stiffeners.nMorrisStiffIndex + 1 ).ToString())
                        {
                            StiffenerInspector.Fti2WcRd = dAttVal;
                        }
                    }
                    if (StiffenerInspector.Stiffeners.bIntermStiffener)
                    {
                        if (sBoltRowIndex == StiffenerInspector.Stiffeners.nIntermStiffIndex.ToString() )
                        {
                            StiffenerInspector.Fti1WcRd_interm = dAttVal;
                        }
                        else if (sBoltRowIndex == ( StiffenerInspector.Stiffeners.nIntermStiffIndex + 1 ).ToString())
                        {
                            StiffenerInspector.Fti2WcRd_interm = dAttVal;
                        }
                    }
                }
                else
                {
                    // impact of stiffeners
                    double dFt1st = 0.0;
                    // Otherwise the stiffener resistances for this label are collected first. Rows
                    // 1 and 2 take the tension and diagonal stiffener values, 1-2 takes the
                    // diagonal value only, and rows at Morris or intermediate stiffeners take
                    // theirs.
                    double dFt12st = 0.0;
                    double dFti1st = 0.0;
                    double dFti1st_interm = 0.0;
                    if (sBoltRowIndex == "1")
                    {
                        dFt1st = StiffenerInspector.FtStRd;
                        dFt12st = StiffenerInspector.FtDiagStRd;
                    }
                    else if (sBoltRowIndex == "2")
                    {
                        dFt1st = StiffenerInspector.FtStRd;
                        dFt12st = StiffenerInspector.FtDiagStRd;
                    }
                    else if (sBoltRowIndex == "1-2")
                    {
                        dFt12st = StiffenerInspector.FtDiagStRd;
                    }
                    if (StiffenerInspector.Stiffeners.bMorrisStiffeners && StiffenerInspector.Stiffeners.bTensionMorrisStiffener)
                    {
                        if (sBoltRowIndex == StiffenerInspector.Stiffeners.nMorrisStiffIndex.ToString() || sBoltRowIndex == ( StiffenerInspector.Stiffeners.nMorrisStiffIndex + 1 ).ToString() )
                        {
                                dFti1st = StiffenerInspector.FtMorrisStRd;
                        }
                    }
                    // --
                    if (StiffenerInspector.Stiffeners.bIntermStiffener)
                    {
                        if (sBoltRowIndex == StiffenerInspector.Stiffeners.nIntermStiffIndex.ToString() || sBoltRowIndex == ( StiffenerInspector.Stiffeners.nIntermStiffIndex + 1 ).ToString())
                        {
                            dFti1st_interm = StiffenerInspector.FtIntermStRd;
                        }
                    }
                    // --
                    if (Math.Abs(dFt1st) > 0.000001)
                    {
                        // A tension stiffener share counts only while row 1 or row 2 exceeds its
                        // own web resistance. For example, forces 100 and 80 against 150 and 120
                        // give −100 and −80, so the share is dropped. For a haunch, label 2 also
                        // drops it when the first spacing exceeds top offset[2].
                        if (Math.Max(2.0 * (StiffenerInspector.Ft1Ed - StiffenerInspector.Ft1WcRd), 2 * (StiffenerInspector.Ft2Ed - StiffenerInspector.Ft2WcRd)) < 0.0)
                        {
                            dFt1st = 0.0;
                        }
                        else if (m_EC3Joint == EC3Joints.FlangeHaunch && sBoltRowIndex == "2" && m_BoltPattern.IntermedDistRows[0] > BoltVerticalTopOffset[2])
                        {
                            dFt1st = 0.0;
                        }
                    }
                    // The diagonal share uses the same test after half the tension stiffener share
                    // is subtracted from each row's excess. It is dropped under the same haunch
                    // condition.
                    if (Math.Abs(dFt12st) > 0.000001)
                    {
                        if (Math.Max(2.0 * (StiffenerInspector.Ft1Ed - StiffenerInspector.Ft1WcRd - dFt1st / 2.0), 2.0 * (StiffenerInspector.Ft2Ed - StiffenerInspector.Ft2WcRd - dFt1st / 2.0)) < 0.0)
                        {
                            dFt12st = 0.0;
                        }
                        else if (m_EC3Joint == EC3Joints.FlangeHaunch && sBoltRowIndex == "2" && m_BoltPattern.IntermedDistRows[0] > BoltVerticalTopOffset[2])
                        {
                            dFt12st = 0.0;
                        }
                    }
                    if (Math.Abs(dFti1st) > 0.000001)
                    {
                        // The Morris share is dropped when both row excesses fall below −1e-6.
                        // When the stiffener index is 0, only the second row's excess is tested.
                        if ((StiffenerInspector.Stiffeners.nMorrisStiffIndex != 0 &&
                            Math.Max(2.0 * (StiffenerInspector.Fti1Ed - StiffenerInspector.Fti1WcRd), 2.0 * (StiffenerInspector.Fti2Ed - StiffenerInspector.Fti2WcRd)) < -0.000001)
                            || (StiffenerInspector.Stiffeners.nMorrisStiffIndex == 0 && StiffenerInspector.Fti2Ed - StiffenerInspector.Fti2WcRd < -0.000001))
                        {
                            dFti1st = 0.0;
                        }
                    }
                    if (Math.Abs(dFti1st_interm) > 0.000001)
                    {
                        if ((StiffenerInspector.Stiffeners.nIntermStiffIndex != 0 &&
                            Math.Max(2.0 * (StiffenerInspector.Fti1Ed_interm - StiffenerInspector.Fti1WcRd_interm), 2.0 * (StiffenerInspector.Fti2Ed_interm - StiffenerInspector.Fti2WcRd_interm)) < -0.000001)
                            || (StiffenerInspector.Stiffeners.nIntermStiffIndex == 0 && StiffenerInspector.Fti2Ed_interm - StiffenerInspector.Fti2WcRd_interm < -0.000001))
                        {
                            dFti1st_interm = 0.0;
                        }
                    }
                    // --  
                    AddReportLine(Prompts.Instance["JCheck_TensionResistance_Title"]);
                    // With no share left, only the base web formula is reported and the value is
                    // unchanged.
                    if (dFt1st < 0.000001 && dFt12st < 0.000001 && dFti1st < 0.000001
                        && dFti1st_interm < 0.000001)
                    {
                        AddReportLine(GenericString.Format( Prompts.Instance["JCheck_TensionResistance_Formula1"], 
                            sBoltRowIndex, sBoltRowIndex, sBoltRowIndex ) );
                        AddReportLine(GenericString.Format( Prompts.Instance["JCheck_TensionResistance_Values1"], sBoltRowIndex,
                            dOmega, dMin, m_MainBeamProfData.tw * StiffenerInspector.twc_WebDoublerInfluence,
                            (double)m_ConnObjYieldingStrength[1], dGammaMO ));
                    }
                    else
                    {
                        string s1= GenericString.Format( Prompts.Instance["JCheck_TensionResistance_Formula1"], 
                            sBoltRowIndex, sBoltRowIndex, sBoltRowIndex ) ;
                        string s2 = GenericString.Format( Prompts.Instance["JCheck_TensionResistance_Values1"], sBoltRowIndex,
                            dOmega, dMin, m_MainBeamProfData.tw * StiffenerInspector.twc_WebDoublerInfluence,
                            (double)m_ConnObjYieldingStrength[1], dGammaMO );
                        string s3 = "";
                        string s4 = "";
                        if (Math.Abs(dFt1st) > 0.000001)
                        {
                            // For a haunch whose first spacing exceeds top offset[2], the full
                            // stiffener share is added; otherwise half is added. For example, a
                            // share of 80 adds 80 or 40.
                            if (m_EC3Joint == EC3Joints.FlangeHaunch && m_BoltPattern.IntermedDistRows[0] > BoltVerticalTopOffset[2])
                            {
                                s3 = " " + Prompts.Instance["JCheck_TensionStiff_Influence_Formula2"];
                                s4 = " " + GenericString.Format(Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"], dFt1st);
                                dAttVal = dAttVal + dFt1st;
                            }
                            else
                            {
                                s3 = " " + Prompts.Instance["JCheck_TensionStiff_Influence_Formula"];
                                s4 = " " + GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Influence_Formula_Vals"], dFt1st);
                                dAttVal = dAttVal + 0.5 * dFt1st;
                            }

                        }
                        if (Math.Abs(dFt12st) > 0.000001)
                        {
                            // The 1-2 group takes the full diagonal share, and single rows take
                            // half of it.
                            if(sBoltRowIndex=="1-2")
                            {
                                s3 = s3 + " " + Prompts.Instance["JCheck_DiagonalTension_Influence_Formula"];
                                s4 = s4 + " " + GenericString.Format(Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"], dFt12st);
                                dAttVal = dAttVal + dFt12st;
                            }
                            else
                            {
                                s3 = s3 + " " + Prompts.Instance["JCheck_DiagonalTension_Influence_Formula2"];
                                s4 = s4 + " " + GenericString.Format(Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals2"], dFt12st);
                                dAttVal = dAttVal + 0.5 * dFt12st;
                            }
                        }
                        // Morris and intermediate shares are added only for flange haunches. Index
                        // 0, or a first spacing beyond the offset for Morris, adds the full share;
                        // any other case adds half.
                        if (m_EC3Joint == EC3Joints.FlangeHaunch && Math.Abs(dFti1st) > 0.000001)
                        {
                            if (m_BoltPattern.IntermedDistRows[0] > BoltVerticalTopOffset[2] && StiffenerInspector.Stiffeners.nMorrisStiffIndex == 0)
                            {
                                s3 = s3 + " " + Prompts.Instance["JCheck_MorrisStiff_Influence_Formula2"];
                                s4 = s4 + " " + GenericString.Format(Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"], dFti1st);
                                dAttVal = dAttVal + dFti1st;
                            }
                            else
                            {
                                s3 = s3 + " " + Prompts.Instance["JCheck_MorrisStiff_Influence_Formula"];
                                s4 = s4 + " " + GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Influence_Formula_Vals"], dFti1st);
                                dAttVal = dAttVal + 0.5 * dFti1st;
                            }
                        }
                        if (m_EC3Joint == EC3Joints.FlangeHaunch && Math.Abs(dFti1st_interm) > 0.000001)
                        {
                            if (StiffenerInspector.Stiffeners.nIntermStiffIndex== 0)
                            {
                                s3 = s3 + " " + Prompts.Instance["JCheck_IntermStiff_Influence_Formula2"];
                                s4 = s4 + " " + GenericString.Format(Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"], dFti1st_interm);
                                dAttVal = dAttVal + dFti1st_interm;
                            }
                            else
                            {
                                s3 = s3 + " " + Prompts.Instance["JCheck_IntermStiff_Influence_Formula"];
                                s4 = s4 + " " + GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Influence_Formula_Vals"], dFti1st_interm);
                                dAttVal = dAttVal + 0.5 * dFti1st_interm;
                            }
                        }
                        AddReportLine( s1 + s3);
                        AddReportLine( s2 + s4 );
                    }
                    // The final line reports the value including any shares. The same value is
                    // returned to the caller for the minimum.
                    AddReportLine(GenericString.Format( Prompts.Instance["JCheck_TensionResistance_Values_Final"], 
                                sBoltRowIndex, dAttVal ) );
                }
            }
            return dAttVal;
        }
        /// <summary>
        /// Column flange T-stub for one row or group. The number of dash-separated labels gives the
        /// row count for the bolt terms. It uses the main profile tf, the yield strength at index
        /// 1, and the backing plate thickness with the yield strength at index 0. With prying the
        /// result is the minimum of modes 1, 2 and 3; without prying it is the minimum of mode 1-2
        /// and mode 3.
        /// </summary>
        private double ComputeDesignTensionResistance_ColumnBending(double dM, double dN, 
                        int nBoltRowIndex, double[] dLeff1, string sBoltRowIndex)
        {
            double dAttVal = 0.0;
            double dFt1, dFt2, dFt3, dFt12;
            bool bPE;
            int j = 1;
            string[] s = sBoltRowIndex.Split('-');
            j = s.Length;
            TStubCheck(dM, dN, dLeff1[nBoltRowIndex], m_MainBeamProfData.tf, m_ConnObjYieldingStrength[1], m_ConnObjThickness[2],
                       m_ConnObjYieldingStrength[0], j, out bPE, out dFt1, out dFt2, out dFt3, out dFt12);
            if (nBoltRowIndex < dLeff1.Length)
            {
                AddReportLine( Prompts.Instance["JCheck_TensionResistance_Bending"] );
                if (bPE)
                {
                    dAttVal = Math.Min(Math.Min(dFt1, dFt2), dFt3);
                    AddReportLine( GenericString.Format( Prompts.Instance["JCheck_TensionResistance_Formula2"], sBoltRowIndex ) );
                    AddReportLine( GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Formula2_Vals"],
                        sBoltRowIndex, dFt1, dFt2, dFt3 ) );
                    AddReportLine( GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Bending_Final"],
                        sBoltRowIndex, dAttVal ) );
                }
                else
                {
                    dAttVal = Math.Min(dFt12, dFt3);
                    AddReportLine( GenericString.Format( Prompts.Instance["JCheck_TensionResistance_Formula3"], sBoltRowIndex ) );
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Formula3_Vals"],
                        sBoltRowIndex, dFt12, dFt3));
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Bending_Final"],
                        sBoltRowIndex, dAttVal));
                }
            }
            return dAttVal;
        }
        /// <summary>
        /// End-plate T-stub, run like the column version. The plate thickness and yield strength
        /// come from index 0, and the backing plate from thickness index 2. Group callers skip it
        /// for groups that involve the extension.
        /// </summary>
        private double ComputeDesignTensionResistance_EndPlateBending(double dM, double dN, int nBoltRowIndex, double[] dLeff1, string sBoltRowIndex)
        {
            double dAttVal = 0.0;
            double dFt1, dFt2, dFt3, dFt12;
            bool bPE = true;
            int j = 1;
            string[] s = sBoltRowIndex.Split('-');
            j = s.Length;
            TStubCheck(dM, dN, dLeff1[nBoltRowIndex], m_ConnObjThickness[0], m_ConnObjYieldingStrength[0], m_ConnObjThickness[2],
                       m_ConnObjYieldingStrength[0], j, out bPE, out dFt1, out dFt2, out dFt3, out dFt12);
            if (nBoltRowIndex < dLeff1.Length)
            {
                    AddReportLine(Prompts.Instance["JCheck_TensionResistanceEndPl_Bending"]);
                    if (bPE)
                    {
                        dAttVal = Math.Min(Math.Min(dFt1, dFt2), dFt3);
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Formula4"], sBoltRowIndex));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Formula4_Vals"],
                            sBoltRowIndex, dFt1, dFt2, dFt3));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Bending_Final2"],
                            sBoltRowIndex, dAttVal));
                    }
                    else
                    {
                        dAttVal = Math.Min(dFt12, dFt3);
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Formula5"], sBoltRowIndex));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Formula5_Vals"],
                            sBoltRowIndex, dFt12, dFt3));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistance_Bending_Final2"],
                            sBoltRowIndex, dAttVal));
                    }
            }
           return dAttVal;
        }
        /// <summary>
        /// Beam web tension: the smaller effective length times the beam web thickness times the
        /// yield strength at index 2, over γM0. For example, 130 · 10 · 275 / 1.0 = 357500.
        /// </summary>
        private double ComputeDesignTensionResistance_BeamTension(int nBoltRowIndex, double dGammaM0, 
                double[] dLeff1, double[] dLeff2, string sBoltRowIndex)
        {
            double dAttVal = 0.0;
            if (nBoltRowIndex < dLeff1.Length)
            {
                double dMin = Math.Min(dLeff1[nBoltRowIndex], dLeff2[nBoltRowIndex]);
                dAttVal = dMin * m_dBeamWebThickness * m_ConnObjYieldingStrength[2] / dGammaM0; 
                AddReportLine( Prompts.Instance["JCheck_TensionResistanceWeb_Title"] );
                AddReportLine( GenericString.Format( Prompts.Instance["JCheck_TensionResistanceWeb_Formula1"], sBoltRowIndex, sBoltRowIndex) );
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionResistanceWeb_Values1"],
                    sBoltRowIndex, dMin, m_dBeamWebThickness, m_ConnObjYieldingStrength[1],dGammaM0) );
                AddReportLine( GenericString.Format( Prompts.Instance["JCheck_TensionResistanceWeb_Values_Final"], 
                        sBoltRowIndex, dAttVal) );
                        
            }
            return dAttVal;
        }
        /// <summary>
        /// Column effective lengths without stiffeners. Each row gets circular 2πm and non-circular
        /// 4m + 1.25e, with leff,1 as the smaller and leff,2 as the non-circular. For m 30 and e 40
        /// this is 188.5 and 170, so both are 170. Row 1 in the end case is also limited by e1; e1
        /// 50 brings both to 135.
        /// </summary>
        private void ComputeEffectiveLengths_Unstiffened(double dM, double dE, double dE1, int nNumberOfBolts,
                                                        out double[] dLeff1, out double[] dLeff2)
        {
            dLeff1 = new double[nNumberOfBolts];
            dLeff2 = new double[nNumberOfBolts];
            double dMin1 = 2 * Math.PI * dM;
            double dMin2 = 4 * dM + 1.25 * dE;
            double dMin = Math.Min(dMin1, dMin2);
            double dMin2Column = dMin2;
            // top row (if case)
            double dMinColumn, dMin2UpperColumn;
            if (bColumnEndCase)
            {
                dMin1 = Math.Min(2 * Math.PI * dM, Math.PI * dM + 2*dE1);
                dMin2 = Math.Min( 4 * dM + 1.25 * dE, 2*dM + 0.625*dE + dE1);
                dMinColumn = Math.Min(dMin1, dMin2);
                dMin2UpperColumn = dMin2;
            }
            else
            {
                dMinColumn = dMin;
                dMin2UpperColumn = dMin2Column;
            }
            // -- 
            for (int i = 1; i < nNumberOfBolts; i++)
            {
                if (i == 1)
                {
                    dLeff1[i] = dMinColumn;
                    dLeff2[i] = dMin2UpperColumn;
                }
                else
                {
                    dLeff1[i] = dMin;
                    dLeff2[i] = dMin2Column;
                }
            }
        }
        private void ComputeEffectiveLengths_Stiffened(double dM, double dE, double dE1, int nNumberOfBolts,
                                    out double[] dLeff1, out double[] dLeff2)
        {
            dLeff1 = new double[nNumberOfBolts];
            dLeff2 = new double[nNumberOfBolts];
            if (m_EC3Joint == EC3Joints.MomentEndPlate)
            {
                int dimIntermDistRows = m_BoltPattern.IntermedDistRows.Length;
                double diDiff1 = 0.0;
                double dAlpha = 0.0;
                double dAlpha_bottom = 0.0;
                // Distance for row 1 under a top stiffener: top offset[2] minus the first spacing
                // minus the stiffener weld times 0.8·√2. For example, 100 − 40 − 5.657 = 54.34.
                diDiff1 = m_BoltVerticalTopOffset[2] - m_BoltPattern.IntermedDistRows[0] - 0.8 * Math.Sqrt(2.0) * Welds.dStiffWeldThickness;
                if (dimIntermDistRows > 1)
                {
                    dAlpha = m_BoltPattern.IntermedDistRows[0] + m_BoltPattern.IntermedDistRows[1] - m_BoltVerticalTopOffset[2] - StiffenerInspector.Stiffeners.dThicknessTop -
                       0.8 * Math.Sqrt(2.0) * Welds.dStiffWeldThickness;
                    dAlpha_bottom = m_BoltPattern.IntermedDistRows[dimIntermDistRows - 1] + m_BoltPattern.IntermedDistRows[dimIntermDistRows - 2] -
                       m_BoltVerticalBottomOffset[2] - StiffenerInspector.Stiffeners.dThicknessBottom - 0.8 * Math.Sqrt(2.0) * Welds.dStiffWeldThickness;
                }
                for (int i = 1; i < nNumberOfBolts; i++)
                {
                    // Rows 1 and 2 under top stiffeners, and the last row under bottom stiffeners,
                    // use α·m as the non-circular term. Row 1 uses the distance above, row 2 the
                    // top alpha distance and the last row the bottom one.
                    if ((i == 1 || i == 2) && StiffenerInspector.Stiffeners.bTopStiffeners ||
                         i == nNumberOfBolts - 1 && StiffenerInspector.Stiffeners.bBottomStiffeners)
                    {
                        double dAlphaCoefficent = 0;
                        if (i == 1)
                        {
                            dAlphaCoefficent = Utils.getAlpha(dM / (dM + dE), diDiff1 / (dM + dE));
                        }
                        else if (i == 2)
                        {
                            dAlphaCoefficent = Utils.getAlpha(dM / (dM + dE), dAlpha / (dM + dE));
                        }
                        else if (i == nNumberOfBolts - 1)
                        {
                            dAlphaCoefficent = Utils.getAlpha(dM / (dM + dE), dAlpha_bottom / (dM + dE));
                        }
                        double dMin1 = 2 * Math.PI * dM;
                        double dMin2 = dAlphaCoefficent * dM;
                        dLeff1[i] = Math.Min(dMin1, dMin2);
                        dLeff2[i] = dMin2;
                    }
                    else
                    {
                        double dMin1 = 2 * Math.PI * dM;
                        double dMin2 = 4 * dM + 1.25 * dE;
                        // --
                        dLeff1[i] = Math.Min(dMin1, dMin2);
                        dLeff2[i] = dMin2;
                    }
                }
            }
            else
            {
                for (int i = 1; i < nNumberOfBolts; i++)
                {
                    double dMin1 = 0.0;
                    double dMin2 = 0.0;
                    // For a haunch, row 1 in the end case without a top haunch uses the stiffener
                    // distance from index 0 or 1 when one exists. Its non-circular term then
                    // becomes e1 + α·m − (2m + 0.625e).
                    if ( i == 1 && bColumnEndCase && ! StiffenerInspector.Haunch.bTopHaunch )
                    {
                        if (( StiffenerIndexesOnColumn.Contains( 0 ) || StiffenerIndexesOnColumn.Contains(1)  ))
                        {
                            double diDistance = 0.0;
                            if (StiffenerIndexesOnColumn.Contains(0))
                            {
                                // The distance for index 0 is taken as an absolute value before
                                // the halved thickness and the weld term are subtracted. When both
                                // indexes exist, the smaller distance is used.
                                diDistance = Math.Abs(StiffenerDistancesOnColumn[0, 0]) - StiffenerDistancesOnColumn[0, 1] / 2.0 - 0.8 *
                                    Math.Sqrt(2.0) * StiffenerDistancesOnColumn[0, 2];
                            }
                            if ( StiffenerIndexesOnColumn.Contains(1))
                            {
                                double diDiff2 = StiffenerDistancesOnColumn[1, 0] - StiffenerDistancesOnColumn[1, 1] / 2.0 - 0.8 * Math.Sqrt(2.0) * StiffenerDistancesOnColumn[1, 2];
                                if (diDistance < 0.000001)
                                {
                                    diDistance = diDiff2;
                                }
                                else
                                {
                                    diDistance = Math.Min(diDistance, diDiff2);
                                }
                            }

                            double dAlphaCoefficent = Utils.getAlpha(dM / (dM + dE), diDistance / (dM + dE));
                            dMin1 = Math.Min( 2 * Math.PI * dM, Math.PI * dM + 2 * dE1 );
                            dMin2 = dE1 + dAlphaCoefficent * dM - (2 * dM + 0.625 * dE);
                        }
                        else
                        {
                            dMin1 = Math.Min(2 * Math.PI * dM, Math.PI * dM + 2*dE1);
                            dMin2 = Math.Min( 4 * dM + 1.25 * dE, 2*dM + 0.625*dE + dE1);
                        }
                    }
                    else if (!StiffenerInspector.Haunch.bTopHaunch && ( StiffenerIndexesOnColumn.Contains(i) || StiffenerIndexesOnColumn.Contains(i - 1) ) ||
                        (StiffenerInspector.Haunch.bTopHaunch && ( StiffenerIndexesOnColumn.Contains(nNumberOfBolts - i) || StiffenerIndexesOnColumn.Contains(nNumberOfBolts - i - 1) )))
                    {
                        double diDistance = 0.0;
                        if (!StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(i))
                        {
                            diDistance = StiffenerDistancesOnColumn[i, 0] - StiffenerDistancesOnColumn[i, 1] / 2.0 - 0.8 *
                                Math.Sqrt(2.0) * StiffenerDistancesOnColumn[i, 2];
                        }
                        else if (StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(nNumberOfBolts - i))
                        {
                            diDistance = StiffenerDistancesOnColumn[nNumberOfBolts - i, 0] - StiffenerDistancesOnColumn[nNumberOfBolts - i, 1] / 2.0 - 0.8 * Math.Sqrt(2.0) * StiffenerDistancesOnColumn[nNumberOfBolts - i, 2];
                        }
                        if (!StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(i - 1))
                        {
                            double diDiff2 = m_BoltPattern.IntermedDistRows[i - 1] - StiffenerDistancesOnColumn[i - 1, 0] - StiffenerDistancesOnColumn[i - 1, 1] / 2.0 -
                                0.8 * Math.Sqrt(2.0) * StiffenerDistancesOnColumn[i - 1, 2];
                                if (diDistance < 0.000001)
                                {
                                    diDistance = diDiff2;
                                }
                                else
                                {
                                    diDistance = Math.Min(diDistance, diDiff2);
                                }
                        }
                        else if (StiffenerInspector.Haunch.bTopHaunch && StiffenerIndexesOnColumn.Contains(nNumberOfBolts - i - 1))
                        {
                            double diDiff2 = m_BoltPattern.IntermedDistRows[i] - StiffenerDistancesOnColumn[nNumberOfBolts - i - 1, 0] - StiffenerDistancesOnColumn[nNumberOfBolts - i - 1, 1] / 2.0 - 0.8 * Math.Sqrt(2.0) * StiffenerDistancesOnColumn[nNumberOfBolts - i - 1, 2];
                            if (diDistance < 0.000001)
                            {
                                diDistance = diDiff2;
                            }
                            else
                            {
                                diDistance = Math.Min(diDistance, diDiff2);
                            }
                        }

                        double dAlphaCoefficent = Utils.getAlpha(dM / (dM + dE), diDistance / (dM + dE));
                        // Rows at or after a column stiffener take 2πm against α·m. Under a top
                        // haunch the stiffener lookup is mirrored against the row count.
                        dMin1 = 2 * Math.PI * dM;
                        dMin2 = dAlphaCoefficent * dM;
                    }
                    else
                    {
                        dMin1 = 2 * Math.PI * dM;
                        dMin2 = 4 * dM + 1.25 * dE;
                    }
                    // --
                    dLeff1[i] = Math.Min(dMin1, dMin2);
                    dLeff2[i] = dMin2;
                }
            }
        }
        private void ComputeEffectiveLengths_EndPlate(double dM, double dMx, double dE, double dEx, double dW, int nNumberOfBolts,
                                        out double[] dLeff1, out double[] dLeff2)
        {
            // End-plate effective lengths per row. Extension rows use mx and ex and, unless the
            // stiffener is outside, the gauge w and half the summed column spacings. The row just
            // below the extension uses α·m. All other rows use the plain circular and non-circular
            // terms.
            dLeff1 = new double[nNumberOfBolts];
            dLeff2 = new double[nNumberOfBolts];

            int dimIntermeDistRows = m_BoltPattern.IntermedDistRows.Length;
            double diCol = 0;
            int i;
            // --
            for (i = 0; i < m_BoltPattern.IntermedDistCols.Length; i++)
            {
                diCol += m_BoltPattern.IntermedDistCols[i];
            }
            int nNumberOuterBolts = m_NumberOfOuterBolts[0];
            // --
            double dAlpha = 0.0;
            if (dimIntermeDistRows > 1)
            {
                if ( m_EC3Joint == EC3Joints.MomentEndPlate )
                {
                    dAlpha = m_BoltPattern.IntermedDistRows[0] + m_BoltPattern.IntermedDistRows[1] - m_BoltVerticalTopOffset[2] - m_dSecBeamFlange -
                        0.8 * Math.Sqrt(2.0) * Welds.dFlangeWeldThickness;
                }
                else
                {
                    double dAlpha2 = m_BoltPattern.IntermedDistRows[0];
                    if (StiffenerInspector.Haunch.bTopHaunch)
                    {
                        nNumberOuterBolts = 0;
                        double fTmp = 0;
                        for (i = 0; i < m_BoltPattern.IntermedDistRows.Length; i++)
                        {
                              fTmp += m_BoltPattern.IntermedDistRows[i];
                              if (!(fTmp < m_BoltVerticalTopOffset[2] )) break;
                              nNumberOuterBolts++; 
                        }
                    }
                    for (i = 0; i < nNumberOuterBolts; i++)
                    {
                        dAlpha2 = dAlpha2 + m_BoltPattern.IntermedDistRows[i];
                    }
                    dAlpha = dAlpha2 - m_BoltVerticalTopOffset[2] - m_dSecBeamFlange - 0.8 * Math.Sqrt(2.0) * Welds.dFlangeWeldThickness;
                }
            }

            double dAlphaCoefficent = Utils.getAlpha(dM / (dM + dE), dAlpha / (dM + dE));
            for (i = 1; i < nNumberOfBolts; i++)
            {
                double dMin1 = 0.0;
                double dMin2 = 0.0;
                if ( ( m_EC3Joint == EC3Joints.MomentEndPlate  && i == 1 ) || 
                     ( m_EC3Joint == EC3Joints.FlangeHaunch && i <= nNumberOuterBolts ) )
                {
                    // With an outside top stiffener only the two plain terms apply. The w and
                    // half-width terms are added in the other branch.
                    if (m_bOutsideTopStiffener)
                    {
                        dMin1 = Math.Min ( 2 * Math.PI * dMx, Math.PI * dMx + 2 * dE);
                        dMin2 = Math.Min ( 4 * dMx + 1.25 * dEx, dE + 2 * dMx + 0.625 * dEx);
                    }
                    else
                    {
                        // For mx 30, ex 40, e 50, w 100 and spacings summing to 200, the circular
                        // minimum is 188.5. The non-circular minimum is min(170, 135, 100, 135) =
                        // 100, so both lengths are 100.
                        dMin1 = Math.Min ( 2 * Math.PI * dMx, Math.Min( Math.PI * dMx + dW, Math.PI * dMx + 2 * dE));
                        dMin2 = Math.Min ( Math.Min ( 4 * dMx + 1.25 * dEx, dE + 2 * dMx + 0.625 * dEx), Math.Min( 0.5 * diCol, 0.5 * dW + 2 * dMx + 0.625 * dEx));
                    }
                }
                else if ( ( m_EC3Joint == EC3Joints.MomentEndPlate  && i == 2 ) || 
                    ( m_EC3Joint == EC3Joints.FlangeHaunch && i == nNumberOuterBolts + 1))
                {
                    // The alpha coefficient comes from the flange-side distance of the end plate,
                    // using the same alpha distance as the group method.
                    dMin1 = 2 * Math.PI * dM;
                    dMin2 = dAlphaCoefficent * dM;
                }
                else
                {
                    dMin1 = 2 * Math.PI * dM;
                    dMin2 = 4 * dM + 1.25 * dE;
                }
                dLeff1[i] = Math.Min(dMin1, dMin2);
                dLeff2[i] = dMin2;
            }
        }
        /// <summary>
        /// End-plate geometry. e is the smaller outer column spacing, ex the first row spacing, and
        /// w the middle column spacing. mx is the gap between the top offset and the first row,
        /// less the flange weld, and for a top haunch also includes the haunch height. m is the
        /// smaller of the gaps from each side to the web face, after the web weld. n and n_b are
        /// each limited to 1.25m.
        /// </summary>
        private void ComputeGeometricalParameters4EndPlate(out double dM, out double dE, out double dE_min,
            out double dN, out double dEx, out double dMx, out double dW, out double dE_min_b, out double dN_b)
        {
            int dimBoltDistColsIdx = m_BoltPattern.IntermedDistCols.Length;
            int nNht2Idx = m_BoltPattern.nh / 2;
            dM = 0;
            dE = Math.Min(m_BoltPattern.IntermedDistCols[0], m_BoltPattern.IntermedDistCols[dimBoltDistColsIdx - 1]);
            dEx = m_BoltPattern.IntermedDistRows[0];
            if (m_EC3Joint == EC3Joints.MomentEndPlate)
            {
                // For an end plate, mx = top offset[2] − first spacing − 0.8·√2·flange weld. For
                // example, 100 − 40 − 5.657 = 54.34.
                dMx = m_BoltVerticalTopOffset[2] - m_BoltPattern.IntermedDistRows[0] - 0.8 * Math.Sqrt(2.0) * Welds.dFlangeWeldThickness;
            }
            else
            {
                double diEx = m_BoltPattern.IntermedDistRows[0];
                for (int j = 1; j < NumberOfOuterBolts[0]; j++)
                {
                    diEx += m_BoltPattern.IntermedDistRows[j];
                }
                if(StiffenerInspector.Haunch.bTopHaunch)
                {
                    dMx = m_BoltVerticalTopOffset[2] + StiffenerInspector.Haunch.dTopHaunchHeight - diEx - 0.8 * Math.Sqrt(2.0) * Welds.dFlangeWeldThickness;
                }
                else
                {
                    dMx = m_BoltVerticalTopOffset[2] - diEx - 0.8 * Math.Sqrt(2.0) * Welds.dFlangeWeldThickness;
                }
            }
            // --
            dW = m_BoltPattern.IntermedDistCols[dimBoltDistColsIdx / 2];
            // Calculations below represent tables and constraints are BRANCHED OFF if necessary
            dE_min = dEx;
            dE_min_b = Math.Min(dE, Math.Min(m_BoltPattern.IntermedDistCols[0] + m_BoltHorizontalLeftOffset[1],
                        m_BoltPattern.IntermedDistCols[dimBoltDistColsIdx - 1] + m_BoltHorizontalRightOffset[1]));
            // Half of W minus tw, less the web weld term, is the distance the outer columns are
            // measured against.
            double dDiff1 = (m_MainBeamProfData.W - m_MainBeamProfData.tw) / 2.0 - Welds.dWebWeldThickness * 0.8 * Math.Sqrt(2.0);
            double dDiff2 = 0.0;
            double dDiff3 = 0.0;
            double dDiff4 = 0.0;
            int i;
            // Adds column spacings from the left up to the middle bolt. Each partial sum that
            // still falls short of that distance sets the remaining gap. With spacings 50, 100, 50
            // and a half-width of 89.34, the gap is 39.34.
            for ( i = 0; i < nNht2Idx + 1; i++ )
            {
                dDiff2 += m_BoltPattern.IntermedDistCols[i];
                if (dDiff2 < dDiff1 - m_BoltHorizontalLeftOffset[1])
                {
                    dDiff3 = dDiff1 - m_BoltHorizontalLeftOffset[1] - dDiff2;
                }
            }
            dDiff2 = 0.0;
            for (i = dimBoltDistColsIdx - 1; i > nNht2Idx; i--)
            {
                dDiff2 += m_BoltPattern.IntermedDistCols[i];
                if (dDiff2 < dDiff1 - m_BoltHorizontalRightOffset[1])
                {
                    dDiff4 = dDiff1 - m_BoltHorizontalRightOffset[1] - dDiff2;
                }
            }
            // --
            dM = Math.Min(dDiff3, dDiff4);
            // n is the smaller of emin and 1.25m. For example, emin 40 and m 39.34 give 40 against
            // 49.2, so n = 40.
            dN = Math.Min(dE_min, 1.25 * dM);
            dN_b = Math.Min(dE_min_b, 1.25 * dM);
        }
        private void ComputeGeometricalParameters4Column(bool bIndividualCheck, out double dM,
            out double dE, out double dE_min, out double dN, out double dE1, out double[] dP)
        {
            dP = new double[m_BoltPattern.nv - NumberOfOuterBolts[1] + 1];
            dM = 0;
            dE = 0;
            dE_min = 0;
            dN = 0;
            dE1 = 0;
            int nBoltIdx = m_BoltPattern.nh / 2;
            int dimIdx = m_BoltPattern.IntermedDistCols.Length;
            // Column geometry works the same way as the end plate, but the half-width is (W −
            // tw)/2 − 0.8·R. For example, W 200, tw 10 and R 15 give 83. With spacings 50, 100, 50
            // this makes m = 33, e = 50 and n = min(50, 41.25) = 41.25.
            double dW = (m_MainBeamProfData.W - m_MainBeamProfData.tw) / 2 - m_MainBeamProfData.R * 0.8;
            dE = Math.Min(m_BoltPattern.IntermedDistCols[0] + m_BoltHorizontalLeftOffset[1],
                        m_BoltPattern.IntermedDistCols[dimIdx - 1] + m_BoltHorizontalRightOffset[1]);
            dE_min = Math.Min(dE, Math.Min(m_BoltPattern.IntermedDistCols[0], m_BoltPattern.IntermedDistCols[dimIdx - 1]));
            // e1 is the first row spacing plus top offset[1], and it drives the end-case test in
            // both fill methods.
            dE1 = m_BoltPattern.IntermedDistRows[0] + m_BoltVerticalTopOffset[1];
            double dDiff1 = 0.0;
            double dDiff2 = 0.0;
            double dDiff3 = 0.0;
            for (int i = 0; i < nBoltIdx + 1; i++)
            {
                dDiff1 += m_BoltPattern.IntermedDistCols[i];
                if (dDiff1 < dW - m_BoltHorizontalLeftOffset[1])
                {
                    dDiff2 = dW - m_BoltHorizontalLeftOffset[1] - dDiff1;
                }
            }
            dDiff1 = 0.0;
            for (int i = dimIdx - 1; i > nBoltIdx; i--)
            {
                dDiff1 += m_BoltPattern.IntermedDistCols[i];
                if (dDiff1 < dW - m_BoltHorizontalRightOffset[1])
                {
                    dDiff3 = dW - m_BoltHorizontalRightOffset[1] - dDiff1;
                }
            }
            dM = Math.Min(dDiff2, dDiff3);
            dN = Math.Min(dE_min, 1.25 * dM);
            // Pitches are filled only for groups, and the individual check leaves them at zero.
            if (bIndividualCheck == false)
            {
                // Row 1 takes the second spacing as its pitch. Later rows average their two
                // neighbouring spacings while index i+1 stays inside the spacing array, and
                // otherwise take the spacing above. For example, 80, 100, 120 give 90 and 110, and
                // the last row takes 120.
                dP[1] = m_BoltPattern.IntermedDistRows[1];
                for (int i = 2; i < m_BoltPattern.nv - NumberOfOuterBolts[1] + 1; i++)
                {
                    if ((i + 1) < m_BoltPattern.IntermedDistRows.Length)
                    {
                        dP[i] = (m_BoltPattern.IntermedDistRows[i - 1] + m_BoltPattern.IntermedDistRows[i]) / 2.0;
                    }
                    else
                    {
                        dP[i] = m_BoltPattern.IntermedDistRows[i - 1];
                    }
                }
            }
        }
        private bool ContainsIgnoredBolt(int[] nConsideredBoltRows, bool[] bIgnoredBoltRows )
        {
            for (int i = 0; i < nConsideredBoltRows.Length; i++)
            {
                // A row number outside the flag array counts as not ignored. Any in-range row that
                // is flagged makes the group ignored.
                if (bIgnoredBoltRows.Length > nConsideredBoltRows[i] && bIgnoredBoltRows[nConsideredBoltRows[i]] == true)
                {
                    return true;
                }
            }
            return false;
        }
        private bool ContainsAnInnerStiffener(int[] nConsideredBoltRows, int nSide)
        {
            // Side 0 checks column stiffeners, side 1 end-plate stiffeners and side 2 both. Every
            // row of the group except the last is compared. For example, group 2-3-4 with a
            // stiffener at 3 returns true, but with a stiffener only at 4 it returns false.
            if (StiffenerIndexesOnColumn.Count > 0 && (nSide == 0 || nSide == 2))
            {
                if (!StiffenerInspector.Haunch.bTopHaunch )
                {
                    for (int i = 0; i < nConsideredBoltRows.Length - 1; i++)
                    {
                        if ( StiffenerIndexesOnColumn.Contains ( nConsideredBoltRows[i] ) )
                        {
                            return true;
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < nConsideredBoltRows.Length - 1; i++)
                    {
                        // Under a top haunch each row is mirrored as nv minus the row before the
                        // lookup. With nv 6, row 2 is looked up as 4.
                        if (StiffenerIndexesOnColumn.Contains(m_BoltPattern.nv - nConsideredBoltRows[i]))
                        {
                            return true;
                        }
                    }
                }
            }
            if (StiffenerIndexesOnEndPlate.Count > 0 && ( nSide == 1 || nSide == 2))
            {
                if (!StiffenerInspector.Haunch.bTopHaunch )
                {
                    for (int i = 0; i < nConsideredBoltRows.Length - 1; i++)
                    {
                        if (StiffenerIndexesOnEndPlate.Contains(nConsideredBoltRows[i]))
                        {
                            return true;
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < nConsideredBoltRows.Length - 1; i++)
                    {
                        if (StiffenerIndexesOnEndPlate.Contains(m_BoltPattern.nv - nConsideredBoltRows[i]))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }
        private void ComputeHorizontalDistances(double dM, out double[] dHr, out double dHr_sum, out int nNht)
        {
            dHr_sum = 0.0;
            nNht = 0;
            // Lever arms per row, their sum of squares and the count of rows with an arm. The case
            // split matches the one in the shear and tension verification. For rows 1 to 3 with
            // bottom spacings 100, 100, 100 and a reference of 50, the arms are 250, 150 and 50,
            // Σh² = 87500 and the count is 3.
            if (m_EC3Joint == EC3Joints.MomentEndPlate || (!StiffenerInspector.Haunch.bTopHaunch && !StiffenerInspector.Haunch.bBottomHaunch) || (m_EC3Joint == EC3Joints.FlangeHaunch && dM < 0.0 && StiffenerInspector.Haunch.bBottomHaunch)
                || (m_EC3Joint == EC3Joints.FlangeHaunch && dM > 0.0 && StiffenerInspector.Haunch.bTopHaunch))
            {
                dHr = new double[m_BoltPattern.nv - NumberOfOuterBolts[1] + 1];
                // The reference level is the bottom offset plus half the beam flange. Rows below
                // it get no arm and stay at zero.
                double dMinDist = BoltVerticalBottomOffset[2] + (m_dSecBeamFlange / 2.0);
                double dDist = 0.0;
                double dHi;
                for (int i = m_BoltPattern.IntermedDistRows.Length - 1; i > 0; i--)
                {
                    dDist += m_BoltPattern.IntermedDistRows[i];
                    if (dDist >= dMinDist)
                    {
                        dHi = dDist - dMinDist;
                        dHr[i] = dHi;
                        nNht++;
                        dHr_sum = dHr_sum + dHi * dHi;
                    }
                }
                return;
            }
            // --
            double dMinHorDist = 0.0;
            // In the haunch case both bottom outer counts are removed from the array size. Rows
            // above the row limit are skipped, and the reference adds half the haunch flange for a
            // positive moment, otherwise half the beam flange.
            dHr = new double[m_BoltPattern.nv - NumberOfOuterBolts[1] - NumberOfOuterBolts[2] + 1];
            if (StiffenerInspector.Haunch.bBottomHaunch)
            {
                dMinHorDist = BoltVerticalBottomOffset[2];
                if (dM > 0)
                {
                    dMinHorDist = dMinHorDist + (StiffenerInspector.Haunch.dBottomHaunchFlange / 2.0);
                }
                else
                {
                    dMinHorDist = dMinHorDist +( m_dSecBeamFlange / 2.0);
                }
            }
            else
            {
                dMinHorDist = BoltVerticalBottomOffset[2];
                if (dM > 0)
                {
                    dMinHorDist = dMinHorDist + ( StiffenerInspector.Haunch.dTopHaunchFlange / 2.0); 
                }
                else
                {
                    dMinHorDist = dMinHorDist + (m_dSecBeamFlange / 2.0);
                }
            }
            double dHorDist = 0.0;
            double dH1 = 0.0;
            int nRowsNumber =m_BoltPattern.IntermedDistRows.Length - 1 - NumberOfOuterBolts[1] - NumberOfOuterBolts[2];
            for (int i = m_BoltPattern.IntermedDistRows.Length - 1; i > 0; i--)
            {
                dHorDist += m_BoltPattern.IntermedDistRows[i];
                if (dHorDist >= dMinHorDist && i <= nRowsNumber)
                {
                    dH1 = dHorDist - dMinHorDist;
                    dHr[i] = dH1;
                    nNht++;
                    dHr_sum = dHr_sum + dH1 * dH1;
                }
            }
        }
        #endregion
        #region Utils
        private double getAlphaV() // The values depends on a particular bolt 
        {
            // Shear factor αv is 0.6 for unthreaded bolts or material 4.6, 5.6 or 8.8, and 0.5 for
            // any other material string.
            if (m_ThreadCondition == eBoltThreadCondition.Unthreaded)
            {
                return 0.6;
            }
            if (m_sBoltMaterial == "4.6" || m_sBoltMaterial == "5.6" || m_sBoltMaterial == "8.8")
            {
                return 0.6;
            }
            return 0.5;
        }
        #endregion
    }
}
