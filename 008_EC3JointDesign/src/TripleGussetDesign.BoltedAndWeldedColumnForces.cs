/*
 * Lays out the bolt grid a gusset uses against a column and turns the axial forces of three braces
 * into force components and a moment at the gusset-to-column edge, for each load case. The bolted
 * and welded methods share the same steps. Each reads the column and three braces from m_joint's
 * input objects and folds every point onto the column axis line through the first gusset corner.
 * It then measures lever arms from a reference point on the gusset edge and combines m_dfN1,
 * m_dfN2 and m_dfN3 into m_dfNc, m_dfVc and m_dfMc. m_dGussetLengthAtColumn and the N arrays must
 * be filled before either runs, and whichever of the two runs last owns the result arrays.
 * getBucklingHeight derives an effective height from a finished bolt pattern, or from weld data
 * when the pattern has no bolts.
 */
using System;
using AstDocReport;
using AstSTEELAUTOMATIONLib;
using IUnhideMemberData3 = AstSTEELAUTOMATIONLib.IProfType;

namespace EC3JointDesign
{
    #region COM Visisble connection properties class declaration.

    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Builds the bolt pattern along and across the column and then computes this joint's
        /// column forces, using the pattern's bolt centre as the moment reference. The two gusset
        /// corner points set the edge along which rows are measured. The row and column distance
        /// arrays are gaps between consecutive lines, with a final entry that takes up what is left
        /// of the length or width.
        /// </summary>
        private void getBoltPatternOnColumn_BoltedConnection(JointFillerData fillerData, IPoint3d ptExteriorGusset1, IPoint3d ptExteriorGusset2, out RectangularBoltPattern BoltPattern, out double dLeftOffset, out double dRightOffset)
        {
            dLeftOffset = 0;
            // dRightOffset stays 0 on every path through this method.
            dRightOffset = 0;
            // An empty pattern is returned when the connection type is below 2, and in that case
            // m_dfNc, m_dfVc and m_dfMc are left untouched.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, 16, 2);

            if (fillerData.nBGConnectionType < 2)
            {
                return;
            }

            // There is one row per bolt of both groups along the edge. With bolts inside, the
            // across count is doubled so the columns can mirror on both sides, for example 3
            // across giving 6 columns.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nBoltsInGroup1Along + fillerData.nBoltsInGroup2Along,
                fillerData.nCreateBoltsInside == 1 ? 2 * fillerData.nNoBoltsAcross : fillerData.nNoBoltsAcross, fillerData.dBGDiameter, 2);

            #region Variables declaration.
            IVector3d vecBeam1Axis;
            IVector3d vecBeam2Axis;
            IVector3d vecBeam3Axis;

            IVector3d vecO2IPointOfConnBeam;

            double dSymmetricalPitch;
            double dAsymmetricalPitch;
            #endregion

            #region Extract beams axis and get first bracing beam axis.

            // The column is input 0 and brace 1 is input 1. Brace 2 sits at the middle index and
            // brace 3 at the last one, so with 4 inputs the braces are at indices 1, 2 and 3, and
            // with 3 inputs brace 2 is the same object as brace 1.
            IStraightBeam beamColumn = ((IStraightBeam)(((IStressModuleJoint)m_joint).InputObjects)[0]);
            IStraightBeam beamBrace1 = ((IStraightBeam)(((IStressModuleJoint)m_joint).InputObjects)[1]);
            IStraightBeam beamBrace2 = ((IStraightBeam)(((IStressModuleJoint)m_joint).InputObjects)[((IStressModuleJoint)m_joint).InputObjects.Count / 2]);
            IStraightBeam beamBrace3 = ((IStraightBeam)(((IStressModuleJoint)m_joint).InputObjects)[((IStressModuleJoint)m_joint).InputObjects.Count - 1]);

            vecBeam1Axis = beamBrace1.PhysicalCSMid.XAxis;
            vecBeam2Axis = beamBrace2.PhysicalCSMid.XAxis;
            vecBeam3Axis = beamBrace3.PhysicalCSMid.XAxis;

            #endregion

            #region Extract connection beam end coordinate system and create line.

            ICS3d OuterCS = null;
            ICS3d OuterCSOpp = null;
            eBeamEnd beamEnd = default(eBeamEnd);
            eBeamEnd beamEndOpp = default(eBeamEnd);

            // The cut coordinate system of brace 1 against the column supplies the normal used for
            // every projection plane below.
            beamBrace1.getCutOuterCS(true, (IBeam)beamColumn, ref OuterCS, ref OuterCSOpp, ref beamEnd, ref beamEndOpp, true);

            // The local named YAxis holds the Z axis of the cut system, and it serves as the plane
            // normal and as the reference for flipping brace directions.
            IVector3d YAxis = OuterCS.ZAxis;
            IPoint3d orig = OuterCS.Origin;

