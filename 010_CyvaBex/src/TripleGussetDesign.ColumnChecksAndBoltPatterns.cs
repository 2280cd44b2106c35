/*
 * Runs the column-side design checks of a triple gusset joint and builds the bolt patterns those
 * checks use. The check methods read joint parameters from JointFillerData and the main beam
 * (input object 0) of m_joint. They also use the plate and column materials and the H, V and M
 * arrays, where nTorsorsIndex selects one entry. Each check passes these values to a weld, bolt or
 * plate-strength check object that writes into the JointDesignReport, and returns an eJointStatus.
 * Two builders fill a RectangularBoltPattern with row and column distances and hole sizes: one for
 * the plate connection and one for the bolt groups along the gusset.
 * computeBoltData4ColumnFlange_BeamSituation splits a pattern's rows into a lower and an upper
 * group about their centroid.
 */
using System;
using AstSTEELAUTOMATIONLib;
using DotNetRoots;

namespace CyvaBex
{
    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        #region Other methods


        /// <summary>
        /// Check (weld on column side) for Slotted connection
        /// </summary>
        /// <param name="fillerData"></param>
        /// <param name="Report"></param>
        /// <param name="nTorsorsIndex"></param>
        /// <returns></returns>
        private eJointStatus checkWeldOnColumn(JointFillerData fillerData, JointDesignReport Report, int nTorsorsIndex)
        {
            // Starts from the gusset plate itself: its thickness, the gusset length at the column
            // as the weld length, and the beam–gusset weld size; the end-plate branch below may
            // replace the first two.
            eJointStatus eStatus = eJointStatus.CHECKSUCCESSFUL;
            double dfGussetPlThickness = fillerData.dPlateThickness;
            double dfGussetHeight = m_dGussetLengthAtColumn;
            double dfWeldSize = fillerData.dBeamGussetWeldTh;
            // With an end plate, its thickness dThicknessPg9 is used; height layout 1 takes the
            // entered height, layout 2 adds both height offsets to the gusset length, and any
            // other layout keeps the gusset length.
            if (fillerData.nCreateEndPlatePg9 == (int)NoYes.Yes)
            {
                dfGussetPlThickness = fillerData.dThicknessPg9;
                if (fillerData.nHeightLayoutPg9 == 1)
                    dfGussetHeight = fillerData.dHeightPg9;
                else if (fillerData.nHeightLayoutPg9 == 2)
                    dfGussetHeight = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
            }
            bool bIsRotated = false;
            // Orientation of the main beam relative to input object 1 picks which wall of the main
            // beam takes the weld, so its flange or web thickness becomes the second welded
            // thickness.
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotated, true);
            double dfLengthWeldedAtMain;
            if (!bIsRotated) //main beam upright -> weld on flanges
                dfLengthWeldedAtMain = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_thf);
            else //main beam rotated | -> weld on side plates
                dfLengthWeldedAtMain = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_tw);

            // Two welded parts: index 0 is the plate with the plate material's Fu, index 1 is the
            // main beam wall with the column material's Fu; both arrays keep this order.
            int nNumberOfWeldedObjs = 2;
            double[] dfGussetPlThicknessArr = new double[2];
            double[] dfFuArr = new double[2];

            dfGussetPlThicknessArr[0] = dfGussetPlThickness;
            dfGussetPlThicknessArr[1] = dfLengthWeldedAtMain;
            dfFuArr[0] = m_PlateMaterial.Fu;
            dfFuArr[1] = m_ColumnMaterial.Fu;

            WeldStrengthCheck WeldCheck = new
                WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                    dfGussetHeight, dfWeldSize, m_dfFEXX, nNumberOfWeldedObjs, dfGussetPlThicknessArr, dfFuArr, false);
            // Without an end plate, nGussetPlCentered equal to 2 counts two identical connected
            // plates; with an end plate a single one is checked.
            if (fillerData.nCreateEndPlatePg9 == (int)NoYes.No)
                WeldCheck.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            else//16.07.2014
                WeldCheck.NumberOfIdenticalConnObjs = 1;

            // Minimum size, maximum size and elastic strength under H, V and M of the selected
            // load index each give a status, and the last two are combined into the first with a
            // bitwise OR, so all three checks run and write to the report.
            eStatus = WeldCheck.CheckMinWeldSize() == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;
            eStatus |= WeldCheck.CheckMaxWeldSize() == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;
            eStatus |= WeldCheck.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;

            return eStatus;
        }//checkWeldOnColumn

