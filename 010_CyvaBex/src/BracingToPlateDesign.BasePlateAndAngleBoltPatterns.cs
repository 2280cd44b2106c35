/*
 * Builds rectangular bolt patterns for a bracing joint from the values held in a JointFillerData:
 * a two-column pattern on the base plate for a plate connection, a general pattern on the gusset,
 * and single-column patterns for angle connections on the column and on the base plate. Each
 * method can first add one bolt row and write that count back to the joint with SetJointParam, so
 * the ref filler data and the stored joint parameter keep the same value. Each then fills
 * IntermedDistRows and IntermedDistCols as chains of distances, with the first entry from an edge
 * and the last one closing the chain. Each method except getBoltPattern also sets hole sizes for
 * indices 0 and 1, using bolt diameter plus the "C401_HoleTolerance" default and swapping in a
 * slot length where the slot settings select that index.
 */
using System;
using System.Windows.Forms;

namespace CyvaBex
{
    public partial class BracingToPlateDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, AstSTEELAUTOMATIONLib.INodeStressAppAutoConnection
    {
        #region Generate Bolts on Gausset with Base Plate
        /// <summary>
        /// Row distances follow the gusset height layout code (nHeightLayoutPWBM2) and column
        /// distances follow the width layout code (nWidthLayoutPWBM2). dLeftOffset and dRightOffset
        /// report how far the plate width reaches past the main member width on each side; they are
        /// positive when it is wider and negative when it is narrower, and they stay 0 for width
        /// layout 0.
        /// </summary>
        private void getBoltPatternOnBasePlate_PlateConnection(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows, out double dLeftOffset, out double dRightOffset)
        {
            dLeftOffset = 0;
            dRightOffset = 0;

            // The row count is raised on the ref filler data and also saved as the
            // "NumberOfBoltsPBM2" joint parameter, so the caller and the joint both see the new
            // count before the pattern is built from it.
            if (bIncreaseNumberOfRows)
            {
                fillerData.nNumberOfBoltsPBM2 = fillerData.nNumberOfBoltsPBM2 + 1;
                m_joint.SetJointParam(fillerData.nNumberOfBoltsPBM2, "NumberOfBoltsPBM2");
            }

            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nNumberOfBoltsPBM2, 2, fillerData.dMemberBoltsDiameter, 2);


            //calculate gauge line vertical distance of bolt and gausset
            double dVerticalFromGaussetToFirstBolt = 0;
            // This value is the full vertical length that the row distances must add up to. Layout
            // 0 uses the gusset width, 1 the entered height, and 2 the gusset width minus both
            // height offsets. Any other code uses the bolt group length, e.g. edges 30 and 30 with
            // 3 bolts at 70 give 30 + 30 + 2*70 = 200.
            if (fillerData.nHeightLayoutPWBM2 == 0)
                dVerticalFromGaussetToFirstBolt = m_dGussetWidth;
            else if (fillerData.nHeightLayoutPWBM2 == 1)
                dVerticalFromGaussetToFirstBolt = fillerData.dHeightPWBM2;
            else if (fillerData.nHeightLayoutPWBM2 == 2)
                dVerticalFromGaussetToFirstBolt = m_dGussetWidth - fillerData.dHeightOffset1PWBM2 - fillerData.dHeightOffset2PWBM2;
            else
                dVerticalFromGaussetToFirstBolt = fillerData.dEdgeDistance3PBM2 + fillerData.dEdgeDistance4PBM2 + (fillerData.nNumberOfBoltsPBM2 - 1) * fillerData.dIntermediateDistancePBM2;

