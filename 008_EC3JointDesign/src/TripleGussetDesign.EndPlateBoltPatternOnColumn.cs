/*
 * Lays out the bolt pattern that joins a gusset end plate to the column, and derives the normal
 * force, shear and moment that the connected beams' forces put on that bolt group. Rows are spaced
 * along the gusset height and two bolt columns across the beam section, each following the layout
 * option chosen in the filler data. Holes are then set as standard or slotted for each of the two
 * hole entries. The finished row spacing fixes a lever-arm point, and that point and the beams'
 * mid points are projected onto one line through the cut origin. Their distances and direction
 * signs then weight each load case's forces, which are written into the shared per-case arrays
 * m_dfNc, m_dfVc and m_dfMc.
 */
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using System;

namespace EC3JointDesign
{
    #region EC3JointDesign COM interface
    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Returns the pattern and how far the bolt width reaches past the beam section on each
        /// side. Positive means beyond the section edge, and zero applies to the section-width
        /// layout. The two exterior gusset points set the direction along which the lever-arm point
        /// is placed. Besides its out parameters, it overwrites m_dfNc, m_dfVc and m_dfMc for every
        /// index of m_sCaseName, so those arrays and m_dfN1 to m_dfN3 must hold at least that many
        /// entries.
        /// </summary>
        private void getBoltPatternOnColumn_EndPlateConnection(JointFillerData fillerData,
            IPoint3d ptExteriorGusset1,
            IPoint3d ptExteriorGusset2,
            out RectangularBoltPattern BoltPattern,
            out double dLeftOffset,
            out double dRightOffset)
        {
            // Both offsets stay zero when the pattern spans exactly the beam section width, or
            // when there are no bolts.
            dLeftOffset = 0;
            dRightOffset = 0;

            // The pattern is created before the zero-bolt check, so the caller always gets an
            // object back. With no bolts it returns with no spacing set and leaves the per-case
            // force arrays untouched.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, (short)fillerData.nNumberOfBolts,
                (short)2, fillerData.dBoltsDiameter, (short)2);

            // No Bolts -> No patterns
            if (fillerData.nNumberOfBolts == 0)
                return;

            #region Compute the columns (bolts on heights) distances of this bolt pattern
            // Total height the rows must fill from first edge to last. Layout 3 builds it from the
            // two edge distances plus the pitches, e.g. 40 + 40 + 2 * 80 = 240 for three bolts.
            double dBoltsHeight = 0;
            if (fillerData.nHeightLayoutPg9 == 0) // Bolts on the gusset plate height
            {
                dBoltsHeight = m_dGussetLengthAtColumn;
            }
            else if (fillerData.nHeightLayoutPg9 == 1) // Given: "Height of bolt pattern"
            {
                dBoltsHeight = fillerData.dHeightPg9;
            }
            else if (fillerData.nHeightLayoutPg9 == 2) // Offsets from gusset plate height
            {
                // Positive offsets lengthen the height beyond the gusset length at the column, and
                // negative ones shorten it.
                dBoltsHeight = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 +
                    fillerData.dHeightOffset2Pg9;
            }
            else // Given: "Edge distance between first two rows", "Edge distance between last two ..."
            {
                dBoltsHeight = fillerData.dEdgeDistance3 + fillerData.dEdgeDistance4 +
                    (fillerData.nNumberOfBolts - 1) * fillerData.dIntermediateDistance;
            }

            // Running sum of the row distances set so far, so the last edge can take whatever
            // height remains.
            double dRunningHeight = 0;
            if (fillerData.nHeightLayoutPg9 != 3)
            {
                // Centres the bolt group by splitting the space left after the pitches into two
                // equal edges. dOffset2 then shifts the group by shortening the first edge, and
                // the last edge absorbs the difference. Example: height 300, 3 bolts, pitch 80,
                // dOffset2 10 gives (300 - 160) / 2 = 70, first edge 60, last edge 300 - 220 = 80.
                double dIntermediateDist = (dBoltsHeight - (fillerData.nNumberOfBolts - 1) *
                    fillerData.dIntermediateDistance) / 2;
                dRunningHeight += (dIntermediateDist - fillerData.dOffset2);
                BoltPattern.IntermedDistRows[0] = dIntermediateDist - fillerData.dOffset2;
            }
            else
            {
                // Layout 3 takes the first edge directly, and the remainder computed after the
                // loop works out to dEdgeDistance4.
                dRunningHeight += fillerData.dEdgeDistance3;
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3;
            }

