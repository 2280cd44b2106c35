/*
 * A Windows Forms user control that shows up to three grids of loading cases. Each row holds a
 * case name, a moment and two forces, and the grids are kept in step with the loading-case
 * collection that a joint stores for one design module. A setJoint overload stores its module in a
 * field, fills grid 1 (and grids 2 and 3 for the two- and three-grid joint types), and shows or
 * hides the extra grids and their buttons. Each grid starts with a header row, then read-only rows
 * imported from the input member's effort sets, then editable rows for the module's cases whose
 * names belong to that grid. Cell edits and the add and delete buttons first store their grid in
 * the shared m_nCurrentGridIndex. They then go through dispatchers that call a worker for each
 * non-null design field, and the workers map grid rows to case positions and hand the changed
 * collection back to the joint.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using AstSTEELAUTOMATIONLib;
using AxASTCONTROLSLib;

namespace CyvaBex
{
    /// <summary>
    /// The public setJoint overloads assign the design fields below. fillGridData, getTorsorIndex,
    /// getInputBeams and the grid 1 and grid 2 handlers test all sixteen fields in the same fixed
    /// order and act for each non-null one. As a result, getTorsorIndex keeps the index from the
    /// last non-null field in that order, and getInputBeams keeps that field's members.
    /// </summary>
    public class TorsorsDlg : UserControl
    {
        /// <summary>
        /// Design module shown by this control; null means not set. Only the setJoint overloads
        /// assign these fields and nothing here clears them, so the dispatchers treat every
        /// non-null field as active.
        /// </summary>
        ShearPlateDesign                m_pCurSMRule_ShearPlate = null;
        ShearPlateNewDesign             m_pCurSMRule_ShearPlateNew = null;
        ClipAngleDesign                 m_pCurSMRule_ClipAngle = null;
        SingleSideEndPlateDesign        m_pCurSMRule_SSEndPlate = null;
        ClipAngleSkewedDesign           m_pCurSMRule_ClipAngleSkewed = null;
        ThroughPlateDesign              m_pCurSMRule_ThroughPlate = null;
        DoubleSideClipAngleDesign       m_pCurSMRule_DoubleSideClipAngle = null;
        SpliceJointDesign               m_pCurSMRule_SpliceJoint = null;
        DoubleSideEndPlateDesign        m_pCurSMRule_DoubleSideEndPlate = null;
        FrontPlateSpliceDesign          m_pCurSMRule_FrontPlateSplice = null;
        GableWallEPDesign               m_pCurSMRule_GWEndPlate = null;
        MomentEndPlateDesign            m_pCurSMRule_MomentEndPlate = null;
        BracingToPlateDesign            m_pCurSMRule_BracingToPlate = null;
        SingleGussetDesign              m_pCurSMRule_SingleGusset = null;
        DoubleGussetDesign              m_pCurSMRule_DoubleGusset = null;
        TripleGussetDesign              m_pCurSMRule_TripleGusset = null;

        /// <summary>
        /// Grid that the next worker call acts on, 1 to 3, and 0 before any setJoint.
        /// createInternalLoadingName, callFillGridData, callGetTorsorsIndex and callDelLoading read
        /// it to choose the case-name prefix, the secondary input member, the case filter and the
        /// imported row count. Every handler therefore sets it before calling a worker. It also
        /// indexes m_nGrayedRowsPerGrid, whose slot 0 is never written.
        /// </summary>
        int m_nCurrentGridIndex = 0;
        int m_nGrayedRows = 0;
        /// <summary>
        /// Number of read-only imported rows in each grid, indexed by grid index (1 to 3).
        /// </summary>
        int[] m_nGrayedRowsPerGrid = new int[4];
        /// <summary>
        /// When false, setGrayedVals disables the moment column, column 2, in every row of a grid.
        /// </summary>
        bool m_bJointSupportsMoments;
        /// <summary>
        /// When false, setGrayedVals disables column 4, the V column, in every row. The
        /// one-argument constructor sets this to true.
        /// </summary>
        bool m_bJointSupportsShearForce;

        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// First grid, used by every joint type. axTorsors2 and axTorsors3, each with its own add
        /// and delete buttons, are shown only by the setJoint overloads that fill them.
        /// </summary>
        private AxAstOCXGrid axTorsors;
        private System.Windows.Forms.Button btnAddLoading;
        private System.Windows.Forms.Button btnDelLoading;
        private AxAstOCXGrid axTorsors2;
        private System.Windows.Forms.Button btnDelLoading2;
        private System.Windows.Forms.Button btnAddLoading2;
        private AxAstOCXGrid axTorsors3;
        private System.Windows.Forms.Button btnDelLoading3;
        private System.Windows.Forms.Button btnAddLoading3;
        
        /// <summary>
        /// Leaves shear-force editing enabled, so with this constructor only the moment column can
        /// be disabled by setGrayedVals.
        /// </summary>
        public TorsorsDlg(bool bJointSupportsMoments)
        {
            InitializeComponent();
			// The control starts hidden; nothing in this class sets Visible back to true.
			Visible = false;
            m_bJointSupportsMoments = bJointSupportsMoments;
            m_bJointSupportsShearForce = true;
        }
        /// <summary>
        /// Lets the caller disable the V column as well. Neither constructor fills a grid, so a
        /// setJoint call must follow before any grid holds data or any button does useful work.
        /// </summary>
        public TorsorsDlg(bool bJointSupportsMoments,bool bJointSupportsShearForce)
        {
            InitializeComponent();
			Visible = false;
            m_bJointSupportsMoments = bJointSupportsMoments;
            m_bJointSupportsShearForce = bJointSupportsShearForce;
        }
        // Initialization methods
        public void setJoint(ShearPlateDesign pVal)
        {
            // The field must be assigned before fillGridData, which dispatches on the non-null
            // design fields. The grid index is set to 1 before the fill because callFillGridData
            // uses it to pick the secondary input member and to filter cases. Single-grid types
            // then hide grids 2 and 3 together with their buttons.
            m_pCurSMRule_ShearPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(ShearPlateNewDesign pVal)
        {
            m_pCurSMRule_ShearPlateNew = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(ClipAngleDesign pVal)
        {
            m_pCurSMRule_ClipAngle = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(SingleSideEndPlateDesign pVal)
        {
            m_pCurSMRule_SSEndPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(MomentEndPlateDesign pVal)
        {
            m_pCurSMRule_MomentEndPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(GableWallEPDesign pVal)
        {
            m_pCurSMRule_GWEndPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(ClipAngleSkewedDesign pVal)
        {
            // Filled as a single grid. For this type getInputBeams reads the secondary member by
            // grid index, so grid 1 uses InputObjects[1].
            m_pCurSMRule_ClipAngleSkewed = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(ThroughPlateDesign pVal)
        {
            // Two-grid layout: each grid is filled with its own index, grid 1 and then grid 2, so
            // each imports efforts for its own secondary member and shows only its own cases. The
            // index is left at 2 afterwards, and the event handlers overwrite it before use.
            m_pCurSMRule_ThroughPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            m_nCurrentGridIndex = 2;
            fillGridData(ref axTorsors2);
            axTorsors2.Visible = true;
            btnAddLoading2.Visible = true;
            btnDelLoading2.Visible = true;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(DoubleSideClipAngleDesign pVal)
        {
            m_pCurSMRule_DoubleSideClipAngle = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            m_nCurrentGridIndex = 2;
            fillGridData(ref axTorsors2);
            axTorsors2.Visible = true;
            btnAddLoading2.Visible = true;
            btnDelLoading2.Visible = true;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(SpliceJointDesign pVal)
        {
            m_pCurSMRule_SpliceJoint = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(DoubleSideEndPlateDesign pVal)
        {
            m_pCurSMRule_DoubleSideEndPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            m_nCurrentGridIndex = 2;
            fillGridData(ref axTorsors2);
            axTorsors2.Visible = true;
            btnAddLoading2.Visible = true;
            btnDelLoading2.Visible = true;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(FrontPlateSpliceDesign pVal)
        {
            // Single grid with index 1, so getInputBeams takes input object 0 as the main member
            // and object 1 as the secondary.
            m_pCurSMRule_FrontPlateSplice = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(BracingToPlateDesign pVal)
        {
            // Single grid. getInputBeams takes the secondary member of this type from the third
            // input object.
            m_pCurSMRule_BracingToPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(SingleGussetDesign pVal)
        {
            m_pCurSMRule_SingleGusset = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(DoubleGussetDesign pVal)
        {
            m_pCurSMRule_DoubleGusset = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            m_nCurrentGridIndex = 2;
            fillGridData(ref axTorsors2);
            axTorsors2.Visible = true;
            btnAddLoading2.Visible = true;
            btnDelLoading2.Visible = true;
            axTorsors3.Visible = false;
            btnAddLoading3.Visible = false;
            btnDelLoading3.Visible = false;
        }
        public void setJoint(TripleGussetDesign pVal)
        {
            // Fills all three grids in the order 1, 2, 3 and shows every grid and button. This is
            // the only type the grid 3 handlers act on.
            m_pCurSMRule_TripleGusset = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            m_nCurrentGridIndex = 2;
            fillGridData(ref axTorsors2);
            m_nCurrentGridIndex = 3;
            fillGridData(ref axTorsors3);
            axTorsors2.Visible = true;
            btnAddLoading2.Visible = true;
            btnDelLoading2.Visible = true;
            axTorsors3.Visible = true;
            btnAddLoading3.Visible = true;
            btnDelLoading3.Visible = true;
        }
        // Events handling
        private void axTorsors_OnGridCellEdited(object sender, AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            // Set before dispatch because setJoint leaves the index at the last filled grid.
            // Without this, an edit in grid 1 of a two-grid joint would be mapped against grid 2's
            // cases and imported row count.
            m_nCurrentGridIndex = 1;

            // The focus cell is taken as the edited cell. callGridCellEditedTorsors maps its row
            // to a case position and its column to the value that changes.
            int nFocusRow       = axTorsors.GetFocusCellRow();
            int nFocusCol       = axTorsors.GetFocusCellColumn();

            // Only design fields assigned through setJoint are non-null, so only their modules
            // receive the edit.
            if (null != m_pCurSMRule_ShearPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ShearPlate,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_ShearPlateNew)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ShearPlateNew,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_ClipAngle)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ClipAngle,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_SSEndPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SSEndPlate,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_ClipAngleSkewed)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ClipAngleSkewed,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_ThroughPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ThroughPlate,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_DoubleSideClipAngle)
            {
                callGridCellEditedTorsors(m_pCurSMRule_DoubleSideClipAngle,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_SpliceJoint)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SpliceJoint,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_DoubleSideEndPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_DoubleSideEndPlate,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_FrontPlateSplice)
            {
                callGridCellEditedTorsors(m_pCurSMRule_FrontPlateSplice,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_GWEndPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_GWEndPlate, nFocusRow, nFocusCol, ref axTorsors);
            }
            if (null != m_pCurSMRule_MomentEndPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_MomentEndPlate,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_BracingToPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_BracingToPlate,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_SingleGusset)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SingleGusset,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_DoubleGusset)
            {
                callGridCellEditedTorsors(m_pCurSMRule_DoubleGusset,nFocusRow,nFocusCol,ref axTorsors);
            }
            if (null != m_pCurSMRule_TripleGusset)
            {
                callGridCellEditedTorsors(m_pCurSMRule_TripleGusset,nFocusRow,nFocusCol,ref axTorsors);
            }

        }
        /// <summary>
        /// Same routing as grid 1 but with index 2, so the row is mapped against grid 2's imported
        /// rows and cases. Grid 2 is visible only for the two- and three-grid types, although every
        /// field is tested here.
        /// </summary>
        private void axTorsors2_OnGridCellEdited(object sender, AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            m_nCurrentGridIndex = 2;
            int nFocusRow       = axTorsors2.GetFocusCellRow();
            int nFocusCol       = axTorsors2.GetFocusCellColumn();

            if (null != m_pCurSMRule_ShearPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ShearPlate,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_ShearPlateNew)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ShearPlateNew,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_ClipAngle)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ClipAngle,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_SSEndPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SSEndPlate,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_ClipAngleSkewed)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ClipAngleSkewed,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_ThroughPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ThroughPlate,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_DoubleSideClipAngle)
            {
                callGridCellEditedTorsors(m_pCurSMRule_DoubleSideClipAngle,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_SpliceJoint)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SpliceJoint,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_DoubleSideEndPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_DoubleSideEndPlate,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_FrontPlateSplice)
            {
                callGridCellEditedTorsors(m_pCurSMRule_FrontPlateSplice,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_GWEndPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_GWEndPlate, nFocusRow, nFocusCol, ref axTorsors2);
            }
            if (null != m_pCurSMRule_MomentEndPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_MomentEndPlate,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_BracingToPlate)
            {
                callGridCellEditedTorsors(m_pCurSMRule_BracingToPlate,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_SingleGusset)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SingleGusset,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_DoubleGusset)
            {
                callGridCellEditedTorsors(m_pCurSMRule_DoubleGusset,nFocusRow,nFocusCol,ref axTorsors2);
            }
            if (null != m_pCurSMRule_TripleGusset)
            {
                callGridCellEditedTorsors(m_pCurSMRule_TripleGusset,nFocusRow,nFocusCol,ref axTorsors2);
            }
        }
        private void axTorsors3_OnGridCellEdited(object sender, AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            // Only the triple gusset type fills grid 3, so only that field is tested.
            m_nCurrentGridIndex = 3;
            int nFocusRow       = axTorsors3.GetFocusCellRow();
            int nFocusCol       = axTorsors3.GetFocusCellColumn();

            if (null != m_pCurSMRule_TripleGusset)
            {
                callGridCellEditedTorsors(m_pCurSMRule_TripleGusset,nFocusRow,nFocusCol,ref axTorsors3);
            }
        }
        private void btnAddLoading_Click(object sender, EventArgs e)
        {
            // The index fixes the prefix of the new case name, "Beam 1 #@#@#-" here.
            // callFillGridData later uses that prefix to show the case in grid 1.
            m_nCurrentGridIndex = 1;
            if (null != m_pCurSMRule_ShearPlate)
            {
                callAddLoading(m_pCurSMRule_ShearPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_ShearPlateNew)
            {
                callAddLoading(m_pCurSMRule_ShearPlateNew,ref axTorsors);                
            }
            if (null != m_pCurSMRule_ClipAngle)
            {
                callAddLoading(m_pCurSMRule_ClipAngle,ref axTorsors);                
            }
            if (null != m_pCurSMRule_SSEndPlate)
            {
                callAddLoading(m_pCurSMRule_SSEndPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_ClipAngleSkewed)
            {
                callAddLoading(m_pCurSMRule_ClipAngleSkewed,ref axTorsors);                
            }
            if (null != m_pCurSMRule_ThroughPlate)
            {
                callAddLoading(m_pCurSMRule_ThroughPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_DoubleSideClipAngle)
            {
                callAddLoading(m_pCurSMRule_DoubleSideClipAngle,ref axTorsors);                
            }
            if (null != m_pCurSMRule_SpliceJoint)
            {
                callAddLoading(m_pCurSMRule_SpliceJoint,ref axTorsors);                
            }
            if (null != m_pCurSMRule_DoubleSideEndPlate)
            {
                callAddLoading(m_pCurSMRule_DoubleSideEndPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_FrontPlateSplice)
            {
                callAddLoading(m_pCurSMRule_FrontPlateSplice,ref axTorsors);                
            }
            if (null != m_pCurSMRule_GWEndPlate)
            {
                callAddLoading(m_pCurSMRule_GWEndPlate, ref axTorsors);
            }
            if (null != m_pCurSMRule_MomentEndPlate)
            {
                callAddLoading(m_pCurSMRule_MomentEndPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_BracingToPlate)
            {
                callAddLoading(m_pCurSMRule_BracingToPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_SingleGusset)
            {
                callAddLoading(m_pCurSMRule_SingleGusset, ref axTorsors);
            }
            if (null != m_pCurSMRule_DoubleGusset)
            {
                callAddLoading(m_pCurSMRule_DoubleGusset, ref axTorsors);
            }
            if (null != m_pCurSMRule_TripleGusset)
            {
                callAddLoading(m_pCurSMRule_TripleGusset, ref axTorsors);
            }
        }
        private void btnDelLoading_Click(object sender, EventArgs e)
        {
            // Index 1 makes callDelLoading use grid 1's imported row count and case filter when it
            // maps the focus row.
            m_nCurrentGridIndex = 1;
            if (null != m_pCurSMRule_ShearPlate)
            {
                callDelLoading(m_pCurSMRule_ShearPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_ShearPlateNew)
            {
                callDelLoading(m_pCurSMRule_ShearPlateNew,ref axTorsors);                
            }
            if (null != m_pCurSMRule_ClipAngle)
            {
                callDelLoading(m_pCurSMRule_ClipAngle,ref axTorsors);                
            }
            if (null != m_pCurSMRule_SSEndPlate)
            {
                callDelLoading(m_pCurSMRule_SSEndPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_ClipAngleSkewed)
            {
                callDelLoading(m_pCurSMRule_ClipAngleSkewed,ref axTorsors);                
            }
            if (null != m_pCurSMRule_ThroughPlate)
            {
                callDelLoading(m_pCurSMRule_ThroughPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_DoubleSideClipAngle)
            {
                callDelLoading(m_pCurSMRule_DoubleSideClipAngle,ref axTorsors);                
            }
            if (null != m_pCurSMRule_SpliceJoint)
            {
                callDelLoading(m_pCurSMRule_SpliceJoint,ref axTorsors);                
            }
            if (null != m_pCurSMRule_DoubleSideEndPlate)
            {
                callDelLoading(m_pCurSMRule_DoubleSideEndPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_FrontPlateSplice)
            {
                callDelLoading(m_pCurSMRule_FrontPlateSplice,ref axTorsors);                
            }
            if (null != m_pCurSMRule_GWEndPlate)
            {
                callDelLoading(m_pCurSMRule_GWEndPlate, ref axTorsors);
            }
            if (null != m_pCurSMRule_MomentEndPlate)
            {
                callDelLoading(m_pCurSMRule_MomentEndPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_BracingToPlate)
            {
                callDelLoading(m_pCurSMRule_BracingToPlate,ref axTorsors);                
            }
            if (null != m_pCurSMRule_SingleGusset)
            {
                callDelLoading(m_pCurSMRule_SingleGusset, ref axTorsors);
            }
            if (null != m_pCurSMRule_DoubleGusset)
            {
                callDelLoading(m_pCurSMRule_DoubleGusset, ref axTorsors);
            }
            if (null != m_pCurSMRule_TripleGusset)
            {
                callDelLoading(m_pCurSMRule_TripleGusset, ref axTorsors);
            }
        }
        private void btnAddLoading2_Click(object sender, EventArgs e)
        {
            // Index 2 gives new cases the prefix "Beam 2 #@#@#", so they reappear in grid 2 on the
            // next fill.
            m_nCurrentGridIndex = 2;
            if (null != m_pCurSMRule_ShearPlate)
            {
                callAddLoading(m_pCurSMRule_ShearPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_ShearPlateNew)
            {
                callAddLoading(m_pCurSMRule_ShearPlateNew,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_ClipAngle)
            {
                callAddLoading(m_pCurSMRule_ClipAngle,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_SSEndPlate)
            {
                callAddLoading(m_pCurSMRule_SSEndPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_ClipAngleSkewed)
            {
                callAddLoading(m_pCurSMRule_ClipAngleSkewed,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_ThroughPlate)
            {
                callAddLoading(m_pCurSMRule_ThroughPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_DoubleSideClipAngle)
            {
                callAddLoading(m_pCurSMRule_DoubleSideClipAngle,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_SpliceJoint)
            {
                callAddLoading(m_pCurSMRule_SpliceJoint,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_DoubleSideEndPlate)
            {
                callAddLoading(m_pCurSMRule_DoubleSideEndPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_FrontPlateSplice)
            {
                callAddLoading(m_pCurSMRule_FrontPlateSplice,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_GWEndPlate)
            {
                callAddLoading(m_pCurSMRule_GWEndPlate, ref axTorsors2);
            }
            if (null != m_pCurSMRule_MomentEndPlate)
            {
                callAddLoading(m_pCurSMRule_MomentEndPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_BracingToPlate)
            {
                callAddLoading(m_pCurSMRule_BracingToPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_SingleGusset)
            {
                callAddLoading(m_pCurSMRule_SingleGusset, ref axTorsors2);
            }
            if (null != m_pCurSMRule_DoubleGusset)
            {
                callAddLoading(m_pCurSMRule_DoubleGusset, ref axTorsors2);
            }
            if (null != m_pCurSMRule_TripleGusset)
            {
                callAddLoading(m_pCurSMRule_TripleGusset, ref axTorsors2);
            }
        }
        private void btnAddLoading3_Click(object sender, EventArgs e)
        {
            // New cases get the prefix "Beam 3 #@#@#"; only the triple gusset type has a third
            // grid.
            m_nCurrentGridIndex = 3;
            if (null != m_pCurSMRule_TripleGusset)
            {
                callAddLoading(m_pCurSMRule_TripleGusset,ref axTorsors3);                
            }
        }
        private void btnDelLoading2_Click(object sender, EventArgs e)
        {
            // Index 2 makes the focus row map against grid 2's imported rows and cases.
            m_nCurrentGridIndex = 2;
            if (null != m_pCurSMRule_ShearPlate)
            {
                callDelLoading(m_pCurSMRule_ShearPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_ShearPlateNew)
            {
                callDelLoading(m_pCurSMRule_ShearPlateNew,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_ClipAngle)
            {
                callDelLoading(m_pCurSMRule_ClipAngle,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_SSEndPlate)
            {
                callDelLoading(m_pCurSMRule_SSEndPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_ClipAngleSkewed)
            {
                callDelLoading(m_pCurSMRule_ClipAngleSkewed,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_ThroughPlate)
            {
                callDelLoading(m_pCurSMRule_ThroughPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_DoubleSideClipAngle)
            {
                callDelLoading(m_pCurSMRule_DoubleSideClipAngle,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_SpliceJoint)
            {
                callDelLoading(m_pCurSMRule_SpliceJoint,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_DoubleSideEndPlate)
            {
                callDelLoading(m_pCurSMRule_DoubleSideEndPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_FrontPlateSplice)
            {
                callDelLoading(m_pCurSMRule_FrontPlateSplice,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_GWEndPlate)
            {
                callDelLoading(m_pCurSMRule_GWEndPlate, ref axTorsors2);
            }
            if (null != m_pCurSMRule_MomentEndPlate)
            {
                callDelLoading(m_pCurSMRule_MomentEndPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_BracingToPlate)
            {
                callDelLoading(m_pCurSMRule_BracingToPlate,ref axTorsors2);                
            }
            if (null != m_pCurSMRule_SingleGusset)
            {
                callDelLoading(m_pCurSMRule_SingleGusset, ref axTorsors2);
            }
            if (null != m_pCurSMRule_DoubleGusset)
            {
                callDelLoading(m_pCurSMRule_DoubleGusset, ref axTorsors2);
            }
            if (null != m_pCurSMRule_TripleGusset)
            {
                callDelLoading(m_pCurSMRule_TripleGusset, ref axTorsors2);
            }
        }
        private void btnDelLoading3_Click(object sender, EventArgs e)
        {
            // Grid 3 deletions are mapped with grid 3's imported row count, and only for the
            // triple gusset type.
            m_nCurrentGridIndex = 3;
            if (null != m_pCurSMRule_TripleGusset)
            {
                callDelLoading(m_pCurSMRule_TripleGusset,ref axTorsors3);                
            }
        }
        
        // Internal implementation 
        void callAddLoading(INodeStressAppModule m_pCurSMRule,ref AxAstOCXGrid torsorsGrid)
        {
            // Adds one loading case with zero values to the joint's collection for this module and
            // one matching row at the end of the grid, so user rows and the grid's cases grow in
            // the same order.
            bool bAddToGrid = true;

            IStressModuleJoint pJoint       = m_pCurSMRule.Joint;
            // The collection is looked up by passing the module to the joint. If the joint returns
            // null, nothing is stored on the joint.
            JointLoadingCases loadingCases  = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
            if (loadingCases != null)
            {
                JointLoadingCase jointLoadingCase;
                JointEfforts jointEffortsStressed;
                // The three efforts are added in the order moment, then the two forces.
                // callFillGridData and callGridCellEditedTorsors read them back by position 0, 1
                // and 2 into grid columns 2, 3 and 4, so this order must not change.
                JointEffort jointEffortMy = pJoint.CreateJointEffort();
                JointEffort jointEffortFx = pJoint.CreateJointEffort();
                JointEffort jointEffortFz = pJoint.CreateJointEffort();
                jointEffortsStressed    = pJoint.CreateJointEfforts();
                jointLoadingCase        = pJoint.CreateJointLoadingCase();
                double fVal             = 0.0;
                jointEffortMy.Name      = "M";
                jointEffortMy.value     = fVal;
                jointEffortFx.Name      = "N";
                jointEffortFx.value     = fVal;
                jointEffortFz.Name      = "T";
                jointEffortFz.value     = fVal;
                jointEffortsStressed.Add(jointEffortMy);
                jointEffortsStressed.Add(jointEffortFx);
                jointEffortsStressed.Add(jointEffortFz);
                // The displayed name is "-", and the stored name carries the current grid's
                // prefix, for example "Beam 2 #@#@#-" for grid 2. getUserLoadingName strips the
                // prefix again for display.
                string strGridLoadingName       = "-";
                string strInternalLoadingName   = createInternalLoadingName(strGridLoadingName);
                jointLoadingCase.Name           = strInternalLoadingName;
                jointLoadingCase.JointEfforts   = jointEffortsStressed;
                loadingCases.Add(jointLoadingCase);
                // The changed collection is handed back to the joint, as each method here does
                // after a change.
                pJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule,loadingCases);
            }
            if (bAddToGrid)
            {            
                // The new line label comes from getNextLineHeader, so it never repeats a label
                // still in the grid, even after deletions.
                string str = getNextLineHeader(ref torsorsGrid).ToString();
                torsorsGrid.InsertRow(ref str, torsorsGrid.RowCount - 1);
                // The row written is the last one, RowCount - 1 read after the insert. Column 1
                // matches the "-" used in the case name, and columns 2 to 4 match the zero
                // efforts.
                torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, "-");
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 2, 0.0);
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 3, 0.0);
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 4, 0.0);

                // Reapplied so the new row also gets a disabled moment or V cell when the joint
                // does not support them.
                setGrayedVals(ref torsorsGrid);
            }
        }
        void callDelLoading(INodeStressAppModule m_pCurSMRule,ref AxAstOCXGrid torsorsGrid)
        {
            // The focus row must be mapped to a case before DeleteRow, because the mapping counts
            // row positions that the delete would shift.
            int nRow    = torsorsGrid.GetFocusCellRow();
            // Imported rows cannot be deleted. The first deletable row is FixedRowCount + this
            // grid's imported row count, for example row 4 with 1 header row and 3 imported rows.
            // Focus on the header or on an imported row does nothing.
            if (nRow > torsorsGrid.FixedRowCount + m_nGrayedRowsPerGrid[m_nCurrentGridIndex] - 1)
            {
                // -1 means the row has no matching case; then nothing is removed from either the
                // joint or the grid.
                int nTorsorIndex        = getTorsorIndex(nRow,0,ref torsorsGrid);
                if (-1 == nTorsorIndex)
                {
                    return;
                }
                IStressModuleJoint pJoint       = m_pCurSMRule.Joint;
                IJointLoadingCases loadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
                if (loadingCases != null && loadingCases.Count > 0)
                {
                    // Builds a new collection holding every case except the mapped one, in the
                    // same order, and hands it to the joint. For example, cases 0 to 3 with index
                    // 2 leave cases 0, 1 and 3.
                    JointLoadingCases loadingCasesNew = pJoint.CreateJointLoadingCases();
                    if (null != loadingCasesNew)
                    {
                        for (int i = 0; i < loadingCases.Count; i++)
                        {
                            if (i != nTorsorIndex)
                            {
                                JointLoadingCase jointLoadingCase = loadingCases[i];
                                loadingCasesNew.Add(jointLoadingCase);
                            }
                        }
                        pJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule,loadingCasesNew);
                    }
                    else
                    {
                        return;
                    }                    
                }
                else
                {
                    // When the joint has no cases, or no new collection could be created, the grid
                    // row is also left in place.
                    return;
                }
                // The grid row is removed only after the joint received the shorter collection, so
                // later rows move up by one in step with the cases after the removed one.
                torsorsGrid.DeleteRow(nRow);
            }            
        }
        
        /// <summary>
        /// Rebuilds the given grid through callFillGridData for each non-null design field and
        /// returns the result of the last such call. When no field is set it returns true and
        /// leaves the grid as it was.
        /// </summary>
        bool fillGridData(ref AxAstOCXGrid torsorsGrid)
        {
            bool bRes = true;
            if (m_pCurSMRule_ShearPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_ShearPlate,ref torsorsGrid);                
            }
            if (m_pCurSMRule_ShearPlateNew != null)
            {
                bRes = callFillGridData(m_pCurSMRule_ShearPlateNew,ref torsorsGrid);                
            }
            if (m_pCurSMRule_ClipAngle != null)
            {
                bRes = callFillGridData(m_pCurSMRule_ClipAngle,ref torsorsGrid);                
            }
            if (m_pCurSMRule_SSEndPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_SSEndPlate,ref torsorsGrid);                
            }
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                bRes = callFillGridData(m_pCurSMRule_ClipAngleSkewed,ref torsorsGrid);                
            }
            if (m_pCurSMRule_ThroughPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_ThroughPlate,ref torsorsGrid);                
            }
            if (m_pCurSMRule_DoubleSideClipAngle != null)
            {
                bRes = callFillGridData(m_pCurSMRule_DoubleSideClipAngle,ref torsorsGrid);                
            }
            if (m_pCurSMRule_SpliceJoint != null)
            {
                bRes = callFillGridData(m_pCurSMRule_SpliceJoint,ref torsorsGrid);                
            }
            if (m_pCurSMRule_DoubleSideEndPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_DoubleSideEndPlate,ref torsorsGrid);                
            }
            if (m_pCurSMRule_FrontPlateSplice != null)
            {
                bRes = callFillGridData(m_pCurSMRule_FrontPlateSplice,ref torsorsGrid);                
            }
            if (m_pCurSMRule_GWEndPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_GWEndPlate,ref torsorsGrid);                
            }
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_MomentEndPlate,ref torsorsGrid);                
            }
            if (m_pCurSMRule_BracingToPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_BracingToPlate,ref torsorsGrid);                
            }
            if (m_pCurSMRule_SingleGusset != null)
            {
                bRes = callFillGridData(m_pCurSMRule_SingleGusset, ref torsorsGrid);
            }
            if (m_pCurSMRule_DoubleGusset != null)
            {
                bRes = callFillGridData(m_pCurSMRule_DoubleGusset, ref torsorsGrid);
            }
            if (m_pCurSMRule_TripleGusset != null)
            {
                bRes = callFillGridData(m_pCurSMRule_TripleGusset, ref torsorsGrid);
            }

            return bRes;
        }        
        /// <summary>
        /// Rebuilds one grid from scratch in three steps: the header row, then imported effort sets
        /// as read-only rows, then the user cases of the current grid. Imported rows must come
        /// first because the row-to-case mapping subtracts the grid's imported row count. Always
        /// returns true.
        /// </summary>
        bool callFillGridData(INodeStressAppModule m_pCurSMRule,ref AxAstOCXGrid torsorsGrid)
        {
            // Clears the grid down to the header row. Column 0 is a fixed column holding line
            // labels; columns 1 to 4 hold the name, the moment and the two forces.
            torsorsGrid.DeleteAllItems();
            torsorsGrid.RowCount        = 1;
            torsorsGrid.ColumnCount     = 5;
            torsorsGrid.FixedRowCount   = 1;
            torsorsGrid.FixedColumnCount= 1;

            IStressModuleJoint pJoint       = m_pCurSMRule.Joint;
            IUnitsManager pUnitsManager     = pJoint.Units;            
            // Two unit objects are filled by the joint's units manager with its moment and force
            // units. Only their symbols are used, in the headings of columns 2 to 4.
            IUnit unitMoment                = (IUnit)new DSCROOTSCOMLib.UnitClass();
            IUnit unitForce                 = (IUnit)new DSCROOTSCOMLib.UnitClass();
            pUnitsManager.getUnitOfMoment(unitMoment);
            pUnitsManager.getUnitOfForce(unitForce);

            string strMomentUnits           = "???";
            string strForceUnits            = "???";
            strMomentUnits                  = unitMoment.getSymbol();
            strForceUnits                   = unitForce.getSymbol();

            string strMy                = "M (" + strMomentUnits + ")";
            string strFx                = "P (" + strForceUnits + ")";
            string strFz                = "V (" + strForceUnits + ")";

            string strName              = "Case";
            string strTitle             = "Name";
            // Headings for columns 0 and 1 come from DbUtils prompts 146 and 147, replacing the
            // literals set just above.
            strTitle                    = DbUtils.getUPSPrompt(147);
            strName                     = DbUtils.getUPSPrompt(146);
            torsorsGrid.set_ItemTextValue(0,0,strName);
            torsorsGrid.set_ItemTextValue(0,1,strTitle);
            torsorsGrid.set_ItemTextValue(0,2,strMy);
            torsorsGrid.set_ItemTextValue(0,3,strFx);
            torsorsGrid.set_ItemTextValue(0,4,strFz);

            torsorsGrid.set_ColumnWidth(0,50);
            torsorsGrid.set_ColumnWidth(1,95);
            torsorsGrid.set_ColumnWidth(2,50);
            torsorsGrid.set_ColumnWidth(3,50);
            torsorsGrid.set_ColumnWidth(4,50);
            
            // Column 1 takes text and columns 2 to 4 take doubles with moment, force and force
            // units. callGridCellEditedTorsors reads column 1 as text and the others with
            // get_ItemDoubleValue.
            torsorsGrid.set_ColumnType(1,ValsaVel.eColumnType.ctTextBox);
            torsorsGrid.set_DataTypeForColumn(1,ValsaVel.eColumnDataType.cdtText);

            torsorsGrid.set_ColumnType(2, ValsaVel.eColumnType.ctTextBox);
            torsorsGrid.set_DataTypeForColumn(2, ValsaVel.eColumnDataType.cdtDouble);
            torsorsGrid.set_ColumnUnits(2, ValsaVel.eColumnUnitType.cutMoment);

            torsorsGrid.set_ColumnType(3,ValsaVel.eColumnType.ctTextBox);
            torsorsGrid.set_DataTypeForColumn(3,ValsaVel.eColumnDataType.cdtDouble);
            torsorsGrid.set_ColumnUnits(3,ValsaVel.eColumnUnitType.cutForce);

            torsorsGrid.set_ColumnType(4,ValsaVel.eColumnType.ctTextBox);
            torsorsGrid.set_DataTypeForColumn(4,ValsaVel.eColumnDataType.cdtDouble);
            torsorsGrid.set_ColumnUnits(4,ValsaVel.eColumnUnitType.cutForce);

            // Reset before the import. If no input members are found, or the import throws before
            // the count is set, the count stays 0 and user rows map from the row right below the
            // header.
            m_nGrayedRowsPerGrid[m_nCurrentGridIndex] = 0;
            IBeam pInpBeamMain                  = null;
            IBeam pInpBeamSec                   = null;
            // The grid index chooses the secondary input member for the types that have more than
            // one, so each grid imports efforts for its own member.
            if (getInputBeams(m_nCurrentGridIndex,ref pInpBeamMain,ref pInpBeamSec))
            {
                string strMainMemberId          = "";
                string strSecMemberId           = "";
                long nInpID                     = 0;
                // Any exception during the import is swallowed. The grid then keeps whatever
                // imported rows were already added, and filling goes on with the user cases.
                try
                {
                    // The member ids come back through the two string references. Effort sets are
                    // read only when the result is 1 or more, and they are looked up by the main
                    // member id.
                    nInpID                      = pJoint.GetNodeInputObjectIds((IAstObject)pInpBeamSec, ref strMainMemberId,ref strSecMemberId);
                    if (nInpID >= 1)
                    {
                        int nEffSetLen              = pJoint.GetNodeEffortSetsLengthAtId(strMainMemberId);
                        m_nGrayedRows               = nEffSetLen;
                        // The count is stored before the rows are inserted. It tells
                        // callDelLoading and callGetTorsorsIndex how many rows below the header
                        // are imported.
                        m_nGrayedRowsPerGrid[m_nCurrentGridIndex] = nEffSetLen;
                        for (int n = 0; n < nEffSetLen; n++)
                        {
                            EffortSet pEffSet           = pJoint.GetNodeEffortSetAtId(strMainMemberId, n);
                            double fFx                  = pEffSet.Fx;
                            double fFz                  = pEffSet.Fz;
                            double fMy                  = pEffSet.My;
                            // Each effort set becomes one row: its case name, then My, Fx and Fz
                            // in columns 2, 3 and 4, the same column order as user rows.
                            string strLine              = getNextLineHeader(ref torsorsGrid).ToString();
                            string strCaseName          = pEffSet.LoadingCase;
                            torsorsGrid.InsertRow(ref strLine, torsorsGrid.RowCount - 1);
                            torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, strCaseName);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 2,  fMy);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 3,  fFx);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 4,  fFz);
                            // All four data cells are disabled, which keeps imported rows
                            // read-only. Column 0 is the fixed label column.
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 1, 0);
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 2, 0);
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 3, 0);
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 4, 0);
                        }
                    }
                }
                catch (System.Exception )
                {
                }                
            }
            // User cases follow the imported rows. A case is shown only when Utils.getSecBeamIndex
            // of its name equals the current grid index, its name is none of the three
            // SimpleMaxTorsor names, and it holds exactly three efforts.
            IJointLoadingCases loadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
            if (loadingCases != null && loadingCases.Count > 0)
            {
                for (int i = 0; i < loadingCases.Count; i++)
                {
                    JointLoadingCase jointLoadingCase   = loadingCases[i];
                    JointEfforts jointEfforts           = jointLoadingCase.JointEfforts;
                    string strInternalName              = jointLoadingCase.Name;
                    int nIndex                          = Utils.getSecBeamIndex(strInternalName);
                    string strSimpleMaxTorsorName       = "SimpleMaxTorsor";
                    string strSimpleMaxTorsorName2      = "SimpleMaxTorsor2";
                    string strSimpleMaxTorsorName3      = "SimpleMaxTorsor3";
                    if (nIndex == m_nCurrentGridIndex && jointEfforts != null && strInternalName != strSimpleMaxTorsorName 
                        && strInternalName != strSimpleMaxTorsorName2 && strInternalName != strSimpleMaxTorsorName3 && 3 == jointEfforts.Count)
                    {
                        // Efforts are read by position: 0 is the moment and 1 and 2 are the two
                        // forces, in the order callAddLoading creates them.
                        JointEffort jointEffortMy       = jointEfforts[0];
                        JointEffort jointEffortFx       = jointEfforts[1];
                        JointEffort jointEffortFz       = jointEfforts[2];
                        double fMy                      = (double)jointEffortMy.value;
                        double fFx                      = (double)jointEffortFx.value;
                        double fFz                      = (double)jointEffortFz.value;
                        string strLine                  = getNextLineHeader(ref torsorsGrid).ToString();
                        torsorsGrid.InsertRow(ref strLine, torsorsGrid.RowCount - 1);
                        // The prefix is stripped for display, so a case stored as "Beam 1
                        // #@#@#Wind" shows as "Wind".
                        torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, getUserLoadingName(strInternalName));
                        torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 2,  fMy);
                        torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 3,  fFx);
                        torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 4,  fFz);
                    }                    
                }
            }
            // Applied last, so every row, the header included, gets the disabled moment or V
            // cells.
            setGrayedVals(ref torsorsGrid);
            return true;
        }
        /// <summary>
        /// Disables column 2, column 4 or both in every row from row 0 on, according to the two
        /// support flags. It only ever disables cells, so running it again after rows are added is
        /// harmless to existing rows.
        /// </summary>
        void setGrayedVals(ref AxAstOCXGrid torsorsGrid)
        {
            if (!m_bJointSupportsMoments)
            {
                // Make Moment column disabled
                for (int i = 0; i < torsorsGrid.RowCount; i++)
                {
                    torsorsGrid.EnableCell(i, 2, 0);
                }
            }
            if (!m_bJointSupportsShearForce)
            {
                // Make Shear Force column disabled
                for (int i = 0; i < torsorsGrid.RowCount; i++)
                {
                    torsorsGrid.EnableCell(i, 4, 0);
                }
            }
        }        

        /// <summary>
        /// Returns the label for a new row: RowCount by default, or one above the highest label in
        /// column 0 when that label has reached RowCount. An empty grid, holding only the header,
        /// gives 1.
        /// </summary>
        long getNextLineHeader(ref AxAstOCXGrid torsorsGrid)
        {
            long nLine      = 0;
            long nCurMax    = 0;
            nLine = torsorsGrid.RowCount;
            long nRowsNum   = torsorsGrid.RowCount;
            if (nRowsNum > 1)
            {
                for (int i = 1; i < nRowsNum; i++)
                {
                    int nLineNum    = 0;                    
                    // Labels are parsed from the text of column 0, starting below the header row.
                    // Every data row must hold an integer there, or int.Parse throws.
                    nLineNum        = (int)int.Parse(torsorsGrid.get_ItemTextValue(i,0));
                    if (nLineNum > nCurMax)
                    {
                        nCurMax     = nLineNum;
                    }
                }
            }
            // Example: a header plus rows labelled 1, 2 and 3 gives RowCount 4 and a highest label
            // of 3, so 4. After the row labelled 2 is deleted, RowCount is 3 and the highest label
            // is still 3, so 4 again rather than a second 3.
            if (nCurMax >= torsorsGrid.RowCount)
            {
                nLine           = nCurMax + 1;
            }            
            return nLine;
        }

        /// <summary>
        /// Maps a grid row to a case position through callGetTorsorsIndex for each non-null design
        /// field. The last non-null field in the fixed order decides, and -1 is returned when no
        /// field is set.
        /// </summary>
        int getTorsorIndex(int gridRow,int gridCol,ref AxAstOCXGrid torsorsGrid)
        {
            int nSimpMaxTorsIndex       = -1;
            if (m_pCurSMRule_ShearPlate != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_ShearPlate,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_ShearPlateNew != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_ShearPlateNew,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_ClipAngle != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_ClipAngle,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_SSEndPlate != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_SSEndPlate,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_ClipAngleSkewed,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_ThroughPlate != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_ThroughPlate,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_DoubleSideClipAngle != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_DoubleSideClipAngle,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_SpliceJoint != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_SpliceJoint, gridRow,gridCol, ref torsorsGrid);
            }
            if (m_pCurSMRule_DoubleSideEndPlate != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_DoubleSideEndPlate,gridRow,gridCol,ref torsorsGrid);
            }
            if(m_pCurSMRule_FrontPlateSplice != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_FrontPlateSplice,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_GWEndPlate != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_GWEndPlate, gridRow, gridCol, ref torsorsGrid);
            }
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_MomentEndPlate,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_BracingToPlate != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_BracingToPlate,gridRow,gridCol,ref torsorsGrid);
            }
            if (m_pCurSMRule_SingleGusset != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_SingleGusset, gridRow, gridCol, ref torsorsGrid);
            }
            if (m_pCurSMRule_DoubleGusset != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_DoubleGusset, gridRow, gridCol, ref torsorsGrid);
            }
            if (m_pCurSMRule_TripleGusset != null)
            {
                nSimpMaxTorsIndex = callGetTorsorsIndex(m_pCurSMRule_TripleGusset, gridRow, gridCol, ref torsorsGrid);
            }

            return nSimpMaxTorsIndex;
        }
        
        /// <summary>
        /// Converts a grid row into an index into this module's loading-case collection on the
        /// joint. User rows follow the header row and the read-only imported rows, so row
        /// FixedRowCount + the current grid's imported row count holds the first user case of the
        /// current grid. Returns -1
        /// when the row has no matching case, and callers then do nothing.
        /// </summary>
        int callGetTorsorsIndex(INodeStressAppModule m_pCurSMRule,int gridRow,int gridCol,ref AxAstOCXGrid torsorsGrid)
        {
            int nSimpMaxTorsIndex       = -1;
            IStressModuleJoint pJoint   = m_pCurSMRule.Joint;
            IJointLoadingCases loadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
            if (loadingCases != null && loadingCases.Count > 0)
            {
                // Counts the cases shown in the current grid so far, that is the case's position
                // among the grid's user rows.
                int ngridIndex      = 0;
                for (int i = 0; i < loadingCases.Count; i++)
                {
                    JointLoadingCase jointLoadingCase   = loadingCases[i];
                    JointEfforts jointEfforts           = jointLoadingCase.JointEfforts;
                    string strInternalName              = jointLoadingCase.Name;
                    int nIndex                          = Utils.getSecBeamIndex(strInternalName);
                    string strSimpleMaxTorsorName       = "SimpleMaxTorsor";
                    string strSimpleMaxTorsorName2      = "SimpleMaxTorsor2";
                    string strSimpleMaxTorsorName3      = "SimpleMaxTorsor3";
                    // The nth case that passes this test is taken to be on the nth user row, so
                    // the test has to pass exactly the cases that callFillGridData shows.
                    if (nIndex == m_nCurrentGridIndex && jointEfforts != null && strInternalName != strSimpleMaxTorsorName 
                        && strInternalName != strSimpleMaxTorsorName2 && strInternalName != strSimpleMaxTorsorName3)
                    {
                      // Example: with FixedRowCount 1 and 2 imported rows, row 4 gives position 1,
                      // the second matching case. If the cases belong to grids 1, 2 and 1 in that
                      // order and grid 1 is current, that case is at index 2. Header and imported
                      // rows give a negative position and never match.
                      if (gridRow - torsorsGrid.FixedRowCount - m_nGrayedRowsPerGrid[m_nCurrentGridIndex] == ngridIndex)
                      {
                        nSimpMaxTorsIndex = i;
                      }
                      ngridIndex++;
                    }
                }
            }
            return nSimpMaxTorsIndex;
        }

        /// <summary>
        /// Prefixes a displayed name with the current grid, for example "Beam 2 #@#@#" plus the
        /// name for grid 2. With a one-digit index the prefix is exactly 12 characters long, which
        /// getUserLoadingName depends on when it cuts the prefix off.
        /// </summary>
        string createInternalLoadingName(string strLoadingName)
        {
            string strInternalLoadingName   = string.Format("Beam {0:D} #@#@#", m_nCurrentGridIndex);
            strInternalLoadingName          += strLoadingName;
            return strInternalLoadingName;
        }
        /// <summary>
        /// Picks the main and secondary input members for one grid. The main member is
        /// InputObjects[0]. The secondary is InputObjects[nSecBeamIndex] for the multi-grid types
        /// and the skewed clip angle, InputObjects[2] for bracing to plate, and InputObjects[1] for
        /// the other types; the front plate splice swaps 0 and 1 when the index is 0. Returns true
        /// when any non-null field gave two non-null members, and the references hold the last
        /// field's members.
        /// </summary>
        bool getInputBeams(int nSecBeamIndex,ref IBeam mainBeam, ref IBeam secBeam)
        {
            bool bRes                   = false;
            if (m_pCurSMRule_ShearPlate != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_ShearPlate.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_ShearPlate.Joint.InputObjects[1];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_ShearPlateNew != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_ShearPlateNew.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_ShearPlateNew.Joint.InputObjects[1];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_ClipAngle != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_ClipAngle.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_ClipAngle.Joint.InputObjects[1];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_SSEndPlate != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_SSEndPlate.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_SSEndPlate.Joint.InputObjects[1];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_ClipAngleSkewed.Joint.InputObjects[0];
                // Only grid 1 is filled for this type, so this reads InputObjects[1].
                secBeam =               (IBeam)m_pCurSMRule_ClipAngleSkewed.Joint.InputObjects[nSecBeamIndex];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_ThroughPlate != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[nSecBeamIndex];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_DoubleSideClipAngle != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[nSecBeamIndex];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_SpliceJoint != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_SpliceJoint.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_SpliceJoint.Joint.InputObjects[1];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_DoubleSideEndPlate != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[nSecBeamIndex];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_FrontPlateSplice != null)
            {
                // Index 0 swaps the roles of the two input members. Grid indexes 1 to 3 take the
                // other branch, with object 0 as the main member and object 1 as the secondary.
                if (nSecBeamIndex == 0)
                {
                    mainBeam =          (IBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[1];
                    secBeam =           (IBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[0];
                }
                else
                {
                    mainBeam =          (IBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[0];
                    secBeam =           (IBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[1];
                }
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }

            if (m_pCurSMRule_GWEndPlate != null)
            {
                mainBeam = (IBeam)m_pCurSMRule_GWEndPlate.Joint.InputObjects[0];
                secBeam = (IBeam)m_pCurSMRule_GWEndPlate.Joint.InputObjects[1];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }

            if (m_pCurSMRule_MomentEndPlate != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_MomentEndPlate.Joint.InputObjects[0];
                secBeam =               (IBeam)m_pCurSMRule_MomentEndPlate.Joint.InputObjects[1];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_BracingToPlate != null)
            {
                mainBeam =              (IBeam)m_pCurSMRule_BracingToPlate.Joint.InputObjects[0];
                // Bracing to plate takes its secondary member from the third input object,
                // regardless of the grid index.
                secBeam =               (IBeam)m_pCurSMRule_BracingToPlate.Joint.InputObjects[2];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_SingleGusset != null)
            {
                mainBeam = (IBeam)m_pCurSMRule_SingleGusset.Joint.InputObjects[0];
                secBeam = (IBeam)m_pCurSMRule_SingleGusset.Joint.InputObjects[1];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_DoubleGusset != null)
            {
                mainBeam = (IBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[0];
                secBeam = (IBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[nSecBeamIndex];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            if (m_pCurSMRule_TripleGusset != null)
            {
                mainBeam = (IBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[0];
                // Grids 1, 2 and 3 read InputObjects[1], [2] and [3] as their secondary member.
                secBeam  = (IBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[nSecBeamIndex];
                if (null != mainBeam && null != secBeam)
                {
                    bRes = true;
                }
            }
            return bRes;
        }
        /// <summary>
        /// Strips the grid prefix added by createInternalLoadingName. A name that contains the
        /// marker loses its first 12 characters, so "Beam 3 #@#@#Snow" becomes "Snow". Names
        /// without the marker are returned unchanged.
        /// </summary>
        string getUserLoadingName(string strInternalName)
        {
            bool bWasModified               = strInternalName.Contains("#@#@#");
            if (bWasModified)
            {
                return strInternalName.Substring(12);
            }
            return strInternalName;
        }
        
        /// <summary>
        /// Writes one edited cell back into the mapped case. Column 1 renames the case with the
        /// grid prefix, and columns 2, 3 and 4 set efforts 0, 1 and 2. Rows that map to no case,
        /// such as imported rows or the header, are ignored.
        /// </summary>
        void callGridCellEditedTorsors(INodeStressAppModule m_pCurSMRule,int nRow,int nCol,ref AxAstOCXGrid torsorsGrid)
        {
            int nSimpMaxTorsIndex        = getTorsorIndex(nRow,nCol,ref torsorsGrid);
            if (-1 == nSimpMaxTorsIndex)
            {
                return;
            }
            IStressModuleJoint pJoint   = m_pCurSMRule.Joint;
            // Any exception here is swallowed. The typed value then stays in the grid, and nothing
            // in this method reverts it.
            try
            {
                // A case whose effort count is not exactly three is left unchanged, but the
                // collection is still handed back to the joint.
                JointLoadingCases cases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
                if (cases != null)
                {
                    if (cases.Count > 0)
                    {
                        // The position indexes the full collection rather than the filtered grid
                        // order, which is why callGetTorsorsIndex returns the raw position i.
                        JointLoadingCase cas    = cases[nSimpMaxTorsIndex];
                        string strName          = cas.Name;
                        JointEfforts efforts    = cas.JointEfforts;
                        if (efforts != null && 3 ==efforts.Count)
                        {
                            JointEffort effortMy    = efforts[0];
                            JointEffort effortFx    = efforts[1];
                            JointEffort effortFz    = efforts[2];
                            if (1 == nCol)
                            {
                                string strNewName   = torsorsGrid.get_ItemTextValue(nRow,nCol);
                                // The prefix uses m_nCurrentGridIndex, which the grid's handler
                                // set, so a renamed case stays in the same grid on the next fill.
                                cas.Name            = createInternalLoadingName(strNewName);
                            }
                            else
                            {
                                // Columns 2 to 4 are double columns, so the new value is read back
                                // from the grid as a double.
                                double fValNew          = torsorsGrid.get_ItemDoubleValue(nRow,nCol);
                                if (2 == nCol)
                                {
                                    effortMy.value      = fValNew;
                                }
                                if (3 == nCol)
                                {
                                    effortFx.value      = fValNew;
                                }
                                if (4 == nCol)
                                {
                                    effortFz.value      = fValNew;
                                }
                            }
                        }
                    }                                       
                    // The collection, with the changed case, is handed back to the joint; this
                    // also happens when it holds no cases.
                    pJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule,cases);
                }
            }
            catch (System.Exception )
            {
            }
        }

        /// <summary>
        /// Disposes the designer container when disposing, then lets the base control release its
        /// own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer setup: creates the three grids and six buttons and applies their layout and
        /// grid state from the resources. It hooks each grid's OnGridCellEdited and each button's
        /// Click to the matching handler above, then adds all the controls. BeginInit and EndInit
        /// bracket the setup of the grids.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TorsorsDlg));
            this.axTorsors = new AxAstOCXGrid();
            this.btnAddLoading = new System.Windows.Forms.Button();
            this.btnDelLoading = new System.Windows.Forms.Button();
            this.axTorsors2 = new AxAstOCXGrid();
            this.btnDelLoading2 = new System.Windows.Forms.Button();
            this.btnAddLoading2 = new System.Windows.Forms.Button();
            this.axTorsors3 = new AxAstOCXGrid();
            this.btnDelLoading3 = new System.Windows.Forms.Button();
            this.btnAddLoading3 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors3)).BeginInit();
            this.SuspendLayout();
            // 
            // axTorsors
            // 
            resources.ApplyResources(this.axTorsors, "axTorsors");
            this.axTorsors.Name = "axTorsors";
            this.axTorsors.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axTorsors.OcxState")));
            this.axTorsors.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axTorsors_OnGridCellEdited);
            // 
            // btnAddLoading
            // 
            resources.ApplyResources(this.btnAddLoading, "btnAddLoading");
            this.btnAddLoading.Name = "btnAddLoading";
            this.btnAddLoading.UseVisualStyleBackColor = true;
            this.btnAddLoading.Click += new System.EventHandler(this.btnAddLoading_Click);
            // 
            // btnDelLoading
            // 
            resources.ApplyResources(this.btnDelLoading, "btnDelLoading");
            this.btnDelLoading.Name = "btnDelLoading";
            this.btnDelLoading.UseVisualStyleBackColor = true;
            this.btnDelLoading.Click += new System.EventHandler(this.btnDelLoading_Click);
            // 
            // axTorsors2
            // 
            resources.ApplyResources(this.axTorsors2, "axTorsors2");
            this.axTorsors2.Name = "axTorsors2";
            this.axTorsors2.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axTorsors2.OcxState")));
            this.axTorsors2.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axTorsors2_OnGridCellEdited);
            // 
            // btnDelLoading2
            // 
            resources.ApplyResources(this.btnDelLoading2, "btnDelLoading2");
            this.btnDelLoading2.Name = "btnDelLoading2";
            this.btnDelLoading2.UseVisualStyleBackColor = true;
            this.btnDelLoading2.Click += new System.EventHandler(this.btnDelLoading2_Click);
            // 
            // btnAddLoading2
            // 
            resources.ApplyResources(this.btnAddLoading2, "btnAddLoading2");
            this.btnAddLoading2.Name = "btnAddLoading2";
            this.btnAddLoading2.UseVisualStyleBackColor = true;
            this.btnAddLoading2.Click += new System.EventHandler(this.btnAddLoading2_Click);
            // 
            // axTorsors3
            // 
            resources.ApplyResources(this.axTorsors3, "axTorsors3");
            this.axTorsors3.Name = "axTorsors3";
            this.axTorsors3.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axTorsors3.OcxState")));
            this.axTorsors3.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axTorsors3_OnGridCellEdited);
            // 
            // btnDelLoading3
            // 
            resources.ApplyResources(this.btnDelLoading3, "btnDelLoading3");
            this.btnDelLoading3.Name = "btnDelLoading3";
            this.btnDelLoading3.UseVisualStyleBackColor = true;
            this.btnDelLoading3.Click += new System.EventHandler(this.btnDelLoading3_Click);
            // 
            // btnAddLoading3
            // 
            resources.ApplyResources(this.btnAddLoading3, "btnAddLoading3");
            this.btnAddLoading3.Name = "btnAddLoading3";
            this.btnAddLoading3.UseVisualStyleBackColor = true;
            this.btnAddLoading3.Click += new System.EventHandler(this.btnAddLoading3_Click);
            // 
            // TorsorsDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.Controls.Add(this.btnDelLoading3);
            this.Controls.Add(this.btnAddLoading3);
            this.Controls.Add(this.axTorsors3);
            this.Controls.Add(this.btnDelLoading2);
            this.Controls.Add(this.btnAddLoading2);
            this.Controls.Add(this.axTorsors2);
            this.Controls.Add(this.btnDelLoading);
            this.Controls.Add(this.btnAddLoading);
            this.Controls.Add(this.axTorsors);
            this.Name = "TorsorsDlg";
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors3)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