//----------------------------------------------------------------------------------------------------
        /// <summary>
        /// Check (bolts on column side) for Slotted connection
        /// </summary>
        /// <param name="fillerData"></param>
        /// <param name="Report"></param>
        /// <param name="BoltPattern"></param>
        /// <param name="dLeftOffset"></param>
        /// <param name="dRightOffset"></param>
        /// <param name="dAngleThickness"></param>
        /// <param name="nTorsorsIndex"></param>
        /// <returns></returns>
        private eJointStatus checkBoltsOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                 double dLeftOffset, double dRightOffset, double dAngleThickness, int nTorsorsIndex)
        {
            // Thickness index 0 is the end plate (dThicknessPg9), index 1 the main beam flange or
            // web chosen by orientation; Fu follows the same order, plate then column material.
            eJointStatus eStatus = eJointStatus.CHECKSUCCESSFUL;
            double[] dfGussetPlThicknessArr = new double[2];
            double[] dfFuArr = new double[2];
            dfFuArr[0] = m_PlateMaterial.Fu;
            dfFuArr[1] = m_ColumnMaterial.Fu;
            dfGussetPlThicknessArr[0] = fillerData.dThicknessPg9;
            bool bIsRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotated, true);
            bool bIsRotated1 = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotated1, true);
            if (!bIsRotated) //main beam upright -> weld on flanges
                dfGussetPlThicknessArr[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_thf);
            else //main beam rotated | -> weld on side plates
                dfGussetPlThicknessArr[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_tw);

            double dfDistBtwWeightCenters;
            int nMomentCapableBolts, nShearCapableBolts;
            // Splits the pattern's bolt rows into a lower and an upper group about their centroid
            // and yields the distance between the group means and the doubled bolt counts of each
            // group.
            computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dfDistBtwWeightCenters, out nMomentCapableBolts, out nShearCapableBolts);

            BoltStrengthCheck BoltCheck = new
                BoltStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                                    BoltPattern, dfFuArr, dfGussetPlThicknessArr, true, 0d);

            // Marks the bolts as checked on an additional part with one connected part, and clears
            // the vertical and horizontal bolt offsets of both parts before running.
            BoltCheck.BoltCheckingOnAdditionalObject = true;
            BoltCheck.NumberOfIdenticalConnObjs = 1; //16.07.2014
            BoltCheck.BoltVerticalTopOffset[0] = 0d; //16.07.2014
            BoltCheck.BoltVerticalTopOffset[1] = 0d; //16.07.2014
            BoltCheck.BoltHorizontalLeftOffset[0] = 0d; //16.07.2014
            BoltCheck.BoltHorizontalLeftOffset[1] = 0d; //16.07.2014
            // Thread condition comes from the joint field and the bolt standard from
            // sBoltsStandard; checkBoltsExtendedOnColumn uses sBGBoltsStandard instead.
            BoltCheck.ThreadCondition = m_BoltThreadCondition;
            BoltCheck.BoltStandard = fillerData.sBoltsStandard;
            // Condition checks come first, then bearing under V, zero, H, V and V of the selected
            // load index; the two results are OR-combined.
            eStatus = BoltCheck.VerifyConditions() == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;
            eStatus |= BoltCheck.BoltBearingVerification(m_dfV[nTorsorsIndex], 0d,
                                                            m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex],
                                                            m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;

            return eStatus;
        }//checkBoltsOnColumn