            //calculate bolt pattern base on the ertical distance for all layout styles
            double dCurVerticalDistance = 0;
            // The first row distance depends on the same layout code. Layout 0 adds dOffset2PBM2
            // to the edge distance, layout 3 uses the edge distance alone, and layouts 1 and 2
            // also subtract the first height offset.
            if (fillerData.nHeightLayoutPWBM2 == 0)
            {
                dCurVerticalDistance = dCurVerticalDistance + fillerData.dEdgeDistance3PBM2 + fillerData.dOffset2PBM2;
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3PBM2 + fillerData.dOffset2PBM2;
            }
            else if (fillerData.nHeightLayoutPWBM2 == 3)
            {
                dCurVerticalDistance = dCurVerticalDistance + fillerData.dEdgeDistance3PBM2;
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3PBM2;
            }
            else
            {
                dCurVerticalDistance = dCurVerticalDistance + fillerData.dEdgeDistance3PBM2 + fillerData.dOffset2PBM2 - fillerData.dHeightOffset1PWBM2;
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3PBM2 + fillerData.dOffset2PBM2 - fillerData.dHeightOffset1PWBM2;
            }

            // Each further row adds one spacing to both the pattern and the running total, which
            // is used below to close the chain.
            for (int j = 1; j < fillerData.nNumberOfBoltsPBM2; j++)
            {
                dCurVerticalDistance = dCurVerticalDistance + fillerData.dIntermediateDistancePBM2;
                BoltPattern.IntermedDistRows[j] = fillerData.dIntermediateDistancePBM2;
            }
            // The last entry is whatever is left of the total length, so all row entries add up to
            // it. With layout 3 and the numbers above, 30 + 70 + 70 = 170, so the closing distance
            // is 200 - 170 = 30, which equals edge distance 4.
            BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsPBM2] = dVerticalFromGaussetToFirstBolt - dCurVerticalDistance;

