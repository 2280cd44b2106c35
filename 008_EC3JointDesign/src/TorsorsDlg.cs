/*
 * Shows one or two editable grids of joint loading cases, each row holding a name, a moment, an
 * axial force and a shear, and keeps them in step with the loading-case collection that the
 * current design rule's joint stores. A setJoint overload stores the rule and fills the grid, and
 * the button and cell-edit handlers then add, delete or change cases through shared helpers. Every
 * entry point sets m_nCurrentGridIndex first, because the helpers read it to choose the beam, the
 * grayed-row counter, the name tag and which cases a grid shows. Read-only analysis rows come
 * first, then one row per matching stored case.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using AstSTEELAUTOMATIONLib;

namespace EC3JointDesign
{
    /// <summary>
    /// Grid 1 works on the first secondary beam and grid 2 on the second. setJoint hides grid 2 and
    /// its two buttons for every rule except the double-gusset rule.
    /// </summary>
    public class TorsorsDlg : UserControl
    {
        /// <summary>
        /// Rules the control can edit, each set by its own setJoint overload. Every dispatch method
        /// below calls its helper once for each of these fields that is not null, in this
        /// declaration order, and the helper runs against that rule's joint.
        /// </summary>
        private ShearPlateDesign m_pCurSMRule_ShearPlate;
        private ClipAngleDesign m_pCurSMRule_ClipAngle;
        private MomentEndPlateDesign m_pCurSMRule_MomentEndPlate;
        private SingleSideEndPlateDesign m_pCurSMRule_SingleSideEndPlate;
        private ClipAngleSkewedDesign m_pCurSMRule_ClipAngleSkewed;
        private FlangeHaunchDesign m_pCurSMRule_FlangeHaunch;
        private SingleGussetDesign m_pCurSMRule_SingleGusset;
        private DoubleGussetDesign m_pCurSMRule_DoubleGusset;
        /// <summary>
        /// Every handler, setJoint and fill writes this before calling helpers. getGrayedRows,
        /// setGrayedRows, createInternalLoadingName, getInputBeams and the case filter in the fill
        /// and index lookup all read it, so a helper run with the wrong value uses the other grid's
        /// counts, beam and cases.
        /// </summary>
        int m_nCurrentGridIndex = 0; // 1 => 1st beam, 2 => 2nd beam
        /// <summary>
        /// Number of read-only analysis rows written at the top of the first grid by its last fill.
        /// Deleting rows and mapping rows to cases both subtract it.
        /// </summary>
        int m_nGrayedRows = 0;
        int m_nGrayedRows2 = 0; // Same count for the second grid
        /// <summary>
        /// When false, setGrayedVals disables the moment column (2) or the shear column (4) in
        /// every row of a grid, header row included.
        /// </summary>
        bool m_bJointSupportsMoments;
        bool m_bJointSupportsShearForce;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// The control starts hidden. With this overload the shear column always stays editable.
        /// </summary>
        public TorsorsDlg(bool bJointSupportsMoments)
        {
            InitializeComponent();

            // Hidden until the caller makes it visible.
            Visible = false;
            m_bJointSupportsMoments = bJointSupportsMoments;
            m_bJointSupportsShearForce = true;
        } // constructor

        /// <summary>
        /// Same as the other constructor, but the caller also decides whether the shear column can
        /// be edited.
        /// </summary>
        public TorsorsDlg(bool bJointSupportsMoments, bool bJointSupportsShearForce)
        {
            InitializeComponent();

            Visible = false;
            m_bJointSupportsMoments = bJointSupportsMoments;
            m_bJointSupportsShearForce = bJointSupportsShearForce;
        } // constructor

        /// <summary>
        /// The index is set to 1 before the fill because the fill reads it to choose the secondary
        /// beam, to reset and store grid 1's grayed-row count and to keep only cases tagged for
        /// beam 1.
        /// </summary>
        public void setJoint(ShearPlateDesign pVal)
        {
            m_pCurSMRule_ShearPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);

            // Second grid
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
        } // setJoint

        /// <summary>
        /// Same single-grid setup as the shear-plate overload, for a clip-angle rule.
        /// </summary>
        public void setJoint(ClipAngleDesign pVal)
        {
            m_pCurSMRule_ClipAngle = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);

            // Second grid
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
        } // setJoint

        /// <summary>
        /// Same single-grid setup, for a skewed clip-angle rule.
        /// </summary>
        public void setJoint(ClipAngleSkewedDesign pVal)
        {
            m_pCurSMRule_ClipAngleSkewed = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);

            // Second grid
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
        } // setJoint

        /// <summary>
        /// Same single-grid setup, for a moment end-plate rule.
        /// </summary>
        public void setJoint(MomentEndPlateDesign pVal)
        {
            m_pCurSMRule_MomentEndPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);

            // Second grid
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
        } // setJoint

        /// <summary>
        /// Same single-grid setup, for a single-side end-plate rule.
        /// </summary>
        public void setJoint(SingleSideEndPlateDesign pVal)
        {
            m_pCurSMRule_SingleSideEndPlate = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);

            // Second grid
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
        } // setJoint

        /// <summary>
        /// Same single-grid setup, for a flange-haunch rule.
        /// </summary>
        public void setJoint(FlangeHaunchDesign pVal)
        {
            m_pCurSMRule_FlangeHaunch = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);

            // Second grid
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
        } // setJoint

        /// <summary>
        /// Same single-grid setup, for a single-gusset rule.
        /// </summary>
        public void setJoint(SingleGussetDesign pVal)
        {
            m_pCurSMRule_SingleGusset = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);

            // Second grid
            axTorsors2.Visible = false;
            btnAddLoading2.Visible = false;
            btnDelLoading2.Visible = false;
        } // setJoint

        /// <summary>
        /// Fills both grids in turn. The index is switched between the two calls so that each fill
        /// reads its own secondary beam (input object 1 or 2), stores its own grayed-row count and
        /// keeps only the cases tagged for that beam. The index is left at 2 afterwards.
        /// </summary>
        public void setJoint(DoubleGussetDesign pVal)
        {
            m_pCurSMRule_DoubleGusset = pVal;
            m_nCurrentGridIndex = 1;
            fillGridData(ref axTorsors);
            // Without this switch, grid 2 would be filled with beam 1's cases and would overwrite
            // grid 1's grayed-row count.
            m_nCurrentGridIndex = 2;
            fillGridData(ref axTorsors2);

            // Second grid
            axTorsors2.Visible = true;
            btnAddLoading2.Visible = true;
            btnDelLoading2.Visible = true;
        } // setJoint

        /// <summary>
        /// Writes an edit in grid 1 back to the case behind the focused cell. The index is set to 1
        /// first, because the row-to-case mapping subtracts grid 1's grayed-row count and keeps
        /// only the cases tagged for beam 1.
        /// </summary>
        void axTorsors_OnGridCellEdited(object sender, AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            m_nCurrentGridIndex = 1;
            // The focused cell is read from the grid, not from the event arguments, and it gives
            // both the row that is mapped to a case and the column that picks name or effort.
            int nRow = axTorsors.GetFocusCellRow();
            int nCol = axTorsors.GetFocusCellColumn();
            if (m_pCurSMRule_ShearPlate != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ShearPlate, nRow, nCol, ref axTorsors);
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ClipAngle, nRow, nCol, ref axTorsors);
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_MomentEndPlate, nRow, nCol, ref axTorsors);
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SingleSideEndPlate, nRow, nCol, ref axTorsors);
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ClipAngleSkewed, nRow, nCol, ref axTorsors);
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_FlangeHaunch, nRow, nCol, ref axTorsors);
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SingleGusset, nRow, nCol, ref axTorsors);
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_DoubleGusset, nRow, nCol, ref axTorsors);
            } // end if
        } // axTorsors_OnGridCellEdited

        /// <summary>
        /// Grid 2 counterpart of the grid 1 edit handler. The index is set to 2 so the mapping uses
        /// grid 2's grayed-row count and the beam 2 cases.
        /// </summary>
        void axTorsors2_OnGridCellEdited(object sender, AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            m_nCurrentGridIndex = 2;
            int nRow = axTorsors2.GetFocusCellRow();
            int nCol = axTorsors2.GetFocusCellColumn();
            if (m_pCurSMRule_ShearPlate != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ShearPlate, nRow, nCol, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ClipAngle, nRow, nCol, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_MomentEndPlate, nRow, nCol, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SingleSideEndPlate, nRow, nCol, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_ClipAngleSkewed, nRow, nCol, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_FlangeHaunch, nRow, nCol, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_SingleGusset, nRow, nCol, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_DoubleGusset, nRow, nCol, ref axTorsors2);
            } // end if
        } // axTorsors2_OnGridCellEdited

        /// <summary>
        /// Adds a zeroed case tagged for beam 1 and appends its row to grid 1.
        /// </summary>
        void btnAddLoading_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 1;
            if (m_pCurSMRule_ShearPlate != null)
            {
                callAddLoading(m_pCurSMRule_ShearPlate, ref axTorsors);
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                callAddLoading(m_pCurSMRule_ClipAngle, ref axTorsors);
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                callAddLoading(m_pCurSMRule_MomentEndPlate, ref axTorsors);
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                callAddLoading(m_pCurSMRule_SingleSideEndPlate, ref axTorsors);
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                callAddLoading(m_pCurSMRule_ClipAngleSkewed, ref axTorsors);
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                callAddLoading(m_pCurSMRule_FlangeHaunch, ref axTorsors);
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                callAddLoading(m_pCurSMRule_SingleGusset, ref axTorsors);
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                callAddLoading(m_pCurSMRule_DoubleGusset, ref axTorsors);
            } // end if
        } // btnAddLoading_Click

        /// <summary>
        /// Removes the case behind grid 1's focused row. Header rows and analysis rows are refused
        /// inside callDelLoading.
        /// </summary>
        void btnDelLoading_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 1;
            if (m_pCurSMRule_ShearPlate != null)
            {
                callDelLoading(m_pCurSMRule_ShearPlate, ref axTorsors);
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                callDelLoading(m_pCurSMRule_ClipAngle, ref axTorsors);
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                callDelLoading(m_pCurSMRule_MomentEndPlate, ref axTorsors);
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                callDelLoading(m_pCurSMRule_SingleSideEndPlate, ref axTorsors);
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                callDelLoading(m_pCurSMRule_ClipAngleSkewed, ref axTorsors);
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                callDelLoading(m_pCurSMRule_FlangeHaunch, ref axTorsors);
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                callDelLoading(m_pCurSMRule_SingleGusset, ref axTorsors);
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                callDelLoading(m_pCurSMRule_DoubleGusset, ref axTorsors);
            } // end if
        } // btnDelLoading_Click

        /// <summary>
        /// Adds a zeroed case tagged for beam 2 and appends its row to grid 2.
        /// </summary>
        void btnAddLoading2_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 2;
            if (m_pCurSMRule_ShearPlate != null)
            {
                callAddLoading(m_pCurSMRule_ShearPlate, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                callAddLoading(m_pCurSMRule_ClipAngle, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                callAddLoading(m_pCurSMRule_MomentEndPlate, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                callAddLoading(m_pCurSMRule_SingleSideEndPlate, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                callAddLoading(m_pCurSMRule_ClipAngleSkewed, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                callAddLoading(m_pCurSMRule_FlangeHaunch, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                callAddLoading(m_pCurSMRule_SingleGusset, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                callAddLoading(m_pCurSMRule_DoubleGusset, ref axTorsors2);
            } // end if
        } // btnAddLoading2_Click

        /// <summary>
        /// Removes the case behind grid 2's focused row, using grid 2's grayed-row count.
        /// </summary>
        void btnDelLoading2_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 2;
            if (m_pCurSMRule_ShearPlate != null)
            {
                callDelLoading(m_pCurSMRule_ShearPlate, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                callDelLoading(m_pCurSMRule_ClipAngle, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                callDelLoading(m_pCurSMRule_MomentEndPlate, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                callDelLoading(m_pCurSMRule_SingleSideEndPlate, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                callDelLoading(m_pCurSMRule_ClipAngleSkewed, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                callDelLoading(m_pCurSMRule_FlangeHaunch, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                callDelLoading(m_pCurSMRule_SingleGusset, ref axTorsors2);
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                callDelLoading(m_pCurSMRule_DoubleGusset, ref axTorsors2);
            } // end if
        } // btnDelLoading2_Click

        /// <summary>
        /// Creates a case holding three zero efforts in the order M, N, V, which the fill, edit and
        /// index lookup read by position. It names the case with the beam tag and a "-"
        /// placeholder, adds it to the joint's collection, stores the collection back and appends a
        /// matching row at the bottom of the grid. The user can then rename the case and set its
        /// values through cell edits.
        /// </summary>
        void callAddLoading(INodeStressAppModule m_pCurSMRule, ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            bool bAddLine = true;
            IStressModuleJoint joint = m_pCurSMRule.Joint;
            JointLoadingCases pJointLoadingCases = joint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
            if (pJointLoadingCases != null)
            {
                // The efforts are created one by one. Their Add order below fixes positions 0, 1
                // and 2 as moment, axial force and shear.
                JointEffort pEffortM = joint.CreateJointEffort();
                JointEffort pEffortN = joint.CreateJointEffort();
                JointEffort pEffortV = joint.CreateJointEffort();
                JointEfforts pEfforts = joint.CreateJointEfforts();
                JointLoadingCase pJointLoadingCase = joint.CreateJointLoadingCase();
                
                // Create a loading case with a dummy name to be renamed later
                double nVal = 0.0;
                pEffortM.Name = "M";
                pEffortM.value = nVal;
                pEffortN.Name = "N";
                pEffortN.value = nVal;
                pEffortV.Name = "V";
                pEffortV.value = nVal;
                pEfforts.Add(pEffortM);
                pEfforts.Add(pEffortN);
                pEfforts.Add(pEffortV);
                string strName;
                // With index 1 this gives "Beam 1 #@#@#-", which getUserLoadingName shows as "-"
                // and getSecBeamIndex reads back as this grid's case.
                strName = createInternalLoadingName("-");
                pJointLoadingCase.Name = strName;
                pJointLoadingCase.JointEfforts = pEfforts;

                // Add the loading case
                pJointLoadingCases.Add(pJointLoadingCase);
                // The updated collection is stored back on the joint, so the new case is kept.
                joint.SetJointNSAModuleLoadingCases(m_pCurSMRule, pJointLoadingCases);
            } // end if
            if (bAddLine)
            {
                // The header number comes from getNextLineHeader, so it is not reused after
                // deletions. The cells written are those of the last row after the insert, and
                // their values match the zero efforts stored above.
                string str1 = getNextLineHeader(ref torsorsGrid).ToString();
                torsorsGrid.InsertRow(ref str1, torsorsGrid.RowCount - 1);
                torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, "-");
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 2, 0.0);
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 3, 0.0);
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 4, 0.0);
                // Grey out cells if the action isn't supported by the joint
                setGrayedVals(ref torsorsGrid);
            } // end if
        } // callAddLoading

        /// <summary>
        /// Header rows and analysis rows are refused. For example, with FixedRowCount 1 and 3
        /// grayed rows, rows 0 to 3 return at once, and row 4 maps to the first shown case.
        /// </summary>
        void callDelLoading(INodeStressAppModule m_pCurSMRule, ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            int nRow = torsorsGrid.GetFocusCellRow();
            if (nRow <= torsorsGrid.FixedRowCount + getGrayedRows() - 1)
            {
                return;
            } // end if
            // -1 means no shown case matches the row, so nothing is removed from the joint or the
            // grid.
            int nTorsorIndex = getTorsorIndex(nRow, 0, ref torsorsGrid);
            if (-1 == nTorsorIndex)
            {
                return;
            } // end if
            IStressModuleJoint pStressModuleJoint = m_pCurSMRule.Joint;
            IJointLoadingCases pJointLoadingCases = pStressModuleJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
            // Builds a new collection with every case except the one at nTorsorIndex, in the same
            // order. It stores that collection on the joint, then removes the grid row. The row is
            // deleted only on this path, so the grid rows and the joint's cases stay in step.
            if (pJointLoadingCases != null && pJointLoadingCases.Count > 0)
            {
                JointLoadingCases pJointLoadingCases2 = pStressModuleJoint.CreateJointLoadingCases();
                if (pJointLoadingCases2 != null)
                {
                    for (int ctr = 0; ctr < pJointLoadingCases.Count; ctr++)
                    {
                        if (ctr != nTorsorIndex)
                        {
                            JointLoadingCase pJointLoadingCase = pJointLoadingCases[ctr];
                            pJointLoadingCases2.Add(pJointLoadingCase);
                        } // end if
                    } // next ctr

                    // Final setup
                    pStressModuleJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, pJointLoadingCases2);
                    torsorsGrid.DeleteRow(nRow);
                } // end if
            } // end if
        } // callDelLoading

        /// <summary>
        /// Fills the given grid from whichever rule is set. callFillGridData returns true on every
        /// path that does not throw, so the result is true.
        /// </summary>
        bool fillGridData(ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            bool bRes = true;
            if (m_pCurSMRule_ShearPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_ShearPlate, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                bRes = callFillGridData(m_pCurSMRule_ClipAngle, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_MomentEndPlate, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                bRes = callFillGridData(m_pCurSMRule_SingleSideEndPlate, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                bRes = callFillGridData(m_pCurSMRule_ClipAngleSkewed, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                bRes = callFillGridData(m_pCurSMRule_FlangeHaunch, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                bRes = callFillGridData(m_pCurSMRule_SingleGusset, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                bRes = callFillGridData(m_pCurSMRule_DoubleGusset, ref torsorsGrid);
            } // end if
            return bRes;
        } // fillGridData

        /// <summary>
        /// Rebuilds the grid from scratch: one header row, one header column and five columns (row
        /// number, name, moment, axial force, shear). It then adds read-only rows from the node's
        /// analysis effort sets for this grid's beam, followed by one editable row per stored case
        /// that belongs to this grid. The case filter here must stay the same as the one in
        /// callGetTorsorsIndex, which counts the shown rows the same way to map a grid row back to
        /// a case index.
        /// </summary>
        bool callFillGridData(INodeStressAppModule m_pCurSMRule, ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            // Setup grid
            torsorsGrid.DeleteAllItems();
            // After DeleteAllItems and RowCount 1 only the header row is left. Every later
            // InsertRow then adds below it, and getNextLineHeader starts numbering at 1.
            torsorsGrid.RowCount = 1;
            torsorsGrid.ColumnCount = 5;
            torsorsGrid.FixedRowCount = 1;
            torsorsGrid.FixedColumnCount = 1;
            IStressModuleJoint pStressModuleJoint = m_pCurSMRule.Joint;
            IUnitsManager pUnitsManager = pStressModuleJoint.Units;
            IUnit pUnitMoment = (IUnit)new DSCROOTSCOMLib.Unit();
            IUnit pUnitForce = (IUnit)new DSCROOTSCOMLib.Unit();
            // The units manager fills the two unit objects. Their symbols are added in parentheses
            // to the column titles so the values can be read in the joint's units.
            pUnitsManager.getUnitOfMoment(pUnitMoment);
            pUnitsManager.getUnitOfForce(pUnitForce);
            string sUnitMoment = "???";
            string sUnitForce = "???";
            sUnitMoment = pUnitMoment.getSymbol();
            sUnitForce = pUnitForce.getSymbol();

            // Get localized titles for header cells
            String strLoadingName = DbUtils.getUPSPrompt(41200); //"Moment My";
            String strAxialForce = DbUtils.getUPSPrompt(41201); // "Axial Force";
            String strShear = DbUtils.getUPSPrompt(41202); // "Shear";
            String strLoadingNameWithUnits = strLoadingName + " (" + sUnitMoment + ")";
            String strAxialForceWithUnits = strAxialForce + " (" + sUnitForce + ")";
            String strShearWithUnits = strShear + " (" + sUnitForce + ")";

            // Initialize default setup
            String strCaseOfLoadCol = "Case";
            String strNameCol = "Name";
            strNameCol = DbUtils.getUPSPrompt(147);
            strCaseOfLoadCol = DbUtils.getUPSPrompt(146);
            torsorsGrid.set_ItemTextValue(0, 0, strCaseOfLoadCol);
            torsorsGrid.set_ItemTextValue(0, 1, strNameCol);
            torsorsGrid.set_ItemTextValue(0, 2, strLoadingNameWithUnits);
            torsorsGrid.set_ItemTextValue(0, 3, strAxialForceWithUnits);
            torsorsGrid.set_ItemTextValue(0, 4, strShearWithUnits);
            torsorsGrid.set_ColumnWidth(0, 50);
            torsorsGrid.set_ColumnWidth(1, 95);
            torsorsGrid.set_ColumnWidth(2, 50);
            torsorsGrid.set_ColumnWidth(3, 50);
            torsorsGrid.set_ColumnWidth(4, 50);

            // Name column - rename to allow user to enter specific values
            torsorsGrid.set_ColumnType(1, ValsaVel.eColumnType.EDIT_COMBO);
            torsorsGrid.set_DataTypeForColumn(1, ValsaVel.eColumnDataType.STRING);
            
            // Moment column
            torsorsGrid.set_ColumnType(2, ValsaVel.eColumnType.EDIT_COMBO);
            torsorsGrid.set_DataTypeForColumn(2, ValsaVel.eColumnDataType.FLOAT_TYPE);
            torsorsGrid.set_ColumnUnits(2, ValsaVel.eColumnUnitType.kUnitMoment);

            // Axial force column
            torsorsGrid.set_ColumnType(3, ValsaVel.eColumnType.EDIT_COMBO);
            torsorsGrid.set_DataTypeForColumn(3, ValsaVel.eColumnDataType.FLOAT_TYPE);
            torsorsGrid.set_ColumnUnits(3, ValsaVel.eColumnUnitType.UFORCE);

            // Shear column
            torsorsGrid.set_ColumnType(4, ValsaVel.eColumnType.EDIT_COMBO);
            torsorsGrid.set_DataTypeForColumn(4, ValsaVel.eColumnDataType.FLOAT_TYPE);
            torsorsGrid.set_ColumnUnits(4, ValsaVel.eColumnUnitType.UFORCE);

            // Get inputbeams to access effort sets
            IBeam pInputBeam_Main, pInputBeam_Second;
            pInputBeam_Main = null;
            pInputBeam_Second = null;
            // Reset before looking up beams. If no beams or no effort sets are found, this grid's
            // count stays 0, so no count from an earlier fill shifts the row-to-case mapping.
            setGrayedRows(0);
            // The current grid index chooses the secondary beam. When either input object is null
            // no analysis rows are added, and the stored cases are still shown below.
            if (getInputBeams(m_nCurrentGridIndex, ref pInputBeam_Main, ref pInputBeam_Second))
            {
                // InputBeam will contain a single effort set, secondary beam (if existing - if not it will be a fixed support)
                // may contain many (node's force interaction), saved with caseOfLoad name
                string strEffortSetName = "";
                string strInput2Name = "";
                long lSec = 0;

                // Retrieve Node ID
                try
                {
                    // The effort set name comes back through strEffortSetName. A result below 1 is
                    // treated as no node data.
                    lSec = pStressModuleJoint.GetNodeInputObjectIds((IAstObject)pInputBeam_Second,
                        ref strEffortSetName, ref strInput2Name);
                    if (lSec >= 1)
                    {
                        int nEffortSetsLength = pStressModuleJoint.GetNodeEffortSetsLengthAtId(strEffortSetName);
                        // Set before the loop. When every read succeeds, the count equals the
                        // number of read-only rows inserted below.
                        setGrayedRows(nEffortSetsLength);
                        for (int ctr = 0; ctr < nEffortSetsLength; ctr++)
                        {
                            IEffortSet pEffortSet = pStressModuleJoint.GetNodeEffortSetAtId(strEffortSetName, ctr);
                            // My goes to the moment column, Fx to the axial force column and Fz to
                            // the shear column.
                            double dFx = pEffortSet.Fx;
                            double dFz = pEffortSet.Fz;
                            double dMy = pEffortSet.My;
                            string str1 = (getNextLineHeader(ref torsorsGrid)).ToString();
                            // The analysis row shows the effort set's loading case name as it is,
                            // with no beam tag stripped.
                            string strCaseOfLoadName = pEffortSet.LoadingCase;
                            torsorsGrid.InsertRow(ref str1, torsorsGrid.RowCount - 1);
                            torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, strCaseOfLoadName);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 2, dMy);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 3, dFx);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 4, dFz);
                            // Disable edition on this line
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 1, 0); // No
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 2, 0); // No
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 3, 0); // No
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 4, 0); // No
                        } // next ctr
                    } // end if
                }
                catch (System.Exception)
                {
                }
            } // end if

            // Get pJointLoadingCases for multiple case of loads to access joint efforts
            JointLoadingCases pJointLoadingCases = pStressModuleJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
            if (pJointLoadingCases != null && pJointLoadingCases.Count > 0)
            {
                for (int ctr = 0; ctr < pJointLoadingCases.Count; ctr++)
                {
                    IJointLoadingCase pJointLoadingCase = pJointLoadingCases[ctr];
                    IJointEfforts pJointEfforts = pJointLoadingCase.JointEfforts;
                    string strName = pJointLoadingCase.Name;

                    // Add only if this is a case of load for the beam we want to design, skip the one for load transfer
                    int nBeamIndex = Utils.getSecBeamIndex(strName);
                    string strLoadTransferName = "SimpleMaxTorsor";
                    string strLoadTransferName2 = "SimpleMaxTorsor2";
                    if (nBeamIndex == m_nCurrentGridIndex && pJointEfforts != null &&
                        strName != strLoadTransferName && strName != strLoadTransferName2 && 3 == pJointEfforts.Count)
                    {
                        // Add
                        JointEffort pEffortM = pJointEfforts[0];
                        JointEffort pEffortN = pJointEfforts[1];
                        JointEffort pEffortV = pJointEfforts[2];
                        double mMomentValue = (double)pEffortM.value;
                        double nAxialForceValue = (double)pEffortN.value;
                        double vShearForceValue = (double)pEffortV.value;
                        string str1 = (getNextLineHeader(ref torsorsGrid)).ToString();
                        torsorsGrid.InsertRow(ref str1, torsorsGrid.RowCount - 1);
                        // The name is shown without its beam tag. Editing it re-adds the tag in
                        // callGridCellEditedTorsors.
                        torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, getUserLoadingName(strName));
                        torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 2, mMomentValue);
                        torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 3, nAxialForceValue);
                        torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 4, vShearForceValue);
                    } // end if
                } // next ctr
            } // end if
            // Grey out cells if the action isn't supported by the joint
            setGrayedVals(ref torsorsGrid);
            return true;
        } // callFillGridData

        /// <summary>
        /// Disables whole columns, header row included, for actions the joint does not carry. A row
        /// added later needs this call again, which callAddLoading makes.
        /// </summary>
        void setGrayedVals(ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            if (!m_bJointSupportsMoments)
            {
                // Moment
                for (int ctr = 0; ctr < torsorsGrid.RowCount; ctr++)
                {
                    torsorsGrid.EnableCell(ctr, 2, 0); // No
                } // next ctr
            } // end if
            if (!m_bJointSupportsShearForce)
            {
                // Shear
                for (int ctr = 0; ctr < torsorsGrid.RowCount; ctr++)
                {
                    torsorsGrid.EnableCell(ctr, 4, 0); // No
                } // next ctr
            } // end if
        } // setGrayedVals

        /// <summary>
        /// Returns the larger of RowCount and one more than the highest number in column 0, so
        /// numbers are not reused after deletions. Example: rows numbered 1, 2, 4 give RowCount 4
        /// and highest 4; since 4 &gt;= 4 the result is 5. Rows numbered 1, 2, 3 give highest 3
        /// &lt; 4, and the result is RowCount, 4.
        /// </summary>
        long getNextLineHeader(ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            long retVal = 0;
            long lIndex = 0;
            retVal = torsorsGrid.RowCount;
            long nCount = torsorsGrid.RowCount;
            if (nCount > 1)
            {
                // Starts at 1 to skip the title row. Each header cell below it must parse as an
                // integer, or int.Parse throws.
                for (int ctr = 1; ctr < nCount; ctr++)
                {
                    int nVal = 0;
                    nVal = int.Parse(torsorsGrid.get_ItemTextValue(ctr, 0));
                    if (nVal > lIndex)
                    {
                        lIndex = nVal;
                    } // end if
                } // next ctr
            } // end if
            if (lIndex >= torsorsGrid.RowCount)
            {
                retVal = lIndex + 1;
            } // end if
            return retVal;
        } // getNextLineHeader

        /// <summary>
        /// Returns -1 when no rule is set. Otherwise it returns the lookup result for the last set
        /// rule in field order.
        /// </summary>
        int getTorsorIndex(int gridRow, int gridCol, ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            int lTorsorIndex = -1;
            if (m_pCurSMRule_ShearPlate != null)
            {
                lTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_ShearPlate, gridRow, gridCol, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                lTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_ClipAngle, gridRow, gridCol, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                lTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_MomentEndPlate, gridRow, gridCol, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                lTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_SingleSideEndPlate, gridRow, gridCol, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                lTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_ClipAngleSkewed, gridRow, gridCol, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                lTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_FlangeHaunch, gridRow, gridCol, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                lTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_SingleGusset, gridRow, gridCol, ref torsorsGrid);
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                lTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_DoubleGusset, gridRow, gridCol, ref torsorsGrid);
            } // end if
            return lTorsorIndex;
        } // getTorsorIndex

        /// <summary>
        /// Walks the stored cases with the same filter as callFillGridData and counts the shown
        /// cases in ctr2. The match is the case whose count equals the grid row minus header rows
        /// and grayed rows. Example: FixedRowCount 1, 2 grayed rows and gridRow 4 give position 1;
        /// with shown cases at collection indexes 0 and 3, the result is 3. Rows above or below the
        /// shown cases give -1.
        /// </summary>
        int callGetTorsorsIndex(INodeStressAppModule m_pCurSMRule, int gridRow, int gridCol, ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            int lTorsorIndex = -1;
            IStressModuleJoint stressModuleJoint = m_pCurSMRule.Joint;
            IJointLoadingCases pJointLoadingCases = stressModuleJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
            if (pJointLoadingCases != null && pJointLoadingCases.Count > 0)
            {
                int ctr2 = 0;
                for (int ctr = 0; ctr < pJointLoadingCases.Count; ctr++)
                {
                    JointLoadingCase pJointLoadingCase = pJointLoadingCases[ctr];
                    JointEfforts pJointEfforts = pJointLoadingCase.JointEfforts;
                    string strName = pJointLoadingCase.Name;

                    // Add only if this is a case of load for the beam we want to design, skip the one for load transfer
                    int nBeamIndex = Utils.getSecBeamIndex(strName);
                    string strLoadTransferName = "SimpleMaxTorsor";
                    string strLoadTransferName2 = "SimpleMaxTorsor2";
                    if (nBeamIndex == m_nCurrentGridIndex && pJointEfforts != null &&
                        strName != strLoadTransferName && strName != strLoadTransferName2 && 3 == pJointEfforts.Count)
                    {
                        // For header and analysis rows this difference is negative and never
                        // equals a count, so those rows map to no case.
                        if (gridRow - torsorsGrid.FixedRowCount - getGrayedRows() == ctr2)
                        {
                            lTorsorIndex = ctr;
                        } // end if
                        ctr2++;
                    } // end if
                } // next ctr
            } // end if
            return lTorsorIndex;
        } // callGetTorsorsIndex

        /// <summary>
        /// Returns the read-only row count for the grid that the index names. Index 2 selects the
        /// second counter, and any other value selects the first.
        /// </summary>
        private int getGrayedRows()
        {
            return (2 == m_nCurrentGridIndex) ? m_nGrayedRows2 : m_nGrayedRows;
        } // getGrayedRows

        /// <summary>
        /// Writes the count for the grid that the index names. Any index other than 2 writes the
        /// first counter.
        /// </summary>
        private void setGrayedRows(int nRows)
        {
            if (2 == m_nCurrentGridIndex)
            {
                m_nGrayedRows2 = nRows;
            }
            else
            {
                m_nGrayedRows = nRows;
            } // end if
        } // setGrayedRows

        // Add internal tag to manage ambiguities with loads having similar names between the input beams
        string createInternalLoadingName(string strLoadingName)
        {
            // For a one-digit index the prefix "Beam 1 #@#@#" is twelve characters long, the exact
            // length getUserLoadingName cuts off. So "Beam 2 #@#@#Load A" is shown as "Load A".
            string strRes = string.Format("Beam {0:D} #@#@#", m_nCurrentGridIndex);
            strRes += strLoadingName;
            return strRes;
        } // createInternalLoadingName

        /// <summary>
        /// Reads the joint's input objects: index 0 is the main beam and index 1 the secondary
        /// beam. For a double-gusset rule, nSecBeamIndex picks the secondary beam instead. Returns
        /// true only when both beams come back non-null.
        /// </summary>
        bool getInputBeams(int nSecBeamIndex, ref IBeam mainBeam, ref IBeam secBeam)
        {
            bool retVal = false;
            if (m_pCurSMRule_ShearPlate != null)
            {
                mainBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).InputObjects)[0]);
                secBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ShearPlate.Joint).InputObjects)[1]);
                if (mainBeam != null && secBeam != null)
                {
                    retVal = true;
                } // end if
            } // end if
            if (m_pCurSMRule_ClipAngle != null)
            {
                mainBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).InputObjects)[0]);
                secBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngle.Joint).InputObjects)[1]);
                if (mainBeam != null && secBeam != null)
                {
                    retVal = true;
                } // end if
            } // end if
            if (m_pCurSMRule_MomentEndPlate != null)
            {
                mainBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).InputObjects)[0]);
                secBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_MomentEndPlate.Joint).InputObjects)[1]);
                if (mainBeam != null && secBeam != null)
                {
                    retVal = true;
                } // end if
            } // end if
            if (m_pCurSMRule_SingleSideEndPlate != null)
            {
                mainBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).InputObjects)[0]);
                secBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleSideEndPlate.Joint).InputObjects)[1]);
                if (mainBeam != null && secBeam != null)
                {
                    retVal = true;
                } // end if
            } // end if
            if (m_pCurSMRule_ClipAngleSkewed != null)
            {
                mainBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).InputObjects)[0]);
                secBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_ClipAngleSkewed.Joint).InputObjects)[1]);
                if (mainBeam != null && secBeam != null)
                {
                    retVal = true;
                } // end if
            } // end if
            if (m_pCurSMRule_FlangeHaunch != null)
            {
                mainBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).InputObjects)[0]);
                secBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_FlangeHaunch.Joint).InputObjects)[1]);
                if (mainBeam != null && secBeam != null)
                {
                    retVal = true;
                } // end if
            } // end if
            if (m_pCurSMRule_SingleGusset != null)
            {
                mainBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).InputObjects)[0]);
                secBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_SingleGusset.Joint).InputObjects)[1]);
                if (mainBeam != null && secBeam != null)
                {
                    retVal = true;
                } // end if
            } // end if
            if (m_pCurSMRule_DoubleGusset != null)
            {
                mainBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).InputObjects)[0]);
                // Grid 1 passes 1 and grid 2 passes 2, so each grid reads its own secondary beam.
                secBeam = ((IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_DoubleGusset.Joint).InputObjects)[nSecBeamIndex]);
                if (mainBeam != null && secBeam != null)
                {
                    retVal = true;
                } // end if
            } // end if
            return retVal;
        } // getInputBeams

        // Reverse processing of internal tag to obtain user-defined loading name
        string getUserLoadingName(string strInternalName)
        {
            bool bFound;
            bFound = strInternalName.Contains("#@#@#");
            if (bFound)
            {
                // Drops the first twelve characters, which is the prefix createInternalLoadingName
                // adds. Names without the tag, such as analysis names, are returned unchanged.
                return strInternalName.Substring(12);
            } // end if
            return strInternalName;
        } // getUserLoadingName

        /// <summary>
        /// Finds the case behind the edited row, then changes its name (column 1) or one effort
        /// value (columns 2 to 4). It stores the whole collection back on the joint. It returns
        /// without change when the row maps to no case, such as a grayed analysis row.
        /// </summary>
        void callGridCellEditedTorsors(INodeStressAppModule m_pCurSMRule, int nRow, int nCol, ref AxASTCONTROLSLib.AxAstOCXGrid torsorsGrid)
        {
            Debug.Print("callGridCellEditedTorsors; " + nRow + ", " + nCol + "\n ");
            int lTorsorIndex = getTorsorIndex(nRow, nCol, ref torsorsGrid);
            if (-1 == lTorsorIndex)
            {
                return;
            } // end if
            IStressModuleJoint stressModuleJoint = m_pCurSMRule.Joint;
            try
            {
                JointLoadingCases pJointLoadingCases = stressModuleJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
                if (pJointLoadingCases != null)
                {
                    if (pJointLoadingCases.Count > 0)
                    {
                        // lTorsorIndex is a collection index from callGetTorsorsIndex, not a grid
                        // row. Header and analysis rows have already been subtracted.
                        JointLoadingCase pJointLoadingCase = pJointLoadingCases[lTorsorIndex];
                        string strName = pJointLoadingCase.Name;
                        JointEfforts pJointEfforts = pJointLoadingCase.JointEfforts;
                        if (pJointEfforts != null && 3 == pJointEfforts.Count)
                        {
                            // Efforts now Moment, AxialForce, Shear
                            JointEffort pEffortM = (JointEffort)pJointEfforts[0];
                            JointEffort pEffortN = (JointEffort)pJointEfforts[1];
                            JointEffort pEffortV = (JointEffort)pJointEfforts[2];
                            if (1 == nCol)
                            {
                                // Name of the loading case
                                string strNewValue = torsorsGrid.get_ItemTextValue(nRow, nCol);
                                // The renamed case gets the current grid's beam tag again, so it
                                // still passes this grid's filter and keeps its row position.
                                pJointLoadingCase.Name = createInternalLoadingName(strNewValue);
                            }
                            else
                            {
                                // Moment, axial force or shear value
                                double dVal = torsorsGrid.get_ItemDoubleValue(nRow, nCol);
                                if (2 == nCol)
                                {
                                    pEffortM.value = dVal;
                                }
                                if (3 == nCol)
                                {
                                    pEffortN.value = dVal;
                                }
                                if (4 == nCol)
                                {
                                    pEffortV.value = dVal;
                                } // end if
                            } // end if
                        } // end if
                    } // end if
                    // Stored back on the joint after the change so the edited name or value is
                    // kept.
                    stressModuleJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, pJointLoadingCases);
                } // end if
            }
            catch (System.Exception ex)
            {
            }
        } // callGridCellEditedTorsors

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on explicit disposal. The base call runs
            // either way.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor. The Forms designer might
        /// not be able to load this method if it was changed manually.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TorsorsDlg));
            this.axTorsors = new AxASTCONTROLSLib.AxAstOCXGrid();
            this.axTorsors2 = new AxASTCONTROLSLib.AxAstOCXGrid();
            this.btnAddLoading = new System.Windows.Forms.Button();
            this.btnDelLoading = new System.Windows.Forms.Button();
            this.btnAddLoading2 = new System.Windows.Forms.Button();
            this.btnDelLoading2 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors2)).BeginInit();
            this.SuspendLayout();
            // 
            // axTorsors
            // 
            resources.ApplyResources(this.axTorsors, "axTorsors");
            this.axTorsors.Name = "axTorsors";
            this.axTorsors.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axTorsors.OcxState")));
            this.axTorsors.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axTorsors_OnGridCellEdited);
            // 
            // axTorsors2
            // 
            resources.ApplyResources(this.axTorsors2, "axTorsors2");
            this.axTorsors2.Name = "axTorsors2";
            this.axTorsors2.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axTorsors2.OcxState")));
            this.axTorsors2.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axTorsors2_OnGridCellEdited);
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
            // btnAddLoading2
            // 
            resources.ApplyResources(this.btnAddLoading2, "btnAddLoading2");
            this.btnAddLoading2.Name = "btnAddLoading2";
            this.btnAddLoading2.UseVisualStyleBackColor = true;
            this.btnAddLoading2.Click += new System.EventHandler(this.btnAddLoading2_Click);
            // 
            // btnDelLoading2
            // 
            resources.ApplyResources(this.btnDelLoading2, "btnDelLoading2");
            this.btnDelLoading2.Name = "btnDelLoading2";
            this.btnDelLoading2.UseVisualStyleBackColor = true;
            this.btnDelLoading2.Click += new System.EventHandler(this.btnDelLoading2_Click);
            // 
            // TorsorsDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.Controls.Add(this.btnDelLoading2);
            this.Controls.Add(this.btnAddLoading2);
            this.Controls.Add(this.btnDelLoading);
            this.Controls.Add(this.btnAddLoading);
            this.Controls.Add(this.axTorsors2);
            this.Controls.Add(this.axTorsors);
            this.Name = "TorsorsDlg";
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axTorsors2)).EndInit();
            this.ResumeLayout(false);

        }
        /// <summary>
        /// Grids and buttons created by InitializeComponent. The "2" controls serve the second
        /// beam, and setJoint shows them only for the double-gusset rule.
        /// </summary>
        private AxASTCONTROLSLib.AxAstOCXGrid axTorsors;
        private AxASTCONTROLSLib.AxAstOCXGrid axTorsors2;
        private System.Windows.Forms.Button btnAddLoading;
        private System.Windows.Forms.Button btnDelLoading;
        private System.Windows.Forms.Button btnAddLoading2;
        private System.Windows.Forms.Button btnDelLoading2;
    }
}
