/*
 * A Windows Forms user control that shows one grid row per connected secondary beam of a steel
 * joint design. Each row holds a maximum moment, axial force and shear (M, N, V), and the control
 * keeps these values stored on the joint as named loading cases. Each setJoint overload stores the
 * design in its own field and restores the "AutomaticValues" flag. It then chooses which columns
 * stay editable and calls callSetJoint, which builds the grid and fills every row through
 * setSimpleMaxTorsorsValues. That method either recomputes the row's maxima from node effort sets
 * and the joint's other loading cases, or reloads the stored case. Row values from recomputation,
 * cell edits and automatic mode are all written back through callSetJointSimpleMaxTorsorValues.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using DSCROOTSCOMLib;
using AstSTEELAUTOMATIONLib;
using ValsaVel;
using IUnit = AstSTEELAUTOMATIONLib.IUnit;
using IUnitsManager = AstSTEELAUTOMATIONLib.IUnitsManager;
using DSCGEOMCOMLib;
using System.Resources;
using System.Data.SqlClient;
using System.Data.OleDb;

namespace EC3JointDesign
{
    /// <summary>
    /// Summary description for SimpleTorsorsDlg.
    /// </summary>
    public class SimpleTorsorsDlg : System.Windows.Forms.UserControl
    {
        #region members
        /// <summary>
        /// One field per supported design type; the matching setJoint overload fills one of them.
        /// Every other method tests each field for null and acts on every field that is set.
        /// Nothing in this control sets them back to null.
        /// </summary>
        private ShearPlateDesign m_pCurSMRule_ShearPlate;
        private ClipAngleDesign m_pCurSMRule_ClipAngle;
        private MomentEndPlateDesign m_pCurSMRule_MomentEndPlate;
        private SingleSideEndPlateDesign m_pCurSMRule_SingleSideEndPlate;
        private ClipAngleSkewedDesign m_pCurSMRule_ClipAngleSkewed;
        private FlangeHaunchDesign m_pCurSMRule_FlangeHaunch;
        private SingleGussetDesign m_pCurSMRule_SingleGusset;
        private DoubleGussetDesign m_pCurSMRule_DoubleGusset;
        private TripleGussetDesign m_pCurSMRule_TripleGusset;
        /// <summary>
        /// Position in the joint's loading-case collection of the case that supplied the current
        /// maximum M, N or V. They are reset to -1 at the start of a recalculation and stay -1 when
        /// the maximum came only from node effort sets.
        /// </summary>
        private int m_nIdxMaxM;
        private int m_nIdxMaxN;
        private int m_nIdxMaxV;

        /// <summary>
        /// Maxima for the row currently being filled. setSimpleMaxTorsorsValues builds them up
        /// across its steps, then copies them into the grid and the stored loading case.
        /// </summary>
        private double m_dMaxM;
        private double m_dMaxN;
        private double m_dMaxV;

        /// <summary>
        /// 1 means automatic mode, where the row cells are locked and filled with the
        /// m_dfAutomaticVal values; 0 means manual mode. It is persisted on the joint as
        /// module-specific data under "AutomaticValues".
        /// </summary>
        private int m_nAutomaticValues;
        /// <summary>
        /// M, N and V written into a row in automatic mode. computeAutomaticValues sets all three
        /// to 0.
        /// </summary>
        private double m_dfAutomaticValM;
        private double m_dfAutomaticValN;
        private double m_dfAutomaticValV;
        /// <summary>
        /// Grid columns (0 = M, 1 = N, 2 = V) left editable in manual mode when m_bEnableAllCells
        /// is false; -1 means no column. Most setJoint overloads use 2 and 1, and the gusset
        /// overloads use only 1.
        /// </summary>
        private int m_nEnabledColIndex;
        private int m_nEnabledColIndex2;
        /// <summary>
        /// When true, all three columns are editable in manual mode. Only the constructors set it
        /// false, and some setJoint overloads set it true, so once true it stays true for this
        /// control.
        /// </summary>
        private bool m_bEnableAllCells;
        /// <summary>
        /// Supplied by the constructor and combined with m_bJointSupportsShearForce to decide
        /// m_bEnableAllCells.
        /// </summary>
        private bool m_bJointSupportsMoments;
        private bool m_bJointSupportsShearForce;

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Grid with one fixed caption row 0 and data rows 1..n, one per secondary beam, in columns
        /// M, N, V.
        /// </summary>
        private AxASTCONTROLSLib.AxAstOCXGrid axSimpleTorsors;
        /// <summary>
        /// Checkbox that toggles m_nAutomaticValues. Each setJoint hides it, and joints using
        /// detailed torsors also disable it.
        /// </summary>
        private AxASTCONTROLSLib.AxAstCheckBoxControl axCheckAutomaticValues;
        #endregion

        #region constructor
        /// <summary>
        /// Shear-force support defaults to true here; use the two-argument constructor to turn it
        /// off.
        /// </summary>
        public SimpleTorsorsDlg(bool bJointSupportsMoments)
        {
            // This call is required by the Windows.Forms Designer
            InitializeComponent();

            // The control starts hidden; nothing in this control shows it again.
            this.Visible = false;
            // Automatic values start at zero until computeAutomaticValues runs inside setJoint.
            m_dfAutomaticValM = 0;
            m_dfAutomaticValN = 0;
            m_dfAutomaticValV = 0;
            m_bEnableAllCells = false;

            // These two flags are read only by the setJoint overloads that may set
            // m_bEnableAllCells.
            m_bJointSupportsMoments = bJointSupportsMoments;
            m_bJointSupportsShearForce = true;
        }

        /// <summary>
        /// Same setup as the one-argument constructor, with shear-force support taken from the
        /// caller.
        /// </summary>
        public SimpleTorsorsDlg(bool bJointSupportsMoments, bool bJointSupportsShearForce)
        {
            // This call is required by the Windows.Forms Designer
            InitializeComponent();

            this.Visible = false;
            m_dfAutomaticValM = 0;
            m_dfAutomaticValN = 0;
            m_dfAutomaticValV = 0;
            m_bEnableAllCells = false;

            m_bJointSupportsMoments = bJointSupportsMoments;
            m_bJointSupportsShearForce = bJointSupportsShearForce;
        }

        ~SimpleTorsorsDlg()
        {
        }
        #endregion

        #region public methods

        /// <summary>
        /// Binds a shear-plate design with one grid row. Unlike the other overloads, it never
        /// checks UseDetailedTorsors or the support flags.
        /// </summary>
        public void setJoint(ShearPlateDesign pVal)
        {
            // The checkbox is hidden for every joint type before anything else runs.
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_ShearPlate = pVal;
            // Reads the stored automatic-mode flag. If the read throws, manual mode (0) is assumed
            // and written back to the joint.
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlate, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlate, m_nAutomaticValues, "AutomaticValues");
            }
            // InputObjects[0] and [1] are passed as the main and secondary beams.
            // computeAutomaticValues only zeros the automatic values.
            computeAutomaticValues(m_pCurSMRule_ShearPlate, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).InputObjects)[1]);

            // The flag is forced to 0 after reading, so this joint type always opens in manual
            // mode with the box unchecked. The stored "AutomaticValues" data is not changed here.
            m_nAutomaticValues = 0;
            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

            // In manual mode columns 1 (N) and 2 (V) stay editable and M is locked, unless
            // m_bEnableAllCells is true.
            m_nEnabledColIndex2 = 1;
            m_nEnabledColIndex = 2;

            // The flag goes through callSetJoint by reference. callSetJoint may clear it after
            // recalculating or set it to 1 under detailed torsors, and the result is written back
            // so the next display knows whether to recompute.
            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_ShearPlate.RecalculateSimpleMaxTorsor;
            callSetJoint(m_pCurSMRule_ShearPlate, 1, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_ShearPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            // Applies manual or automatic cell state to the single row after the grid has been
            // built and filled.
            setAutomaticValues(1, m_pCurSMRule_ShearPlate);
        }

        /// <summary>
        /// Binds a clip-angle design with one row, following the same sequence as the shear-plate
        /// overload. The difference is that the stored automatic flag is kept and detailed torsors
        /// are honoured.
        /// </summary>
        public void setJoint(ClipAngleDesign pVal)
        {
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_ClipAngle = pVal;
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngle, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngle, m_nAutomaticValues, "AutomaticValues");
            }

            // With detailed torsors, manual mode is forced and persisted and the checkbox is
            // disabled. callSetJoint will also lock every cell and force recalculation.
            if (((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).UseDetailedTorsors)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngle, m_nAutomaticValues, "AutomaticValues");
                axCheckAutomaticValues.Enabled = false;
            }
            computeAutomaticValues(m_pCurSMRule_ClipAngle, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).InputObjects)[1]);

            // Shows the stored or forced flag. Unlike the shear-plate overload, the flag is not
            // reset after computeAutomaticValues.
            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;
            
            m_nEnabledColIndex2 = 1;
            m_nEnabledColIndex = 2;

            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_ClipAngle.RecalculateSimpleMaxTorsor;
            // One row is built; getInputBeams takes its secondary beam from InputObjects[1].
            callSetJoint(m_pCurSMRule_ClipAngle, 1, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_ClipAngle.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            setAutomaticValues(1, m_pCurSMRule_ClipAngle);
        }

        /// <summary>
        /// Binds a skewed clip-angle design. The steps are identical to the clip-angle overload,
        /// with one row and N and V editable.
        /// </summary>
        public void setJoint(ClipAngleSkewedDesign pVal)
        {
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_ClipAngleSkewed = pVal;
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngleSkewed, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngleSkewed, m_nAutomaticValues, "AutomaticValues");
            }

            // Detailed torsors force manual mode, persist it and disable the checkbox.
            if (((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).UseDetailedTorsors)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngleSkewed, m_nAutomaticValues, "AutomaticValues");
                axCheckAutomaticValues.Enabled = false;
            }
            computeAutomaticValues(m_pCurSMRule_ClipAngleSkewed, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).InputObjects)[1]);

            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

            m_nEnabledColIndex2 = 1;
            m_nEnabledColIndex = 2;

            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_ClipAngleSkewed.RecalculateSimpleMaxTorsor;
            // One row, filled from the loading case named "SimpleMaxTorsor" unless a triple-gusset
            // design is also set on this control.
            callSetJoint(m_pCurSMRule_ClipAngleSkewed, 1, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_ClipAngleSkewed.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            setAutomaticValues(1, m_pCurSMRule_ClipAngleSkewed);
        }

        /// <summary>
        /// Binds a moment end-plate design. In addition to the clip-angle steps, this overload can
        /// make all three columns editable.
        /// </summary>
        public void setJoint(MomentEndPlateDesign pVal)
        {
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_MomentEndPlate = pVal;
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_MomentEndPlate, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_MomentEndPlate, m_nAutomaticValues, "AutomaticValues");
            }

            // Detailed torsors force manual mode and disable the checkbox.
            if (((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).UseDetailedTorsors)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_MomentEndPlate, m_nAutomaticValues, "AutomaticValues");
                axCheckAutomaticValues.Enabled = false;
            }

            // Only when the joint supports both moments and shear force does M become editable as
            // well. This must be set before callSetJoint, which reads it while enabling cells.
            if (m_bJointSupportsMoments && m_bJointSupportsShearForce)
            {
                m_bEnableAllCells = true;
            }

            computeAutomaticValues(m_pCurSMRule_MomentEndPlate, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).InputObjects)[1]);

            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

            m_nEnabledColIndex2 = 1;
            m_nEnabledColIndex = 2;

            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_MomentEndPlate.RecalculateSimpleMaxTorsor;
            // One row; m_bEnableAllCells, set just above, decides how many of its cells are
            // editable.
            callSetJoint(m_pCurSMRule_MomentEndPlate, 1, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_MomentEndPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            setAutomaticValues(1, m_pCurSMRule_MomentEndPlate);
        }

        /// <summary>
        /// Binds a single-side end-plate design. It follows the clip-angle sequence with one row,
        /// and never sets m_bEnableAllCells.
        /// </summary>
        public void setJoint(SingleSideEndPlateDesign pVal)
        {
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_SingleSideEndPlate = pVal;
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_SingleSideEndPlate, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_SingleSideEndPlate, m_nAutomaticValues, "AutomaticValues");
            }

            // Detailed torsors force manual mode and disable the checkbox.
            if (((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).UseDetailedTorsors)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_SingleSideEndPlate, m_nAutomaticValues, "AutomaticValues");
                axCheckAutomaticValues.Enabled = false;
            }
            computeAutomaticValues(m_pCurSMRule_SingleSideEndPlate, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).InputObjects)[1]);

            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;
            
            m_nEnabledColIndex2 = 1;
            m_nEnabledColIndex = 2;

            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_SingleSideEndPlate.RecalculateSimpleMaxTorsor;
            // One row with N and V editable in manual mode.
            callSetJoint(m_pCurSMRule_SingleSideEndPlate, 1, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_SingleSideEndPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            setAutomaticValues(1, m_pCurSMRule_SingleSideEndPlate);
        }

        /// <summary>
        /// Binds a flange-haunch design. Its steps match the moment end-plate overload, including
        /// the all-cells check.
        /// </summary>
        public void setJoint(FlangeHaunchDesign pVal)
        {
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_FlangeHaunch = pVal;
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_FlangeHaunch, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_FlangeHaunch, m_nAutomaticValues, "AutomaticValues");
            }

            // Detailed torsors force manual mode and disable the checkbox.
            if (((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).UseDetailedTorsors)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_FlangeHaunch, m_nAutomaticValues, "AutomaticValues");
                axCheckAutomaticValues.Enabled = false;
            }

            // Both support flags true makes M, N and V editable in manual mode.
            if (m_bJointSupportsMoments && m_bJointSupportsShearForce)
            {
                m_bEnableAllCells = true;
            }

            computeAutomaticValues(m_pCurSMRule_FlangeHaunch, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).InputObjects)[1]);

            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

            m_nEnabledColIndex2 = 1;
            m_nEnabledColIndex = 2;

            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_FlangeHaunch.RecalculateSimpleMaxTorsor;
            // One row is built and filled.
            callSetJoint(m_pCurSMRule_FlangeHaunch, 1, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_FlangeHaunch.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            setAutomaticValues(1, m_pCurSMRule_FlangeHaunch);
        }

        /// <summary>
        /// Binds a single-gusset design with one row. It differs from the end-plate overloads in
        /// leaving only N editable when not all cells are enabled.
        /// </summary>
        public void setJoint(SingleGussetDesign pVal)
        {
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_SingleGusset = pVal;
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_SingleGusset, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_SingleGusset, m_nAutomaticValues, "AutomaticValues");
            }

            // Detailed torsors force manual mode and disable the checkbox.
            if (((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).UseDetailedTorsors)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_SingleGusset, m_nAutomaticValues, "AutomaticValues");
                axCheckAutomaticValues.Enabled = false;
            }

            // Both support flags true overrides the single-column rule below.
            if (m_bJointSupportsMoments && m_bJointSupportsShearForce)
            {
                m_bEnableAllCells = true;
            }

            computeAutomaticValues(m_pCurSMRule_SingleGusset, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).InputObjects)[1]);

            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

            m_nEnabledColIndex2 = 1;
            // -1 disables the second editable column, so in manual mode only column 1 (N) stays
            // editable.
            m_nEnabledColIndex = -1;

            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_SingleGusset.RecalculateSimpleMaxTorsor;
            // One row; the loading case is "SimpleMaxTorsor".
            callSetJoint(m_pCurSMRule_SingleGusset, 1, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_SingleGusset.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            setAutomaticValues(1, m_pCurSMRule_SingleGusset);
        }

        /// <summary>
        /// Binds a double-gusset design with two rows, one per secondary beam (InputObjects[1] and
        /// [2]).
        /// </summary>
        public void setJoint(DoubleGussetDesign pVal)
        {
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_DoubleGusset = pVal;
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, m_nAutomaticValues, "AutomaticValues");
            }

            // Detailed torsors force manual mode and disable the checkbox.
            if (((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).UseDetailedTorsors)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, m_nAutomaticValues, "AutomaticValues");
                axCheckAutomaticValues.Enabled = false;
            }

            // Both support flags true makes all columns editable on both rows.
            if (m_bJointSupportsMoments && m_bJointSupportsShearForce)
            {
                m_bEnableAllCells = true;
            }

            // Only N stays editable in manual mode, as for the single gusset.
            m_nEnabledColIndex2 = 1;
            m_nEnabledColIndex = -1;
            computeAutomaticValues(m_pCurSMRule_DoubleGusset, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).InputObjects)[1]);

            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;
            
            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_DoubleGusset.RecalculateSimpleMaxTorsor;
            // Two rows: row 1 uses the loading case "SimpleMaxTorsor" and row 2 uses
            // "SimpleMaxTorsor2".
            callSetJoint(m_pCurSMRule_DoubleGusset, 2, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_DoubleGusset.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            // Cell state is applied to each row separately, because setAutomaticValues handles one
            // row per call.
            setAutomaticValues(1, m_pCurSMRule_DoubleGusset);
            setAutomaticValues(2, m_pCurSMRule_DoubleGusset);
        }

        /// <summary>
        /// Binds a triple-gusset design with three rows. Because m_pCurSMRule_TripleGusset is now
        /// non-null, every row is named "Beam n" plus the fixed suffix instead of
        /// "SimpleMaxTorsor".
        /// </summary>
        public void setJoint(TripleGussetDesign pVal)
        {
            axCheckAutomaticValues.Visible = false;
            m_pCurSMRule_TripleGusset = pVal;
            try
            {
                m_nAutomaticValues = (int)((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, "AutomaticValues");
            }
            catch (System.Exception ex)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, m_nAutomaticValues, "AutomaticValues");
            }

            // Detailed torsors force manual mode and disable the checkbox.
            if (((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).UseDetailedTorsors)
            {
                m_nAutomaticValues = 0;
                ((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, m_nAutomaticValues, "AutomaticValues");
                axCheckAutomaticValues.Enabled = false;
            }

            // Both support flags true makes all columns editable on all three rows.
            if (m_bJointSupportsMoments && m_bJointSupportsShearForce)
            {
                m_bEnableAllCells = true;
            }

            // Only N stays editable in manual mode.
            m_nEnabledColIndex2 = 1;
            m_nEnabledColIndex = -1;
            computeAutomaticValues(m_pCurSMRule_TripleGusset, (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).InputObjects)[0], (IStraightBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).InputObjects)[1]);

            axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;
            
            int nRecalculateSimpleMaxTorsor = m_pCurSMRule_TripleGusset.RecalculateSimpleMaxTorsor;
            // Three rows map to secondary beams InputObjects[1], [2] and [3] and to loading cases
            // "Beam 1", "Beam 2" and "Beam 3" with the suffix.
            callSetJoint(m_pCurSMRule_TripleGusset, 3, ref nRecalculateSimpleMaxTorsor);
            m_pCurSMRule_TripleGusset.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;

            // Cell state is applied to each of the three rows.
            setAutomaticValues(1, m_pCurSMRule_TripleGusset);
            setAutomaticValues(2, m_pCurSMRule_TripleGusset);
            setAutomaticValues(3, m_pCurSMRule_TripleGusset);
        }

        #endregion

        /// <summary>
        /// Runs after the user edits a grid cell. It saves all three values of the edited row, not
        /// only the changed cell, into that row's loading case on every bound design.
        /// </summary>
        private void axSimpleTorsors_OnGridCellEdited(object sender, AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            double dMaxM = 0;
            double dMaxN = 0;
            double dMaxT = 0;

            // The focused row is the edited one; row 0 is the fixed caption row.
            int nIndex = axSimpleTorsors.GetFocusCellRow();

            dMaxM = axSimpleTorsors.get_ItemDoubleValue(nIndex, 0);
            dMaxN = axSimpleTorsors.get_ItemDoubleValue(nIndex, 1);
            dMaxT = axSimpleTorsors.get_ItemDoubleValue(nIndex, 2);

            // The case name must match the one callSetJoint used for the same row. Without a
            // triple-gusset design, row 1 maps to "SimpleMaxTorsor" and any other row to
            // "SimpleMaxTorsor2". With one, row 2 maps to "Beam 2" plus the suffix.
            if (m_pCurSMRule_TripleGusset == null)
            {
                if (1 == nIndex)
                {
                    callSetJointSimpleMaxTorsorValues(dMaxM, dMaxN, dMaxT, "SimpleMaxTorsor");
                }
                else
                {
                    callSetJointSimpleMaxTorsorValues(dMaxM, dMaxN, dMaxT, "SimpleMaxTorsor2");
                }
            }
            else
            {
                // The index is the grid row, which equals the secondary beam's position in
                // InputObjects.
                callSetJointSimpleMaxTorsorValues(dMaxM, dMaxN, dMaxT, "Beam " + nIndex.ToString() + " #@#@#-");
            }
        }

        /// <summary>
        /// Creates or updates the loading case named sLoadingCaseName on the design's joint so that
        /// it holds exactly three efforts in the order M, N, V. The readers in
        /// setSimpleMaxTorsorsValues depend on that order.
        /// </summary>
        private void setJointSimpleMaxTorsorValues(INodeStressAppModule m_pCurSMRule, double dMaxM, double dMaxN, double dMaxT, string sLoadingCaseName)
        {
            IStressModuleJoint m_curJoint = m_pCurSMRule.Joint;

            bool bAlreadyExists = false;
            JointLoadingCases jointLoadingCases;
            // May be null when the joint has no loading cases; creation below handles that.
            jointLoadingCases = m_curJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
            if (null != jointLoadingCases)
            {
                // Every case that matches is updated, not only the first, and the whole collection
                // is then written back.
                for (int i = 0; i < jointLoadingCases.Count; i++)
                {
                    IJointLoadingCase jointLoadingCase = jointLoadingCases[i];
                    IJointEfforts jointEfforts;
                    jointEfforts = jointLoadingCase.JointEfforts;

                    // A case with the right name but not exactly three efforts is neither updated
                    // nor counted. In that case a second case with the same name is appended
                    // below.
                    if (null != jointEfforts && jointLoadingCase.Name == sLoadingCaseName && 3 == jointEfforts.Count)
                    {
                        IJointEffort jointEffortMaxM = jointEfforts[0];
                        IJointEffort jointEffortMaxN = jointEfforts[1];
                        IJointEffort jointEffortMaxV = jointEfforts[2];

                        jointEffortMaxM.value = dMaxM;
                        jointEffortMaxN.value = dMaxN;
                        jointEffortMaxV.value = dMaxT;
                        bAlreadyExists = true;
                    }
                }

                // Written back even when nothing matched; the creation branch writes the
                // collection again after appending.
                m_curJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, jointLoadingCases);
            }

            if (!bAlreadyExists)
            {
                // No matching case: a new one is built with efforts added in M, N, V order.
                JointLoadingCase jointLoadingCase = m_curJoint.CreateJointLoadingCase();
                JointEfforts jointEfforts = m_curJoint.CreateJointEfforts();

                JointEffort jointEffortMaxM = m_curJoint.CreateJointEffort();
                JointEffort jointEffortMaxN = m_curJoint.CreateJointEffort();
                JointEffort jointEffortMaxV = m_curJoint.CreateJointEffort();

                jointEffortMaxM.value = dMaxM;
                jointEffortMaxN.value = dMaxN;
                jointEffortMaxV.value = dMaxT;

                jointEfforts.Add(jointEffortMaxM);
                jointEfforts.Add(jointEffortMaxN);
                jointEfforts.Add(jointEffortMaxV);

                jointLoadingCase.JointEfforts = jointEfforts;
                jointLoadingCase.Name = sLoadingCaseName;

                // A joint with no collection gets a new one, so the first stored value also
                // creates the collection.
                if (null == jointLoadingCases)
                    jointLoadingCases = m_curJoint.CreateJointLoadingCases();
                jointLoadingCases.Add(jointLoadingCase);
                m_curJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, jointLoadingCases);
            }
        }

        /// <summary>
        /// Fans the same values and case name out to every design field that is set. If more than
        /// one is set, each of their joints receives the case.
        /// </summary>
        private void callSetJointSimpleMaxTorsorValues(double dMaxM, double dMaxN, double dMaxT, string sLoadingCaseName)
        {
            if (m_pCurSMRule_ShearPlate != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_ShearPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
            if (m_pCurSMRule_ClipAngle != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_ClipAngle, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_MomentEndPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_SingleSideEndPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_ClipAngleSkewed, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_FlangeHaunch, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
            if (m_pCurSMRule_SingleGusset != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_SingleGusset, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
            if (m_pCurSMRule_DoubleGusset != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_DoubleGusset, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
            if (m_pCurSMRule_TripleGusset != null)
            {
                setJointSimpleMaxTorsorValues(m_pCurSMRule_TripleGusset, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
            }
        }

        /// <summary>
        /// Rebuilds the grid for nNoRows secondary beams, sets which cells are editable, and fills
        /// each row through setSimpleMaxTorsorsValues. The recalculation flag passed by reference
        /// decides whether rows are recomputed or reloaded.
        /// </summary>
        private void callSetJoint(INodeStressAppModule m_pCurSMRule, int nNoRows, ref int nRecalculateSimpleMaxTorsor)
        {
            IStressModuleJoint m_curJoint = m_pCurSMRule.Joint;
            // The joint's unit manager fills the two unit objects; their symbols are appended to
            // the column captions.
            IUnitsManager unitsMan = m_curJoint.Units;
            IUnit unitM = (IUnit)new UnitClass();
            IUnit unitN = (IUnit)new UnitClass();

            unitsMan.getUnitOfMoment(unitM);
            unitsMan.getUnitOfForce(unitN);

            string m = "???";
            string n = "???";

            m = unitM.getSymbol();
            n = unitN.getSymbol();

            // Column captions come from DbUtils.getUPSPrompt by prompt id.
            string sMaxMStr = DbUtils.getUPSPrompt(41200L);
            string sMaxNStr = DbUtils.getUPSPrompt(41201L);
            string sMaxSStr = DbUtils.getUPSPrompt(41202L);

            // A caption gets its unit in brackets, for example a moment symbol "kNm" gives
            // "<caption> (kNm)". Both force columns use the force unit.
            string sMaxMUnitStr = sMaxMStr + " (" + m + ")";
            string sMaxNUnitStr = sMaxNStr + " (" + n + ")";
            string sMaxSUnitStr = sMaxSStr + " (" + n + ")";

            // Clearing first discards rows and captions left by a previous setJoint on this
            // control.
            axSimpleTorsors.DeleteAllItems();

            // One fixed caption row plus nNoRows data rows. For example, a triple gusset passes 3,
            // giving RowCount 4 and data rows 1..3.
            axSimpleTorsors.FixedRowCount = 1;
            axSimpleTorsors.ColumnCount = 3;
            axSimpleTorsors.ExpandColumnsToFit();

            axSimpleTorsors.RowCount = nNoRows + 1;
            axSimpleTorsors.set_ItemTextValue(0, 0, sMaxMUnitStr);
            axSimpleTorsors.set_ItemTextValue(0, 1, sMaxNUnitStr);
            axSimpleTorsors.set_ItemTextValue(0, 2, sMaxSUnitStr);

            // set column type
            axSimpleTorsors.set_ColumnType(0, eColumnType.ectMasked);
            // Each column is a masked double entry tied to a unit type, moment for M and force for
            // N and V.
            axSimpleTorsors.set_DataTypeForColumn(0, eColumnDataType.ecdtDouble);
            axSimpleTorsors.set_ColumnUnits(0, eColumnUnitType.ecutUnitOfMoment);
            axSimpleTorsors.set_ColumnType(1, eColumnType.ectMasked);
            axSimpleTorsors.set_DataTypeForColumn(1, eColumnDataType.ecdtDouble);
            axSimpleTorsors.set_ColumnUnits(1, eColumnUnitType.ecutUnitOfForce);
            axSimpleTorsors.set_ColumnType(2, eColumnType.ectMasked);
            axSimpleTorsors.set_DataTypeForColumn(2, eColumnDataType.ecdtDouble);
            axSimpleTorsors.set_ColumnUnits(2, eColumnUnitType.ecutUnitOfForce);

            // Detailed torsors lock every data cell and set the flag to 1, so values are always
            // recomputed from efforts and loading cases instead of user input.
            if (m_curJoint.UseDetailedTorsors)
            {
                for (int i = 1; i <= nNoRows; i++)
                {
                    // EnableCell's third argument is 1 to enable and 0 to disable, as used
                    // throughout this control.
                    axSimpleTorsors.EnableCell(i, 0, 0);
                    axSimpleTorsors.EnableCell(i, 1, 0);
                    axSimpleTorsors.EnableCell(i, 2, 0);
                }
                nRecalculateSimpleMaxTorsor = 1;
            }
            else
            {
                for (int i = 1; i <= nNoRows; i++)
                {
                    // Manual joints either open all three columns or lock all of them and then
                    // reopen only the configured columns.
                    if (m_bEnableAllCells)
                    {
                        axSimpleTorsors.EnableCell(i, 0, 1);
                        axSimpleTorsors.EnableCell(i, 1, 1);
                        axSimpleTorsors.EnableCell(i, 2, 1);
                    }
                    else
                    {
                        axSimpleTorsors.EnableCell(i, 0, 0);
                        axSimpleTorsors.EnableCell(i, 1, 0);
                        axSimpleTorsors.EnableCell(i, 2, 0);

                        // -1 marks an unused column slot, as set by the gusset overloads.
                        if (-1 != m_nEnabledColIndex)
                        {
                            axSimpleTorsors.EnableCell(i, m_nEnabledColIndex, 1);
                        }

                        if (-1 != m_nEnabledColIndex2)
                        {
                            axSimpleTorsors.EnableCell(i, m_nEnabledColIndex2, 1);
                        }
                    }
                }
            }

            // setSimpleMaxTorsorsValues clears its flag argument after recomputing. This copy
            // keeps the incoming value so later rows can decide recalculation from the same
            // starting state as row 1.
            int nRecalculateSimpleMaxTorsorAtTheFirst = nRecalculateSimpleMaxTorsor;
            if (m_pCurSMRule_TripleGusset == null)
            {
                // Without a triple-gusset design, rows are named "SimpleMaxTorsor" and
                // "SimpleMaxTorsor2".
                setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsor, 1, "SimpleMaxTorsor");
                if (2 == nNoRows)
                {
                    // Row 2 uses the saved copy, so it still recomputes when row 1 already cleared
                    // the main flag.
                    setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsorAtTheFirst, 2, "SimpleMaxTorsor2");

                    // here we have no TS at all!!! Force re-calculation
                    if (1 == nRecalculateSimpleMaxTorsorAtTheFirst)
                    {
                        nRecalculateSimpleMaxTorsor = 1;
                    }
                }
            }
            else
            {
                // With a triple-gusset design, rows are named "Beam n" plus the suffix, matching
                // the names used on grid edits and in automatic mode.
                setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsor, 1, "Beam 1 #@#@#-");
                if (2 == nNoRows)
                {
                    setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsorAtTheFirst, 2, "Beam 2 #@#@#-");

                    // here we have no TS at all!!! Force re-calculation
                    if (1 == nRecalculateSimpleMaxTorsorAtTheFirst)
                    {
                        nRecalculateSimpleMaxTorsor = 1;
                    }
                }

                // Before rows 2 and 3 the flag is restored from the copy, which is not passed by
                // reference here and keeps its incoming value. For an incoming 1, each row
                // recomputes and clears the flag, and the final check sets it back to 1, so the
                // design recomputes on every display.
                if (3 == nNoRows)
                {
                    nRecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsorAtTheFirst;
                    setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsor, 2, "Beam 2 #@#@#-");

                    nRecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsorAtTheFirst;
                    setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsor, 3, "Beam 3 #@#@#-");

                    // here we have no TS at all!!! Force re-calculation
                    if (1 == nRecalculateSimpleMaxTorsorAtTheFirst)
                    {
                        nRecalculateSimpleMaxTorsor = 1;
                    }
                }
            }
        }

        /// <summary>
        /// Fills one grid row and stores it. With the flag at 1, it recomputes signed maxima of M,
        /// N and V for the row's secondary beam and then clears the flag. Otherwise it reloads the
        /// values stored under sLoadingCaseName.
        /// </summary>
        private void setSimpleMaxTorsorsValues(INodeStressAppModule m_pCurSMRule, ref int nRecalculateSimpleMaxTorsor, int nRowIndex, string sLoadingCaseName)
        {
            IStressModuleJoint m_curJoint = m_pCurSMRule.Joint;
            // Recalculation branch. The maxima fields and their source indices are reset so
            // nothing carries over from a previous row.
            if (1 == nRecalculateSimpleMaxTorsor)
            {
                bool bStart = false;
                m_nIdxMaxM = -1;
                m_nIdxMaxN = -1;
                m_nIdxMaxV = -1;

                m_dMaxM = 0;
                m_dMaxN = 0;
                m_dMaxV = 0;

                IBeam mainBeam = null;
                IBeam secBeam = null;

                // If no beam pair can be found, the effort-set scan is skipped and only loading
                // cases contribute.
                if (getInputBeams(nRowIndex, ref mainBeam, ref secBeam))
                {
                    string pszPhysicalNode = "";
                    string pszLogicalNode = "";
                    long nNoOfEffortSets = 0;
                    try
                    {
                        // Looks up the secondary beam's node; the count returned decides whether
                        // any effort sets exist, and the physical node id is used below.
                        nNoOfEffortSets = m_curJoint.GetNodeInputObjectIds(secBeam, ref pszPhysicalNode, ref pszLogicalNode);
                        if (nNoOfEffortSets >= 1)
                        {
                            long nEffortsetLength = 0;
                            nEffortsetLength = m_curJoint.GetNodeEffortSetsLengthAtId(pszPhysicalNode);
                            // Each effort set at the node supplies My as M, Fx as N and Fz as V.
                            for (int i = 0; i < nEffortsetLength; i++)
                            {
                                IEffortSet pEfSet = m_curJoint.GetNodeEffortSetAtId(pszPhysicalNode, i);

                                double Fx = pEfSet.Fx;
                                double Fz = pEfSet.Fz;
                                double My = pEfSet.My;

                                // The first set seeds the maxima, so negative values are kept when
                                // all sets are negative. Later sets replace a maximum only when
                                // larger in signed terms: My values 5, -8, 12 give M = 12, and -8
                                // never wins.
                                if (0 == i)
                                {
                                    bStart = true;
                                    m_dMaxM = My;
                                    m_dMaxN = Fx;
                                    m_dMaxV = Fz;
                                }
                                else
                                {
                                    if (My > m_dMaxM)
                                    {
                                        m_dMaxM = My;
                                    }
                                    if (Fx > m_dMaxN)
                                    {
                                        m_dMaxN = Fx;
                                    }
                                    if (Fz > m_dMaxV)
                                    {
                                        m_dMaxV = Fz;
                                    }
                                }
                            }
                        }
                    }
                    catch (System.Exception ex)
                    {
                    }
                }

                JointLoadingCases jointLoadingCases;
                // Other loading cases for the same secondary beam also compete for the maxima.
                jointLoadingCases = m_curJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
                if (null != jointLoadingCases)
                {
                    long nIndex;
                    nIndex = jointLoadingCases.Count;
                    if (nIndex > 0)
                    {
                        for (int i = 0; i < jointLoadingCases.Count; i++)
                        {
                            IJointLoadingCase jointLoadingCase = jointLoadingCases[i];
                            IJointEfforts jointEfforts;
                            jointEfforts = jointLoadingCase.JointEfforts;

                            // Utils.getSecBeamIndex derives each case's row from its name, so only
                            // cases for this row are compared.
                            int nCurRowIndex = Utils.getSecBeamIndex(jointLoadingCase.Name);

                            string simpleMaxTorsorString = "SimpleMaxTorsor";
                            string simpleMaxTorsorString2 = "SimpleMaxTorsor2";

                            // With a triple-gusset design, the stored "Beam n" case is excluded
                            // instead of "SimpleMaxTorsor2".
                            if (null != m_pCurSMRule_TripleGusset)
                            {
                                simpleMaxTorsorString2 = "Beam " + nCurRowIndex.ToString() + " #@#@#-";
                            }

                            // The stored simple-maximum cases are skipped, so a previously stored
                            // result never feeds back into its own recomputation.
                            if (nRowIndex == nCurRowIndex && null != jointEfforts &&
                                jointLoadingCase.Name != simpleMaxTorsorString &&
                                jointLoadingCase.Name != simpleMaxTorsorString2)
                            {
                                if (3 == jointEfforts.Count)
                                {
                                    IJointEffort jointEffortMaxM = jointEfforts[0];
                                    IJointEffort jointEffortMaxN = jointEfforts[1];
                                    IJointEffort jointEffortMaxV = jointEfforts[2];

                                    double dMaxM = (double)jointEffortMaxM.value;
                                    double dMaxN = (double)jointEffortMaxN.value;
                                    double dMaxS = (double)jointEffortMaxV.value;

                                    // When no effort set produced a value, the first matching case
                                    // seeds the maxima. Otherwise it is compared against the
                                    // effort-set maxima.
                                    if (!bStart)
                                    {
                                        bStart = true;

                                        m_dMaxM = dMaxM;
                                        m_dMaxN = dMaxN;
                                        m_dMaxV = dMaxS;

                                        // All three indices point at the seeding case until a
                                        // later case beats one of its values.
                                        m_nIdxMaxM = i;
                                        m_nIdxMaxN = i;
                                        m_nIdxMaxV = i;
                                    }
                                    else
                                    {
                                        // M
                                        if (dMaxM > m_dMaxM)
                                        {
                                            m_dMaxM = dMaxM;
                                            m_nIdxMaxM = i;
                                        }
                                        // N
                                        if (dMaxN > m_dMaxN)
                                        {
                                            m_dMaxN = dMaxN;
                                            m_nIdxMaxN = i;
                                        }
                                        // S
                                        if (dMaxS > m_dMaxV)
                                        {
                                            m_dMaxV = dMaxS;
                                            m_nIdxMaxV = i;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // Cleared so that the caller writes 0 back to the design, and the next display
                // reloads the stored values instead of recomputing.
                nRecalculateSimpleMaxTorsor = 0;
            }
            else
            {
                // Reload branch: the row shows the values of the case named sLoadingCaseName. When
                // the joint returns no collection at all, the maxima keep whatever they held from
                // the previous call.
                JointLoadingCases jointLoadingCases;
                jointLoadingCases = m_curJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
                if (null != jointLoadingCases)
                {
                    long nIndex;
                    nIndex = jointLoadingCases.Count;
                    if (nIndex > 0)
                    {
                        bool bAlreadyExists = false;
                        for (int i = 0; i < jointLoadingCases.Count; i++)
                        {
                            IJointLoadingCase jointLoadingCase = jointLoadingCases[i];
                            IJointEfforts jointEfforts;
                            jointEfforts = jointLoadingCase.JointEfforts;
                            // If several cases share the name and have three efforts, the last one
                            // in the collection wins.
                            if (null != jointEfforts && jointLoadingCase.Name == sLoadingCaseName && 3 == jointEfforts.Count)
                            {
                                IJointEffort jointEffortMaxM = jointEfforts[0];
                                IJointEffort jointEffortMaxN = jointEfforts[1];
                                IJointEffort jointEffortMaxV = jointEfforts[2];

                                bAlreadyExists = true;

                                m_dMaxM = (double)jointEffortMaxM.value;
                                m_dMaxN = (double)jointEffortMaxN.value;
                                m_dMaxV = (double)jointEffortMaxV.value;
                            }
                        }

                        // A missing case shows zeros. Writing it back below then creates a case of
                        // zeros.
                        if (!bAlreadyExists)
                        {
                            m_dMaxM = 0;
                            m_dMaxN = 0;
                            m_dMaxV = 0;
                        }
                    }
                    else
                    {
                        // An empty collection also shows zeros.
                        m_dMaxM = 0;
                        m_dMaxN = 0;
                        m_dMaxV = 0;
                    }
                }
            }
            // M
            axSimpleTorsors.set_ItemDoubleValue(nRowIndex, 0, m_dMaxM);
            // N
            axSimpleTorsors.set_ItemDoubleValue(nRowIndex, 1, m_dMaxN);
            // V
            axSimpleTorsors.set_ItemDoubleValue(nRowIndex, 2, m_dMaxV);
            
            // Stored back under the row's name in both branches, so after the first display every
            // row has a case on the joint.
            callSetJointSimpleMaxTorsorValues(m_dMaxM, m_dMaxN, m_dMaxV, sLoadingCaseName);
        }

        /// <summary>
        /// Returns the main beam (InputObjects[0]) and the secondary beam for the given row. Each
        /// set design field overwrites the outputs in turn, so the last one checked wins. The
        /// return value is true if any checked pair had both beams non-null.
        /// </summary>
        private bool getInputBeams(int nSecBeamIndex, ref IBeam mainBeam, ref IBeam secBeam)
        {
            bool bRetVal = false;

            if (m_pCurSMRule_ShearPlate != null)
            {
                // Single-beam joint types always use InputObjects[1] and ignore nSecBeamIndex.
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).InputObjects)[1];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            if (m_pCurSMRule_ClipAngle != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).InputObjects)[1];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).InputObjects)[1];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).InputObjects)[1];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).InputObjects)[1];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).InputObjects)[1];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            if (m_pCurSMRule_SingleGusset != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).InputObjects)[1];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            if (m_pCurSMRule_DoubleGusset != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).InputObjects)[0];
                // Gusset types pick the secondary beam by row: row 2 reads InputObjects[2].
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).InputObjects)[nSecBeamIndex];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            if (m_pCurSMRule_TripleGusset != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).InputObjects)[nSecBeamIndex];

                if ((null != mainBeam) && (null != secBeam))
                {
                    bRetVal = true;
                }
            }
            return bRetVal;
        }

        /// <summary>
        /// Reads the checkbox, persists the new flag on every bound design, and re-applies
        /// automatic or manual state to row 1 of each one.
        /// </summary>
        private void axCheckAutomaticValues_ClickEvent(object sender, System.EventArgs e)
        {
            // Checked maps to 1 and unchecked to 0, matching the stored "AutomaticValues" data.
            m_nAutomaticValues = (axCheckAutomaticValues.Value == true) ? 1 : 0;
            if (m_pCurSMRule_ShearPlate != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlate, m_nAutomaticValues, "AutomaticValues");
                // Only row 1 is re-applied here, including for double and triple gussets, whose
                // rows 2 and 3 keep their previous state.
                setAutomaticValues(1, m_pCurSMRule_ShearPlate);
            }
            if (m_pCurSMRule_ClipAngle != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngle, m_nAutomaticValues, "AutomaticValues");
                setAutomaticValues(1, m_pCurSMRule_ClipAngle);
            }
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).SetJointNSAModuleSpecificData(
                    m_pCurSMRule_MomentEndPlate, m_nAutomaticValues, "AutomaticValues");
                setAutomaticValues(1, m_pCurSMRule_MomentEndPlate);
            }
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_SingleSideEndPlate, m_nAutomaticValues, "AutomaticValues");
                setAutomaticValues(1, m_pCurSMRule_SingleSideEndPlate);
            }
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngleSkewed, m_nAutomaticValues, "AutomaticValues");
                setAutomaticValues(1, m_pCurSMRule_ClipAngleSkewed);
            }
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_FlangeHaunch, m_nAutomaticValues, "AutomaticValues");
                setAutomaticValues(1, m_pCurSMRule_FlangeHaunch);
            }
            if (m_pCurSMRule_SingleGusset != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_SingleGusset, m_nAutomaticValues, "AutomaticValues");
                setAutomaticValues(1, m_pCurSMRule_SingleGusset);
            }
            if (m_pCurSMRule_DoubleGusset != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, m_nAutomaticValues, "AutomaticValues");
                setAutomaticValues(1, m_pCurSMRule_DoubleGusset);
            }
            if (m_pCurSMRule_TripleGusset != null)
            {
                ((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, m_nAutomaticValues, "AutomaticValues");
                setAutomaticValues(1, m_pCurSMRule_TripleGusset);
            }
        }

        /// <summary>
        /// Applies the automatic or manual state to one grid row. The row is first locked, then
        /// filled with automatic values, or reopened by the same rules callSetJoint uses.
        /// </summary>
        private void setAutomaticValues(int nRow, INodeStressAppModule m_pCurSMRule)
        {
            // Locking first means automatic mode leaves the cells read-only, and manual mode only
            // reopens the allowed columns.
            axSimpleTorsors.EnableCell(nRow, 0, 0);
            axSimpleTorsors.EnableCell(nRow, 1, 0);
            axSimpleTorsors.EnableCell(nRow, 2, 0);
            IStressModuleJoint m_curJoint = m_pCurSMRule.Joint;
            // In automatic mode the row shows the automatic values, which are 0 after
            // computeAutomaticValues, and they are stored under the row's loading-case name.
            if (m_nAutomaticValues == 1)
            {
                axSimpleTorsors.set_ItemDoubleValue(nRow, 0, m_dfAutomaticValM);
                axSimpleTorsors.set_ItemDoubleValue(nRow, 1, m_dfAutomaticValN);
                axSimpleTorsors.set_ItemDoubleValue(nRow, 2, m_dfAutomaticValV);

                // Case naming matches the grid-edit handler and callSetJoint: "SimpleMaxTorsor" or
                // "SimpleMaxTorsor2", or "Beam n" with the suffix for a triple gusset.
                if (null == m_pCurSMRule_TripleGusset)
                {
                    if (1 == nRow)
                    {
                        callSetJointSimpleMaxTorsorValues(m_dfAutomaticValM, m_dfAutomaticValN, m_dfAutomaticValV, "SimpleMaxTorsor");
                    }
                    else
                    {
                        callSetJointSimpleMaxTorsorValues(m_dfAutomaticValM, m_dfAutomaticValN, m_dfAutomaticValV, "SimpleMaxTorsor2");
                    }
                }
                else
                {
                    callSetJointSimpleMaxTorsorValues(m_dfAutomaticValM, m_dfAutomaticValN, m_dfAutomaticValV, "Beam " + nRow.ToString() + " #@#@#-");
                }
            }
            else
            {
                // Manual mode with detailed torsors leaves all cells locked, as callSetJoint does.
                if (!m_curJoint.UseDetailedTorsors)
                {
                    if (m_bEnableAllCells)
                    {
                        axSimpleTorsors.EnableCell(nRow, 0, 1);
                        axSimpleTorsors.EnableCell(nRow, 1, 1);
                        axSimpleTorsors.EnableCell(nRow, 2, 1);
                    }
                    else
                    {
                        // -1 skips a column slot; with the gusset setting only column 1 reopens.
                        if (-1 != m_nEnabledColIndex)
                        {
                            axSimpleTorsors.EnableCell(nRow, m_nEnabledColIndex, 1);
                        }

                        if (-1 != m_nEnabledColIndex2)
                        {
                            axSimpleTorsors.EnableCell(nRow, m_nEnabledColIndex2, 1);
                        }
                    }
                }
            }
            // Redraws the grid so the new values and enabled states appear.
            axSimpleTorsors.Refresh();
        }

        /// <summary>
        /// Sets the three automatic values that setAutomaticValues writes in automatic mode.
        /// </summary>
        private void computeAutomaticValues(INodeStressAppModule m_pCurSMRule, IStraightBeam mainBeam,
                                                                                                              IStraightBeam secBeam)
        {
            // All three become 0 on every call, whatever rule and beams are passed.
            m_dfAutomaticValM = 0;
            m_dfAutomaticValN = 0;
            m_dfAutomaticValV = 0;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer-created components container is disposed only on explicit disposal, not
            // from the finalizer path.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SimpleTorsorsDlg));
            this.axSimpleTorsors = new AxASTCONTROLSLib.AxAstOCXGrid();
            this.axCheckAutomaticValues = new AxASTCONTROLSLib.AxAstCheckBoxControl();
            ((System.ComponentModel.ISupportInitialize)(this.axSimpleTorsors)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCheckAutomaticValues)).BeginInit();
            this.SuspendLayout();
            // 
            // axSimpleTorsors
            // 
            resources.ApplyResources(this.axSimpleTorsors, "axSimpleTorsors");
            this.axSimpleTorsors.Name = "axSimpleTorsors";
            this.axSimpleTorsors.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axSimpleTorsors.OcxState")));
            this.axSimpleTorsors.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axSimpleTorsors_OnGridCellEdited);
            // 
            // axCheckAutomaticValues
            // 
            resources.ApplyResources(this.axCheckAutomaticValues, "axCheckAutomaticValues");
            this.axCheckAutomaticValues.Name = "axCheckAutomaticValues";
            this.axCheckAutomaticValues.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axCheckAutomaticValues.OcxState")));
            // 
            // SimpleTorsorsDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.Controls.Add(this.axCheckAutomaticValues);
            this.Controls.Add(this.axSimpleTorsors);
            this.Name = "SimpleTorsorsDlg";
            this.Click += new System.EventHandler(this.axCheckAutomaticValues_ClickEvent);
            ((System.ComponentModel.ISupportInitialize)(this.axSimpleTorsors)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCheckAutomaticValues)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

    }
}