            ILine3d lineCS = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            lineCS.CreateFromVectorAndPoint(orig, YAxis);

            #endregion

            #region Projection of beams middle points.

            IPoint3d ptM1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IPoint3d ptM3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            // These points are copies, so projecting them leaves the braces' own midpoints
            // unchanged.
            ptM1.setFrom(beamBrace1.PhysicalCSMid.Origin);
            ptM3.setFrom(beamBrace3.PhysicalCSMid.Origin);

            IPlane planeXZ = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane planeYZ = (IPlane)new DSCGEOMCOMLib.planeClass();

            planeXZ.CreateFromPointAndNormal(ptExteriorGusset1, YAxis);

            // create an absolut coord.system for beams in point PtExteriorGusset1
            planeYZ.CreateFromPointAndNormal(ptExteriorGusset1, beamColumn.PhysicalCSMid.ZAxis);

            // project beams middle points
            ptM1.Project(planeXZ, beamBrace1.PhysicalCSMid.XAxis);
            // Each midpoint slides along its own brace axis until it meets the plane through the
            // first gusset corner that is normal to YAxis.
            ptM3.Project(planeXZ, beamBrace3.PhysicalCSMid.XAxis);

            // create a relative coord.system for beams in point PtExteriorGusset1
            ptM1.orthoProject(planeYZ);
            // Projecting orthogonally onto a plane normal to the column Z axis and then onto one
            // normal to the column Y axis leaves each point on the column's X-axis line through
            // the first gusset corner, as long as those column axes are orthogonal.
            ptM3.orthoProject(planeYZ);

            planeYZ.CreateFromPointAndNormal(ptExteriorGusset1, beamColumn.PhysicalCSMid.YAxis);

            ptM1.orthoProject(planeYZ);
            ptM3.orthoProject(planeYZ);
            #endregion

            #region Get middle point of connection.

            IPoint3d ptCg = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            // ptCg is the midpoint between the foot points of braces 1 and 3 on that line, and its
            // distances to the gusset corners position a centred bolt layout.
            Utils.getMiddlePoint(ptM1, ptM3, out ptCg);

            double dDistCgPointToExteriorGusset1 = ptCg.DistanceTo(ptExteriorGusset1);
            double dDistCgPointToExteriorGusset2 = ptCg.DistanceTo(ptExteriorGusset2);
            #endregion

            #region Create bolt patterns.
            // Create bolt pattern.
            double dDistBetweenBeamsAndFirstBolt = 0;
            int nIndex = 0;
            // In edge-aligned mode the rows start at dDistGussetBoltAlong from the corner.
            // Example: 2+2 bolts, edge 40, group spacing 70, gap 100 and gusset length 400 give
            // rows 40, 70, 100, 70 and a remainder of 120.
            if (fillerData.nBoltsPositionAlong == 1)
            {
                dDistBetweenBeamsAndFirstBolt = fillerData.dDistGussetBoltAlong;

                nIndex = 0;
                BoltPattern.IntermedDistRows[0] = fillerData.dDistGussetBoltAlong;
                for (int i = 1; i < fillerData.nBoltsInGroup1Along; i++)
                {
                    // dDistBetweenBeamsAndFirstBolt accumulates the running sum of all row gaps
                    // written so far, which the remainder entry needs.
                    BoltPattern.IntermedDistRows[i] = fillerData.dDist4Gr1;
                    dDistBetweenBeamsAndFirstBolt += fillerData.dDist4Gr1;
                    nIndex++;
                }
                if (fillerData.nBoltsInGroup1Along > 0)
                {
                    BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along] = fillerData.dDistBtwGroups;
                    dDistBetweenBeamsAndFirstBolt += fillerData.dDistBtwGroups;
                    nIndex++;
                }
                else
                {
                    // With no group 1 bolts the first entry folds the edge distance and the gap
                    // into one value, minus one group 1 spacing, and the running sum restarts from
                    // it.
                    BoltPattern.IntermedDistRows[0] = fillerData.dDistBtwGroups - fillerData.dDist4Gr1 + fillerData.dDistGussetBoltAlong;
                    dDistBetweenBeamsAndFirstBolt = BoltPattern.IntermedDistRows[0];
                }
                for (int i = 1; i < fillerData.nBoltsInGroup2Along; i++)
                {
                    nIndex++;
                    BoltPattern.IntermedDistRows[nIndex] = fillerData.dDist4Gr2;
                    dDistBetweenBeamsAndFirstBolt += fillerData.dDist4Gr2;
                }

