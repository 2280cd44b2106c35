/*
 * Derives buckling lengths, a Whitmore-related length and stiffener widths for the gusset plate of
 * one brace, then checks the gusset-to-brace weld. The brace is the input object at nDiagIndex and
 * the beam is always input object 0. Any other index than 1 or 2 selects the third diagonal's
 * data. The geometry works from the cut coordinate system where the brace meets the beam. It
 * intersects lines with the brace and beam solids. When a solid intersection throws, it falls back
 * to the brace profile polygon or to profile depths. The weld check feeds per-diagonal weld data,
 * thicknesses and material strengths into WeldStrengthCheck and maps its result to a joint status.
 */
using System;
using AstSTEELAUTOMATIONLib;
using planeClass = DSCGEOMCOMLib.planeClass;
using Point3dClass = DSCGEOMCOMLib.Point3dClass;
using Line3dClass = DSCGEOMCOMLib.Line3dClass;
using Vector3dClass = DSCGEOMCOMLib.Vector3dClass;
using Point3dArrayClass = DSCGEOMCOMLib.Point3dArrayClass;
using eErrorCode = CyvaBex.CheckState;

namespace CyvaBex
{
    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        /// All seven results are set to zero first, so an early return leaves the remaining outputs
        /// at zero. The two returns when no line hits the brace leave every output at zero. The
        /// return when the beam face normal is parallel to the brace keeps dL1, dL2, dL3 and
        /// dLWhitmore but leaves both stiffener widths at zero. dWhitmoreLength is the width spread
        /// symmetrically across the brace when measuring dL2 and dL3.
        /// </summary>
        private void computeGussetBucklingLengths(JointFillerData fillerData, double dWhitmoreLength, out double dL1, out double dL2, out double dL3, out double dStiff1Width, out double dStiff2Width, out double dLWhitmore, int nDiagIndex)
        {
            dStiff1Width = 0.0;
            dStiff2Width = 0.0;
            dLWhitmore = 0.0;
            dL1 = 0;
            dL2 = 0;
            dL3 = 0;

            // Index 0 of InputObjects is taken as the supporting beam; nDiagIndex picks which
            // brace is measured.
            IStraightBeam beam = (IStraightBeam)(m_joint.InputObjects[0]);
            IStraightBeam brace = (IStraightBeam)m_joint.InputObjects[nDiagIndex];
            IPoint3d braceMid = brace.PhysicalCSMid.Origin;
            IVector3d braceXAxisDir = brace.PhysicalCSMid.XAxis;
            ICS3d beamCutCS = null, braceCutCS = null;
            eBeamEnd beamCutCS_End = default(eBeamEnd), braceCutCS_End = default(eBeamEnd);
            // Gets the cut coordinate system on the beam side. Its Z axis and origin define the
            // beam face plane used for every later projection, and beamCutCS_End tells which brace
            // end is cut.
            brace.getCutOuterCS(true, (IBeam)beam, ref beamCutCS, ref braceCutCS, ref beamCutCS_End, ref braceCutCS_End, true);
            IVector3d FaceNormal = beamCutCS.ZAxis;
            IPoint3d FaceOrigin = beamCutCS.Origin;

            // Reverses the brace X direction when the cut end flag is BEAMEND_START, so later
            // projections along braceXAxisDir use the flipped direction.
            if (beamCutCS_End == eBeamEnd.BEAMEND_START)
                braceXAxisDir.Multiply(-1);

            IPlane BrPerpendicularPlane = (IPlane)new planeClass();
            IVector3d ldBrace, opBrace;
            bool isRotated;
            // For an unrotated main beam, the load direction ldBrace is the brace Z axis and the
            // out-of-plane direction opBrace is its Y axis. For a rotated one, the two axes swap.
            Utils.isMainBeamRotated(brace, beam, out isRotated, true);
            if (!isRotated)
            {
                ldBrace = brace.PhysicalCSMid.ZAxis;
                opBrace = brace.PhysicalCSMid.YAxis;
            }
            else
            {
                ldBrace = brace.PhysicalCSMid.YAxis;
                opBrace = brace.PhysicalCSMid.ZAxis;
            }

            IPoint3d BrPerpendicularPlanePoint = beamCutCS.Origin;

            IPlane AuxFacePlane = (IPlane)new planeClass();
            IPoint3d QPoint = (IPoint3d)new Point3dClass();

            double DistFromCorner;
            // Distances are stored per diagonal, so index 1 and 2 read their own fields and every
            // other index reads the third diagonal's field.
            if (1 == nDiagIndex)
                DistFromCorner = fillerData.dDist2Diag1;
            else if (2 == nDiagIndex)
                DistFromCorner = fillerData.dDist2Diag2;
            else
                DistFromCorner = fillerData.dDist2Diag3;

            // Shifts the cut origin by DistFromCorner against the face normal. For example, a
            // distance of 50 moves the point 50 units to the opposite side of ZAxis.
            FaceNormal.Normalize();
            FaceNormal.Multiply(-DistFromCorner);
            BrPerpendicularPlanePoint.Add(FaceNormal);
            // For a positive distance, the flip and normalize restore FaceNormal to the unit
            // normal in its original direction before it is used as the auxiliary plane's normal.
            FaceNormal.Multiply(-1);
            FaceNormal.Normalize();
            // This first auxiliary plane passes through the beam's mid origin, perpendicular to
            // the brace axis. It is only used to flatten the four reference points.
            AuxFacePlane.CreateFromPointAndNormal(beam.PhysicalCSMid.Origin, braceXAxisDir);

            IPoint3d ref1Start = null, ref2Start = null, ref1End = null, ref2End = null;
            IVector3d refAxis = null;
            // Only the four returned points are kept; refAxis is overwritten by each call and not
            // used afterwards.
            brace.getRefAxisWCS(eProfRefAxis.REFAXIS_U, ref ref1Start, ref refAxis);
            brace.getRefAxisWCS(eProfRefAxis.REFAXIS_V, ref ref2Start, ref refAxis);
            brace.getRefAxisWCS(eProfRefAxis.REFAXIS_RU, ref ref1End, ref refAxis);
            brace.getRefAxisWCS(eProfRefAxis.REFAXIS_RV, ref ref2End, ref refAxis);
            // The reference points are moved orthogonally onto the plane through the beam's mid
            // origin, so all four start in one common cross-section.
            ref1Start.orthoProject(AuxFacePlane);
            ref2Start.orthoProject(AuxFacePlane);
            ref1End.orthoProject(AuxFacePlane);
            ref2End.orthoProject(AuxFacePlane);
            // The auxiliary plane is rebuilt through the offset point with the face normal. Each
            // reference point is then projected onto it along the brace axis rather than
            // orthogonally.
            AuxFacePlane.CreateFromPointAndNormal(BrPerpendicularPlanePoint, FaceNormal);
            IPoint3d proj1Start = (IPoint3d)new Point3dClass();
            IPoint3d proj2Start = (IPoint3d)new Point3dClass();
            IPoint3d proj1End = (IPoint3d)new Point3dClass();
            IPoint3d proj2End = (IPoint3d)new Point3dClass();
            proj1Start.setFrom(ref1Start);
            proj1Start.Project(AuxFacePlane, braceXAxisDir);
            proj2Start.setFrom(ref2Start);
            proj2Start.Project(AuxFacePlane, braceXAxisDir);
            proj1End.setFrom(ref1End);
            proj1End.Project(AuxFacePlane, braceXAxisDir);
            proj2End.setFrom(ref2End);
            proj2End.Project(AuxFacePlane, braceXAxisDir);

            // Starting at Double.MinValue guarantees the first candidate is always taken. The
            // reference point whose projection lies farthest from it becomes the origin of the
            // brace-perpendicular plane. Ties keep the earlier candidate.
            double maxDist = Double.MinValue;
            
            double d = ref1Start.DistanceTo(proj1Start);
            if (maxDist < d)
            {
                maxDist = d;
                BrPerpendicularPlanePoint = proj1Start;
            }
            d = ref2Start.DistanceTo(proj2Start);
            if (maxDist < d)
            {
                maxDist = d;
                BrPerpendicularPlanePoint = proj2Start;
            }
            d = ref1End.DistanceTo(proj1End);
            if (maxDist < d)
            {
                maxDist = d;
                BrPerpendicularPlanePoint = proj1End;
            }
            d = ref2End.DistanceTo(proj2End);
            if (maxDist < d)
            {
                maxDist = d;
                BrPerpendicularPlanePoint = proj2End;
            }

            // This plane is perpendicular to the brace axis and passes through the chosen
            // projected point. braceMid is flattened onto it later.
            BrPerpendicularPlane.CreateFromPointAndNormal(BrPerpendicularPlanePoint, braceXAxisDir);

            ILine3d ldBraceLine = (ILine3d)new Line3dClass();
            ldBraceLine.CreateFromVectorAndPoint(BrPerpendicularPlanePoint, ldBrace);
            try
            {
                // Intersects a line through the chosen point along ldBrace with the brace's
                // operational solid. The end of the hit list farther from the point becomes
                // QPoint. With no hits the method returns with all outputs zero.
                IPoint3dArray arrIntersPoints = brace.getAstModeler(eBodyContext.ASTBODYCTXT_OPERATIONAL).intersectWithLine(ldBraceLine);
                if ((int)arrIntersPoints.Count > 0)
                {
                    double dist1 = arrIntersPoints[0].DistanceTo(BrPerpendicularPlanePoint);
                    double dist2 = arrIntersPoints[(int)arrIntersPoints.Count - 1].DistanceTo(BrPerpendicularPlanePoint);
                    if (dist1 > dist2)
                    {
                        QPoint.setFrom(arrIntersPoints[0]);
                    }
                    else
                        QPoint.setFrom(arrIntersPoints[(int)arrIntersPoints.Count - 1]);
                }
                else
                    return;
            }
            catch (Exception)
            {
                // Fallback when the solid intersection throws. The outer profile polygon is
                // transformed into the start or end coordinate system, matching the cut end flag,
                // so it sits at the brace end.
                IProfType brProf = brace.getProfType();
                IAugPolygon3d brAugPoly = brProf.getOuterAugPolygon(countFillets: true, arcLength: 0.0001, mergeColinear: false, countBoltHoles: false);
                brAugPoly.TransformBy(brace.getMatSysAsXY2Sys());
                if (beamCutCS_End == eBeamEnd.BEAMEND_START)
                    brAugPoly.TransformBy(brace.PhysicalCSStart.Matrix3d);
                else
                    brAugPoly.TransformBy(brace.PhysicalCSEnd.Matrix3d);
                    

                IPlane BrPPlane = (IPlane)new planeClass();
                BrPPlane.CreateFromPointAndNormal(BrPerpendicularPlanePoint, brace.PhysicalCSMid.XAxis);
                // Flattening the polygon onto the plane through the chosen point lets the ldBrace
                // line, which lies in that plane, cut the outline.
                brAugPoly.orthoProject(BrPPlane);

                IPoint3dArray arrIntersCurve = brAugPoly.IntersectWithCurve((ICurve3d)ldBraceLine);
                if ((int)arrIntersCurve.Count > 0)
                {
                    double dist1 = arrIntersCurve[0].DistanceTo(BrPerpendicularPlanePoint);
                    double dist2 = arrIntersCurve[(int)arrIntersCurve.Count - 1].DistanceTo(BrPerpendicularPlanePoint);
                    if (dist1 > dist2)
                    {
                        QPoint.setFrom(arrIntersCurve[0]);
                    }
                    else
                        QPoint.setFrom(arrIntersCurve[(int)arrIntersCurve.Count - 1]);
                }
                else
                    return;

                // Only the direction toward the farther hit is kept. QPoint is then rebuilt at a
                // distance equal to the profile depth. For example, a hit 80 away and a THICK12 of
                // 150 place QPoint 150 away along that direction.
                IVector3d vtBrRel = QPoint.Subtract(BrPerpendicularPlanePoint);

                IVector3d brYAxis = brace.PhysicalCSMid.YAxis;
                IVector3d brZAxis = brace.PhysicalCSMid.ZAxis;

                IVector3d beamYAxis = beam.PhysicalCSMid.YAxis;
                IVector3d beamZAxis = beam.PhysicalCSMid.ZAxis;

                bool parallelXs = brYAxis.IsParallelWith(beamYAxis);
                bool parallelZs = brYAxis.IsParallelWith(beamZAxis);

                IProfType braceProf = brace.getProfType();
                double depth;
                // The profile dimension is THICK12 when the brace Y axis is parallel to the beam's
                // Y or Z axis, otherwise THICK13.
                if (parallelXs || parallelZs)
                    depth = braceProf.getGeometricalData(eProfCommonData.PROFDATA_THICK12);
                else
                    depth = braceProf.getGeometricalData(eProfCommonData.PROFDATA_THICK13);
                
                QPoint.setFrom(BrPerpendicularPlanePoint);
                vtBrRel.Normalize();
                vtBrRel.Multiply(depth);
                QPoint.Add(vtBrRel);
            }

            // FaceNormal is read again from beamCutCS because the variable was scaled and flipped
            // above. The column plane needs the face normal at the cut origin.
            FaceNormal = beamCutCS.ZAxis;
            FaceOrigin = beamCutCS.Origin;

            // braceMid was read from the brace's mid system at the start. Projecting it onto the
            // perpendicular plane places the reference centre level with the chosen point.
            braceMid.orthoProject(BrPerpendicularPlane);

            IPlane ColPlane = (IPlane)new planeClass();
            IPlane OutPlane = (IPlane)new planeClass();

            // ColPlane is the beam face at the cut. Every buckling length below is a distance from
            // a point to this plane, measured along the brace axis.
            ColPlane.CreateFromPointAndNormal(FaceOrigin, FaceNormal);

            IVector3d CtoQ = QPoint.Subtract(BrPerpendicularPlanePoint);

            OutPlane.CreateFromPointAndNormal(QPoint, CtoQ);

            IPoint3d ldpoint = (IPoint3d)new Point3dClass();
            IPoint3d projPointcog = (IPoint3d)new Point3dClass();

            ldpoint.setFrom(braceMid);

            braceXAxisDir.Normalize();
            // Like the distance from the corner, the bolt distance is picked per diagonal, with
            // any index other than 1 and 2 using the third.
            double dDistBolt = (1 == nDiagIndex) ? fillerData.dDistBoltDiag1 : (2 == nDiagIndex) ? fillerData.dDistBoltDiag2 : fillerData.dDistBoltDiag3;
            // When the brace's bolt distance is zero, braceXAxisDir stays a unit vector, so ldpoint
            // moves by just one model unit along the brace.
            if (dDistBolt != 0)
                braceXAxisDir.Multiply(dDistBolt);

            // braceXAxisDir keeps this scaled length from here on, so each later Add of it applies
            // the same bolt-distance offset.
            ldpoint.Add(braceXAxisDir);

            // dL1 is the distance from the offset centre point to the beam face, measured along
            // the brace axis.
            projPointcog.setFrom(ldpoint);
            projPointcog.Project(ColPlane, braceXAxisDir);

            //Gusset buckling length parallel to the beam flange
            dL1 = ldpoint.DistanceTo(projPointcog);

            IPoint3d ldPointhalf1 = (IPoint3d)new Point3dClass();
            IPoint3d ldPointhalf2 = (IPoint3d)new Point3dClass();

            ldPointhalf1.setFrom(braceMid);
            ldPointhalf2.setFrom(braceMid);

            ldPointhalf1.Add(braceXAxisDir);
            ldPointhalf2.Add(braceXAxisDir);

            // The two half points sit half the Whitmore width either side of the offset centre
            // along ldBrace. For example, a width of 200 gives offsets of +100 and -100. The final
            // flip and normalize leave ldBrace as a unit vector in its original direction.
            ldBrace.Normalize();
            ldBrace.Multiply(dWhitmoreLength / 2);

            ldPointhalf1.Add(ldBrace);
            ldBrace.Normalize();
            ldBrace.Multiply(-dWhitmoreLength / 2);
            ldPointhalf2.Add(ldBrace);
            ldBrace.Multiply(-1);
            ldBrace.Normalize();

            IPoint3d projpoint1 = (IPoint3d)new Point3dClass();
            IPoint3d projpoint2 = (IPoint3d)new Point3dClass();
            projpoint1.setFrom(ldPointhalf1);
            projpoint2.setFrom(ldPointhalf2);
            projpoint1.Project(ColPlane, braceXAxisDir);
            projpoint2.Project(ColPlane, braceXAxisDir);

            // dL2 takes the shorter of the two face distances and dL3 the longer. Because both
            // points share the same offset along the brace, the difference comes from how the beam
            // face slopes across the width.
            dL2 = Math.Min(ldPointhalf1.DistanceTo(projpoint1), ldPointhalf2.DistanceTo(projpoint2));

            dL3 = Math.Max(ldPointhalf1.DistanceTo(projpoint1), ldPointhalf2.DistanceTo(projpoint2));

            //Buckling length between the bolt group and the weld line
            IPoint3d ptOuterEnd = (IPoint3d)new Point3dClass();
            // The half point nearer the beam face is the outer end used for the Whitmore length;
            // on a tie the second half point is used.
            if (ldPointhalf1.DistanceTo(projpoint1) < ldPointhalf2.DistanceTo(projpoint2))
                ptOuterEnd.setFrom(ldPointhalf1);
            else
                ptOuterEnd.setFrom(ldPointhalf2);

            IPoint3d ptOrig = (IPoint3d)new Point3dClass();
            ptOrig.setFrom(braceMid);
            ptOrig.Add(braceXAxisDir);

            // The line runs from the outer end outward, away from the offset centre. If
            // dWhitmoreLength is zero, both half points equal the centre and this vector is zero.
            IVector3d ldLenthVec = ptOuterEnd.Subtract(ptOrig);

            ILine3d ldLenth = (ILine3d)new Line3dClass();
            ldLenth.CreateFromVectorAndPoint(ptOuterEnd, ldLenthVec);

            try
            {
                //Whitmore length
                IAstModeler ModelerWeldLen = brace.getAstModeler(eBodyContext.ASTBODYCTXT_OPERATIONAL);
                // The hits with the brace solid are ordered along the outward direction, and
                // dLWhitmore is the distance from the outer end to the first one. With no hits
                // dLWhitmore stays zero.
                IPoint3dArray arrPtsIntWeld = ModelerWeldLen.intersectWithLine(ldLenth);

                if ((int)arrPtsIntWeld.Count > 0)
                {
                    Utils.SortPoints(ref arrPtsIntWeld, ldLenthVec);
                    dLWhitmore = ptOuterEnd.DistanceTo(arrPtsIntWeld[0]);
                }
            }
            catch(Exception)
            {
                // Fallback when the intersection throws. It uses QPoint and the chosen plane
                // point, both shifted by the bolt offset, as the two candidate edge points and
                // takes the first after sorting.
                IPoint3dArray arrPtsInt = (IPoint3dArray)new Point3dArrayClass();

                IPoint3d ptTemp1 = (IPoint3d)new Point3dClass();
                IPoint3d ptTemp2 = (IPoint3d)new Point3dClass();
                ptTemp1.setFrom(QPoint);
                ptTemp1.Add(braceXAxisDir);
                ptTemp2.setFrom(BrPerpendicularPlanePoint);
                ptTemp2.Add(braceXAxisDir);

                arrPtsInt.Add(ptTemp1);
                arrPtsInt.Add(ptTemp2);

                Utils.SortPoints(ref arrPtsInt, ldLenthVec);
                dLWhitmore = ptOuterEnd.DistanceTo(arrPtsInt[0]);
            }
            
            //Get the stiffener width
            brace.getCutOuterCS(true, (IBeam)beam, ref beamCutCS, ref braceCutCS, ref beamCutCS_End, ref braceCutCS_End, true);
            // The cut coordinate systems are obtained again here. The negated face normal serves
            // as one factor of the direction that orders fallback intersection points.
            IVector3d negBmFacNrm = beamCutCS.ZAxis;
            negBmFacNrm.Multiply(-1);
            negBmFacNrm.Normalize();
            IPoint3d BrEndPoint, BrStartPoint;

            // braceDir points from the end named by beamCutCS_End toward the brace's other end.
            if (beamCutCS_End == eBeamEnd.BEAMEND_END)
            {
                BrEndPoint = brace.EndPoint;
                BrStartPoint = brace.StartPoint;
            }
            else
            {
                BrStartPoint = brace.EndPoint;
                BrEndPoint = brace.StartPoint;
            }

            IVector3d braceDir = BrStartPoint.Subtract(BrEndPoint);
            braceDir.Normalize();
            IVector3d perpDir;
            // A cross product of parallel vectors has no direction, so a brace along the face
            // normal returns here with both stiffener widths zero.
            if (!negBmFacNrm.IsParallelWith(braceDir))
            {
                perpDir = negBmFacNrm.CrossProduct(braceDir);
            }
            else
                return;

            perpDir.Normalize();

            ICS3d outerctscbrace;
            IVector3d beamprojectionvector = (IVector3d)new Vector3dClass();

            bool isparrallelY = false;
            bool isparrallelZ = false;

            IVector3d braceZAxis = brace.PhysicalCSMid.ZAxis;

            IVector3d beamYDir = beam.PhysicalCSMid.YAxis;
            IVector3d beamZDir = beam.PhysicalCSMid.ZAxis;

            isparrallelY = braceZAxis.IsParallelWith(beamYDir);
            isparrallelZ = braceZAxis.IsParallelWith(beamZDir);

            // When the brace Z axis is parallel to the beam Y or Z axis, the top-of-beam system's
            // Z axis gives the sort direction; otherwise the rotated variant's Y axis does.
            if (isparrallelZ || isparrallelY)
            {
                getCoordSystemForTopOfBeam(beamCutCS_End, nDiagIndex, out outerctscbrace);
                beamprojectionvector.setFrom(outerctscbrace.ZAxis);
            }
            else
            {
                getCoordSystemForTopOfBeamRotated(beamCutCS_End, nDiagIndex, out outerctscbrace);
                beamprojectionvector.setFrom(outerctscbrace.YAxis);
            }

            IPoint3d p1, p2;

            try
            {
                // The brace's SMARTSOLIDMINUS body is cut by a line through braceMid across the
                // brace (opBrace). The outermost hits bound the gusset region.
                IAstModeler ModelerBeam = brace.getAstModeler(eBodyContext.ASTBODYCTXT_SMARTSOLIDMINUS);

                ldLenth = (ILine3d)new Line3dClass();
                ldLenth.CreateFromVectorAndPoint(braceMid, opBrace);
                IPoint3dArray arrPtsInt = ModelerBeam.intersectWithLine(ldLenth);

                // The negated projection vector orders both the brace hits and, later, the beam
                // hits, so p1 and p2 refer to the same sides in both lists.
                beamprojectionvector.Multiply(-1);

                if ((int)arrPtsInt.Count > 0)
                {
                    Utils.SortPoints(ref arrPtsInt, beamprojectionvector);

                    p1 = arrPtsInt[0];
                    p2 = arrPtsInt[(int)arrPtsInt.Count - 1];

                    IPoint3d braceMidPoint = (IPoint3d)new Point3dClass();

                    double dLength;
                    // For a nonzero centred flag, p1 is moved half the p1–p2 distance toward p2,
                    // which is the midpoint. For example, hits 30 apart move p1 by 15.
                    if ((int)fillerData.nGussetPlCentered != 0)
                    {
                        IVector3d ldMid = p1.Subtract(p2);
                        dLength = p1.DistanceTo(p2) / 2;
                        ldMid.Normalize();
                        ldMid.Multiply(-dLength);
                        p1.Add(ldMid);
                    }

                    //Move the stiffener face to the middle of the gusset plate
                    BrPerpendicularPlane.CreateFromPointAndNormal(beam.PhysicalCSMid.Origin, FaceNormal);
                    // The reference point is carried along the brace axis onto a plane through the
                    // beam's mid origin, parallel to the cut face. Stiffener widths are measured
                    // from there.
                    p1.Project(BrPerpendicularPlane, braceXAxisDir);

                    braceMidPoint.setFrom(p1);

                    // A line through the reference point across the brace is cut with the beam's
                    // operational body. The outermost beam hits on each side give the two raw
                    // stiffener widths.
                    IAstModeler ModelerColumn = beam.getAstModeler(eBodyContext.ASTBODYCTXT_OPERATIONAL);
                    ldLenth.CreateFromVectorAndPoint(p1, opBrace);

                    arrPtsInt = ModelerColumn.intersectWithLine(ldLenth);
                  
                    if ((int)arrPtsInt.Count > 0)
                    {
                        p1 = arrPtsInt[0];
                        p2 = arrPtsInt[(int)arrPtsInt.Count - 1];

                        Utils.SortPoints(ref arrPtsInt, beamprojectionvector);

                        p1 = arrPtsInt[0];
                        p2 = arrPtsInt[(int)arrPtsInt.Count - 1];

                        dStiff1Width = p1.DistanceTo(braceMidPoint);
                        dStiff2Width = p2.DistanceTo(braceMidPoint);

                        // With a centred gusset, half the plate thickness is taken off each side.
                        // For example, raw widths 120 and 80 with a 10 plate become 115 and 75.
                        // nStiffener 1 keeps only the first width and 2 keeps only the second.
                        if ((int)fillerData.nGussetPlCentered != 0)
                        {
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness / 2;
                            dStiff2Width = dStiff2Width - fillerData.dPlateThickness / 2;

                            if (1 == fillerData.nStiffener)
                                dStiff2Width = 0;
                            else if (2 == fillerData.nStiffener)
                                dStiff1Width = 0;
                        }
                        else
                        {
                            // With an offset gusset, the full plate thickness is taken off the
                            // first side only. nStiffener 1 zeroes the second width, 2 zeroes the
                            // first and leaves the second unreduced, and any other value keeps
                            // both.
                            if (1 == fillerData.nStiffener)
                            {
                                dStiff2Width = 0;
                                dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                            }
                            else if (2 == fillerData.nStiffener)
                                dStiff1Width = 0;
                            else
                            {
                                dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Fallback when the solid intersections throw. The brace profile outline is placed
                // at the cut end and flattened at braceMid, and its hits with the cross line are
                // ordered along perpDir.
                IProfType braceProf = brace.getProfType();
                IAugPolygon3d braceAugPoly = braceProf.getOuterAugPolygon(countFillets: true, arcLength: 0.0001, mergeColinear: false, countBoltHoles: false);
                braceAugPoly.TransformBy(brace.getMatSysAsXY2Sys());
                if (beamCutCS_End == eBeamEnd.BEAMEND_START)
                    braceAugPoly.TransformBy(brace.PhysicalCSStart.Matrix3d);
                else
                    braceAugPoly.TransformBy(brace.PhysicalCSEnd.Matrix3d);


                IPlane BrPPlane = (IPlane)new planeClass();
                BrPPlane.CreateFromPointAndNormal(braceMid, braceXAxisDir);

                ldLenth.CreateFromVectorAndPoint(braceMid, opBrace);
                braceAugPoly.orthoProject(BrPPlane);

                // With no outline hits the catch does nothing more, so both stiffener widths stay
                // zero.
                IPoint3dArray arrIntersCurve = braceAugPoly.IntersectWithCurve((ICurve3d)ldLenth);
                if ((int)arrIntersCurve.Count > 0)
                {
                    Utils.SortPoints(ref arrIntersCurve, perpDir);

                    p1 = arrIntersCurve[0];
                    p2 = arrIntersCurve[(int)arrIntersCurve.Count - 1];

                    IPoint3d braceMidPoint = (IPoint3d)new Point3dClass();
                    double dLength;
                    // The same midpoint shift and projection onto the plane through the beam's mid
                    // origin as in the solid path build the reference point.
                    if ((int)fillerData.nGussetPlCentered != 0)
                    {
                        IVector3d ldMid = p1.Subtract(p2);
                        dLength = p1.DistanceTo(p2) / 2;
                        ldMid.Normalize();
                        ldMid.Multiply(-dLength);
                        p1.Add(ldMid);
                    }

                    //Move the stiffener face to the middle of the gusset plate
                    BrPerpendicularPlane.CreateFromPointAndNormal(beam.PhysicalCSMid.Origin, FaceNormal);
                    p1.Project(BrPerpendicularPlane, braceXAxisDir);

                    braceMidPoint.setFrom(p1);

                    //Get perpendicular column outer points
                    IPoint3d colMiddle = beam.PhysicalCSMid.Origin;
                    IVector3d bmAxisDir = brace.PhysicalCSMid.YAxis;
                    IVector3d bmNormal = brace.PhysicalCSMid.ZAxis;
                    IVector3d colAxisDir = beam.PhysicalCSMid.YAxis;

                    bool isparallelcheck1 = colAxisDir.IsParallelWith(bmAxisDir);
                    bool isnormalparallel = colAxisDir.IsParallelWith(bmNormal);

                    // Instead of cutting the beam solid, the beam flanks are taken as half the
                    // profile depth either side of its mid line. The depth is THICK12 when the
                    // beam Y axis is parallel to the brace Y or Z axis, otherwise THICK13.
                    IProfType beamProf = beam.getProfType();
                    double dPerpToCol;
                    if (isparallelcheck1 || isnormalparallel)
                        dPerpToCol = beamProf.getGeometricalData(eProfCommonData.PROFDATA_THICK12);
                    else
                        dPerpToCol = beamProf.getGeometricalData(eProfCommonData.PROFDATA_THICK13);

                    IPoint3d colUpPoint, colDownPoint;
                    colUpPoint = (IPoint3d)new Point3dClass();
                    colDownPoint = (IPoint3d)new Point3dClass();
                    IPlane ColMidPlane = (IPlane)new planeClass();
                    // Flattening the beam's mid origin onto a plane through p1, normal to the beam
                    // axis, puts the flank points level with the reference point.
                    ColMidPlane.CreateFromPointAndNormal(p1, beam.PhysicalCSMid.XAxis);
                    colMiddle.orthoProject(ColMidPlane);
                    colUpPoint.setFrom(colMiddle);
                    colDownPoint.setFrom(colMiddle);
                    opBrace.Normalize();
                    // For example, a depth of 300 places the two flank points 150 either side
                    // along opBrace. The later flip leaves opBrace scaled to half the depth, not
                    // unit length.
                    opBrace.Multiply(dPerpToCol / 2);
                    colUpPoint.Add(opBrace);
                    opBrace.Multiply(-1);
                    colDownPoint.Add(opBrace);

                    IPoint3dArray inputPts = (IPoint3dArray)new Point3dArrayClass();
                    inputPts.Add(colDownPoint);
                    inputPts.Add(colUpPoint);

                    opBrace.Multiply(-1);
                    p1 = inputPts[0];
                    p2 = inputPts[1];

                    // The flank points are ordered along perpDir, so the first width is measured
                    // to the flank first in that direction.
                    Utils.SortPoints(ref inputPts, perpDir);

                    p1 = inputPts[0];
                    p2 = inputPts[1];

                    dStiff1Width = p1.DistanceTo(braceMidPoint);
                    dStiff2Width = p2.DistanceTo(braceMidPoint);

                    // The plate-thickness deductions and nStiffener choices repeat the solid-path
                    // rules exactly.
                    if ((int)fillerData.nGussetPlCentered != 0)
                    {
                        dStiff1Width = dStiff1Width - fillerData.dPlateThickness / 2;
                        dStiff2Width = dStiff2Width - fillerData.dPlateThickness / 2;

                        if (1 == fillerData.nStiffener)
                            dStiff2Width = 0;
                        else if (2 == fillerData.nStiffener)
                            dStiff1Width = 0;
                    }
                    else
                    {
                        if (1 == fillerData.nStiffener)
                        {
                            dStiff2Width = 0;
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                        }
                        else if (2 == fillerData.nStiffener)
                            dStiff1Width = 0;
                        else
                        {
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                        }

                    }

                }
            }
        }
        
        


        /// <summary>
        /// Builds the weld inputs for the gusset-to-brace weld of one diagonal and runs
        /// WeldStrengthCheck against the absolute axial force for nTorsorsIndex. Any result other
        /// than Error_NoError gives JOINTSTATUS_NOT_OK_EDIT. The check writes its own chapter into
        /// Report, which is opened here first.
        /// </summary>
        private eJointStatus checkWeldAtBrace(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex, int nDiagIndex)
        {
            eJointStatus Status = eJointStatus.JOINTSTATUS_OK;

            bool isMainBeamRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[nDiagIndex], (IBeam)m_joint.InputObjects[0], out isMainBeamRotated, true);

            double dtw;
            double dL;
            // Weld size and length come from the filler data of the chosen diagonal; any index
            // other than 1 and 2 uses the third set.
            if (1 == nDiagIndex)
            {
                dtw = fillerData.dDiagGussetWeldTh1;
                dL = fillerData.dWeldLength1;
            }
            else if (2 == nDiagIndex)
            {
                dtw = fillerData.dDiagGussetWeldTh2;
                dL = fillerData.dWeldLength2;
            }
            else
            {
                dtw = fillerData.dDiagGussetWeldTh3;
                dL = fillerData.dWeldLength3;
            }

            int iItr;

            // With a bolt pattern that has both nv and nh nonzero, the weld length is replaced by
            // the sum of IntermedDistRows. For example, rows of 70 and 70 give a length of 140.
            if (0 != BoltPattern.nv && 0 != BoltPattern.nh)
            {
                dL = 0;
                for (iItr = 0; iItr < BoltPattern.IntermedDistRows.Length; iItr++)
                {
                    dL += BoltPattern.IntermedDistRows[iItr];
                }
            }

            // Scanning stops at the first created object whose role name is "Weld". A result other
            // than -1 from IsCombiWelding switches the check to two connected parts. With no such
            // object, nTwin stays -1 and one part is used.
            int nNumAngles = 1; 
            int nTwin = -1;
            double[] ThkAngles = new double[2];
            double[] FuAngles = new double[2];
            int nCount = (int)m_joint.CreatedObjects.Count;
            for (int i = 0; i < nCount; ++i)
            {
                if (((IRole)m_joint.CreatedObjects[i].RoleObject).Name.ToString() == "Weld")
                {
                    nTwin = ((IWeld)m_joint.CreatedObjects[i]).IsCombiWelding();
                    break;
                }
            }
            if (nTwin != -1)
                nNumAngles = 2;

            // Both entries of the thickness and strength arrays are always filled: the gusset
            // plate first, then the brace.
            ThkAngles[0] = fillerData.dPlateThickness; // dThick

            // The brace part thickness is the profile's THICK3 when the main beam is rotated
            // relative to the brace, otherwise THICK4.
            if (isMainBeamRotated)
                ThkAngles[1] = ((IBeam)m_joint.InputObjects[nDiagIndex]).getProfType().getGeometricalData(eProfCommonData.PROFDATA_THICK3);
            else
                ThkAngles[1] = ((IBeam)m_joint.InputObjects[nDiagIndex]).getProfType().getGeometricalData(eProfCommonData.PROFDATA_THICK4);

            // The gusset uses the plate material's Fu and the brace uses the material of its own
            // diagonal.
            FuAngles[0] = m_PlateMaterial.Fu;
            if (1 == nDiagIndex)
                FuAngles[1] = m_Diagonal1Material.Fu;
            else if (2 == nDiagIndex)
                FuAngles[1] = m_Diagonal2Material.Fu;
            else
                FuAngles[1] = m_Diagonal3Material.Fu;

            if (1 == nDiagIndex)
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld1"]);
            else if (2 == nDiagIndex)
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld2"]);
            else
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld3"]);

            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dL, dtw, m_dfFEXX, nNumAngles, ThkAngles, FuAngles, false);
            // Two identical connected objects are counted only when nGussetPlCentered equals
            // exactly 2. Every input besides the main beam counts as an additional identical
            // object with the same weld size and length.
            WeldCheck.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            WeldCheck.NumberOfIdenticalConnObjsAdditional = (int)m_joint.InputObjects.Count - 1;
            WeldCheck.WeldThicknessAdditional = dtw;
            WeldCheck.WeldLengthAdditional = dL;

            // The force is taken as an absolute value, so tension and compression are checked the
            // same way.
            if (1 == nDiagIndex)
                Status = WeldCheck.Check(Math.Abs(m_dfP1[nTorsorsIndex])) == eErrorCode.Error_NoError ? eJointStatus.JOINTSTATUS_OK : eJointStatus.JOINTSTATUS_NOT_OK_EDIT;
            else if (2 == nDiagIndex)
                Status = WeldCheck.Check(Math.Abs(m_dfP2[nTorsorsIndex])) == eErrorCode.Error_NoError ? eJointStatus.JOINTSTATUS_OK : eJointStatus.JOINTSTATUS_NOT_OK_EDIT;
            else
                Status = WeldCheck.Check(Math.Abs(m_dfP3[nTorsorsIndex])) == eErrorCode.Error_NoError ? eJointStatus.JOINTSTATUS_OK : eJointStatus.JOINTSTATUS_NOT_OK_EDIT;

            return Status;
        }

    }
}