            // IntermedDistRows is filled at indices 0 to nNumberOfBolts: first edge, n - 1
            // pitches, then last edge. The last entry is the height minus the running sum, so the
            // entries always add up to dBoltsHeight.
            for (int i = 1; i < fillerData.nNumberOfBolts; i++)  // Other row(s) before last one
            {
                dRunningHeight += fillerData.dIntermediateDistance;
                BoltPattern.IntermedDistRows[i] = fillerData.dIntermediateDistance;
            }
            // Last row
            BoltPattern.IntermedDistRows[fillerData.nNumberOfBolts] = dBoltsHeight - dRunningHeight;
            #endregion

            #region Compute the columns (bolts across direction) distances of this bolt pattern
            bool bBeamAxisRotated = false;
            // The rotation result picks the section dimension the bolt width is measured against:
            // bottom flange width normally, section depth when rotated.
            Utils.isMainBeamRotated(m_joint.InputObjects[0] as IBeam, m_joint.InputObjects[1] as IBeam, out bBeamAxisRotated, true);

            double dBeamSize = 0;
            if(!bBeamAxisRotated)
            {
                dBeamSize = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.eProfGeomBottomFlangeWidth);
            }
            else
            {
                dBeamSize = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.eProfGeomDepth);
            }

            double dBoltsWidth = 0;
            double dGaugeLength = 0;
            // Option 1 takes the gauge from the beam's own gauge lines; any other value uses the
            // gauge entered in the filler data.
            if(fillerData.nBoltsOnGaugeLine==1)
            {
                //gauge
                Utils.GetGaugeLinesDist(m_joint.InputObjects[0] as IBeam,out dGaugeLength,false);
            }
            else
            {
                dGaugeLength = fillerData.dGauge;
            }
            if (fillerData.nWidthLayoutPg9 == 0) // Beam section width
            {
                dBoltsWidth = dBeamSize;
                // Columns are stored as edge, gauge, edge. dOffset1 moves the bolt pair sideways
                // by growing one edge and shrinking the other, so the three still add up to
                // dBoltsWidth. Example: width 150, gauge 90, dOffset1 5 gives 35, 90, 25.
                BoltPattern.IntermedDistCols[0] = (dBoltsWidth - dGaugeLength) / 2 + fillerData.dOffset1;
                BoltPattern.IntermedDistCols[1] = dGaugeLength;
                BoltPattern.IntermedDistCols[2] = (dBoltsWidth - dGaugeLength) / 2 - fillerData.dOffset1;
            }
            else if (fillerData.nWidthLayoutPg9 == 1) // Given: "Width of bolt pattern"
            {
                dBoltsWidth = fillerData.dWidthPg9;
                // Half of the surplus width goes to each side. A width of 200 on a 150 section
                // gives 25 on both sides, and a width narrower than the section gives negative
                // offsets.
                dLeftOffset = (dBoltsWidth-dBeamSize)/2;
                dRightOffset = (dBoltsWidth - dBeamSize) / 2;
                BoltPattern.IntermedDistCols[0] = (dBoltsWidth - dGaugeLength) / 2 + fillerData.dOffset1;
                BoltPattern.IntermedDistCols[1] = dGaugeLength;
                BoltPattern.IntermedDistCols[2] = (dBoltsWidth - dGaugeLength) / 2 - fillerData.dOffset1;
            }
            else if (fillerData.nWidthLayoutPg9 == 2) // Offsets from beam section width
            {
                // Offsets trim the section width, so the reported side offsets are their
                // negatives.
                dBoltsWidth = dBeamSize - fillerData.dWidthOffset1Pg9 - fillerData.dWidthOffset2Pg9;
                dLeftOffset = -fillerData.dWidthOffset1Pg9;
                dRightOffset = -fillerData.dWidthOffset2Pg9;
                if (fillerData.nBoltLayout == 1) // Bolts across the profile
                {
                    BoltPattern.IntermedDistCols[0] = (dBoltsWidth - dGaugeLength) / 2 + fillerData.dOffset1;
                    BoltPattern.IntermedDistCols[1] = dGaugeLength;
                    BoltPattern.IntermedDistCols[2] = (dBoltsWidth - dGaugeLength) / 2 - fillerData.dOffset1;
                }
                else // Bolts inside the profile
                {
                    // Inside the profile, each edge is measured from the full section centred on
                    // the gauge and then reduced by that side's trim. The three entries still sum
                    // to dBoltsWidth.
                    BoltPattern.IntermedDistCols[0] = (dBeamSize - dGaugeLength) / 2 - fillerData.dWidthOffset1Pg9 - fillerData.dOffset1;
                    BoltPattern.IntermedDistCols[1] = dGaugeLength;
                    BoltPattern.IntermedDistCols[2] = (dBeamSize - dGaugeLength) / 2 - fillerData.dWidthOffset2Pg9 + fillerData.dOffset1;
                }
            }
            else // Given: "Edge distance(s) for column(s)"
            {
                // Width is built from the gauge and the two given edges. Each side offset compares
                // its edge with the section's own edge-to-gauge distance. Example: section 150,
                // gauge 90, edge 40 gives 40 - 30 = 10 beyond the section.
                dBoltsWidth = dGaugeLength + fillerData.dEdgeDistance1 + fillerData.dEdgeDistance2;
                dLeftOffset = fillerData.dEdgeDistance1 - (dBeamSize - dGaugeLength) / 2;
                dRightOffset = fillerData.dEdgeDistance2 - (dBeamSize - dGaugeLength) / 2;
                BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDistance1;
                BoltPattern.IntermedDistCols[1] = dGaugeLength;
                BoltPattern.IntermedDistCols[2] = fillerData.dEdgeDistance2;
            }
            #endregion

            #region Assign the bolt hole properties
            // Clearance added to the bolt diameter, giving both the round hole size and the slot
            // width.
            double dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");
            for (int i = 0; i < 2; i++)
            {
                // nSlottedParts 2 slots entry 0, 1 slots entry 1, and 3 slots both. Any other
                // value leaves both entries as standard holes.
                if ((i == 0 && (fillerData.nSlottedParts == 2 || fillerData.nSlottedParts == 3)) ||
                    (i == 1 && (fillerData.nSlottedParts == 1 || fillerData.nSlottedParts == 3)))
                {
                    // The slot length and its offset lie along the chosen direction; the other
                    // direction keeps the standard hole size and zero offset.
                    if (fillerData.nSlotDirection == 0) // horizontal
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + dHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0;
                    }
                    else // slot is vertical
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + dHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffset;
                    }
                }
                else // standard holes
                {
                    BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + dHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + dHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0;
                    BoltPattern.Hole.VertOffset[i] = 0;
                }
            }

