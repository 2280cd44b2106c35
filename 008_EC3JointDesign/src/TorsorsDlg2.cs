/*
 * Shows and edits joint loads for a triple-gusset design in three grids, numbered 1 to 3, each
 * paired with the input object of the same index. setJoint fills every grid in turn: first the
 * analysis effort sets as locked rows, then the joint's stored loading cases that belong to that
 * grid as editable rows. Every handler first sets m_nCurrentGridIndex, and all helpers read that
 * shared field to choose the grey-row count, the input beam and the name prefix. The
 * grid-row-to-case mapping in callGetTorsorsIndex is what ties grid edits, adds and deletes back
 * to the joint's single loading-case collection.
 */
using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using DSCROOTSCOMLib;
using ValsaVel;
using IUnit = AstSTEELAUTOMATIONLib.IUnit;
using IUnitsManager = AstSTEELAUTOMATIONLib.IUnitsManager;
using AxASTCONTROLSLib;

namespace EC3JointDesign
{
    public partial class TorsorsDlg2 : UserControl
    {
        /// <summary>
        /// Joint module set by setJoint; every handler does nothing while it is null.
        /// </summary>
        TripleGussetDesign m_pCurSMRule_TripleGusset;
        
        /// <summary>
        /// Grid being worked on (1, 2 or 3); callers must set it before calling any helper below,
        /// since fill, index mapping and name building all read it.
        /// </summary>
        int m_nCurrentGridIndex;
        /// <summary>
        /// Count of locked analysis rows per grid, indexed by grid number 1 to 3 and rebuilt on
        /// each fill.
        /// </summary>
        int[] m_nGrayedRowsPerGrid = new int[4];
        /// <summary>
        /// When false, setGrayedVals disables the moment column (column 2) in every row.
        /// </summary>
        bool m_bJointSupportsMoments;
        /// <summary>
        /// When false, setGrayedVals disables the Vz column (column 4) in every row.
        /// </summary>
        bool m_bJointSupportsShearForce;

        //--------------------------------------------------------------

        public TorsorsDlg2(bool bJointSupportsMoments)
        {
            // The control stays hidden until its owner shows it; setJoint only shows the second
            // and third grid sets.
            InitializeComponent();
            this.Visible = false;
            m_bJointSupportsMoments = bJointSupportsMoments;
            // This overload treats shear as supported, so column 4 stays editable.
            m_bJointSupportsShearForce = true;
        }

        /// <summary>
        /// Same as the first constructor, but the caller also chooses whether the Vz column can be
        /// edited.
        /// </summary>
        public TorsorsDlg2(bool bJointSupportsMoments, bool bJointSupportsShearForce)
        {
            InitializeComponent();
            this.Visible = false;
            m_bJointSupportsMoments = bJointSupportsMoments;
            m_bJointSupportsShearForce = bJointSupportsShearForce;

        }

