/*
 * Sizes and checks the bolts on a base plate for a bracing connection, and builds bolt patterns
 * for a plate connection on a column. presizeBoltsOnBasePlate builds the base plate pattern
 * through plate or angle connection helpers and gets lever arm and bolt group data from
 * computeBoltData4ColumnFlange_BeamSituation. It then runs end plate and bearing checks against
 * the member forces at one torsor index, stepping up to the next catalogue bolt diameter until the
 * checks pass or no larger size is available. The bolt diameter is shared state kept in two
 * places, fillerData.dMemberBoltsDiameter and the joint parameter MemberBoltsDiameter, and the
 * code updates both together. getBoltPatternOnColumn_PlateConnection turns the filler layout
 * settings into row spacings, column spacings and hole sizes for a two-column pattern.
 */
namespace CyvaBex
{
    using System;
    using System.Resources;
    using AstDocReport;
    using AstSTEELAUTOMATIONLib;
    using DotNetRoots;

    public partial class BracingToPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
    {
        // Methods
        private eJointStatus presizeBoltsOnBasePlate(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, ref double dLeftOffset, ref double dRightOffset, bool bEndPlate, int nTorsorsIndex)
        {
            // Returns the merged status of the last round of checks. status1 drives the loop and
            // status2 is the value handed back. BoltPattern and both offsets are replaced by the
            // pattern helper on every round.
            eJointStatus status1 = eJointStatus.eJointStatus_NotOK;
            eJointStatus status2 = default(eJointStatus);

            // Standard, set and material define the catalogue that getNextAvailableBoltDiameter
            // steps through. They are read once and stay fixed while the diameter changes.
            var memberBoltStandard = (string)Utils.getJointParameter(this.m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            var memberBoltSet = (string)Utils.getJointParameter(this.m_joint, "MemberBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            var memberBoltMaterial = (string)Utils.getJointParameter(this.m_joint, "MemberBoltsMaterial", Utils.getDefaultSTR("C401_Material"));

            // The original diameter is kept so it can be restored if no larger size passes.
            var memberBoltsDiameter = fillerData.dMemberBoltsDiameter;
            var testDouble = 0.0;
            // dBoltLength holds two clamped thicknesses. Entry 0 is the connecting part: the end
            // plate thickness, or the value the angle helper returns. Entry 1 is the bracing at
            // InputObjects[1].
            var dBoltLength = new double[2];
            dBoltLength[0] = bEndPlate ? fillerData.dThicknessPWBM2 : testDouble;
            // Despite its name, dThick holds Fu values. The first is for the end plate or angle
            // material and the second is for the base plate material, in the same order as
            // dBoltLength.
            var dThick = new double[2] {
                bEndPlate ? this.m_PlateMaterial.Fu : this.m_AngleMaterial.Fu,
                this.m_BasePlateMaterial.Fu
            };

            bool isMainBeamRotated;
            // Only this rotation flag of InputObjects[0] against InputObjects[2] is used later,
            // negated, as the last argument of the end plate check.
            Utils.isMainBeamRotated((IBeam)this.m_joint.InputObjects[0], (IBeam)this.m_joint.InputObjects[2], out isMainBeamRotated, true);

            var isBracingBeamRotated = false;
            // A plate bracing contributes its own thickness. A beam bracing contributes its Tw
            // profile value, or its Tf value when it is rotated against InputObjects[2].
            if (this.m_joint.InputObjects[1].IsKindOf(eClassType.eClassType_Plate))
            {
                dBoltLength[1] = ((IPlate)this.m_joint.InputObjects[1]).Thickness;
            }
            else
            {
                Utils.isMainBeamRotated((IBeam)this.m_joint.InputObjects[1], (IBeam)this.m_joint.InputObjects[2], out isBracingBeamRotated, true);

                dBoltLength[1] = !isBracingBeamRotated ? ((IBeam)this.m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Tw) : ((IBeam)this.m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Tf);
            }

            var isBoltSizeSufficient = true;

            // Every trial round writes into this scratch report, so chapters for failed diameters
            // do not go into the caller's Report.
            var conn1Report = new JointDesignReport(new UnitsManager(this.m_joint.Units))
            {
                Name = Prompts.Instance["CurrentReport"]
            };
            // Each pass rebuilds the pattern with the current diameter. The loop stops when the
            // merged status is Ok, or when getNextAvailableBoltDiameter clears
            // isBoltSizeSufficient.
            while (status1 != eJointStatus.eJointStatus_Ok && isBoltSizeSufficient != false)
            {
                // Each pass adds a fresh chapter and resets the capacity values, so only the last
                // pass's results are copied out at the end.
                conn1Report.AddChapter(Prompts.Instance["JCheck_BasePlConnection"]);
                conn1Report.ConnectionCapacity.resetValues();

                // The connection type picks the helper. The angle variant also returns, through
                // testDouble, the value placed in dBoltLength[0].
                if (bEndPlate)
                    getBoltPatternOnBasePlate_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);
                else
                    getBoltPatternOnBasePlate_AngleConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset, out testDouble);

                // This is refreshed on every pass because the angle helper overwrites testDouble
                // on each call.
                dBoltLength[0] = bEndPlate ? fillerData.dThicknessPWBM2 : testDouble;
                double dDist;
                int nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts;

                // Splits the rows into moment and shear groups and returns the lever arm between
                // their centroids. See the worked example on that method.
                computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dDist, out nNumberOfMomentCapableBolts, out nNumberOfShearCapableBolts);

                // Both checkers write into conn1Report. The end plate check gets the lever arm and
                // the bolt counts, and the general check gets the Fu pair and the bolt lengths.
                var endPlateBoltChecking = new BoltStrengthCheck_MomentEndPlate(NAJoints.BracingToPlate, new UnitsManager(this.m_joint.Units), conn1Report, this.m_NAStandard, this.m_DesignSystem, BoltPattern, dBoltLength, dDist, nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts, 0.0, !isMainBeamRotated);
                var otherBoltChecking = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(this.m_joint.Units), conn1Report, this.m_NAStandard, this.m_DesignSystem, BoltPattern, dThick, dBoltLength, true, 0.0);