                nIndex++;
                // The last entry closes the pattern so the entries add up to
                // m_dGussetLengthAtColumn, and it is negative if the bolts overrun the gusset.
                BoltPattern.IntermedDistRows[nIndex] = m_dGussetLengthAtColumn - dDistBetweenBeamsAndFirstBolt;
            }
            else
            {
                nIndex = 0;
                double dSumLeftDist = 0;
                double dDistBetweenBeamsAndFirstPattern;
                // This is the span from the first group 1 bolt to the middle of the gap between
                // groups, so that the gap is centred on ptCg.
                dDistBetweenBeamsAndFirstPattern = fillerData.dDistBtwGroups / 2 + (fillerData.nBoltsInGroup1Along - 1) * fillerData.dDist4Gr1;

                // Position 1 means that the pattern is left aligned
                if (fillerData.nBoltsInGroup1Along > 0)
                {
                    // Example: ptCg at 200, 2 bolts per group, spacing 70 and gap 100 give a first
                    // entry of 200 − (50 + 70) = 80, so the bolts sit at 80, 150, 250 and 320,
                    // around 200.
                    BoltPattern.IntermedDistRows[0] = (dDistCgPointToExteriorGusset1) - dDistBetweenBeamsAndFirstPattern;
                    dSumLeftDist = BoltPattern.IntermedDistRows[0];

                    for (int i = 1; i < fillerData.nBoltsInGroup1Along; i++)
                    {
                        BoltPattern.IntermedDistRows[i] = fillerData.dDist4Gr1;
                        dSumLeftDist += fillerData.dDist4Gr1;
                        nIndex++;
                    }
                    // This index equals nBoltsInGroup1Along, which matches nIndex after the loop
                    // above, so nIndex stays in step for the group 2 entries.
                    BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along] = fillerData.dDistBtwGroups;
                    dSumLeftDist += fillerData.dDistBtwGroups;
                    nIndex++;
                    for (int i = 1; i < fillerData.nBoltsInGroup2Along; i++)
                    {
                        nIndex++;
                        BoltPattern.IntermedDistRows[nIndex] = fillerData.dDist4Gr2;
                        dSumLeftDist += fillerData.dDist4Gr2;
                    }
                    nIndex++;
                    BoltPattern.IntermedDistRows[nIndex] = m_dGussetLengthAtColumn - dSumLeftDist;
                }
                else
                {
                    // Without group 1, the first group 2 bolt is placed half the gap beyond ptCg.
                    BoltPattern.IntermedDistRows[0] = fillerData.dDistBtwGroups / 2 + dDistCgPointToExteriorGusset1;
                    dSumLeftDist = BoltPattern.IntermedDistRows[0];

                    for (int i = 1; i < fillerData.nBoltsInGroup2Along; i++)
                    {
                        nIndex++;
                        BoltPattern.IntermedDistRows[nIndex] = fillerData.dDist4Gr2;
                        dSumLeftDist += fillerData.dDist4Gr2;
                    }
                    nIndex++;
                    BoltPattern.IntermedDistRows[nIndex] = m_dGussetLengthAtColumn - dSumLeftDist;
                }
            }
            #endregion

            #region Project the Column Ext width on its flange
            double dColumnExtWidth;
            IUnhideMemberData3 profTypeColumn = beamColumn.getProfType();
            IVector3d vecBrace1YAxis = beamBrace1.PhysicalCSMid.YAxis;
            IVector3d vecBrace1ZAxis = beamBrace1.PhysicalCSMid.ZAxis;
            IVector3d vecBeamColumnYAxis = beamColumn.PhysicalCSMid.YAxis;
            IVector3d vecBeamColumnZAxis = beamColumn.PhysicalCSMid.ZAxis;

            // The profile dimension across which bolts are spread depends on how brace 1 is
            // oriented relative to the column Y axis.
            bool bIsYAxisParallelOn1XZ = vecBeamColumnYAxis.IsParallelWith(vecBrace1YAxis);
            bool bIsYAxisParallelOn1YZ = vecBeamColumnYAxis.IsParallelWith(vecBrace1ZAxis);

            if (bIsYAxisParallelOn1XZ || bIsYAxisParallelOn1YZ)
            {
                // When the column Y axis is parallel to either transverse axis of brace 1, the
                // eProfCD_BF dimension is used, and otherwise eProfCD_D.
                dColumnExtWidth = profTypeColumn.getGeometricalData(eProfCommonData.eProfCD_BF);
            }
            else
            {
                dColumnExtWidth = profTypeColumn.getGeometricalData(eProfCommonData.eProfCD_D);
            }

            #endregion

            #region Offset the Pattern on the columns ext. width.

            if (fillerData.nCreateBoltsInside == 1)
            {
                // dSymmetricalPitch spans both bolt sets across, and dAsymmetricalPitch is what
                // remains on each side. Example: width 200, dTrusquinage 40, 2 across at 30 gives
                // 140 and 30.
                dSymmetricalPitch = (2 * fillerData.dTrusquinage + 2 * (fillerData.nNoBoltsAcross - 1) * fillerData.dDistBtwBoltsAcross);
                dAsymmetricalPitch = (dColumnExtWidth - dSymmetricalPitch) / 2;

                // The first column entry is widened by dDistGussetBoltAcross and the left offset
                // is shifted back by the same amount.
                dLeftOffset = -fillerData.dDistGussetBoltAcross;
                int nIndexAc = 0;
                // The entries run side margin, spacings, the 2·dTrusquinage centre gap, spacings
                // and side margin. For the example above that is 30+g, 30, 80, 30, 30, which adds
                // up to 200 + g, so the loops write 2·nNoBoltsAcross + 1 entries.
                BoltPattern.IntermedDistCols[0] = dAsymmetricalPitch + fillerData.dDistGussetBoltAcross;
                for (int i = 1; i < fillerData.nNoBoltsAcross; i++)
                {
                    BoltPattern.IntermedDistCols[++nIndexAc] = fillerData.dDistBtwBoltsAcross;
                }
                BoltPattern.IntermedDistCols[++nIndexAc] = 2 * fillerData.dTrusquinage;
                for (int i = 1; i < fillerData.nNoBoltsAcross; i++)
                {
                    BoltPattern.IntermedDistCols[++nIndexAc] = fillerData.dDistBtwBoltsAcross;
                }
                BoltPattern.IntermedDistCols[++nIndexAc] = dAsymmetricalPitch;
            }
            else
            {
                dSymmetricalPitch = 2 * fillerData.dTrusquinage +
                                    2 * (fillerData.nNoBoltsAcross - 1) * fillerData.dDistBtwBoltsAcross;
                dAsymmetricalPitch = (dColumnExtWidth - dSymmetricalPitch) / 2;

                // Without bolts inside, a single set sits on one side, and the offset starts from
                // the middle of the width less dDistGussetBoltAcross.
                dLeftOffset = (dColumnExtWidth) / 2 - fillerData.dDistGussetBoltAcross;
                int nIndexA = 0;
                // The entries here are dTrusquinage plus the edge distance, the spacings between
                // bolts across, and finally dAsymmetricalPitch.
                BoltPattern.IntermedDistCols[0] = fillerData.dTrusquinage + fillerData.dDistGussetBoltAcross;
                for (int i = 1; i < fillerData.nNoBoltsAcross; i++)
                {
                    BoltPattern.IntermedDistCols[++nIndexA] = fillerData.dDistBtwBoltsAcross;
                }
                BoltPattern.IntermedDistCols[++nIndexA] = dAsymmetricalPitch;
            }

            #endregion

            #region Compute Axial force components of diagonal braces at gusset at Column.([4.2] Barakat and Chen)
            vecO2IPointOfConnBeam = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            double dAlpha = 0;
            double dBeta1 = 0;
            double dBeta2 = 0;

            IPoint3d ptPB1 = beamBrace1.PhysicalCSMid.Origin;
            IPoint3d ptPB2 = beamBrace2.PhysicalCSMid.Origin;
            IPoint3d ptPB3 = beamBrace3.PhysicalCSMid.Origin;

            // This first pass projects brace 2 and brace 3 onto the column line through brace 1's
            // midpoint, and the reference vector computed from it is replaced further down.
            planeXZ.CreateFromPointAndNormal(ptPB1, YAxis);
            planeYZ.CreateFromPointAndNormal(ptPB1, beamColumn.PhysicalCSMid.ZAxis);

            ptPB2.Project(planeXZ, beamBrace2.PhysicalCSMid.XAxis);
            ptPB3.Project(planeXZ, beamBrace3.PhysicalCSMid.XAxis);

            ptPB2.orthoProject(planeYZ);
            ptPB3.orthoProject(planeYZ);

            planeYZ.CreateFromPointAndNormal(ptPB1, beamColumn.PhysicalCSMid.YAxis);

            ptPB2.orthoProject(planeYZ);
            ptPB3.orthoProject(planeYZ);

            vecO2IPointOfConnBeam = ptPB1.Subtract(ptPB3);

            #endregion

            #region Get the weight center of the bolts on the gusset edge.

            // The bolt group centre along the edge comes from the row gaps. Adding the first gap
            // and stepping that far from the first corner along the unit edge direction gives a
            // point on the gusset edge.
            double dBoltsWeightCenter = getWeightCenterCoordinateOnOneDir(BoltPattern.IntermedDistRows);

            IPoint3d ptBoltsCenter = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IVector3d vecGussetEdge = ptExteriorGusset2.Subtract(ptExteriorGusset1);
            ptBoltsCenter.setFrom(ptExteriorGusset1);
            vecGussetEdge.Normalize();
            vecGussetEdge.Multiply(dBoltsWeightCenter + BoltPattern.IntermedDistRows[0]);
            ptBoltsCenter.Add(vecGussetEdge);

            #endregion

            // All brace points are now projected onto the plane through the column origin along
            // their own axes, and then onto the column line through the first gusset corner,
            // together with the bolt centre.
            planeXZ.CreateFromPointAndNormal(beamColumn.PhysicalCSMid.Origin, YAxis);
            planeYZ.CreateFromPointAndNormal(ptExteriorGusset1, beamColumn.PhysicalCSMid.ZAxis);

            ptPB1.Project(planeXZ, beamBrace1.PhysicalCSMid.XAxis);
            ptPB2.Project(planeXZ, beamBrace2.PhysicalCSMid.XAxis);
            ptPB3.Project(planeXZ, beamBrace3.PhysicalCSMid.XAxis);

            ptBoltsCenter.orthoProject(planeYZ);
            ptPB1.orthoProject(planeYZ);
            ptPB2.orthoProject(planeYZ);
            ptPB3.orthoProject(planeYZ);

            planeYZ.CreateFromPointAndNormal(ptExteriorGusset1, beamColumn.PhysicalCSMid.YAxis);

            ptBoltsCenter.orthoProject(planeYZ);
            ptPB1.orthoProject(planeYZ);
            ptPB2.orthoProject(planeYZ);
            ptPB3.orthoProject(planeYZ);

            // The direction from brace 3's foot point to brace 1's foot point is the positive
            // reference for both the moment signs and the shear signs.
            vecO2IPointOfConnBeam = ptPB1.Subtract(ptPB3);

            #region Compute projection distances (a) of bracing beams

            // The lever arms are unsigned distances along the column line from the bolt centre to
            // each brace's foot point.
            double dA1 = ptBoltsCenter.DistanceTo(ptPB1);
            double dA2 = ptBoltsCenter.DistanceTo(ptPB2);
            double dA3 = ptBoltsCenter.DistanceTo(ptPB3);
            #endregion

            #region Compute oAxis - beam axis angle
            const double dPi = 3.1415927;

            // GetAngle returns a value in [0, π], so folding by π − angle keeps each
            // brace-to-column angle between 0 and π/2 whatever the axis direction. Example: 2.0
            // rad becomes about 1.14 rad.
            dAlpha = beamColumn.PhysicalCSMid.XAxis.GetAngle(beamBrace1.PhysicalCSMid.XAxis);

            if (dAlpha > dPi / 2) // always positive.
            {
                dAlpha = dPi - dAlpha;
            }

            dBeta1 = beamColumn.PhysicalCSMid.XAxis.GetAngle(beamBrace2.PhysicalCSMid.XAxis);
            if (dBeta1 > dPi / 2) // always positive.
            {
                dBeta1 = dPi - dBeta1;
            }

            dBeta2 = beamColumn.PhysicalCSMid.XAxis.GetAngle(beamBrace3.PhysicalCSMid.XAxis);
            if (dBeta2 > dPi / 2) // always positive.
            {
                dBeta2 = dPi - dBeta2;
            }
            #endregion


            int nDirection1 = 1;
            int nDirection2 = 1;
            int nDirection3 = 1;

            int nMoment1 = 1;
            int nMoment2 = 1;
            int nMoment3 = 1;

            IVector3d vecA1;
            IVector3d vecA2;
            IVector3d vecA3;

            vecA1 = ptPB1.Subtract(ptBoltsCenter);
            vecA2 = ptPB2.Subtract(ptBoltsCenter);
            vecA3 = ptPB3.Subtract(ptBoltsCenter);

            // A brace whose foot point lies against the reference direction from the bolt centre
            // gets a moment sign of −1. A zero-length arm keeps +1, which is harmless because its
            // lever arm is also 0.
            if (vecA1.Length > 0.000001 && !vecA1.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nMoment1 = -1;
            }
            if (vecA2.Length > 0.000001 && !vecA2.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nMoment2 = -1;
            }
            if (vecA3.Length > 0.000001 && !vecA3.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nMoment3 = -1;
            }

            // The shear signs are found from the brace axis directions rather than from positions.
            vecA1 = beamBrace1.PhysicalCSMid.XAxis;
            vecA2 = beamBrace2.PhysicalCSMid.XAxis;
            vecA3 = beamBrace3.PhysicalCSMid.XAxis;

            double dRelAngle = vecA1.GetAngle(YAxis);

            // Each axis is flipped where needed so that it makes an angle of at least π/2 with
            // YAxis, which gives every brace a consistent sense relative to the cut normal.
            if (dRelAngle < dPi / 2)
            {
                vecA1.Multiply(-1);
            }

            dRelAngle = vecA2.GetAngle(YAxis);
            if (dRelAngle < dPi / 2)
            {
                vecA2.Multiply(-1);
            }

            dRelAngle = vecA3.GetAngle(YAxis);
            if (dRelAngle < dPi / 2)
            {
                vecA3.Multiply(-1);
            }


            // Projecting onto planeXZ removes the YAxis component, and what is left is compared
            // with the reference direction.
            vecA1.Project(planeXZ);
            vecA2.Project(planeXZ);
            vecA3.Project(planeXZ);

            if (vecA1.Length > 0.000001 && !vecA1.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nDirection1 = -1;
            }
            else if (vecA1.Length < 0.000001)
            {
                // A brace running along YAxis projects to zero length and gets a shear factor of
                // 0, so its cosine term drops out of Vc.
                nDirection1 = 0;
            }

            if (vecA2.Length > 0.000001 && !vecA2.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nDirection2 = -1;
            }
            else if (vecA2.Length < 0.000001)
            {
                nDirection2 = 0;
            }

            if (vecA3.Length > 0.000001 && !vecA3.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nDirection3 = -1;
            }
            else if (vecA3.Length < 0.000001)
            {
                nDirection3 = 0;
            }

            // There is one result per load case, and the N, Nc, Vc and Mc arrays must be at least
            // as long as m_sCaseName.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                // The sine of each angle takes the part of the brace force perpendicular to the
                // column axis, and those parts are summed without sign.
                m_dfNc[i] = m_dfN1[i] * Math.Sin(dAlpha) + m_dfN2[i] * Math.Sin(dBeta1) + m_dfN3[i] * Math.Sin(dBeta2);

                // The cosine of each angle takes the part along the column, signed by the
                // direction factors found above.
                m_dfVc[i] = nDirection1 * m_dfN1[i] * Math.Cos(dAlpha) + nDirection2 * m_dfN2[i] * Math.Cos(dBeta1) + nDirection3 * m_dfN3[i] * Math.Cos(dBeta2);

                // Each lever arm is divided by 1000, so an arm of 250 with N·sin = 10 contributes
                // 2.5.
                m_dfMc[i] = nMoment1 * m_dfN1[i] * Math.Sin(dAlpha) * dA1 / 1000 + nMoment2 * m_dfN2[i] * Math.Sin(dBeta1) * dA2 / 1000 + nMoment3 * m_dfN3[i] * Math.Sin(dBeta2) * dA3 / 1000;
            }
        }


        /// <summary>
        /// WELDED CONNECTION
        /// </summary>
        private void computeForcesForWeldedConnection(
            JointFillerData fillerData,
            IPoint3d ptExteriorGusset1, IPoint3d ptExteriorGusset2)
        {
            IPlane planeXZ = (IPlane)new DSCGEOMCOMLib.planeClass();
            IPlane planeYZ = (IPlane)new DSCGEOMCOMLib.planeClass();

            #region Extract beams axis and get column, first bracing beam axis.

            // The column and the three braces are taken from the same input indices as in the
            // bolted method.
            IStraightBeam beamColumn = ((IStraightBeam)(((IStressModuleJoint)m_joint).InputObjects)[0]);
            IStraightBeam beamBrace1 = ((IStraightBeam)(((IStressModuleJoint)m_joint).InputObjects)[1]);
            IStraightBeam beamBrace2 = ((IStraightBeam)(((IStressModuleJoint)m_joint).InputObjects)[((IStressModuleJoint)m_joint).InputObjects.Count / 2]);
            IStraightBeam beamBrace3 = ((IStraightBeam)(((IStressModuleJoint)m_joint).InputObjects)[((IStressModuleJoint)m_joint).InputObjects.Count - 1]);

            #endregion

            #region Extract connection beam end coordinate system.

            ICS3d OuterCS = null;
            ICS3d OuterCSOpp = null;
            eBeamEnd beamEnd = default(eBeamEnd);
            eBeamEnd beamEndOpp = default(eBeamEnd);

            // The cut system of brace 1 against the column again supplies the plane normal and
            // origin.
            beamBrace1.getCutOuterCS(true, (IBeam)beamColumn, ref OuterCS, ref OuterCSOpp, ref beamEnd, ref beamEndOpp, true);

            IVector3d YAxis = OuterCS.ZAxis;
            IPoint3d orig = OuterCS.Origin;
            #endregion

            #region Compute Axial force components of diagonal braces at gusset at Column.([4.2] Barakat and Chen)

            IVector3d vecO2IPointOfConnBeam = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();

            IPoint3d ptPB1 = beamBrace1.PhysicalCSMid.Origin;
            IPoint3d ptPB2 = beamBrace2.PhysicalCSMid.Origin;
            IPoint3d ptPB3 = beamBrace3.PhysicalCSMid.Origin;

            // Unlike the bolted path, the planes pass through the cut system origin.
            planeXZ.CreateFromPointAndNormal(orig, YAxis);
            planeYZ.CreateFromPointAndNormal(orig, beamColumn.PhysicalCSMid.ZAxis);

            ptPB2.Project(planeXZ, beamBrace2.PhysicalCSMid.XAxis);
            ptPB3.Project(planeXZ, beamBrace3.PhysicalCSMid.XAxis);

            ptPB2.orthoProject(planeYZ);
            ptPB3.orthoProject(planeYZ);

            planeYZ.CreateFromPointAndNormal(orig, beamColumn.PhysicalCSMid.YAxis);

            ptPB2.orthoProject(planeYZ);
            ptPB3.orthoProject(planeYZ);

            vecO2IPointOfConnBeam = ptPB1.Subtract(ptPB3);

            #endregion

            #region Get the middle point of the gusset at column.

            // With no bolt group, the moment reference is the middle of the gusset edge, half of
            // m_dGussetLengthAtColumn from the first corner toward the second.
            double dHalfGussetLengthAtColumn = m_dGussetLengthAtColumn / 2;

            IPoint3d ptGussetMiddle = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            IVector3d vecGussetEdge = ptExteriorGusset2.Subtract(ptExteriorGusset1);
            ptGussetMiddle.setFrom(ptExteriorGusset1);
            vecGussetEdge.Normalize();
            vecGussetEdge.Multiply(dHalfGussetLengthAtColumn);
            ptGussetMiddle.Add(vecGussetEdge);

            #endregion

            // The brace foot points and the gusset middle are folded onto the column line through
            // the cut origin, and the reference vector is rebuilt from the final points.
            planeXZ.CreateFromPointAndNormal(orig, YAxis);
            planeYZ.CreateFromPointAndNormal(orig, beamColumn.PhysicalCSMid.ZAxis);

            ptPB1.Project(planeXZ, beamBrace1.PhysicalCSMid.XAxis);
            ptPB2.Project(planeXZ, beamBrace2.PhysicalCSMid.XAxis);
            ptPB3.Project(planeXZ, beamBrace3.PhysicalCSMid.XAxis);

            ptGussetMiddle.orthoProject(planeYZ);
            ptPB1.orthoProject(planeYZ);
            ptPB2.orthoProject(planeYZ);
            ptPB3.orthoProject(planeYZ);

            planeYZ.CreateFromPointAndNormal(orig, beamColumn.PhysicalCSMid.YAxis);

            ptGussetMiddle.orthoProject(planeYZ);
            ptPB1.orthoProject(planeYZ);
            ptPB2.orthoProject(planeYZ);
            ptPB3.orthoProject(planeYZ);

            vecO2IPointOfConnBeam = ptPB1.Subtract(ptPB3);

            #region Compute projection distances (a) of bracing beams

            // These lever arms are measured from the gusset middle instead of from the bolt
            // centre.
            double dA1 = ptGussetMiddle.DistanceTo(ptPB1);
            double dA2 = ptGussetMiddle.DistanceTo(ptPB2);
            double dA3 = ptGussetMiddle.DistanceTo(ptPB3);

            #endregion

            #region Compute oAxis - beam axis angle
            const double dPi = 3.1415927;

            // The angles are folded into [0, π/2] exactly as in the bolted path.
            double dAlpha = beamColumn.PhysicalCSMid.XAxis.GetAngle(beamBrace1.PhysicalCSMid.XAxis);

            if (dAlpha > dPi / 2) // always positive.
            {
                dAlpha = dPi - dAlpha;
            }

            double dBeta1 = beamColumn.PhysicalCSMid.XAxis.GetAngle(beamBrace2.PhysicalCSMid.XAxis);
            if (dBeta1 > dPi / 2) // always positive.
            {
                dBeta1 = dPi - dBeta1;
            }

            double dBeta2 = beamColumn.PhysicalCSMid.XAxis.GetAngle(beamBrace3.PhysicalCSMid.XAxis);
            if (dBeta2 > dPi / 2) // always positive.
            {
                dBeta2 = dPi - dBeta2;
            }

            #endregion


            int nDirection1 = 1;
            int nDirection2 = 1;
            int nDirection3 = 1;

            int nMoment1 = 1;
            int nMoment2 = 1;
            int nMoment3 = 1;

            // The moment signs follow the same test as in the bolted path, with the gusset middle
            // as origin.
            IVector3d vecA1 = ptPB1.Subtract(ptGussetMiddle);
            IVector3d vecA2 = ptPB2.Subtract(ptGussetMiddle);
            IVector3d vecA3 = ptPB3.Subtract(ptGussetMiddle);

            if (vecA1.Length > 0.000001 && !vecA1.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nMoment1 = -1;
            }
            if (vecA2.Length > 0.000001 && !vecA2.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nMoment2 = -1;
            }
            if (vecA3.Length > 0.000001 && !vecA3.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nMoment3 = -1;
            }

            // The shear signs are found from brace axes that are flipped against YAxis and then
            // projected, as in the bolted path.
            vecA1 = beamBrace1.PhysicalCSMid.XAxis;
            vecA2 = beamBrace2.PhysicalCSMid.XAxis;
            vecA3 = beamBrace3.PhysicalCSMid.XAxis;

            double dRelAngle = vecA1.GetAngle(YAxis);

            if (dRelAngle < dPi / 2)
            {
                vecA1.Multiply(-1);
            }

            dRelAngle = vecA2.GetAngle(YAxis);
            if (dRelAngle < dPi / 2)
            {
                vecA2.Multiply(-1);
            }

            dRelAngle = vecA3.GetAngle(YAxis);
            if (dRelAngle < dPi / 2)
            {
                vecA3.Multiply(-1);
            }

            vecA1.Project(planeXZ);
            vecA2.Project(planeXZ);
            vecA3.Project(planeXZ);

            if (vecA1.Length > 0.000001 && !vecA1.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nDirection1 = -1;
            }
            else if (vecA1.Length < 0.000001)
            {
                nDirection1 = 0;
            }

            if (vecA2.Length > 0.000001 && !vecA2.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nDirection2 = -1;
            }
            else if (vecA2.Length < 0.000001)
            {
                nDirection2 = 0;
            }

            if (vecA3.Length > 0.000001 && !vecA3.IsCodirectionalWithTol(vecO2IPointOfConnBeam, 0.01))
            {
                nDirection3 = -1;
            }
            else if (vecA3.Length < 0.000001)
            {
                nDirection3 = 0;
            }

            // This loop overwrites the same result arrays as the bolted method, using the same
            // three formulas.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                m_dfNc[i] = m_dfN1[i] * Math.Sin(dAlpha) + m_dfN2[i] * Math.Sin(dBeta1) + m_dfN3[i] * Math.Sin(dBeta2);

                m_dfVc[i] = nDirection1 * m_dfN1[i] * Math.Cos(dAlpha) +
                            nDirection2 * m_dfN2[i] * Math.Cos(dBeta1) +
                            nDirection3 * m_dfN3[i] * Math.Cos(dBeta2);
                m_dfMc[i] = nMoment1 * m_dfN1[i] * Math.Sin(dAlpha) * dA1 / 1000 +
                            nMoment2 * m_dfN2[i] * Math.Sin(dBeta1) * dA2 / 1000 +
                            nMoment3 * m_dfN3[i] * Math.Sin(dBeta2) * dA3 / 1000;
            }
        }

        #region Supporting functions.

        /// <summary>
        /// Get the height at which buckling works.
        /// </summary>
        /// <returns>Height at which buckling works.</returns>
        private double getBucklingHeight(JointFillerData fillerData,
			RectangularBoltPattern BoltPattern, double dDistBtwBeams, double dWeldLength, double BracingHeightAtGusset)
        {
            double dBucklingHeight;

            // No stiffeners.
            if (fillerData.nStiffener == 0)
            {
                // The gap after the first column entry is only taken when the pattern has more
                // than two column entries, and otherwise it counts as 0.
                double dDistFirstRowFirstBolt = BoltPattern.IntermedDistCols.Length > 2 ? BoltPattern.IntermedDistCols[1] : 0;
                double dDistFirstCol = 0;
                if (BoltPattern.nh != 0 && BoltPattern.nv != 0)
                {
                    // Summing every row gap except the last gives the distance from the first
                    // corner to the last bolt row, because the final entry is the remainder to the
                    // gusset end.
                    for (int i = 0; i < BoltPattern.IntermedDistRows.Length - 1; i++)
                    {
                        dDistFirstCol += BoltPattern.IntermedDistRows[i];
                    }
                }
                else
                {
                    // A pattern with no rows or no columns means a welded connection, so the weld
                    // length and the bracing height at the gusset take the place of the bolt
                    // distances.
                    dDistFirstCol = dWeldLength;
                    dDistFirstRowFirstBolt = BracingHeightAtGusset;
                }
                // Spreads the load at 30 degrees on both sides over half the distance between
                // members plus the connection length. Example: dDistBtwBeams 100, a first gap of
                // 50 and a connection length of 50 give 50 + 2 × 0.577 × 100 = 165.5.
                dBucklingHeight = dDistFirstRowFirstBolt + 2 * Math.Tan(Math.PI / 6) * (dDistBtwBeams / 2 + dDistFirstCol);
            }
            // Stiffneners were added.
            else
            {
                // With stiffeners the height depends only on the plate yield strength and the
                // stiffener thickness. Example: Fy 355 and thickness 10 give 30 × √(235/355) + 10
                // ≈ 24.4 + 10 = 34.4.
                dBucklingHeight = 30 * Math.Sqrt(235 / m_PlateMaterial.Fy) + fillerData.dStiffThickness;
            }

            return dBucklingHeight;
        }
        #endregion
    }
    #endregion
}