        /// <summary>
        /// Stores the joint, then fills the three grids and shows the second and third grids with
        /// their buttons.
        /// </summary>
        public void setJoint(TripleGussetDesign pVal)
        {
            m_pCurSMRule_TripleGusset = pVal;

            // The index must be set before each fill, because callFillGridData uses it to pick the
            // input beam, store the grey-row count and filter loading cases by grid.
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


        /// <summary>
        /// Fills one grid for the stored joint, or leaves it untouched and returns true when no
        /// joint is set.
        /// </summary>
        private bool fillGridData(ref AxAstOCXGrid torsorsGrid)
        {
            bool bOK = true;

            if (m_pCurSMRule_TripleGusset != null)
            {
                bOK = callFillGridData(m_pCurSMRule_TripleGusset, ref torsorsGrid);
            }

            return bOK;
        }


        /// <summary>
        /// Rebuilds one grid from scratch: a header row, five columns where column 0 is the fixed
        /// line-number column, then the locked analysis rows and last the user loading-case rows
        /// for the current grid.
        /// </summary>
        private bool callFillGridData(INodeStressAppModule m_pCurSMRule, ref AxAstOCXGrid torsorsGrid)
        {
            // Clearing first lets a refill start from a single header row, so RowCount - 1 below
            // always points at the last row.
            torsorsGrid.DeleteAllItems();
            torsorsGrid.RowCount = 1;
            torsorsGrid.ColumnCount = 5;
            torsorsGrid.FixedRowCount = 1;
            torsorsGrid.FixedColumnCount = 1;

            IStressModuleJoint pJoint = m_pCurSMRule.Joint;

            // Unit symbols are read from the joint so the headers show the model's moment and
            // force units.
            IUnitsManager pUnitsMgr = (IUnitsManager)pJoint.Units;
            IUnit pMomentUnit = (IUnit)new UnitClass();
            IUnit pForceUnit = (IUnit)new UnitClass();
            pUnitsMgr.getUnitOfMoment(pMomentUnit);
            pUnitsMgr.getUnitOfForce(pForceUnit);

            string strSymMoment = "???";
            string strSymForce = "???";
            strSymMoment = pMomentUnit.getSymbol();
            strSymForce = pForceUnit.getSymbol();

            string strTmp1, strTmp2, strTmp3;
            strTmp1 = DbUtils.getUPSPrompt(41200); //My
            strTmp2 = DbUtils.getUPSPrompt(41201); //N
            strTmp3 = DbUtils.getUPSPrompt(41202); //Vz

            string strCol1, strCol2, strCol3;
            strCol1 = strTmp1 + " (" + strSymMoment + ")";
            strCol2 = strTmp2 + " (" + strSymForce + ")";
            strCol3 = strTmp3 + " (" + strSymForce + ")";

            string strCase = "Case";
            string strName = "Name";
            strName = DbUtils.getUPSPrompt(147);
            strCase = DbUtils.getUPSPrompt(146);

            // Row 0 is the fixed header row; columns 0 to 4 are case number, name, moment, N and
            // Vz.
            torsorsGrid.set_ItemTextValue(0, 0, strCase);
            torsorsGrid.set_ItemTextValue(0, 1, strName);
            torsorsGrid.set_ItemTextValue(0, 2, strCol1);
            torsorsGrid.set_ItemTextValue(0, 3, strCol2);
            torsorsGrid.set_ItemTextValue(0, 4, strCol3);

            torsorsGrid.set_ColumnWidth(0, 50);
            torsorsGrid.set_ColumnWidth(1, 95);
            torsorsGrid.set_ColumnWidth(2, 50);
            torsorsGrid.set_ColumnWidth(3, 50);
            torsorsGrid.set_ColumnWidth(4, 50);

            // Only columns 1 to 4 are edit columns; column 0 holds line numbers read back by
            // getNextLineHeader.
            torsorsGrid.set_ColumnType(1, eColumnType.ctEdit);
            torsorsGrid.set_DataTypeForColumn(1, eColumnDataType.gdtTextOnly);

            torsorsGrid.set_ColumnType(2, eColumnType.ctEdit);
            torsorsGrid.set_DataTypeForColumn(2, eColumnDataType.gdtDouble);
            torsorsGrid.set_ColumnUnits(2, eColumnUnitType.utMoment);

            torsorsGrid.set_ColumnType(3, eColumnType.ctEdit);
            torsorsGrid.set_DataTypeForColumn(3, eColumnDataType.gdtDouble);
            torsorsGrid.set_ColumnUnits(3, eColumnUnitType.utForce);

            torsorsGrid.set_ColumnType(4, eColumnType.ctEdit);
            torsorsGrid.set_DataTypeForColumn(4, eColumnDataType.gdtDouble);
            torsorsGrid.set_ColumnUnits(4, eColumnUnitType.utForce);


            IBeam mainBeam = null;
            IBeam secBeam = null;
            // Reset to 0 so a grid whose beam or effort sets cannot be read has no locked rows.
            m_nGrayedRowsPerGrid[m_nCurrentGridIndex] = 0;
            // Input object 0 is the main beam and the object at the grid's index is the beam whose
            // effort sets fill this grid.
            if (getInputBeams(m_nCurrentGridIndex, ref mainBeam, ref secBeam))
            {
                string strGeomID = "";
                string strDisplayType = "";

                long lRes = 0;
                // A failure while reading analysis effort sets is caught here, so the user loading
                // cases below are still listed.
                try
                {
                    //Showing Node Effort sets
                    lRes = pJoint.GetNodeInputObjectIds(secBeam, ref strGeomID, ref strDisplayType);

                    // Effort sets are only read when the lookup returns 1 or more.
                    if (lRes >= 1)
                    {
                        int i, nEffortSetSize;
                        nEffortSetSize = pJoint.GetNodeEffortSetsLengthAtId(strGeomID);
                        // This count is kept for the current grid and later used when its locked
                        // rows are told apart from user rows. A grid with no analysis loads keeps 0.
                        m_nGrayedRowsPerGrid[m_nCurrentGridIndex] = nEffortSetSize;
                        for (i = 0; i < nEffortSetSize; i++)
                        {
                            EffortSet currEffortSet = (EffortSet)pJoint.GetNodeEffortSetAtId(strGeomID, i);

                            // Values map to columns as My to column 2, Fx to column 3 and Fz to
                            // column 4.
                            double dmoFx = currEffortSet.Fx;
                            double dmoFz = currEffortSet.Fz;
                            double dmoMy = currEffortSet.My;

                            // Line number for the new row; see getNextLineHeader for how it avoids
                            // reusing a number.
                            long nLine = getNextLineHeader(ref torsorsGrid);
                            string strIndex = nLine.ToString();

                            string strCasEffortSetesName = currEffortSet.LoadingCase;

                            // The row is inserted so that it becomes the last row, and the writes
                            // below address RowCount - 1.
                            torsorsGrid.InsertRow(ref strIndex, torsorsGrid.RowCount - 1);

                            torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, strCasEffortSetesName);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount-1, 2, dmoMy);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount-1, 3, dmoFx);
                            torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount-1, 4, dmoFz);

                            // Analysis rows are locked in every edit column, which is why delete
                            // and the index mapping skip them.
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 1, 0);
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 2, 0);
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 3, 0);
                            torsorsGrid.EnableCell(torsorsGrid.RowCount - 1, 4, 0);

                        }
                    }
                }
                catch (Exception e)
                {

                }

            }

            {
                JointLoadingCases jointLoadingCases;
                // Loading cases for all three grids are kept in one collection on the joint; the
                // loop below keeps only those whose beam index matches this grid.
                jointLoadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);

                if (jointLoadingCases != null && jointLoadingCases.Count > 0)
                {
                    for (int uiIndex = 0; uiIndex < jointLoadingCases.Count; uiIndex++)
                    {
                        JointLoadingCase jointLoadingCase = jointLoadingCases[uiIndex];
                        JointEfforts efforts = jointLoadingCase.JointEfforts;
                        string strInternalLoadingName = jointLoadingCase.Name;

                        // Uses the beam index that Utils.getSecBeamIndex reads from the stored
                        // name to decide which grid the case belongs to.
                        int nBeamIndex = Utils.getSecBeamIndex(strInternalLoadingName);

                        string strTmp = "Beam " + nBeamIndex.ToString() + " #@#@#-";
                        // A case is listed only when its index matches this grid and its name is
                        // not exactly "Beam N #@#@#-"; callGetTorsorsIndex uses the same test, so
                        // both count rows the same way.
                        if (nBeamIndex == m_nCurrentGridIndex)
                            if (efforts != null && strInternalLoadingName != strTmp)
                            {
                                // Cases without exactly three efforts are not shown; the order is
                                // moment, N, then V, as built by callAddLoading.
                                if (3 == efforts.Count)
                                {
                                    JointEffort Torsor1 = efforts[0];
                                    JointEffort Torsor2 = efforts[1];
                                    JointEffort Torsor3 = efforts[2];

                                    double dTorsor1 = (double)(Torsor1.value);
                                    double dTorsor2 = (double)(Torsor2.value);
                                    double dTorsor3 = (double)(Torsor3.value);

                                    string strIndex = getNextLineHeader(ref torsorsGrid).ToString();
                                    torsorsGrid.InsertRow(ref strIndex, torsorsGrid.RowCount - 1);

                                    // The stored name carries the grid prefix, and
                                    // getUserLoadingName strips it before it is shown.
                                    torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, getUserLoadingName(strInternalLoadingName));
                                    torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount-1, 2, dTorsor1);
                                    torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount-1, 3, dTorsor2);
                                    torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount-1, 4, dTorsor3);
                                }
                            }
                    }
                }
            }

            // Disabling runs after all rows exist so that every row, header included, gets the
            // column lock.
            setGrayedVals(ref torsorsGrid);

            return true;
        }

        /// <summary>
        /// Each grid's edit handler sets its grid number before calling the shared edit code, since
        /// the row-to-case mapping depends on it.
        /// </summary>
        private void axTorsors_OnGridCellEdited(object sender, _DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            m_nCurrentGridIndex = 1;
            int nFocusedCellRow = axTorsors.GetFocusCellRow();
            int nFocusedCellCol = axTorsors.GetFocusCellColumn();

            if (m_pCurSMRule_TripleGusset != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_TripleGusset, nFocusedCellRow, nFocusedCellCol, ref axTorsors);
            }
        }



        private void axTorsors2_OnGridCellEdited(object sender, _DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            m_nCurrentGridIndex = 2;
            int nFocusedCellRow = axTorsors2.GetFocusCellRow();
            int nFocusedCellCol = axTorsors2.GetFocusCellColumn();

            if (m_pCurSMRule_TripleGusset != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_TripleGusset, nFocusedCellRow, nFocusedCellCol, ref axTorsors2);
            }
        }


        private void axTorsors3_OnGridCellEdited(object sender, _DAstOCXGridEvents_OnGridCellEditedEvent e)
        {
            m_nCurrentGridIndex = 3;
            int nFocusedCellRow = axTorsors3.GetFocusCellRow();
            int nFocusedCellCol = axTorsors3.GetFocusCellColumn();

            if (m_pCurSMRule_TripleGusset != null)
            {
                callGridCellEditedTorsors(m_pCurSMRule_TripleGusset, nFocusedCellRow, nFocusedCellCol, ref axTorsors3);
            }
        }


        /// <summary>
        /// The add buttons set the grid number first because the new case's name prefix is built
        /// from it.
        /// </summary>
        private void btnAddLoading_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 1;
            if (m_pCurSMRule_TripleGusset != null)
            {
                callAddLoading(m_pCurSMRule_TripleGusset, ref axTorsors);
            }
        }


        private void btnAddLoading2_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 2;
            if (m_pCurSMRule_TripleGusset != null)
            {
                callAddLoading(m_pCurSMRule_TripleGusset, ref axTorsors2);
            }
        }

        private void btnAddLoading3_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 3;
            if (m_pCurSMRule_TripleGusset != null)
            {
                callAddLoading(m_pCurSMRule_TripleGusset, ref axTorsors3);
            }
        }

        /// <summary>
        /// The delete buttons set the grid number first so that the right grey-row count and case
        /// filter are used.
        /// </summary>
        private void btnDelLoading_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 1;
            if (m_pCurSMRule_TripleGusset != null)
            {
                callDelLoading(m_pCurSMRule_TripleGusset, ref axTorsors);
            }
        }



        private void btnDelLoading2_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 2;
            if (m_pCurSMRule_TripleGusset != null)
            {
                callDelLoading(m_pCurSMRule_TripleGusset, ref axTorsors2);
            }
        }


        private void btnDelLoading3_Click(object sender, EventArgs e)
        {
            m_nCurrentGridIndex = 3;
            if (m_pCurSMRule_TripleGusset != null)
            {
                callDelLoading(m_pCurSMRule_TripleGusset, ref axTorsors3);
            }
        }


        /// <summary>
        /// Deletes the focused user row: it rebuilds the joint's loading cases without the matching
        /// case, stores them, and only then removes the grid row.
        /// </summary>
        private void callDelLoading(INodeStressAppModule m_pCurSMRule, ref AxAstOCXGrid torsorsGrid)
        {
            int nFocusedCellRow = torsorsGrid.GetFocusCellRow();

            // Rows up to FixedRowCount + the grid's grey-row count - 1 hold the header and the locked loads
            // from the analysis model. Only rows below them can be deleted. The count is kept
            // separately for each grid.
            if (nFocusedCellRow > torsorsGrid.FixedRowCount + m_nGrayedRowsPerGrid[m_nCurrentGridIndex] - 1)
            {
                // Converts the grid row to a position in the joint's loading-case list, which
                // spans all three grids; -1 means no case matches and nothing is deleted.
                int nTorsorsIndex = getTorsorIndex(nFocusedCellRow, 0, ref torsorsGrid);
                if (-1 == nTorsorsIndex)
                    return;

                IStressModuleJoint pJoint = m_pCurSMRule.Joint;
                JointLoadingCases jointLoadingCases;
                jointLoadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);

                if (jointLoadingCases != null && jointLoadingCases.Count > 0)
                {
                    // A new collection is filled with every case except the deleted one, keeping
                    // the order, and then replaces the old one on the joint.
                    JointLoadingCases pNewJointLoadingCases = pJoint.CreateJointLoadingCases();

                    if (pNewJointLoadingCases != null)
                    {
                        for (int uiIndex = 0; uiIndex < jointLoadingCases.Count; uiIndex++)
                        {
                            if (uiIndex != nTorsorsIndex)
                            {
                                JointLoadingCase jointLoadingCase = jointLoadingCases[uiIndex];
                                pNewJointLoadingCases.Add(jointLoadingCase);
                            }
                        }

                        pJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, pNewJointLoadingCases);
                    }
                    else
                        return;
                }
                else
                    return;

                //Deleting from the grid only if the deletion succeeds
                torsorsGrid.DeleteRow(nFocusedCellRow);
            }
        }

        /// <summary>
        /// Appends a new loading case with zero moment, N and V named for the current grid, stores
        /// the collection back on the joint, then adds a matching row to the end of the grid.
        /// </summary>
        private void callAddLoading(INodeStressAppModule m_pCurSMRule, ref AxAstOCXGrid torsorsGrid)
        {
            bool bOK = true;

            IStressModuleJoint pJoint = m_pCurSMRule.Joint;

            JointLoadingCases jointLoadingCases;
            jointLoadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);

            if (jointLoadingCases != null)
            {
                JointEffort jointEffortMoment = pJoint.CreateJointEffort();
                JointEffort jointEffortN = pJoint.CreateJointEffort();
                JointEffort jointEffortV = pJoint.CreateJointEffort();
                JointEfforts jointEfforts = pJoint.CreateJointEfforts();
                JointLoadingCase jointLoadingCase = pJoint.CreateJointLoadingCase();

                double dTmp = 0;

                // The three efforts are added in the order M, N, V, which the fill and edit code
                // read as indexes 0, 1 and 2.
                jointEffortMoment.Name = "M";
                jointEffortMoment.value = dTmp;

                jointEffortN.Name = "N";
                jointEffortN.value = dTmp;

                jointEffortV.Name = "V";
                jointEffortV.value = dTmp;

                jointEfforts.Add(jointEffortMoment);
                jointEfforts.Add(jointEffortN);
                jointEfforts.Add(jointEffortV);

                string strTmpName;
                strTmpName = "-";

                // The "-" placeholder gets the current grid's prefix, e.g. grid 2 gives "Beam 2
                // #@#@#@#-".
                strTmpName = createInternalLoadingName(strTmpName);

                jointLoadingCase.Name = strTmpName;
                jointLoadingCase.JointEfforts = jointEfforts;

                // The new case goes last, so it matches the row appended last to the grid for the
                // same grid number.
                jointLoadingCases.Add(jointLoadingCase);

                pJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, jointLoadingCases);
            }

            if (bOK)
            {
                string strIndex;
                strIndex = getNextLineHeader(ref torsorsGrid).ToString();
                torsorsGrid.InsertRow(ref strIndex, torsorsGrid.RowCount - 1);

                // The grid row gets the same "-" name and zero values as the stored case, so no
                // refill is needed.
                torsorsGrid.set_ItemTextValue(torsorsGrid.RowCount - 1, 1, "-");
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 2, 0);
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 3, 0);
                torsorsGrid.set_ItemDoubleValue(torsorsGrid.RowCount - 1, 4, 0);

                // Column locks are applied again so the new row follows the same moment and shear
                // rules.
                setGrayedVals(ref torsorsGrid);
            }
        }

        /// <summary>
        /// Removes the grid prefix added by createInternalLoadingName; names without the marker are
        /// returned as they are.
        /// </summary>
        string getUserLoadingName(string strInternalName)
        {
            bool bTypedByUser;
            bTypedByUser = strInternalName.Contains("#@#@#@#");

            if (bTypedByUser)
            {
                string retVal;
                // For a one-digit grid number the prefix "Beam 1 #@#@#@#" is 14 characters, so
                // "Beam 1 #@#@#@#Dead" gives "Dead".
                retVal = strInternalName.Substring(14);
                return retVal;
            }
            else
            {
                return strInternalName;
            }
        }

        /// <summary>
        /// Returns the loading-case position for a grid row, or -1 when no joint is set or no case
        /// matches.
        /// </summary>
        private int getTorsorIndex(int gridRow, int gridCol, ref AxAstOCXGrid torsorsGrid)
        {
            int nTorsorIndex = -1;
            if (m_pCurSMRule_TripleGusset != null)
            {
                nTorsorIndex = callGetTorsorsIndex(m_pCurSMRule_TripleGusset, gridRow, gridCol, ref torsorsGrid);
            }

            return nTorsorIndex;
        }

        /// <summary>
        /// Finds the number for a new row's column 0: the row count, or one more than the largest
        /// number already shown if that is larger.
        /// </summary>
        private long getNextLineHeader(ref AxAstOCXGrid torsorsGrid)
        {
            long lRetVal = 0;
            long lLargestIndex = 0;

            // With no data rows, RowCount is 1 and the first row is numbered 1.
            lRetVal = torsorsGrid.RowCount;

            long lRowCount;
            lRowCount = torsorsGrid.RowCount;

            if (lRowCount > 1)
            {
                for (int index = 1; index < lRowCount; index++)
                {
                    
                    int intValue = 0;
                    // Column 0 of every data row must hold an integer; int.Parse throws otherwise.
                    intValue=int.Parse(torsorsGrid.get_ItemTextValue(index, 0));
                    if (intValue > lLargestIndex)
                    {
                        lLargestIndex = intValue;
                    }
                }
            }

            // Example: RowCount 4 with numbers 1, 2, 5 gives 6; with numbers 1, 2, 3 the largest
            // is below 4, so 4 is used.
            if (lLargestIndex >= torsorsGrid.RowCount)
            {
                lRetVal = lLargestIndex + 1;
            }

            return lRetVal;
        }


        /// <summary>
        /// Writes one edited cell back into the matching loading case and then stores the whole
        /// collection on the joint again.
        /// </summary>
        private void callGridCellEditedTorsors(INodeStressAppModule m_pCurSMRule,
            int nRow, int nCol, ref AxAstOCXGrid torsorsGrid)
        {

            // Locked analysis rows map to -1 here, so their edits change nothing on the joint.
            int nTorsorIndex = getTorsorIndex(nRow, nCol, ref torsorsGrid);
            if (-1 == nTorsorIndex)
                return;

            IStressModuleJoint pJoint = m_pCurSMRule.Joint;
            // Any failure while reading or writing the loading cases is caught, so the grid keeps
            // the user's edit either way.
            try
            {
                JointLoadingCases jointLoadingCases;
                jointLoadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
                
                if (jointLoadingCases != null)
                {
                    if (jointLoadingCases.Count > 0)
                    {
                        JointLoadingCase jointLoadingCase;
                        jointLoadingCase = jointLoadingCases[nTorsorIndex];

                        string strInternalLoadingName = jointLoadingCase.Name;
                        JointEfforts efforts = jointLoadingCase.JointEfforts;

                        if (efforts != null && 3 == efforts.Count)
                        {
                            JointEffort Torsor1 = efforts[0];
                            JointEffort Torsor2 = efforts[1];
                            JointEffort Torsor3 = efforts[2];

                            // Case Column
                            if (1 == nCol)
                            {
                                string strTmp = torsorsGrid.get_ItemTextValue(nRow, nCol);
                                jointLoadingCase.Name = createInternalLoadingName(strTmp);
                            }
                            else
                            {
                                // Columns 2, 3 and 4 hold doubles that map to efforts 0, 1 and 2
                                // (moment, N, V).
                                double dTemp = torsorsGrid.get_ItemDoubleValue(nRow, nCol);

                                //Torsor 1 edit
                                if (2 == nCol)
                                {
                                    Torsor1.value = (object)dTemp;
                                }

                                //Torsor 2 edit
                                if (3 == nCol)
                                {
                                    Torsor2.value = (object)dTemp;

                                }

                                //Torsor 3 edit
                                if (4 == nCol)
                                {
                                    Torsor3.value = (object)dTemp;
                                }
                            }
                        }
                    }

                    // The changed collection is stored back on the joint, as callAddLoading and
                    // callDelLoading also do.
                    pJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, jointLoadingCases);
                }
            }
            catch (Exception e)
            {

            }
        }

        /// <summary>
        /// Maps a grid row to a position in the joint's full loading-case list by counting only the
        /// cases shown in the current grid, in the same order the fill code inserted them.
        /// </summary>
        private int callGetTorsorsIndex(INodeStressAppModule m_pCurSMRule, int gridRow, int gridCol, ref AxAstOCXGrid torsorsGrid)
        {
            int nRetIndex = -1;
            
            IStressModuleJoint pJoint = m_pCurSMRule.Joint;

            JointLoadingCases pLoadingCases;
            pLoadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);

            if ((null != pLoadingCases) && (pLoadingCases.Count > 0))
            {
                int gridRowRel = 0;

                for(int i = 0; i < pLoadingCases.Count; i ++)
                {
                    JointLoadingCase jointLoadingCase = pLoadingCases[i];
                    JointEfforts efforts = jointLoadingCase.JointEfforts;
                    string strInternalLoadingName = jointLoadingCase.Name;

                    int nBeamIndex = Utils.getSecBeamIndex(strInternalLoadingName);
                    string strTmp = "Beam " + nBeamIndex.ToString() + " #@#@#-";
                    

                    if (nBeamIndex == m_nCurrentGridIndex && (efforts != null && strInternalLoadingName != strTmp))
                    {
                        // The row's offset among user rows is the grid row minus header rows minus
                        // locked rows. Example: 1 header row, 2 locked rows, grid row 4 gives
                        // offset 1, which is the second matching case.
                        if ((gridRow - torsorsGrid.FixedRowCount - m_nGrayedRowsPerGrid[m_nCurrentGridIndex]) == gridRowRel)
                        {
                            nRetIndex = i;
                            break;
                        }
                        // Counted only for cases that pass the same filter as the fill loop, so
                        // hidden cases and other grids' cases do not shift the offset.
                        gridRowRel++;
                    }
                }
            }

            return nRetIndex;
        }



        /// <summary>
        /// Fetches input object 0 as the main beam and the object at nSecBeamIndex as the grid's
        /// beam; returns true only when the joint is set and both objects are non-null.
        /// </summary>
        bool getInputBeams(int nSecBeamIndex, ref IBeam mainBeam, ref IBeam secBeam)
        {
            bool bRetVal = false;
            if (m_pCurSMRule_TripleGusset != null)
            {
                mainBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).InputObjects)[0];
                secBeam = (IBeam)((IAstObjectsArr)((IStressModuleJoint)m_pCurSMRule_TripleGusset.Joint).InputObjects)[nSecBeamIndex];

                if (mainBeam != null && secBeam != null)
                    bRetVal = true;
            }

            return bRetVal;
        }

        /// <summary>
        /// Locks whole columns, from row 0 up, for the force types the joint cannot carry; it does
        /// not re-enable cells, so locks only build up.
        /// </summary>
        void setGrayedVals(ref AxAstOCXGrid torsorsGrid)
        {
            if (!m_bJointSupportsMoments)
            {
                for (int i = 0; i < torsorsGrid.RowCount; i++)
                {
                    torsorsGrid.EnableCell(i, 2, 0);
                }
            }

            if (!m_bJointSupportsShearForce)
            {
                for (int i = 0; i < torsorsGrid.RowCount; i++)
                {
                    torsorsGrid.EnableCell(i, 4, 0);
                }
            }
        }

        /// <summary>
        /// Builds the stored case name from the current grid number and the marker, followed by the
        /// user's name, e.g. grid 3 and "Wind" give "Beam 3 #@#@#@#Wind".
        /// </summary>
        string createInternalLoadingName(string strLoadingName)
        {
            string strRetVal = string.Format("Beam {0:D} #@#@#@#", m_nCurrentGridIndex);
            strRetVal += strLoadingName;
            return strRetVal;
        }

    }
}