            //calculate gauge Line horizontal distance of bolt and main member
            bool bRotateCompletely = false;
            double dMemberDiamater = 0;
            // The rotation result selects which profile dimension of InputObjects[0] spans the
            // bolt columns: PROF_H when it is not fully rotated and PROF_B when it is.
            Utils.isMainBeamRotated((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2], out bRotateCompletely, true);
            if (!bRotateCompletely)
                dMemberDiamater = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROF_H);
            else
                dMemberDiamater = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROF_B);

            double dGaugeDimensionOnMember = 0;
            double dGaugeLineDimensionOnMember;
            // The gauge between the two bolt columns comes from Utils.GetGaugeLinesDist on the
            // main member when nBoltsOnGaugeLinePBM2 is 1, and from the entered dGaugePBM2
            // otherwise.
            if (fillerData.nBoltsOnGaugeLinePBM2 == 1)
                Utils.GetGaugeLinesDist((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], out dGaugeLineDimensionOnMember, false);
            else
                dGaugeLineDimensionOnMember = fillerData.dGaugePBM2;

            //calculate bolt pattern
            if (fillerData.nWidthLayoutPWBM2 == 0)//MemberGaugeReference
            {
                // The gauge is centred on the member width, and dOffset1PBM2 shifts both columns
                // sideways by adding to the first gap and subtracting from the last, so the total
                // stays equal to the member width. For example, width 200, gauge 100 and offset 10
                // give 60, 100, 40.
                dGaugeDimensionOnMember = dMemberDiamater;

                BoltPattern.IntermedDistCols[0] = (dGaugeDimensionOnMember - dGaugeLineDimensionOnMember) / 2 + fillerData.dOffset1PBM2;
                BoltPattern.IntermedDistCols[1] = dGaugeLineDimensionOnMember;
                BoltPattern.IntermedDistCols[2] = (dGaugeDimensionOnMember - dGaugeLineDimensionOnMember) / 2 - fillerData.dOffset1PBM2;
            }
            else if (fillerData.nWidthLayoutPWBM2 == 1)//GussetWidth
            {
                // The plate width is the entered dWidthPWBM2, and the overhang is split evenly
                // between the two sides. A 260 plate on a 200 member gives offsets of 30 each.
                dGaugeDimensionOnMember = fillerData.dWidthPWBM2;

                dLeftOffset = (dGaugeDimensionOnMember - dMemberDiamater) / 2;
                dRightOffset = dLeftOffset;

                BoltPattern.IntermedDistCols[0] = (dGaugeDimensionOnMember - dGaugeLineDimensionOnMember) / 2 + fillerData.dOffset1PBM2;
                BoltPattern.IntermedDistCols[1] = dGaugeLineDimensionOnMember;
                BoltPattern.IntermedDistCols[2] = (dGaugeDimensionOnMember - dGaugeLineDimensionOnMember) / 2 - fillerData.dOffset1PBM2;
            }
            else if (fillerData.nWidthLayoutPWBM2 == 2)//MemberGaugeReference & Design Width
            {
                // Both width offsets are cut from the member width, so the side offsets come out
                // negative by those amounts.
                dGaugeDimensionOnMember = dMemberDiamater - fillerData.dWidthOffset1PWBM2 - fillerData.dWidthOffset2PWBM2;

                dLeftOffset = -fillerData.dWidthOffset1PWBM2;
                dRightOffset = -fillerData.dWidthOffset2PWBM2;

                // Bolt layout 1 centres the gauge on the reduced width. Any other value keeps the
                // gauge centred on the full member width and takes each width offset from its own
                // side, with dOffset1PBM2 applied in the opposite sense. In both cases the three
                // entries add up to the reduced width.
                if (fillerData.nBoltLayoutPBM2 == 1)
                {
                    BoltPattern.IntermedDistCols[0] = (dGaugeDimensionOnMember - dGaugeLineDimensionOnMember) / 2 + fillerData.dOffset1PBM2;
                    BoltPattern.IntermedDistCols[1] = dGaugeLineDimensionOnMember;
                    BoltPattern.IntermedDistCols[2] = (dGaugeDimensionOnMember - dGaugeLineDimensionOnMember) / 2 - fillerData.dOffset1PBM2;
                }
                else
                {
                    BoltPattern.IntermedDistCols[0] = (dMemberDiamater - dGaugeLineDimensionOnMember) / 2 - fillerData.dWidthOffset1PWBM2 - fillerData.dOffset1PBM2;
                    BoltPattern.IntermedDistCols[1] = dGaugeLineDimensionOnMember;
                    BoltPattern.IntermedDistCols[2] = (dMemberDiamater - dGaugeLineDimensionOnMember) / 2 - fillerData.dWidthOffset2PWBM2 + fillerData.dOffset1PBM2;
                }
            }
            else//EdgeDistances
            {
                // The plate width is built outward from the gauge by the two edge distances. Each
                // side offset is that edge distance minus the member's half-margin outside the
                // gauge, e.g. gauge 100, edges 40 and 40, member 200 give width 180 and offsets of
                // -10 each.
                dGaugeDimensionOnMember = dGaugeLineDimensionOnMember + fillerData.dEdgeDistance1PBM2 + fillerData.dEdgeDistance2PBM2;

                dLeftOffset = fillerData.dEdgeDistance1PBM2 - (dMemberDiamater - dGaugeLineDimensionOnMember) / 2;
                dRightOffset = fillerData.dEdgeDistance2PBM2 - (dMemberDiamater - dGaugeLineDimensionOnMember) / 2;
                
                BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDistance1PBM2;
                BoltPattern.IntermedDistCols[1] = dGaugeLineDimensionOnMember;
                BoltPattern.IntermedDistCols[2] = fillerData.dEdgeDistance2PBM2;
            }

            // This tolerance is added to the bolt diameter for each round hole dimension and for
            // the short side of a slot.
            double dHoleGap = Utils.getDefaultDBL("C401_HoleTolerance");

           
            // Hole index 0 is slotted when nSlottedPartsMainC_M2 is 2 or 3, and index 1 when it is
            // 1 or 3, so code 3 slots both. Any other code leaves both holes round.
            for (int n = 0; n < 2; n++)
            {
                if ((n == 0 && (fillerData.nSlottedPartsMainC_M2 == 2 || fillerData.nSlottedPartsMainC_M2 == 3)) ||
                    (n == 1 && (fillerData.nSlottedPartsMainC_M2 == 1 || fillerData.nSlottedPartsMainC_M2 == 3)))
                {
                    // Direction 0 puts the slot length and its offset on the horizontal axis. Any
                    // other value puts them on the vertical axis, and the cross dimension is
                    // always diameter plus tolerance.
                    if (fillerData.nSlotDirectionMainC_M2 == 0) //Long axis Horizontally
                    {
                        BoltPattern.Hole.HorizLength[n] = fillerData.dSlotLengthMainC_M2;
                        BoltPattern.Hole.VertLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                        BoltPattern.Hole.HorizOffset[n] = fillerData.dSlotOffsetMainC_M2;
                        BoltPattern.Hole.VertOffset[n] = 0;
                    }
                    else//Long axis Vertically
                    {
                        BoltPattern.Hole.HorizLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                        BoltPattern.Hole.VertLength[n] = fillerData.dSlotLengthMainC_M2;
                        BoltPattern.Hole.HorizOffset[n] = 0;
                        BoltPattern.Hole.VertOffset[n] = fillerData.dSlotOffsetMainC_M2;
                    }
                }
                else
                {
                    // Round hole: diameter plus tolerance in both directions, with no offset.
                    BoltPattern.Hole.HorizLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                    BoltPattern.Hole.VertLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                    BoltPattern.Hole.HorizOffset[n] = 0;
                    BoltPattern.Hole.VertOffset[n] = 0;
                }
            }
        }

        /// <summary>
        /// Builds a pattern with nNumberOfBoltsAlong rows and nNumberOfBoltsOblong columns. Row
        /// distances come straight from the filler edge and spacing values, and column distances
        /// come from a gauge value and the profile width of InputObjects[2]. All holes are round
        /// and none are slotted.
        /// </summary>
        private void getBoltPattern(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows)
        {

            AstSTEELAUTOMATIONLib.IBeam MainBeam = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]; // column beam
            AstSTEELAUTOMATIONLib.IBeam BranchBeam = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]; // sub beam

            // Same row increase as the other methods, here saved as the "NumberOfBoltsAlong" joint
            // parameter.
            if (bIncreaseNumberOfRows)
            {
                fillerData.nNumberOfBoltsAlong = fillerData.nNumberOfBoltsAlong + 1;
                m_joint.SetJointParam(fillerData.nNumberOfBoltsAlong, "NumberOfBoltsAlong");
            }

            // If either count is zero, an empty 0 by 0 pattern is returned at once, and no
            // distances or hole sizes are set on it.
            if (fillerData.nNumberOfBoltsAlong != 0 && fillerData.nNumberOfBoltsOblong != 0)
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nNumberOfBoltsAlong, fillerData.nNumberOfBoltsOblong, fillerData.dBoltDiameter, 2);
            else
            {
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, fillerData.dBoltDiameter, 2);
                return;
            }

            //calculate bolt pattern
            BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance1;
            for (int i = 1; i < fillerData.nNumberOfBoltsAlong; i++)
                BoltPattern.IntermedDistRows[i] = fillerData.dIntermediateDistance1;
            // Unlike the columns, the closing row distance is taken directly from
            // dEdgeDistanceGusset rather than derived, so the row chain has no fixed total length.
            BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsAlong] = fillerData.dEdgeDistanceGusset;

            //calculate gauge line

            //check main beam which direction of style is rotate or rotated completely       
            bool bIsMainBeamRotated;
            // Here the branch beam is passed first, and the result picks PROF_H of the branch beam
            // when rotated and PROF_B otherwise. That value is the width the column chain must
            // fill.
            Utils.isMainBeamRotated(BranchBeam, MainBeam, out bIsMainBeamRotated, true);
            double dMainBeamWidth = 0;
            if (bIsMainBeamRotated)
                dMainBeamWidth = BranchBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROF_H);
            else
                dMainBeamWidth = BranchBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROF_B);

            // By default the first column gap is dEdgeDistance2. It is replaced by a DSTV gauge
            // only when bolts sit on the gauge line and the branch beam type is "W".
            double dGaugeLineDimensionOnMemberNearToColumn = fillerData.dEdgeDistance2;

            string sType = Utils.getBeamType(BranchBeam);
            if (fillerData.nBoltsOnGaugeLine == 1)
            {
                if (sType == "W")
                {
                    AstSTEELAUTOMATIONLib.IProfTypeDSTVValues DSTVValues = BranchBeam.getProfType().getDSTVValues();
                    //check web beam is cut or not
                    if (bIsMainBeamRotated)
                    {
                        // For a rotated "W" profile, W3 is used unless it equals zero, in which
                        // case W1 is used instead. An unrotated profile always uses W1.
                        dGaugeLineDimensionOnMemberNearToColumn = DSTVValues.W3;

                        //check value of W3 is 0 or not
                        if (Utils.Equals(DSTVValues.W3, 0d))
                            dGaugeLineDimensionOnMemberNearToColumn = DSTVValues.W1;
                    }
                    else
                        dGaugeLineDimensionOnMemberNearToColumn = DSTVValues.W1;
                }
            }
            BoltPattern.IntermedDistCols[0] = dGaugeLineDimensionOnMemberNearToColumn;
            for (int i = 1; i < fillerData.nNumberOfBoltsOblong; i++)
                BoltPattern.IntermedDistCols[i] = fillerData.dIntermediateDistance2;
            // The last column gap is whatever width is left, so the column entries add up to the
            // width. For example, width 200, first gap 50 and 2 columns at 100 give 200 - 50 - 100
            // = 50.
            BoltPattern.IntermedDistCols[fillerData.nNumberOfBoltsOblong] = dMainBeamWidth - dGaugeLineDimensionOnMemberNearToColumn - (fillerData.nNumberOfBoltsOblong - 1) * fillerData.dIntermediateDistance2;

            //calculate gap

            double dHoleGap = Utils.getDefaultDBL("C401_HoleTolerance");
            // Both hole indices are plain round holes of diameter plus tolerance; this method has
            // no slot settings.
            for (int n = 0; n < 2; n++)
            {
                BoltPattern.Hole.HorizLength[n] = fillerData.dBoltDiameter + dHoleGap;
                BoltPattern.Hole.VertLength[n] = fillerData.dBoltDiameter + dHoleGap;
                BoltPattern.Hole.HorizOffset[n] = 0;
                BoltPattern.Hole.VertOffset[n] = 0;
            }
        }

        #endregion

        #region Generate Bolts on Column with Angle Connection
        /// <summary>
        /// Builds a single-column pattern for the angle on the column side using the M1 filler
        /// values. The row layout depends on the stagger code, and the two column gaps come from
        /// the angle leg length. dAngleThickness returns the angle's PROF_TF. dLeftOffset and
        /// dRightOffset are always returned as 0.
        /// </summary>
        private void getBoltPatternOnColumn_AngleConnection(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows, out double dLeftOffset, out double dRightOffset, out double dAngleThickness)
        {
            dLeftOffset = 0;
            dRightOffset = 0;
            dAngleThickness = 0;

            // The row increase is saved as the "NumberOfBoltsC_BB_BW_WB_M1" joint parameter.
            if (bIncreaseNumberOfRows)
            {
                fillerData.nNumberOfBoltsC_BB_BW_WB_M1 = fillerData.nNumberOfBoltsC_BB_BW_WB_M1 + 1;
                m_joint.SetJointParam(fillerData.nNumberOfBoltsC_BB_BW_WB_M1, "NumberOfBoltsC_BB_BW_WB_M1");
            }

            // Stagger code 3 builds the pattern with one row fewer than the entered count. This
            // matches the last branch below, which writes only up to index count - 1.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, (fillerData.nBoltStaggerC_BB_BW_WB_M1 == 3) ? fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1 : fillerData.nNumberOfBoltsC_BB_BW_WB_M1 , 1, fillerData.dMemberBoltsDiameter, 2);

            // Stagger codes 0, 2 and 4 use a plain chain: first edge distance 2, then the
            // spacings, then edge distance 1.
            if (fillerData.nBoltStaggerC_BB_BW_WB_M1 == 0 || fillerData.nBoltStaggerC_BB_BW_WB_M1 == 2 || fillerData.nBoltStaggerC_BB_BW_WB_M1 == 4)
            {
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance2C_BB_BW_WB_M1;
                for (int j = 1; j < fillerData.nNumberOfBoltsC_BB_BW_WB_M1; j++)
                    BoltPattern.IntermedDistRows[j] = fillerData.dSpacingC_BB_BW_WB_M1;
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M1] = fillerData.dEdgeDistance1C_BB_BW_WB_M1;
            }
            else if (fillerData.nBoltStaggerC_BB_BW_WB_M1 == 1)
            {
                // Stagger 1 moves the whole row group by half a spacing toward the start, taking
                // it off the first edge and adding it to the last, so the total length is
                // unchanged. With edges 40 and 40 and spacing 60, the edges become 10 and 70.
                double dEdgeDistance2Revised = fillerData.dEdgeDistance2C_BB_BW_WB_M1 - fillerData.dSpacingC_BB_BW_WB_M1 / 2;
                double dEdgeDistance1Revised = fillerData.dEdgeDistance1C_BB_BW_WB_M1 + fillerData.dSpacingC_BB_BW_WB_M1 / 2;

                BoltPattern.IntermedDistRows[0] = dEdgeDistance2Revised;
                for (int j = 1; j < fillerData.nNumberOfBoltsC_BB_BW_WB_M1; j++)
                    BoltPattern.IntermedDistRows[j] = fillerData.dSpacingC_BB_BW_WB_M1;
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M1] = dEdgeDistance1Revised;
            }
            else
            {
                // In the remaining case, both edges grow by half a spacing and one spacing is
                // dropped, which keeps the same total. For example, 3 bolts with edges 40 and
                // spacing 60 give 70, 60, 70 = 200, the same as the plain 40 + 60 + 60 + 40.
                double dEdgeDistance2Revised = fillerData.dEdgeDistance2C_BB_BW_WB_M1 + fillerData.dSpacingC_BB_BW_WB_M1 / 2;
                double dEdgeDistance1Revised = fillerData.dEdgeDistance1C_BB_BW_WB_M1 + fillerData.dSpacingC_BB_BW_WB_M1 / 2;

                BoltPattern.IntermedDistRows[0] = dEdgeDistance2Revised;
                for (int j = 1; j < fillerData.nNumberOfBoltsC_BB_BW_WB_M1-1; j++)
                    BoltPattern.IntermedDistRows[j] = fillerData.dSpacingC_BB_BW_WB_M1;
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1] = dEdgeDistance1Revised;
            }

            // The angle profile is created from the entered section type and size. Its PROF_TF is
            // returned as the angle thickness, and PROF_A or PROF_B is taken as the long leg
            // depending on nLongLegSideC_BB_BW_WB_M1.
            DSCPROFILESACCESSCOMLib.ProfType ProfType = new DSCPROFILESACCESSCOMLib.ProfType();
            ProfType.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);

            dAngleThickness = ProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROF_TF);
            double dLongLegDimensionOfAngle;
            if (fillerData.nLongLegSideC_BB_BW_WB_M1 == 1) //first leg
                dLongLegDimensionOfAngle = ProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROF_A);
            else
                dLongLegDimensionOfAngle = ProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROF_B);

            // Back mark 0 places the column at the entered back mark, and the second gap is the
            // rest of the long leg, so both gaps add up to the leg length.
            if (fillerData.nSetOutAtMainC_BB_BW_WB_M1 == 0) //BackMark
            {
                BoltPattern.IntermedDistCols[0] = fillerData.dBackMark1C_BB_BW_WB_M1;
                BoltPattern.IntermedDistCols[1] = dLongLegDimensionOfAngle - fillerData.dBackMark1C_BB_BW_WB_M1;
            }
            else //ToeMark
            {
                // Toe mark places the column halfway across the space left after the gusset
                // thickness and clip clearance are taken from the back mark value. For example,
                // 100 - 10 - 10 gives 40, and on a 100 leg the second gap is 60.
                BoltPattern.IntermedDistCols[0] = (fillerData.dBackMark1C_BB_BW_WB_M1  - fillerData.dGussetThickness - fillerData.dClipClearanceToGussetC_BB_BW_WB_M1) / 2;
                BoltPattern.IntermedDistCols[1] = dLongLegDimensionOfAngle - BoltPattern.IntermedDistCols[0];
            }

            // The hole and slot rules are the same as in the plate connection method, but they
            // read the M1 slot settings.
            double dHoleGap = Utils.getDefaultDBL("C401_HoleTolerance");

            for (int n = 0; n < 2; n++)
            {
                if ((n == 0 && (fillerData.nSlottedPartsMainC_M1 == 2 || fillerData.nSlottedPartsMainC_M1 == 3)) ||
                    (n == 1 && (fillerData.nSlottedPartsMainC_M1 == 1 || fillerData.nSlottedPartsMainC_M1 == 3)))
                {
                    if (fillerData.nSlotDirectionMainC_M1 == 0) //Long axis Horizontally
                    {
                        BoltPattern.Hole.HorizLength[n] = fillerData.dSlotLengthMainC_M1;
                        BoltPattern.Hole.VertLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                        BoltPattern.Hole.HorizOffset[n] = fillerData.dSlotOffsetMainC_M1;
                        BoltPattern.Hole.VertOffset[n] = 0;
                    }
                    else//Long axis Vertically
                    {
                        BoltPattern.Hole.HorizLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                        BoltPattern.Hole.VertLength[n] = fillerData.dSlotLengthMainC_M1;
                        BoltPattern.Hole.HorizOffset[n] = 0;
                        BoltPattern.Hole.VertOffset[n] = fillerData.dSlotOffsetMainC_M1;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                    BoltPattern.Hole.VertLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                    BoltPattern.Hole.HorizOffset[n] = 0;
                    BoltPattern.Hole.VertOffset[n] = 0;
                }
            }

        }
        #endregion

        #region Generate Bolts on Gausset with Angle Connection
        /// <summary>
        /// Mirrors the column angle method using the M2 filler values. The toe mark case subtracts
        /// the clip clearance to the main member instead of the clearance to the gusset. The slot
        /// settings are the same M2 fields used by the plate connection method, and the side
        /// offsets are always returned as 0.
        /// </summary>
        private void getBoltPatternOnBasePlate_AngleConnection(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows, out double dLeftOffset, out double dRightOffset, out double dAngleThickness)
        {
            dLeftOffset = 0;
            dRightOffset = 0;
            dAngleThickness = 0;

            if (bIncreaseNumberOfRows)
            {
                // The row increase is saved as the "NumberOfBoltsC_BB_BW_WB_M2" joint parameter.
                fillerData.nNumberOfBoltsC_BB_BW_WB_M2 = fillerData.nNumberOfBoltsC_BB_BW_WB_M2 + 1;
                m_joint.SetJointParam(fillerData.nNumberOfBoltsC_BB_BW_WB_M2, "NumberOfBoltsC_BB_BW_WB_M2");
            }

            // As on the column side, stagger code 3 builds one row fewer than the entered count.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, (fillerData.nBoltStaggerC_BB_BW_WB_M2 == 3) ? fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1 : fillerData.nNumberOfBoltsC_BB_BW_WB_M2, 1, fillerData.dMemberBoltsDiameter, 2);

            if (fillerData.nBoltStaggerC_BB_BW_WB_M2 == 0 || fillerData.nBoltStaggerC_BB_BW_WB_M2 == 2 || fillerData.nBoltStaggerC_BB_BW_WB_M2 == 4)
            {
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance2C_BB_BW_WB_M2;
                for (int j = 1; j < fillerData.nNumberOfBoltsC_BB_BW_WB_M2; j++)
                    BoltPattern.IntermedDistRows[j] = fillerData.dSpacingC_BB_BW_WB_M2;
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M2] = fillerData.dEdgeDistance1C_BB_BW_WB_M2;
            }
            else if (fillerData.nBoltStaggerC_BB_BW_WB_M2 == 1)
            {
                // Stagger 1 moves the group by half a spacing toward the start and keeps the total
                // length, the same as the column side.
                double dEdgeDistance2Revised = fillerData.dEdgeDistance2C_BB_BW_WB_M2 - fillerData.dSpacingC_BB_BW_WB_M2 / 2;
                double dEdgeDistance1Revised = fillerData.dEdgeDistance1C_BB_BW_WB_M2 + fillerData.dSpacingC_BB_BW_WB_M2 / 2;

                BoltPattern.IntermedDistRows[0] = dEdgeDistance2Revised;
                for (int j = 1; j < fillerData.nNumberOfBoltsC_BB_BW_WB_M2; j++)
                    BoltPattern.IntermedDistRows[j] = fillerData.dSpacingC_BB_BW_WB_M2;
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M2] = dEdgeDistance1Revised;
            }
            else
            {
                // Both edges grow by half a spacing and one spacing is dropped, so the total
                // matches the plain chain.
                double dEdgeDistance2Revised = fillerData.dEdgeDistance2C_BB_BW_WB_M2 + fillerData.dSpacingC_BB_BW_WB_M2 / 2;
                double dEdgeDistance1Revised = fillerData.dEdgeDistance1C_BB_BW_WB_M2 + fillerData.dSpacingC_BB_BW_WB_M2 / 2;

                BoltPattern.IntermedDistRows[0] = dEdgeDistance2Revised;
                for (int j = 1; j < fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1; j++)
                    BoltPattern.IntermedDistRows[j] = fillerData.dSpacingC_BB_BW_WB_M2;
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1] = dEdgeDistance1Revised;
            }

            DSCPROFILESACCESSCOMLib.ProfType ProfType = new DSCPROFILESACCESSCOMLib.ProfType();
            ProfType.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M2, fillerData.sSectionSizeC_BB_BW_WB_M2);

            dAngleThickness = ProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROF_TF);
            double dLongLegDimensionOfAngle;
            if (fillerData.nLongLegSideC_BB_BW_WB_M2 == 1) //first leg
                dLongLegDimensionOfAngle = ProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROF_A);
            else
                dLongLegDimensionOfAngle = ProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.PROF_B);

            if (fillerData.nSetOutAtMainC_BB_BW_WB_M2 == 0) //BackMark
            {
                BoltPattern.IntermedDistCols[0] = fillerData.dBackMark1C_BB_BW_WB_M2;
                BoltPattern.IntermedDistCols[1] = dLongLegDimensionOfAngle - fillerData.dBackMark1C_BB_BW_WB_M2;
            }
            else //ToeMark
            {
                // The toe mark value is halved after the gusset thickness and the clearance to the
                // main member are removed from the back mark.
                BoltPattern.IntermedDistCols[0] = (fillerData.dBackMark1C_BB_BW_WB_M2 - fillerData.dGussetThickness - fillerData.dClipClearanceToMainC_BB_BW_WB_M2) / 2;
                BoltPattern.IntermedDistCols[1] = dLongLegDimensionOfAngle - BoltPattern.IntermedDistCols[0];
            }

            double dHoleGap = Utils.getDefaultDBL("C401_HoleTolerance");

            for (int n = 0; n < 2; n++)
            {
                // Slot selection follows nSlottedPartsMainC_M2: index 0 is slotted for codes 2 and
                // 3, and index 1 for codes 1 and 3.
                if ((n == 0 && (fillerData.nSlottedPartsMainC_M2 == 2 || fillerData.nSlottedPartsMainC_M2 == 3)) ||
                    (n == 1 && (fillerData.nSlottedPartsMainC_M2 == 1 || fillerData.nSlottedPartsMainC_M2 == 3)))
                {
                    if (fillerData.nSlotDirectionMainC_M2 == 0) //Long axis Horizontally
                    {
                        BoltPattern.Hole.HorizLength[n] = fillerData.dSlotLengthMainC_M2;
                        BoltPattern.Hole.VertLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                        BoltPattern.Hole.HorizOffset[n] = fillerData.dSlotOffsetMainC_M2;
                        BoltPattern.Hole.VertOffset[n] = 0;
                    }
                    else//Long axis Vertically
                    {
                        BoltPattern.Hole.HorizLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                        BoltPattern.Hole.VertLength[n] = fillerData.dSlotLengthMainC_M2;
                        BoltPattern.Hole.HorizOffset[n] = 0;
                        BoltPattern.Hole.VertOffset[n] = fillerData.dSlotOffsetMainC_M2;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                    BoltPattern.Hole.VertLength[n] = fillerData.dMemberBoltsDiameter + dHoleGap;
                    BoltPattern.Hole.HorizOffset[n] = 0;
                    BoltPattern.Hole.VertOffset[n] = 0;
                }
            }

        }
        #endregion
    }
}