//----------------------------------------------------------------------------------------------------
        /// <summary>
        /// Check (column side) for Slotted connection
        /// </summary>
        /// <param name="fillerData"></param>
        /// <param name="Report"></param>
        /// <param name="BoltPattern"></param>
        /// <param name="bWeldedAtMain"></param>
        /// <param name="nTorsorsIndex"></param>
        /// <returns></returns>
        private eJointStatus checkPlateOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                                                        bool bWeldedAtMain, int nTorsorsIndex)
        {
            // UNDEFINED is only a starting value; the check result always overwrites it.
            eJointStatus eStatus = eJointStatus.UNDEFINED;
            double dGussetPlThickness = 0, dGussetHeight = 0, dFu = 0, dFy = 0;
            dGussetPlThickness = fillerData.dThicknessPg9;

            // When nCreateEndPlatePg9 equals 2, the plate height is the sum of all row distances,
            // edge distances included, so it equals the full height the pattern spans; an empty
            // distance array leaves 0.
            if (fillerData.nCreateEndPlatePg9 == 2)
            {
                if (BoltPattern.IntermedDistRows.Length > 0)
                    for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                        dGussetHeight += BoltPattern.IntermedDistRows[i];
            }
            else
            {
                // Otherwise layout 0 uses the gusset length, 1 the entered height, and every other
                // value, 3 included, the gusset length plus both height offsets.
                if (fillerData.nHeightLayoutPg9 == 0)
                    dGussetHeight = m_dGussetLengthAtColumn;
                else if (fillerData.nHeightLayoutPg9 == 1)
                    dGussetHeight = fillerData.dHeightPg9;
                else
                    dGussetHeight = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
            }

            dFu = m_PlateMaterial.Fu;
            dFy = m_PlateMaterial.Fy;
            // dBeam_Thf receives the main beam profile width (PROFCOMMON_Width) whatever the beam
            // orientation, and is passed to AngleStrengthCheck after the plate thickness.
            double dBeam_Thf = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_Width);

            // A plate welded at the main member is checked in single shear; otherwise double shear
            // is used.
            bool bDoubleShearing = true;
            if (bWeldedAtMain)
                bDoubleShearing = false;

            // The section heading is added before the check object is built, so the check's
            // sub-sections are written under it.
            Report.AddSection(Prompts.Instance["JCheck_ShearStrengthOfThePlate"]);
            AngleStrengthCheck check = new AngleStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, dGussetPlThickness,
                                                        dBeam_Thf, bDoubleShearing, dGussetHeight, dFu, dFy, true);//25.09.2013
            check.NumberOfIdenticalConnObjs = 1;
            check.UseSubSections = true;
            // Only the vertical force of the selected load index enters the plate shear check.
            eStatus = (check.Check(m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED);

            return eStatus;
        }//checkPlateOnColumn

        /// <summary>
        /// Check (weld on gusset side) for Slotted connection
        /// </summary>
        /// <param name="fillerData"></param>
        /// <param name="Report"></param>
        /// <param name="BoltPattern"></param>
        /// <param name="nTorsorsIndex"></param>
        /// <returns></returns>
        private eJointStatus checkWeldOnGusset(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                                            int nTorsorsIndex)
        {
            eJointStatus eStatus = eJointStatus.CHECKSUCCESSFUL;
            double dGussetPlThickness = 0, dGussetHeight = 0, dWeldSize = 0;
            // Both branches below set this count to 2, so the check always sees two welded parts.
            int nblahNumberOfWeldedObjs = 1;

            dGussetPlThickness = fillerData.dThicknessPg9;
            dGussetHeight = m_dGussetLengthAtColumn;
            dWeldSize = fillerData.dBeamGussetWeldTh;

            // With nCreateEndPlatePg9 equal to 2, the weld length becomes the pattern's full row
            // span when the pattern has distances, and otherwise stays the gusset length at the
            // column.
            if (fillerData.nCreateEndPlatePg9 == 2)
            {

                if (BoltPattern.IntermedDistRows.Length > 0)
                {
                    dGussetHeight = 0;
                    for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                        dGussetHeight += BoltPattern.IntermedDistRows[i];
                }

                nblahNumberOfWeldedObjs = 2;
            }
            else
            {
                // Same height rule as checkPlateOnColumn: layout 0 gives the gusset length, 1 the
                // entered height, other values the gusset length plus both offsets.
                if (fillerData.nHeightLayoutPg9 == 0)
                    dGussetHeight = m_dGussetLengthAtColumn;
                else if (fillerData.nHeightLayoutPg9 == 1)
                    dGussetHeight = fillerData.dHeightPg9;
                else
                    dGussetHeight = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;

                nblahNumberOfWeldedObjs = 2;
            }

            double[] dfGussetPlThicknessArr = new double[2];
            double[] dfFuArr = new double[2];

            // Both welded parts are plates here: index 0 the gusset (dPlateThickness) and index 1
            // the end plate (dThicknessPg9), both with the plate material's Fu.
            dfGussetPlThicknessArr[0] = fillerData.dPlateThickness;
            dfGussetPlThicknessArr[1] = dGussetPlThickness;
            dfFuArr[0] = m_PlateMaterial.Fu;
            dfFuArr[1] = m_PlateMaterial.Fu;

            WeldStrengthCheck WeldCheck = new
                WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                    dGussetHeight, dWeldSize, m_dfFEXX, nblahNumberOfWeldedObjs, dfGussetPlThicknessArr, dfFuArr, false);

            WeldCheck.NumberOfIdenticalConnObjs = 1;

            // As in checkWeldOnColumn, the three weld checks run in turn under the selected load
            // index and are OR-combined.
            eStatus = WeldCheck.CheckMinWeldSize() == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;
            eStatus |= WeldCheck.CheckMaxWeldSize() == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;
            eStatus |= WeldCheck.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;

            return eStatus;
        }//checkWeldOnGusset