#endregion

            IPlane xyPlane = new planeClass();
            IPlane xzPlane = new planeClass();
            // Beams come from input order: first is upper, second lower, middle index web, last
            // secondary. With two inputs the web and secondary entries are the lower beam; with
            // three, the web is the lower beam.
            IStraightBeam beamUpperFlangeDesign = m_joint.InputObjects[0] as IStraightBeam;
            IStraightBeam beamLowerFlangeDesign = m_joint.InputObjects[1] as IStraightBeam;
            IStraightBeam beamWebDesign = m_joint.InputObjects[m_joint.InputObjects.Count / 2] as IStraightBeam;
            IStraightBeam beamSecFlangeDesign = m_joint.InputObjects[m_joint.InputObjects.Count - 1] as IStraightBeam;
            ICS3d cs = null;
            ICS3d otherside_cs = null;
            eBeamEnd beamEndType = default(eBeamEnd);
            eBeamEnd otherside_beamEndType = default(eBeamEnd);
            // Cut coordinate system of the lower beam against the upper one. Its origin and Z axis
            // define the reference plane used by every later projection.
            beamLowerFlangeDesign.getCutOuterCS(true, beamUpperFlangeDesign, ref cs, ref otherside_cs, ref beamEndType, ref otherside_beamEndType, true);
            IVector3d normalPlane = cs.ZAxis;
            IPoint3d centralPlanePt = cs.Origin;
            ILine3d centerLine = new Line3dClass();
            centerLine.CreateFromVectorAndPoint(centralPlanePt, normalPlane);

            IVector3d vecDelta = new Vector3dClass();
            IPoint3d ptLowerFlangeDesign = beamLowerFlangeDesign.PhysicalCSMid.Origin;
            IPoint3d pWebFlangeDesign = beamWebDesign.PhysicalCSMid.Origin;
            IPoint3d pSecFlangeDesign = beamSecFlangeDesign.PhysicalCSMid.Origin;
            //Horizontal offset between column's section and Gusset beams was created.
            xyPlane.CreateFromPointAndNormal(centralPlanePt, normalPlane);
            xzPlane.CreateFromPointAndNormal(centralPlanePt, beamUpperFlangeDesign.PhysicalCSMid.ZAxis);
            pWebFlangeDesign.Project(xyPlane, beamWebDesign.PhysicalCSMid.XAxis);
            pSecFlangeDesign.Project(xyPlane, beamSecFlangeDesign.PhysicalCSMid.XAxis);
            pWebFlangeDesign.orthoProject(xzPlane);
            pSecFlangeDesign.orthoProject(xzPlane);
            xzPlane.CreateFromPointAndNormal(centralPlanePt, beamUpperFlangeDesign.PhysicalCSMid.YAxis);
            pWebFlangeDesign.orthoProject(xzPlane);
            pSecFlangeDesign.orthoProject(xzPlane);
            vecDelta = ptLowerFlangeDesign.Subtract(pSecFlangeDesign);//At first the intersection point was obtained between lower beam axis and 
                                                                      //secundary beam axis

            double dBoltPatternWidth = getWeightCenterCoordinateOnOneDir(BoltPattern.IntermedDistRows);
            // The lever-arm point starts at the first exterior gusset point and moves toward the
            // second. It moves by the value returned for the row distances plus the first edge
            // distance.
            IPoint3d ptAuxForLeverArm = new Point3dClass();
            //The lever arm for design was obtained as the distance between the resultant of the bolt pattern and the 
            //central line of the column.
            IVector3d vecAux = ptExteriorGusset2.Subtract(ptExteriorGusset1);
            ptAuxForLeverArm.setFrom(ptExteriorGusset1);
            vecAux.Normalize();

            vecAux.Multiply(dBoltPatternWidth + BoltPattern.IntermedDistRows[0]); //BoltPattern.IntermedDistRows[0] represents the edge distance
            ptAuxForLeverArm.Add(vecAux);

            IPoint3d ptAux1 = new Point3dClass();
            IPoint3d ptAux2 = new Point3dClass();
            IPoint3d ptAux3 = new Point3dClass();
            ptAux1.setFrom(ptLowerFlangeDesign);
            ptAux2.setFrom(pWebFlangeDesign);
            ptAux3.setFrom(pSecFlangeDesign);

            // Each beam mid point slides along its own axis onto the cut plane, then is projected
            // orthogonally onto the planes normal to the upper beam's Z and Y axes. Both planes
            // pass through the cut origin, so each point ends on the line through that origin
            // along the upper beam's X axis. The lever-arm point gets the same two projections, so
            // all later distances are measured along that line.
            xyPlane.CreateFromPointAndNormal(centralPlanePt, normalPlane);
            xzPlane.CreateFromPointAndNormal(centralPlanePt, beamUpperFlangeDesign.PhysicalCSMid.ZAxis);
            ptLowerFlangeDesign.Project(xyPlane, beamLowerFlangeDesign.PhysicalCSMid.XAxis);
            pWebFlangeDesign.Project(xyPlane, beamWebDesign.PhysicalCSMid.XAxis);
            pSecFlangeDesign.Project(xyPlane, beamSecFlangeDesign.PhysicalCSMid.XAxis);
            ptAuxForLeverArm.orthoProject(xzPlane);
            ptLowerFlangeDesign.orthoProject(xzPlane);
            pWebFlangeDesign.orthoProject(xzPlane);
            pSecFlangeDesign.orthoProject(xzPlane);
            xzPlane.CreateFromPointAndNormal(centralPlanePt, beamUpperFlangeDesign.PhysicalCSMid.YAxis);
            ptAuxForLeverArm.orthoProject(xzPlane);
            ptLowerFlangeDesign.orthoProject(xzPlane);
            pWebFlangeDesign.orthoProject(xzPlane);
            pSecFlangeDesign.orthoProject(xzPlane);
            // vecDelta points from the secondary-beam point to the lower-flange point on that
            // line. It is the positive direction for all six signs below.
            vecDelta = ptLowerFlangeDesign.Subtract(pSecFlangeDesign);//At first the intersection point was obtained between lower beam axis and 
                                                                      //secundary beam axis

            double dWeightCenter1X;
            double dWeightCenter2X;
            double dWeightCenter3X;
            // Moment arms of each beam force about the lever-arm point, in model length units.
            dWeightCenter1X = ptAuxForLeverArm.DistanceTo(ptLowerFlangeDesign);
            dWeightCenter2X = ptAuxForLeverArm.DistanceTo(pWebFlangeDesign);
            dWeightCenter3X = ptAuxForLeverArm.DistanceTo(pSecFlangeDesign);

            // Each angle between the upper beam axis and another beam axis is folded into 0 to
            // pi/2, so the sense of an axis does not matter; 120 degrees becomes 60.
            double dAngle1X = beamUpperFlangeDesign.PhysicalCSMid.XAxis.GetAngle(beamLowerFlangeDesign.PhysicalCSMid.XAxis);
            if (dAngle1X > 1.57079635) dAngle1X = 3.1415927 - dAngle1X;
            double dAngle2X = beamUpperFlangeDesign.PhysicalCSMid.XAxis.GetAngle(beamWebDesign.PhysicalCSMid.XAxis);
            if (dAngle2X > 1.57079635) dAngle2X = 3.1415927 - dAngle2X;
            double dAngle3X = beamUpperFlangeDesign.PhysicalCSMid.XAxis.GetAngle(beamSecFlangeDesign.PhysicalCSMid.XAxis);
            if (dAngle3X > 1.57079635) dAngle3X = 3.1415927 - dAngle3X;
            ///Obtain the internal forces of the impact surface of the bolt group
            int nSign1 = 1, nSign2 = 1, nSign3 = 1;
            int nSign4 = 1, nSign5 = 1, nSign6 = 1;
            IVector3d vecAux1 = ptLowerFlangeDesign.Subtract(ptAuxForLeverArm);
            IVector3d vecAux2 = pWebFlangeDesign.Subtract(ptAuxForLeverArm);
            IVector3d vecAux3 = pSecFlangeDesign.Subtract(ptAuxForLeverArm);
            // A beam whose point lies opposite vecDelta as seen from the lever-arm point gets a
            // negative moment sign. A point within 1e-6 of the lever-arm point keeps sign 1, since
            // its arm is about zero anyway.
            if (vecAux1.Length > 0.000001 && !vecAux1.IsCodirectionalWithTol(vecDelta, 0.01)) nSign4 = -1;
            if (vecAux2.Length > 0.000001 && !vecAux2.IsCodirectionalWithTol(vecDelta, 0.01)) nSign5 = -1;
            if (vecAux3.Length > 0.000001 && !vecAux3.IsCodirectionalWithTol(vecDelta, 0.01)) nSign6 = -1;

            vecAux1 = beamLowerFlangeDesign.PhysicalCSMid.XAxis;
            vecAux2 = beamWebDesign.PhysicalCSMid.XAxis;
            vecAux3 = beamSecFlangeDesign.PhysicalCSMid.XAxis;
            // An axis within a right angle of the cut plane normal is reversed, so every axis ends
            // at least a right angle from the normal before the comparison.
            double dDeltaAuxMCForCT = vecAux1.GetAngle(normalPlane);//To obtain the N, Q and M Forces
            if (dDeltaAuxMCForCT < 1.57079635)
            {
                vecAux1.Multiply(-1);// The vector is reversal.
            }
            dDeltaAuxMCForCT = vecAux2.GetAngle(normalPlane);
            if (dDeltaAuxMCForCT < 1.57079635)
            {
                vecAux2.Multiply(-1);
            }
            dDeltaAuxMCForCT = vecAux3.GetAngle(normalPlane);
            if (dDeltaAuxMCForCT < 1.57079635)
            {
                vecAux3.Multiply(-1);
            }
            // Only the in-plane part of each axis decides the shear sign.
            vecAux1.Project(xyPlane);
            vecAux2.Project(xyPlane);
            vecAux3.Project(xyPlane);
            // The shear sign is -1 when the in-plane part opposes vecDelta, and 0 when the axis
            // lies along the normal, which drops that beam's shear. An in-plane length of exactly
            // 1e-6 keeps sign 1.
            if (vecAux1.Length > 0.000001 && !vecAux1.IsCodirectionalWithTol(vecDelta, 0.01))
            {
                nSign1 = -1;
            }
            else if (vecAux1.Length < 0.000001)
            {
                nSign1 = 0;
            }
            if (vecAux2.Length > 0.000001 && !vecAux2.IsCodirectionalWithTol(vecDelta, 0.01))
            {
                nSign2 = -1;
            }
            else if (vecAux2.Length < 0.000001)
            {
                nSign2 = 0;
            }
            if (vecAux3.Length > 0.000001 && !vecAux3.IsCodirectionalWithTol(vecDelta, 0.01))
            {
                nSign3 = -1;
            }
            else if (vecAux3.Length < 0.000001)
            {
                nSign3 = 0;
            }

            // Each load case is combined independently, using the same angles, arms and signs.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                // Normal force on the bolt group is the sum of each beam force's sine component.
                // Example: N1 = 100 at 30 degrees contributes 50.
                m_dfNc[i] = m_dfN1[i] * Math.Sin(dAngle1X) + m_dfN2[i] * Math.Sin(dAngle2X) + m_dfN3[i] * Math.Sin(dAngle3X);
                // Shear sums the signed cosine components, so 100 at 30 degrees adds plus or minus
                // 86.6. The moment multiplies each sine component by its signed arm divided by
                // 1000, e.g. 50 at an arm of 120 gives 6.
                m_dfVc[i] = nSign1 * m_dfN1[i] * Math.Cos(dAngle1X) + nSign2 * m_dfN2[i] * Math.Cos(dAngle2X) + nSign3 * m_dfN3[i] * Math.Cos(dAngle3X);
                //moment in Kn*m
                m_dfMc[i] = (nSign4 * (m_dfN1[i] * Math.Sin(dAngle1X)) * dWeightCenter1X / 1000) + //moment in all cases
                            (nSign5 * (m_dfN2[i] * Math.Sin(dAngle2X)) * dWeightCenter2X / 1000) +  //moment in all cases
                            (nSign6 * (m_dfN3[i] * Math.Sin(dAngle3X)) * dWeightCenter3X / 1000);   //moment in all cases

            }
        }
    }
    #endregion
}