                endPlateBoltChecking.BoltStandard = (string)Utils.getJointParameter(this.m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));

                // The end plate check gets the B profile value of InputObjects[2], and the pattern
                // helper's horizontal offsets go into its second offset entry.
                endPlateBoltChecking.SecBeamWidth = ((IBeam)this.m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_B);
                endPlateBoltChecking.BoltHorizontalRightOffset[1] = dRightOffset;
                endPlateBoltChecking.BoltHorizontalLeftOffset[1] = dLeftOffset;

                otherBoltChecking.BoltCheckingOnAdditionalObject = true;
                // An end plate counts as one connecting object. Angles count as two when
                // nNumberOfAnglesC_BB_BW_WB_M2 is 0, and as one otherwise.
                otherBoltChecking.NumberOfIdenticalConnObjs = bEndPlate ? 1 : fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0 ? 2 : 1;

                // Both offset entries of the general check are set to zero, unlike the end plate
                // check, which gets the helper's horizontal offsets.
                otherBoltChecking.BoltVerticalTopOffset[0] = 0.0;
                otherBoltChecking.BoltVerticalTopOffset[1] = 0.0;
                otherBoltChecking.BoltHorizontalLeftOffset[0] = 0.0;
                otherBoltChecking.BoltHorizontalLeftOffset[1] = 0.0;
                otherBoltChecking.ThreadCondition = this.m_BoltThreadCondition;
                otherBoltChecking.BoltStandard = (string)Utils.getJointParameter(this.m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
                otherBoltChecking.BoltsOnBasePlate = true;

                // Three results feed the status: VerifyConditions, the end plate check with Mb, Hb
                // and Vb at nTorsorsIndex, and bearing. A checker result of 0 maps to Ok and
                // anything else maps to Error. The results are merged with a bitwise OR.
                status1 = (int)otherBoltChecking.VerifyConditions() == 0 ? eJointStatus.eJointStatus_Ok : eJointStatus.eJointStatus_Error;
                status2 = status1;
                status1 = status1 | ((int)endPlateBoltChecking.Check(this.m_dMb[nTorsorsIndex], this.m_dHb[nTorsorsIndex], this.m_dVb[nTorsorsIndex]) == 0 ? eJointStatus.eJointStatus_Ok : eJointStatus.eJointStatus_Error);
                // The bearing check receives Vb in three argument slots and Hb in one, with 0.0 in
                // the second slot.
                status1 = status1 | ((int)otherBoltChecking.BoltBearingVerification(this.m_dVb[nTorsorsIndex], 0.0, this.m_dHb[nTorsorsIndex], this.m_dVb[nTorsorsIndex], this.m_dVb[nTorsorsIndex]) == 0 ? eJointStatus.eJointStatus_Ok : eJointStatus.eJointStatus_Error);
                status2 |= status1;
                // On failure, the next catalogue diameter is written to the pattern, the joint
                // parameter and fillerData, so the next pass rebuilds with that size. A false
                // isBoltSizeSufficient ends the loop after this.
                if (status1 != eJointStatus.eJointStatus_Ok)
                {
                    var dfCurrDiameter = fillerData.dMemberBoltsDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(memberBoltStandard, memberBoltSet, memberBoltMaterial, dfCurrDiameter, out isBoltSizeSufficient);
                    this.m_joint.SetJointParam(BoltPattern.BoltDiameter, "MemberBoltsDiameter");
                    fillerData.dMemberBoltsDiameter = BoltPattern.BoltDiameter;
                }
            }
            // If no diameter passed, the original diameter is restored in both places and one last
            // round is run with it. The report and the returned status then describe the original
            // size, not the last size tried.
            if (status1 != eJointStatus.eJointStatus_Ok)
            {
                this.m_joint.SetJointParam(memberBoltsDiameter, "MemberBoltsDiameter");
                fillerData.dMemberBoltsDiameter = memberBoltsDiameter;
                conn1Report.AddChapter(Prompts.Instance["JCheck_BasePlConnection"]);
                conn1Report.ConnectionCapacity.resetValues();
                if (bEndPlate)
                    getBoltPatternOnBasePlate_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);
                else
                    getBoltPatternOnBasePlate_AngleConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset, out testDouble);

                dBoltLength[0] = bEndPlate ? fillerData.dThicknessPWBM2 : testDouble;
                double dCentroidDist;
                int nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts;

                this.computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dCentroidDist, out nNumberOfMomentCapableBolts, out nNumberOfShearCapableBolts);

                var endPlateBoltChecking = new BoltStrengthCheck_MomentEndPlate(NAJoints.BracingToPlate, new UnitsManager(this.m_joint.Units), conn1Report, this.m_NAStandard, this.m_DesignSystem, BoltPattern, dBoltLength, dCentroidDist, nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts, 0.0, !isMainBeamRotated);
                var otherBoltChecking = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(this.m_joint.Units), conn1Report, this.m_NAStandard, this.m_DesignSystem, BoltPattern, dThick, dBoltLength, true, 0.0);

                endPlateBoltChecking.BoltStandard = (string)Utils.getJointParameter(this.m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));

                endPlateBoltChecking.SecBeamWidth = ((IBeam)this.m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_B);
                endPlateBoltChecking.BoltHorizontalRightOffset[1] = dRightOffset;
                endPlateBoltChecking.BoltHorizontalLeftOffset[1] = dLeftOffset;

                otherBoltChecking.BoltCheckingOnAdditionalObject = true;
                otherBoltChecking.NumberOfIdenticalConnObjs = bEndPlate ? 1 : fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0 ? 2 : 1;

                otherBoltChecking.BoltVerticalTopOffset[0] = 0.0;
                otherBoltChecking.BoltVerticalTopOffset[1] = 0.0;
                otherBoltChecking.BoltHorizontalLeftOffset[0] = 0.0;
                otherBoltChecking.BoltHorizontalLeftOffset[1] = 0.0;
                otherBoltChecking.ThreadCondition = this.m_BoltThreadCondition;
                otherBoltChecking.BoltStandard = (string)Utils.getJointParameter(this.m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
                otherBoltChecking.BoltsOnBasePlate = true;

                status1 = (int)otherBoltChecking.VerifyConditions() == 0 ? eJointStatus.eJointStatus_Ok : eJointStatus.eJointStatus_Error;
                status2 = status1;
                status1 = status1 | ((int)endPlateBoltChecking.Check(this.m_dMb[nTorsorsIndex], this.m_dHb[nTorsorsIndex], this.m_dVb[nTorsorsIndex]) == 0 ? eJointStatus.eJointStatus_Ok : eJointStatus.eJointStatus_Error);
                status1 = status1 | ((int)otherBoltChecking.BoltBearingVerification(this.m_dVb[nTorsorsIndex], 0.0, this.m_dHb[nTorsorsIndex], this.m_dVb[nTorsorsIndex], this.m_dVb[nTorsorsIndex]) == 0 ? eJointStatus.eJointStatus_Ok : eJointStatus.eJointStatus_Error);
                status2 |= status1;
            }
            else
            {
                // On success the passing diameter is kept, and both fillerData and the joint
                // parameter are set to it.
                fillerData.dMemberBoltsDiameter = BoltPattern.BoltDiameter;
                this.m_joint.SetJointParam(fillerData.dMemberBoltsDiameter, "MemberBoltsDiameter");
            }
            // Capacity values from the final round are copied into the caller's report. Earlier
            // trial chapters stay only in conn1Report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(conn1Report.ConnectionCapacity);
            // A chapter is added to Report first so a slot exists, and that slot is then replaced
            // with the last scratch chapter.
            Report.AddChapter(Prompts.Instance["JCheck_BasePlConnection"]);
            Report.Chapter[Report.Chapter.Length - 1] = conn1Report.Chapter[conn1Report.Chapter.Length - 1];
            return status2;
        }

        /// <summary>
        /// Reads IntermedDistRows as edge distance, row spacings, edge distance, and splits the
        /// rows at their mean position: the first rows form the moment group and the last rows form
        /// the shear group. Example: four rows 100 apart sit at 0, 100, 200 and 300, with a mean of
        /// 150. The moment group is rows 0 and 100, with a centroid at 50. The shear group has its
        /// centroid 50 up from the last row. The lever arm is 300 - 50 - 50 = 200.
        /// </summary>
        private void computeBoltData4ColumnFlange_BeamSituation(RectangularBoltPattern BoltPattern, out double dfDistBtwWeightCenters, out int nNumberOfMomentCapableBolts, out int nNumberOfShearCapableBolts)
        {
            dfDistBtwWeightCenters = 0.0;
            nNumberOfMomentCapableBolts = 0;
            nNumberOfShearCapableBolts = 0;
            // Holds the spacings between rows. With 20 slots, the pattern can have at most 21
            // rows.
            var dDist = new double[20];
            // The first and last entries are edge distances and are left out of dDist and
            // totalDist. totalDist is therefore the distance from the first row to the last.
            var nLoopCounter = BoltPattern.IntermedDistRows.Length - 1;
            var totalDist = 0.0;
            int index;
            for (index = 1; index < BoltPattern.IntermedDistRows.Length - 1; ++index)
            {
                dDist[index - 1] = BoltPattern.IntermedDistRows[index];
                totalDist += BoltPattern.IntermedDistRows[index];
            }
            var averageDist = 0.0;
            var totalTempDist = 0.0;
            // Each term dDist[index] + totalTempDist is the position of row index+1 measured from
            // the first row. averageDist sums all row positions (the first row adds 0), and
            // dividing by nLoopCounter gives their mean.
            for (index = 0; index < nLoopCounter - 1; ++index)
            {
                averageDist += dDist[index] + totalTempDist;
                totalTempDist += dDist[index];
            }
            var upperTempDist = averageDist / nLoopCounter;
            var upperDist = 0.0;
            var lowerDist = 0.0;
            var isNumberOfBoltsLess = false;
            totalTempDist = 0.0;
            int nCounter;
            // Walks the rows until one reaches the mean. upperDist then holds the summed positions
            // of the rows before that one, and those rows form the moment group.
            for (nCounter = 0; nCounter < nLoopCounter - 1; ++nCounter)
            {
                lowerDist = upperDist;
                upperDist += dDist[nCounter] + totalTempDist;
                totalTempDist += dDist[nCounter];
                if (totalTempDist > upperTempDist || Utils.Equals(totalTempDist, upperTempDist))
                {
                    upperDist = lowerDist;
                    nNumberOfMomentCapableBolts = nCounter + 1;
                    // When the cumulative distance equals the mean position, the row sits exactly
                    // on the split, and one row is later taken from the shear group.
                    if (!Utils.Equals(totalTempDist, upperTempDist))
                        break;
                    isNumberOfBoltsLess = true;
                    break;
                }
            }
            // With a single row no pass runs and the count stays 0, so the division is skipped and
            // the lever arm comes out 0.
            if (nNumberOfMomentCapableBolts > 0)
                upperDist /= nNumberOfMomentCapableBolts;
            var lowerTempDist = 0.0;
            totalTempDist = 0.0;
            // The remaining rows go to the shear group, minus a row lying exactly on the mean.
            // Example: three rows at 0, 100 and 200 have a mean of 100. The middle row is dropped,
            // each group keeps one row, and the lever arm is 200.
            nNumberOfShearCapableBolts = nLoopCounter - nNumberOfMomentCapableBolts;
            if (isNumberOfBoltsLess)
                --nNumberOfShearCapableBolts;
            // Sums the positions of the shear rows measured up from the last row, which itself
            // adds 0. Dividing by their count gives that group's centroid.
            for (var nIndex = nLoopCounter - 2; nIndex >= nLoopCounter - nNumberOfShearCapableBolts; --nIndex)
            {
                lowerTempDist += dDist[nIndex] + totalTempDist;
                totalTempDist += dDist[nIndex];
            }
            lowerTempDist /= nNumberOfShearCapableBolts;
            dfDistBtwWeightCenters = totalDist - upperDist - lowerTempDist;
            // Row counts become bolt counts by doubling, counting two bolts per row. The four-row
            // example returns 4 and 4.
            nNumberOfMomentCapableBolts *= 2;
            nNumberOfShearCapableBolts *= 2;
        }

        /// <summary>
        /// Builds a two-column pattern with nNumberOfBoltsPBM1 rows from fillerData. When
        /// bIncreaseNumberOfRows is set, the row count is first raised by one and saved to the
        /// joint, so repeated calls grow the pattern by one row each time.
        /// </summary>
        private void getBoltPatternOnColumn_PlateConnection(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows, out double dLeftOffset, out double dRightOffset)
        {
            dLeftOffset = 0.0;
            dRightOffset = 0.0;
            if (bIncreaseNumberOfRows)
            {
                ++fillerData.nNumberOfBoltsPBM1;
                this.m_joint.SetJointParam(fillerData.nNumberOfBoltsPBM1, "NumberOfBoltsPBM1");
            }
            BoltPattern = new RectangularBoltPattern(this.m_DesignSystem, fillerData.nNumberOfBoltsPBM1, 2, fillerData.dMemberBoltsDiameter, 2);
            double height;
            // nHeightLayoutPWBM1 picks the plate height. Value 0 uses m_dGussetHeight, 1 uses
            // dHeightPWBM1, and 2 uses the gusset height plus both height offsets. Any other value
            // derives the height from the edge distances and spacing, so the last edge comes out
            // as dEdgeDistance4PBM1.
            if (fillerData.nHeightLayoutPWBM1 == 0)
            {
                height = this.m_dGussetHeight;
            }
            else if (fillerData.nHeightLayoutPWBM1 == 1)
            {
                height = fillerData.dHeightPWBM1;
            }
            else if (fillerData.nHeightLayoutPWBM1 == 2)
            {
                height = this.m_dGussetHeight + fillerData.dHeightOffset1PWBM1 + fillerData.dHeightOffset2PWBM1;
            }
            else
            {
                height = fillerData.dEdgeDistance3PBM1 + fillerData.dEdgeDistance4PBM1 + (fillerData.nNumberOfBoltsPBM1 - 1) * fillerData.dIntermediateDistancePBM1;
            }
            // Dc accumulates the distance from the plate edge to the last row, and the leftover
            // height becomes the last entry. Example: height 300, edge 40, offset 10 and three
            // rows 80 apart give entries 50, 80, 80 and 300 - 210 = 90. Layout 3 leaves out the
            // offset because its height was built without it.
            double Dc = 0.0;
            if (fillerData.nHeightLayoutPWBM1 != 3)
            {
                Dc += fillerData.dEdgeDistance3PBM1 + fillerData.dOffset2PBM1;
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3PBM1 + fillerData.dOffset2PBM1;
            }
            else
            {
                Dc += fillerData.dEdgeDistance3PBM1;
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3PBM1;
            }
            int index;
            for (index = 1; index < fillerData.nNumberOfBoltsPBM1; ++index)
            {
                Dc += fillerData.dIntermediateDistancePBM1;
                BoltPattern.IntermedDistRows[index] = fillerData.dIntermediateDistancePBM1;
            }
            BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsPBM1] = height - Dc;

            var isMainBeamRotated = false;
            double testDouble;
            Utils.isMainBeamRotated((IBeam)this.m_joint.InputObjects[0], (IBeam)this.m_joint.InputObjects[2], out isMainBeamRotated, true);
            // testDouble is the extent of InputObjects[0] across the bolt columns: its B profile
            // value, or its H value when it is rotated against InputObjects[2].
            if (!isMainBeamRotated)
                testDouble = ((IBeam)this.m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_B);
            else
                testDouble = ((IBeam)this.m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_H);

            double width;
            // The gauge comes from the gauge lines of InputObjects[0] when nBoltsOnGaugeLinePBM1
            // is 1, and from dGaugePBM1 otherwise.
            if (fillerData.nBoltsOnGaugeLinePBM1 == 1)
            {
                double dDist;
                Utils.GetGaugeLinesDist((IBeam)this.m_joint.InputObjects[0], out dDist, false);
                width = dDist;
            }
            else
            {
                width = fillerData.dGaugePBM1;
            }
            // The column entries are edge, gauge, edge, and in each layout they add up to the
            // width being laid out. dOffset1PBM1 shifts the gauge sideways. Example for layout 0:
            // extent 200, gauge 100 and offset 10 give 60, 100, 40.
            if (fillerData.nWidthLayoutPWBM1 == 0)
            {
                BoltPattern.IntermedDistCols[0] = (testDouble - width) / 2.0 + fillerData.dOffset1PBM1;
                BoltPattern.IntermedDistCols[1] = width;
                BoltPattern.IntermedDistCols[2] = (testDouble - width) / 2.0 - fillerData.dOffset1PBM1;
            }
            else if (fillerData.nWidthLayoutPWBM1 == 1)
            {
                // Layout 1 centres the gauge on the explicit plate width dWidthPWBM1 instead of
                // the profile extent.
                double dWidthOfBasePlate = fillerData.dWidthPWBM1;
                dLeftOffset = (dWidthOfBasePlate - testDouble) / 2.0;
                dRightOffset = dLeftOffset;
                BoltPattern.IntermedDistCols[0] = (dWidthOfBasePlate - width) / 2.0 + fillerData.dOffset1PBM1;
                BoltPattern.IntermedDistCols[1] = width;
                BoltPattern.IntermedDistCols[2] = (dWidthOfBasePlate - width) / 2.0 - fillerData.dOffset1PBM1;
            }
            else if (fillerData.nWidthLayoutPWBM1 == 2)
            {
                // Layout 2 narrows the width by both side offsets. When nBoltLayoutPBM1 is 1, the
                // gauge is centred on the narrowed plate. Otherwise it stays centred on the
                // profile, the edge entries lose the side offsets, and dOffset1PBM1 is applied
                // with the opposite sign. Both branches sum to the narrowed width.
                var dWidth = testDouble - fillerData.dWidthOffset1PWBM1 - fillerData.dWidthOffset2PWBM1;
                dLeftOffset = -fillerData.dWidthOffset1PWBM1;
                dRightOffset = -fillerData.dWidthOffset2PWBM1;
                if (fillerData.nBoltLayoutPBM1 == 1)
                {
                    BoltPattern.IntermedDistCols[0] = (dWidth - width) / 2.0 + fillerData.dOffset1PBM1;
                    BoltPattern.IntermedDistCols[1] = width;
                    BoltPattern.IntermedDistCols[2] = (dWidth - width) / 2.0 - fillerData.dOffset1PBM1;
                }
                else
                {
                    BoltPattern.IntermedDistCols[0] = (testDouble - width) / 2.0 - fillerData.dWidthOffset1PWBM1 - fillerData.dOffset1PBM1;
                    BoltPattern.IntermedDistCols[1] = width;
                    BoltPattern.IntermedDistCols[2] = (testDouble - width) / 2.0 - fillerData.dWidthOffset2PWBM1 + fillerData.dOffset1PBM1;
                }
            }
            else
            {
                // The remaining layouts take both edge distances directly, so the laid-out width
                // is the gauge plus the two edges.
                double dWidth = width + fillerData.dEdgeDistance1PBM1 + fillerData.dEdgeDistance2PBM1;
                dLeftOffset = fillerData.dEdgeDistance1PBM1 - (testDouble - width) / 2.0;
                dRightOffset = fillerData.dEdgeDistance2PBM1 - (testDouble - width) / 2.0;
                BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDistance1PBM1;
                BoltPattern.IntermedDistCols[1] = width;
                BoltPattern.IntermedDistCols[2] = fillerData.dEdgeDistance2PBM1;
            }
            // A round hole measures the bolt diameter plus the C401_HoleTolerance default in both
            // directions.
            var testDouble2 = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            for (int index2 = 0; index2 < 2; ++index2)
            {
                // Two hole entries are set, and nSlottedPartsMainC_M1 selects which are slotted.
                // Value 1 slots entry 1, 2 slots entry 0, 3 slots both, and any other value slots
                // neither.
                if (index2 == 0 && (fillerData.nSlottedPartsMainC_M1 == 2 || fillerData.nSlottedPartsMainC_M1 == 3) || index2 == 1 && (fillerData.nSlottedPartsMainC_M1 == 1 || fillerData.nSlottedPartsMainC_M1 == 3))
                {
                    // Direction 0 runs the slot horizontally: the slot length and offset go into
                    // the horizontal fields, and the vertical direction keeps the round size. Any
                    // other direction swaps the two.
                    if (fillerData.nSlotDirectionMainC_M1 == 0)
                    {
                        BoltPattern.Hole.HorizLength[index2] = fillerData.dSlotLengthMainC_M1;
                        BoltPattern.Hole.VertLength[index2] = fillerData.dMemberBoltsDiameter + testDouble2;
                        BoltPattern.Hole.HorizOffset[index2] = fillerData.dSlotOffsetMainC_M1;
                        BoltPattern.Hole.VertOffset[index2] = 0.0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[index2] = fillerData.dMemberBoltsDiameter + testDouble2;
                        BoltPattern.Hole.VertLength[index2] = fillerData.dSlotLengthMainC_M1;
                        BoltPattern.Hole.HorizOffset[index2] = 0.0;
                        BoltPattern.Hole.VertOffset[index2] = fillerData.dSlotOffsetMainC_M1;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[index2] = fillerData.dMemberBoltsDiameter + testDouble2;
                    BoltPattern.Hole.VertLength[index2] = fillerData.dMemberBoltsDiameter + testDouble2;
                    BoltPattern.Hole.HorizOffset[index2] = 0.0;
                    BoltPattern.Hole.VertOffset[index2] = 0.0;
                }
            }
            dLeftOffset = 0.0;
            dRightOffset = 0.0;
        }
    }
}