//----------------------------------------------------------------------------------------------------

        /// <summary>
        /// Compute BP (column side) for Slotted connection
        /// </summary>
        /// <param name="fillerData"></param>
        /// <param name="BoltPattern"></param>
        /// <param name="bIncreaseNumberOfRows"></param>
        /// <param name="dLeftOffset"></param>
        /// <param name="dRightOffset"></param>
        private void getBoltPatternOnColumn_PlateConnection(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows, out double dLeftOffset, out double dRightOffset)
        {
            // The out offsets must be set on every path; they are zeroed again at the end, so
            // callers always receive 0 whatever width layout is chosen.
            dLeftOffset = 0;
            dRightOffset = 0;
            // Adding a row changes fillerData through the ref parameter and stores the new count
            // on the joint as "NumberOfBolts", so the caller and later reads see it.
            if (bIncreaseNumberOfRows)
            {
                fillerData.nNumberOfBolts = (int)fillerData.nNumberOfBolts + 1;
                m_joint.SetJointParam(fillerData.nNumberOfBolts, "NumberOfBolts");
            }
            // One row per bolt and two columns; each distance array holds one more entry than rows
            // or columns: edge to first bolt, the bolt-to-bolt spacings, then last bolt to edge.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nNumberOfBolts, 2, fillerData.dBoltsDiameter, 2);

            double dHeight = 0;
            // Layouts 0 to 2 derive the plate height from the gusset; any other value builds it
            // from edge distances 3 and 4 and the bolt spacing.
            if (fillerData.nHeightLayoutPg9 == 0)
                dHeight = m_dGussetLengthAtColumn;
            else if (fillerData.nHeightLayoutPg9 == 1)
                dHeight = fillerData.dHeightPg9;
            else if (fillerData.nHeightLayoutPg9 == 2)
                dHeight = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
            else//16.07.2014
                dHeight = fillerData.dEdgeDistance3 + fillerData.dEdgeDistance4 + (fillerData.nNumberOfBolts - 1) * fillerData.dIntermediateDistance;

            double dfWrongHeight = 0;

            double dfDistance;
            // For layouts other than 3 the bolt group is centred on the height and shifted by
            // dOffset2. Example: height 300 with 3 bolts at 75 gives (300 - 150) / 2 = 75; with
            // dOffset2 = 10 the first distance is 65.
            if (fillerData.nHeightLayoutPg9 != 3)//16.07.2014
            {
                dfDistance = (dHeight - (fillerData.nNumberOfBolts - 1) * fillerData.dIntermediateDistance) / 2;
                dfWrongHeight += dfDistance - fillerData.dOffset2;
                BoltPattern.IntermedDistRows[0] = dfDistance - fillerData.dOffset2;
            }
            else
            {
                // Layout 3 starts at edge distance 3; the closing entry then works out to edge
                // distance 4.
                dfWrongHeight += fillerData.dEdgeDistance3;
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3;
            }

            for (int i = 1; i < fillerData.nNumberOfBolts; i++)
            {
                dfWrongHeight += fillerData.dIntermediateDistance;
                BoltPattern.IntermedDistRows[i] = fillerData.dIntermediateDistance;
            }

            // The last entry closes the height, so the distances always sum to it: in the example
            // 300 - (65 + 75 + 75) = 85.
            BoltPattern.IntermedDistRows[fillerData.nNumberOfBolts] = dHeight - dfWrongHeight;

            bool bIsRotated = false;
            double dFlange = 0;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotated, true);
            // The main beam's width when upright, or its height when rotated, is the face length
            // across which the bolt columns are laid out.
            if (!bIsRotated) //main beam upright
                dFlange = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_Width);
            else
                dFlange = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_Height);

            double dWidth = 0;

            double dGauge = 0;

            // The gauge comes from the main beam's gauge lines when bolts sit on gauge lines,
            // otherwise from the entered gauge.
            if (fillerData.nBoltsOnGaugeLine == (int)NoYes.Yes)
                Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dGauge, false);
            else
                dGauge = fillerData.dGauge;

            // Layout 0 uses the flange width and centres the gauge on it, shifted by dOffset1.
            // Example: flange 200 and gauge 100 with dOffset1 0 give 50, 100, 50.
            if (fillerData.nWidthLayoutPg9 == 0)
            {
                dWidth = dFlange;
                BoltPattern.IntermedDistCols[0] = ((dWidth - dGauge) / 2) + fillerData.dOffset1;
                BoltPattern.IntermedDistCols[1] = dGauge;
                BoltPattern.IntermedDistCols[2] = ((dWidth - dGauge) / 2) - fillerData.dOffset1;
            }
            else if (fillerData.nWidthLayoutPg9 == 1)
            {
                // Layout 1 uses the entered width; each side offset is the overhang past the
                // flange, e.g. width 240 on a 200 flange gives 20 per side.
                dWidth = fillerData.dWidthPg9;
                dLeftOffset = (dWidth - dFlange) / 2;
                dRightOffset = dLeftOffset;
                BoltPattern.IntermedDistCols[0] = ((dWidth - dGauge) / 2) + fillerData.dOffset1;
                BoltPattern.IntermedDistCols[1] = dGauge;
                BoltPattern.IntermedDistCols[2] = ((dWidth - dGauge) / 2) - fillerData.dOffset1;
            }
            else if (fillerData.nWidthLayoutPg9 == 2)
            {
                // Layout 2 trims the flange by both width offsets; bolt layout 1 centres the gauge
                // in the trimmed width, while other bolt layouts keep the columns where they sit
                // on the flange, measured from the trimmed edges, with dOffset1 subtracted on the
                // left and added on the right.
                dWidth = dFlange - fillerData.dWidthOffset1Pg9 - fillerData.dWidthOffset2Pg9;
                dLeftOffset = -fillerData.dWidthOffset1Pg9;
                dRightOffset = -fillerData.dWidthOffset2Pg9;
                if (fillerData.nBoltLayout == 1)
                {
                    BoltPattern.IntermedDistCols[0] = ((dWidth - dGauge) / 2) + fillerData.dOffset1;
                    BoltPattern.IntermedDistCols[1] = dGauge;
                    BoltPattern.IntermedDistCols[2] = ((dWidth - dGauge) / 2) - fillerData.dOffset1;
                }
                else
                {
                    BoltPattern.IntermedDistCols[0] = ((dFlange - dGauge) / 2) - fillerData.dWidthOffset1Pg9 - fillerData.dOffset1;
                    BoltPattern.IntermedDistCols[1] = dGauge;
                    BoltPattern.IntermedDistCols[2] = ((dFlange - dGauge) / 2) - fillerData.dWidthOffset2Pg9 + fillerData.dOffset1;
                }
            }
            else
            {
                // Any other layout builds the width from the gauge and edge distances 1 and 2;
                // each side offset is that edge distance minus the flange's own edge distance to
                // the centred gauge lines.
                dWidth = dGauge + fillerData.dEdgeDistance1 + fillerData.dEdgeDistance2;
                dLeftOffset = (fillerData.dEdgeDistance1 - (dFlange - dGauge) / 2);
                dRightOffset = (fillerData.dEdgeDistance2 - (dFlange - dGauge) / 2);

                BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDistance1;
                BoltPattern.IntermedDistCols[1] = dGauge;
                BoltPattern.IntermedDistCols[2] = fillerData.dEdgeDistance2;
            }
            // The hole tolerance is read from the default setting "C401_HoleTolerance" and added
            // to the bolt diameter for each round hole dimension.
            double dTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");

            //16.07.2014
            for (int j = 0; j < 2; j++)
            {
                // Hole index 0 is slotted when nSlottedParts is 2 or 3, index 1 when it is 1 or 3;
                // any other value leaves both holes round.
                if ((j == 0 && (fillerData.nSlottedParts == 2 || fillerData.nSlottedParts == 3)) ||
                    (j == 1 && (fillerData.nSlottedParts == 1 || fillerData.nSlottedParts == 3)))
                {
                    // Slot direction 0 gives a horizontal slot of dSlotLength shifted horizontally
                    // by dSlotOffset; any other value gives the vertical equivalent. The cross
                    // dimension stays diameter plus tolerance.
                    if (fillerData.nSlotDirection == 0)
                    {
                        BoltPattern.Hole.HorizLength[j] = fillerData.dSlotLength;
                        BoltPattern.Hole.VertLength[j] = fillerData.dBoltsDiameter + dTolerance;
                        BoltPattern.Hole.HorizOffset[j] = fillerData.dSlotOffset;
                        BoltPattern.Hole.VertOffset[j] = 0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[j] = fillerData.dBoltsDiameter + dTolerance;
                        BoltPattern.Hole.VertLength[j] = fillerData.dSlotLength;
                        BoltPattern.Hole.HorizOffset[j] = 0;
                        BoltPattern.Hole.VertOffset[j] = fillerData.dSlotOffset;
                    }
                }
                else
                {
                    // Unslotted part: diameter plus tolerance in both directions, with no offset.
                    BoltPattern.Hole.HorizLength[j] = fillerData.dBoltsDiameter + dTolerance;
                    BoltPattern.Hole.VertLength[j] = fillerData.dBoltsDiameter + dTolerance;
                    BoltPattern.Hole.HorizOffset[j] = 0;
                    BoltPattern.Hole.VertOffset[j] = 0;
                }
            }
            dLeftOffset = 0;//16.07.2014
            dRightOffset = 0;//16.07.2014
        }//getBoltPatternOnColumn_PlateConnection


        /// <summary>
        /// Check "extended" bolts (column side) for Slotted connection 
        /// </summary>
        /// <param name="fillerData"></param>
        /// <param name="Report"></param>
        /// <param name="BoltPattern"></param>
        /// <param name="nTorsorsIndex"></param>
        /// <returns></returns>
        private eJointStatus checkBoltsExtendedOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)//C6196
        {
            // Status starts successful and both bolt checks are OR-combined into it.
            eJointStatus eStatus = eJointStatus.CHECKSUCCESSFUL;

            /***** Check bolts *****/
            double[] dfGussetPlThicknessArr = new double[2];
            double[] dfFuArr = new double[2];
            dfFuArr[0] = m_PlateMaterial.Fu;
            dfFuArr[1] = m_ColumnMaterial.Fu;
            // Index 0 is the gusset thickness (dPlateThickness), index 1 the main beam flange or
            // web by orientation; Fu runs plate then column material.
            dfGussetPlThicknessArr[0] = fillerData.dPlateThickness;
            bool bIsRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotated, true);
            if (!bIsRotated) //main beam upright -> weld on flanges
                dfGussetPlThicknessArr[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_thf);
            else //main beam rotated | -> weld on side plates
                dfGussetPlThicknessArr[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_tw);

            // nGussetPlCentered equal to 2 counts two identical connected parts in the bolt check,
            // otherwise one.
            int nNumberOfIdenticalBracesExtended = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            /* BoltsCheck */
            Report.AddChapter(Prompts.Instance["JCheck_ColumnGuss3"]);

            BoltStrengthCheck BoltCheck = new
                BoltStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                                    BoltPattern, dfFuArr, dfGussetPlThicknessArr, true, 0d);

            BoltCheck.BoltCheckingOnAdditionalObject = true;
            BoltCheck.NumberOfIdenticalConnObjs = nNumberOfIdenticalBracesExtended;
            BoltCheck.BoltVerticalTopOffset[0] = 0d;
            BoltCheck.BoltVerticalTopOffset[1] = 0d;
            BoltCheck.BoltHorizontalLeftOffset[0] = 0d;
            BoltCheck.BoltHorizontalLeftOffset[1] = 0d;
            BoltCheck.ThreadCondition = m_BoltThreadCondition;
            // Uses sBGBoltsStandard, matching the dBGDiameter that getBoltPatternOnColumn uses for
            // its pattern.
            BoltCheck.BoltStandard = fillerData.sBGBoltsStandard;
            BoltCheck.BoltCheckingOnAdditionalObject = true;

            eStatus |= BoltCheck.VerifyConditions() == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;
            // Same bearing inputs as checkBoltsOnColumn: V, zero, H, V and V of the selected load
            // index.
            eStatus |= BoltCheck.BoltBearingVerification(m_dfV[nTorsorsIndex], 0d, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.CHECKSUCCESSFUL : eJointStatus.CHECKFAILED;

            return eStatus;
        }//checkBoltsExtendedOnColumn


        /// <summary>
        /// Compute BP (column side) for Slotted connection
        /// </summary>
        /// <param name="fillerData"></param>
        /// <param name="BoltPattern"></param>
        private void getBoltPatternOnColumn(JointFillerData fillerData, out RectangularBoltPattern BoltPattern)
        {
            // This pattern is replaced below once the row and column counts are known.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, 16, 2);
            int nRows = (fillerData.nBoltsInGroup1Along + fillerData.nBoltsInGroup2Along);
            int nCols;
            // With bolts inside, the set across is mirrored; when dTrusquinage is 0 both sets
            // share the middle column, so one column is dropped. Example: 2 across gives 4
            // columns, or 3 with dTrusquinage 0.
            if (fillerData.nCreateBoltsInside == (int)NoYes.Yes)
                nCols = (2 * fillerData.nNoBoltsAcross) - (fillerData.dTrusquinage == 0 ? 1 : 0);
            else
                nCols = fillerData.nNoBoltsAcross;
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nRows, nCols, fillerData.dBGDiameter, 2);

            /***** bottom offset *****/
            double dBottomOff = 0;//16.07.2014
            // Position 0 places the two groups about dDistanceBoltsFromCenter, half of
            // dDistBtwGroups on each side, and subtracts group 1's span; other positions take
            // dDistGussetBoltAlong. Negative results clamp to 0.
            if (fillerData.nBoltsPositionAlong == 0)
                dBottomOff = dDistanceBoltsFromCenter - (fillerData.dDistBtwGroups / 2) - (fillerData.nBoltsInGroup1Along - 1) * fillerData.dDist4Gr1;
            else
                dBottomOff = fillerData.dDistGussetBoltAlong;
            if (dBottomOff < 0)
                dBottomOff = 0;

            /***** Top offset *****/
            double dTopOff = m_dGussetLengthAtColumn - dBottomOff - fillerData.dDistBtwGroups - (fillerData.nBoltsInGroup1Along - 1) * fillerData.dDist4Gr1 - (fillerData.nBoltsInGroup2Along - 1) * fillerData.dDist4Gr2;
            if (dTopOff < 0)
                dTopOff = 0;

            // Step along
            BoltPattern.IntermedDistRows[0] = dBottomOff;
            for (int i = 1; i < fillerData.nBoltsInGroup1Along; i++)
                BoltPattern.IntermedDistRows[i] = fillerData.dDist4Gr1;
            BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along] = fillerData.dDistBtwGroups;
            for (int i = fillerData.nBoltsInGroup1Along + 1; i < fillerData.nBoltsInGroup1Along + fillerData.nBoltsInGroup2Along; i++)
                BoltPattern.IntermedDistRows[i] = fillerData.dDist4Gr2;
            BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along + fillerData.nBoltsInGroup2Along] = dTopOff;

            // step across 
            double dfLengthTot;
            bool bIsRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotated, true);
            // The main beam's width when upright, or its height when rotated, is the total length
            // across.
            if (!bIsRotated) //main beam upright -> bolts welded on flanges
                dfLengthTot = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_Width);
            else //main beam rotated | -> bolts welded on side plates
                dfLengthTot = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_Height);
            // The left offset puts the outer set so its last column sits dTrusquinage from the
            // centreline. Example: length 200, dTrusquinage 20 and 2 bolts at 40 give 100 - 20 -
            // 40 = 40.
            double dLeftOffset = (dfLengthTot / 2) - fillerData.dTrusquinage - (fillerData.nNoBoltsAcross - 1) * fillerData.dDistBtwBoltsAcross;//16.07.2014
            double dfTrusq;//16.07.2014
            // With mirrored bolts the gap across the centreline is twice dTrusquinage; otherwise
            // one dTrusquinage runs from the last column to the centreline.
            if (fillerData.nCreateBoltsInside == (int)NoYes.Yes)//16.07.2014
                dfTrusq = 2 * fillerData.dTrusquinage;
            else
                dfTrusq = fillerData.dTrusquinage;

            BoltPattern.IntermedDistCols[0] = dLeftOffset;

            int nCol1;
            int nCol2;
            for (int j = 1; j < fillerData.nNoBoltsAcross; j++)
                BoltPattern.IntermedDistCols[j] = fillerData.dDistBtwBoltsAcross;
            // A non-zero dTrusquinage places the gap entry right after the first set, at index
            // nNoBoltsAcross, with the mirrored set ending at 2 * nNoBoltsAcross; with zero the
            // sets share a column, so both indices move down by one.
            if (fillerData.dTrusquinage != 0)
            {
                nCol1 = fillerData.nNoBoltsAcross;
                nCol2 = 2 * nCol1;
                BoltPattern.IntermedDistCols[fillerData.nNoBoltsAcross] = dfTrusq;
            }
            else
            {
                nCol1 = fillerData.nNoBoltsAcross - 1;
                nCol2 = 2 * fillerData.nNoBoltsAcross - 1;
            }
            // The mirrored set repeats the spacing and ends with the same left offset on the far
            // side. In the example the distances are 40, 40, 40, 40, 40, summing to 200.
            if (fillerData.nCreateBoltsInside == (int)NoYes.Yes)//16.07.2014
            {
                for (int j = nCol1 + 1; j < nCol2; j++)
                    BoltPattern.IntermedDistCols[j] = fillerData.dDistBtwBoltsAcross;
                BoltPattern.IntermedDistCols[nCol2] = dLeftOffset;
            }

            // Only round holes here: diameter plus tolerance both ways on both parts.
            double dTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            for (int j = 0; j < 2; j++)
            {
                BoltPattern.Hole.HorizLength[j] = fillerData.dBGDiameter + dTolerance;
                BoltPattern.Hole.VertLength[j] = fillerData.dBGDiameter + dTolerance;
                BoltPattern.Hole.HorizOffset[j] = 0;
                BoltPattern.Hole.VertOffset[j] = 0;
            }
        }//getBoltPatternOnColumn


        /// <summary>
        /// Compute bolt data - Slotted connection
        /// </summary>
        /// <param name="BoltPattern"></param>
        /// <param name="dfDistBtwWeightCenters"></param>
        /// <param name="nNumberOfMomentCapableBolts"></param>
        /// <param name="nNumberOfShearCapableBolts"></param>
        private void computeBoltData4ColumnFlange_BeamSituation(RectangularBoltPattern BoltPattern, out double dfDistBtwWeightCenters, out int nNumberOfMomentCapableBolts, out int nNumberOfShearCapableBolts)
        {
            dfDistBtwWeightCenters = 0;
            nNumberOfMomentCapableBolts = 0;
            nNumberOfShearCapableBolts = 0;

            double[] dfInternalDistArr = new double[20];

            // The row array has one more entry than there are rows, so this is the row count;
            // entries 1 to Length - 2 are the bolt-to-bolt spacings, and their sum is the span
            // from the first to the last row.
            int nInternalNumOfRows = BoltPattern.IntermedDistRows.Length - 1;
            double dfTotLength = 0;
            for (int i = 1; i < BoltPattern.IntermedDistRows.Length - 1; i++)
            {
                dfInternalDistArr[i - 1] = BoltPattern.IntermedDistRows[i];
                dfTotLength += BoltPattern.IntermedDistRows[i];
            }

            double dfCentroid = 0;
            double dfDist = 0;

            // Sums each row's position measured from the first row, which sits at 0, and averages
            // over all rows. Example: 4 rows at 80 give positions 0, 80, 160, 240 and a centroid
            // of 480 / 4 = 120.
            for (int i = 0; i < nInternalNumOfRows - 1; i++)
            {
                dfCentroid += dfInternalDistArr[i] + dfDist;
                dfDist += dfInternalDistArr[i];
            }
            dfCentroid = dfCentroid / nInternalNumOfRows;
            double dfMomentCapArm = 0;
            double dfPrevMomentCapArm = 0;
            bool bEqual = false;
            dfDist = 0;
            // Walks up until a row reaches the centroid; the rows below it form the moment group,
            // and the arm keeps only the sum of their positions. In the example the row at 160
            // passes 120, so 2 rows with a position sum of 80, averaging 40.
            for (int i = 0; i < nInternalNumOfRows - 1; i++)
            {
                dfPrevMomentCapArm = dfMomentCapArm;
                dfMomentCapArm += dfInternalDistArr[i] + dfDist;
                dfDist += dfInternalDistArr[i];
                if (dfDist > dfCentroid || Utils.Equals(dfDist, dfCentroid))
                {
                    dfMomentCapArm = dfPrevMomentCapArm;
                    nNumberOfMomentCapableBolts = i + 1;
                    // A row exactly on the centroid is flagged so it is counted in neither group.
                    if (Utils.Equals(dfDist, dfCentroid))
                    {
                        bEqual = true;
                        dfMomentCapArm = dfPrevMomentCapArm;
                    }
                    break;
                }
            }
            // If no row ever reaches the centroid, nNumberOfMomentCapableBolts stays 0 and the
            // division is skipped. This happens, for example, when there is only one bolt row.
            if (nNumberOfMomentCapableBolts > 0)
                dfMomentCapArm /= nNumberOfMomentCapableBolts; //16.07.2014
            double dfShearCapArm = 0;
            dfDist = 0;
            // The remaining rows, less one on the centroid, form the upper group; the loop sums
            // their distances down from the last row. Example: 2 upper rows give 0 + 80, averaged
            // to 40.
            nNumberOfShearCapableBolts = nInternalNumOfRows - nNumberOfMomentCapableBolts;
            if (bEqual)
                nNumberOfShearCapableBolts = nNumberOfShearCapableBolts - 1;
            for (int i = nInternalNumOfRows - 2; i >= nInternalNumOfRows - nNumberOfShearCapableBolts; i--)
            {
                dfShearCapArm += dfInternalDistArr[i] + dfDist;
                dfDist += dfInternalDistArr[i];
            }
            dfShearCapArm /= nNumberOfShearCapableBolts; //16.07.2014
            // Span minus both mean distances is the distance between the group means: 240 - 40 -
            // 40 = 160 in the example.
            dfDistBtwWeightCenters = dfTotLength - dfMomentCapArm - dfShearCapArm;

            // Both counts are doubled, as for two bolts per row; the example returns 4 and 4.
            nNumberOfMomentCapableBolts = nNumberOfMomentCapableBolts * 2;
            nNumberOfShearCapableBolts = nNumberOfShearCapableBolts * 2;
        }//computeBoltData4ColumnFlange_BeamSituation

        #endregion

    }//TripleGussetDesign

}//CyvaBex
