/*
 * Computes the widths of the two stiffeners beside a gusset plate where one diagonal meets the
 * chord. It intersects lines with the solid bodies of the diagonal and the chord, and falls back
 * to the diagonal's profile outline when the modeler throws. getStiffenerWidth reads its beams
 * from the shared m_joint field: the chord is InputObjects[0] and the diagonal is chosen by index.
 * It first finds a reference point on the diagonal near the plate, then measures across the chord,
 * then trims the raw distances by plate thickness. A separate helper averages running sums over a
 * distance array.
 */
using System;
using System.Windows.Forms;

namespace EC3JointDesign
{
    public partial class TripleGussetDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, AstSTEELAUTOMATIONLib.INodeStressAppModuleExtension
    {
        /// <summary>
        /// Both outputs stay 0 when nStiffener is 0, when an intersection finds no points, or when
        /// the flipped cut Z axis is parallel to the diagonal. Otherwise nStiffener 1 keeps only
        /// the first width, 2 keeps only the second, and any other nonzero value keeps both.
        /// </summary>
        private void getStiffenerWidth(JointFillerData fillerData, int nDiagIndex, out double dStiff1Width, out double dStiff2Width)
        {
            dStiff1Width = 0;
            dStiff2Width = 0;

            if (fillerData.nStiffener == 0)
                return;

            // Get the main beam (chord)
            AstSTEELAUTOMATIONLib.IStraightBeam mainBeam = (AstSTEELAUTOMATIONLib.IStraightBeam)m_joint.InputObjects[0];

            // Get the selected diagonal beam
            AstSTEELAUTOMATIONLib.IStraightBeam diagBeam;

            // The index maps to an input position. With 7 input objects, index 1 gives
            // InputObjects[1], index 2 gives InputObjects[3] (7 / 2), and any other value gives
            // the last one, InputObjects[6].
            if (1 == nDiagIndex)
                diagBeam = (AstSTEELAUTOMATIONLib.IStraightBeam)m_joint.InputObjects[1];
            else if (2 == nDiagIndex)
                diagBeam = (AstSTEELAUTOMATIONLib.IStraightBeam)m_joint.InputObjects[m_joint.InputObjects.Count / 2];
            else
                diagBeam = (AstSTEELAUTOMATIONLib.IStraightBeam)m_joint.InputObjects[m_joint.InputObjects.Count - 1];

            AstSTEELAUTOMATIONLib.IPoint3d diagCSOrigin = diagBeam.PhysicalCSMid.Origin;
            AstSTEELAUTOMATIONLib.IVector3d diagXAxis = diagBeam.PhysicalCSMid.XAxis;

            AstSTEELAUTOMATIONLib.ICS3d cutDiagCS = null;
            AstSTEELAUTOMATIONLib.ICS3d chordCutCs = null;
            AstSTEELAUTOMATIONLib.eBeamEnd chordIntersectionSide = default(AstSTEELAUTOMATIONLib.eBeamEnd);
            AstSTEELAUTOMATIONLib.eBeamEnd diagIntersectionSide = default(AstSTEELAUTOMATIONLib.eBeamEnd);
            // Fills the cut CS at the diagonal end that meets the chord and reports which end that
            // is. Later steps use diagIntersectionSide to flip the axis, place the fallback
            // outline and order the end points.
            diagBeam.getCutOuterCS(true, (AstSTEELAUTOMATIONLib.IBeam)mainBeam, ref cutDiagCS, ref chordCutCs, ref diagIntersectionSide, ref chordIntersectionSide, true);

            // CS with z towards the shade of the plate, (opposite to connectivity normal)
            AstSTEELAUTOMATIONLib.IVector3d shadeVec = cutDiagCS.ZAxis;

            // Get also the intersection point (origin of the cut CS)
            AstSTEELAUTOMATIONLib.IPoint3d cutDiagCSOrigin = cutDiagCS.Origin;

            // The X axis runs from start to end. Negating it when the cut is at the start makes
            // diagXAxis point toward the chord end in both cases.
            if (diagIntersectionSide == AstSTEELAUTOMATIONLib.eBeamEnd.eBE_Start)
                diagXAxis.Multiply(-1);

            // Plane created at diagonal beam cut CS for performing projections
            AstSTEELAUTOMATIONLib.IPlane diagPl = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();

            bool rotated;
            // The rotated flag decides which cross-section axis the measuring lines follow.
            // rotAxis carries the line through the reference point, and rotAngle carries the lines
            // used for the widths.
            Utils.isMainBeamRotated(diagBeam, mainBeam, out rotated, true);
            AstSTEELAUTOMATIONLib.IVector3d rotAxis;
            AstSTEELAUTOMATIONLib.IVector3d rotAngle;

            if (!rotated)
            {
                rotAxis = diagBeam.PhysicalCSMid.ZAxis;
                rotAngle = diagBeam.PhysicalCSMid.YAxis;
            }
            else
            {
                rotAxis = diagBeam.PhysicalCSMid.YAxis;
                rotAngle = diagBeam.PhysicalCSMid.ZAxis;
            }

            // Check the cut CS z vector and if the origin move it inside beam a distance equals to the distance to flanges
            AstSTEELAUTOMATIONLib.IPoint3d pt = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            pt.setFrom(cutDiagCSOrigin);

            AstSTEELAUTOMATIONLib.IPlane midProjPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            AstSTEELAUTOMATIONLib.IPoint3d nearPoint = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            shadeVec.Normalize();
            // Shifts pt off the cut origin by the stored distance for diagonal 1 or 2. If that
            // distance is within 1e-6 of zero, or the index is neither 1 nor 2, shadeVec stays
            // unit length and pt moves one unit along the cut Z axis.
            if (1 == nDiagIndex && Math.Abs(fillerData.dDist2Diag1) > 1e-6)
                shadeVec.Multiply(-fillerData.dDist2Diag1);
            else if (2 == nDiagIndex && Math.Abs(fillerData.dDist2Diag2) > 1e-6)
                shadeVec.Multiply(-fillerData.dDist2Diag2);

            pt.Add(shadeVec);
            shadeVec.Multiply(-1);
            shadeVec.Normalize();

            // Puts a plane at the diagonal's mid origin, normal to its axis. The four profile
            // reference points are dropped orthogonally onto this single cross-section before
            // being pushed along the axis.
            midProjPlane.CreateFromPointAndNormal(diagBeam.PhysicalCSMid.Origin, diagXAxis);

            AstSTEELAUTOMATIONLib.IVector3d rotx = null;
            AstSTEELAUTOMATIONLib.IPoint3d profPointYPos = null;
            AstSTEELAUTOMATIONLib.IPoint3d profPointYNeg = null;
            AstSTEELAUTOMATIONLib.IPoint3d profPointZPos = null;
            AstSTEELAUTOMATIONLib.IPoint3d profPointZNeg = null;

            diagBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.ePRA_YPos, ref profPointYPos, ref rotx);
            diagBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.ePRA_YNeg, ref profPointYNeg, ref rotx);
            diagBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.ePRA_ZPos, ref profPointZPos, ref rotx);
            diagBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.ePRA_ZNeg, ref profPointZNeg, ref rotx);

            profPointYPos.orthoProject(midProjPlane);
            profPointYNeg.orthoProject(midProjPlane);
            profPointZPos.orthoProject(midProjPlane);
            profPointZNeg.orthoProject(midProjPlane);

            // Plane at the intersection line XZ plane (if diagonals are XZ)
            midProjPlane.CreateFromPointAndNormal(pt, shadeVec);

            // Project every pt on it and check which is closest to the middle point
            AstSTEELAUTOMATIONLib.IPoint3d projYPos = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d projYNeg = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d projZPos = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d projZNeg = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();

            // Each point is projected along diagXAxis onto the plane through pt with normal
            // shadeVec. The distance it travels is measured next.
            projYPos.setFrom(profPointYPos);
            projYPos.Project(midProjPlane, diagXAxis);

            projYNeg.setFrom(profPointYNeg);
            projYNeg.Project(midProjPlane, diagXAxis);

            projZPos.setFrom(profPointZPos);
            projZPos.Project(midProjPlane, diagXAxis);

            projZNeg.setFrom(profPointZNeg);
            projZNeg.Project(midProjPlane, diagXAxis);

            // Keeps as pt the projection with the shortest travel. Because the test is strict, a
            // tie goes to the earlier of YPos, YNeg, ZPos, ZNeg. pt then refers to that projection
            // object itself.
            double minLenght = Double.MaxValue;
            double length = profPointYPos.DistanceTo(projYPos);

            if (minLenght > length)
            {
                minLenght = length;
                pt = projYPos;
            }

            length = profPointYNeg.DistanceTo(projYNeg);
            if (minLenght > length)
            {
                minLenght = length;
                pt = projYNeg;
            }

            length = profPointZPos.DistanceTo(projZPos);
            if (minLenght > length)
            {
                minLenght = length;
                pt = projZPos;
            }

            length = profPointZNeg.DistanceTo(projZNeg);
            if (minLenght > length)
            {
                minLenght = length;
                pt = projZNeg;
            }

            // Create a plane on the middle point
            diagPl.CreateFromPointAndNormal(pt, diagXAxis);

            // Create a line on the YZ plane of the beam towards the plate
            AstSTEELAUTOMATIONLib.ILine3d rotYLine = (AstSTEELAUTOMATIONLib.ILine3d)new DSCGEOMCOMLib.Line3dClass();
            // The line passes through the chosen reference point along rotAxis. Its hits on the
            // diagonal give nearPoint, and nearPoint - pt is the direction used in the fallback
            // below.
            rotYLine.CreateFromVectorAndPoint(pt, rotAxis);

            // Get the intersection with the beam (first opened parallelogram)
            // If no intersection is detected it means that the beam is not cut on the other side
            // and hence the intersection will be found usin the profile shape
            AstSTEELAUTOMATIONLib.IPoint3dArray rotYIntersections;

            // Any exception inside this block, including one from intersectWithLine, switches to
            // the profile-outline route in the catch. An empty hit list does not throw: it returns
            // with both widths still 0.
            try
            {
                rotYIntersections = diagBeam.getAstModeler(AstSTEELAUTOMATIONLib.eBodyContext.eBC_Solid | AstSTEELAUTOMATIONLib.eBodyContext.eBC_AnalyticalFaces).intersectWithLine(rotYLine);

                if (rotYIntersections.Count > 0)
                {
                    // Analyze which intersections are closest
                    double length1 = rotYIntersections[0].DistanceTo(pt);
                    double length2 = rotYIntersections[rotYIntersections.Count - 1].DistanceTo(pt);

                    // Only the first and last hits are compared. Whichever lies farther from pt
                    // becomes nearPoint, and on equal distances the last hit is taken.
                    if (length1 > length2)
                    {
                        nearPoint.setFrom(rotYIntersections[0]);
                    }
                    else
                    {
                        nearPoint.setFrom(rotYIntersections[rotYIntersections.Count - 1]);
                    }
                }
                else return;
            }
            catch (System.Exception)
            {
                // The profile outline is mapped from its XY system into the beam's CS at the cut
                // end. It is then flattened onto the plane through pt normal to the diagonal axis,
                // so the line along rotAxis can cross it.
                AstSTEELAUTOMATIONLib.IProfType prof = diagBeam.getProfType();
                AstSTEELAUTOMATIONLib.IAugPolygon3d outProfAug = prof.getOuterAugPolygon(true, 0.0001, false, false);
                outProfAug.TransformBy(diagBeam.getMatSysAsXY2Sys());

                if (diagIntersectionSide == AstSTEELAUTOMATIONLib.eBeamEnd.eBE_Start)
                    outProfAug.TransformBy(diagBeam.PhysicalCSStart.Matrix3d);
                else
                    outProfAug.TransformBy(diagBeam.PhysicalCSEnd.Matrix3d);

                AstSTEELAUTOMATIONLib.IPlane xzPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                xzPlane.CreateFromPointAndNormal(pt, diagBeam.PhysicalCSMid.XAxis);

                outProfAug.orthoProject(xzPlane);

                rotYIntersections = outProfAug.IntersectWithCurve((AstSTEELAUTOMATIONLib.ICurve3d)rotYLine);

                if (rotYIntersections.Count > 0)
                {
                    double length1 = rotYIntersections[0].DistanceTo(pt);
                    double length2 = rotYIntersections[rotYIntersections.Count - 1].DistanceTo(pt);

                    if (length1 > length2)
                    {
                        nearPoint.setFrom(rotYIntersections[0]);
                    }
                    else
                    {
                        nearPoint.setFrom(rotYIntersections[rotYIntersections.Count - 1]);
                    }
                }
                else return;

                // If the near point obtained belongs to the chord, I may need to adjust it
                AstSTEELAUTOMATIONLib.IVector3d ptL = nearPoint.Subtract(pt);
                AstSTEELAUTOMATIONLib.IVector3d diagZ = diagBeam.PhysicalCSMid.YAxis;
                AstSTEELAUTOMATIONLib.IVector3d diagY = diagBeam.PhysicalCSMid.ZAxis;
                AstSTEELAUTOMATIONLib.IVector3d mainZ = mainBeam.PhysicalCSMid.YAxis;
                AstSTEELAUTOMATIONLib.IVector3d mainY = mainBeam.PhysicalCSMid.ZAxis;

                // The offset length is the diagonal's web thickness if its Y axis is parallel to
                // either the chord's Y or Z axis, otherwise its flange thickness.
                bool bZDiag = diagZ.IsParallelWith(mainZ);
                bool bYDiag = diagZ.IsParallelWith(mainY);

                AstSTEELAUTOMATIONLib.IProfType diagBeamProf = diagBeam.getProfType();
                double dLenght;

                if (bZDiag || bYDiag)
                    dLenght = diagBeamProf.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ePCD_web_t);
                else
                    dLenght = diagBeamProf.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ePCD_flang_t);

                // nearPoint is rebuilt as pt plus the thickness along the unit direction toward
                // the outline hit. For example, a hit 40 away with a web thickness of 8 gives a
                // point 8 from pt.
                nearPoint.setFrom(pt);
                ptL.Normalize();
                ptL.Multiply(dLenght);
                nearPoint.Add(ptL);
            }

            // shadeVec is reset to the cut Z axis without the earlier scaling. It is later the
            // normal of the plane through the chord origin. diagCSOrigin is then dropped onto
            // diagPl, the plane at the reference point normal to the axis.
            shadeVec = cutDiagCS.ZAxis;

            // Project the diagonal origin on the plane
            diagCSOrigin.orthoProject(diagPl);

            // Create a plane at the intersection point and normal to the cut CS of gusset axis
            AstSTEELAUTOMATIONLib.IPlane midPointPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            AstSTEELAUTOMATIONLib.IPlane rotXPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();

            midPointPlane.CreateFromPointAndNormal(cutDiagCSOrigin, shadeVec);
            AstSTEELAUTOMATIONLib.IVector3d vecInter = nearPoint.Subtract(pt);

            rotXPlane.CreateFromPointAndNormal(nearPoint, vecInter);

            AstSTEELAUTOMATIONLib.ILine3d intLine = (AstSTEELAUTOMATIONLib.ILine3d)new DSCGEOMCOMLib.Line3dClass();
            AstSTEELAUTOMATIONLib.IPoint3dArray ptL3d = (AstSTEELAUTOMATIONLib.IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();

            if (fillerData.nStiffener == 0)
                return;

            // The cut CS is requested again and its Z axis flipped to unit length. This gives the
            // axis that is crossed with the beam direction below.
            diagBeam.getCutOuterCS(true, (AstSTEELAUTOMATIONLib.IBeam)mainBeam, ref cutDiagCS, ref chordCutCs, ref diagIntersectionSide, ref chordIntersectionSide, true);
            AstSTEELAUTOMATIONLib.IVector3d cutDiagZAxis = cutDiagCS.ZAxis;
            cutDiagZAxis.Multiply(-1);
            cutDiagZAxis.Normalize();
            AstSTEELAUTOMATIONLib.IPoint3d pt1, pt2;
            // pt1 is always the end at the chord and pt2 the far end, so isectBeamDir points along
            // the diagonal away from the joint.
            if (diagIntersectionSide == AstSTEELAUTOMATIONLib.eBeamEnd.eBE_End)
            {
                pt1 = diagBeam.EndPoint;
                pt2 = diagBeam.StartPoint;
            }
            else
            {
                pt2 = diagBeam.EndPoint;
                pt1 = diagBeam.StartPoint;
            }
            AstSTEELAUTOMATIONLib.IVector3d isectBeamDir = pt2.Subtract(pt1);
            isectBeamDir.Normalize();
            // A parallel pair has no usable cross product. In that case the method returns with
            // both widths at 0.
            bool areParallel = cutDiagZAxis.IsParallelWith(isectBeamDir);

            if (!areParallel)
            {
                rotx = cutDiagZAxis.CrossProduct(isectBeamDir);
            }
            else
            {
                return;
            }

            rotx.Normalize();
            // rotx is normal to both the flipped cut axis and the beam direction. sortAxis lies in
            // their plane and across the beam, and it is negated before sorting so the first and
            // last points come out in a fixed order.
            AstSTEELAUTOMATIONLib.IVector3d sortAxis = rotx.CrossProduct(isectBeamDir);
            sortAxis.Normalize();

            try
            {
                AstSTEELAUTOMATIONLib.IAstModeler modeler = diagBeam.getAstModeler(AstSTEELAUTOMATIONLib.eBodyContext.eBC_AnalyticalFaces);
                intLine = (AstSTEELAUTOMATIONLib.ILine3d)new DSCGEOMCOMLib.Line3dClass();
                // A line through the projected diagonal origin along rotAngle crosses the
                // diagonal's faces. The outermost sorted hits bound the diagonal across that
                // direction.
                intLine.CreateFromVectorAndPoint(diagCSOrigin, rotAngle);
                ptL3d = modeler.intersectWithLine(intLine);

                sortAxis.Multiply(-1);

                if (ptL3d.Count > 0)
                {
                    Utils.SortPoints(ref ptL3d, sortAxis);
                    pt1 = ptL3d[0];
                    pt2 = ptL3d[ptL3d.Count - 1];

                    // Recalculation of gusset points in case is centered on its beam
                    AstSTEELAUTOMATIONLib.IPoint3d optionalPoint = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    AstSTEELAUTOMATIONLib.IVector3d halfVec;
                    double halfDist;

                    // For a centered plate, pt1 moves to the midpoint of the two bounds. For
                    // example, pt1 at 0 and pt2 at 200 along the line puts pt1 at 100.
                    if (fillerData.nGussetPlCentered != 0)
                    {
                        halfVec = pt1.Subtract(pt2);
                        halfDist = pt1.DistanceTo(pt2) / 2;
                        halfVec.Normalize();
                        halfVec.Multiply(-halfDist);
                        pt1.Add(halfVec);
                    }

                    // diagPl is reused as the plane through the chord's mid origin with normal
                    // shadeVec. pt1 is pushed onto it along the diagonal axis, and optionalPoint
                    // keeps that position as the measuring origin.
                    diagPl.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, shadeVec);

                    pt1.Project(diagPl, diagXAxis);

                    optionalPoint.setFrom(pt1);

                    // OpenParallelogram features will be analyzed
                    modeler = mainBeam.getAstModeler(AstSTEELAUTOMATIONLib.eBodyContext.eBC_Solid | AstSTEELAUTOMATIONLib.eBodyContext.eBC_AnalyticalFaces);
                    // A line through that point along rotAngle is cut against the chord's solid.
                    // Its outermost sorted hits are the chord edges the two widths reach to.
                    intLine.CreateFromVectorAndPoint(pt1, rotAngle);
                    ptL3d = modeler.intersectWithLine(intLine);

                    // Calculation and assignment of offset distances to each gusset plate side
                    if (ptL3d.Count > 0)
                    {
                        Utils.SortPoints(ref ptL3d, sortAxis);
                        pt1 = ptL3d[0];
                        pt2 = ptL3d[ptL3d.Count - 1];

                        // The raw widths are the distances from each chord edge to the measuring
                        // origin. If the chord line has no hits, both widths stay 0.
                        dStiff1Width = pt1.DistanceTo(optionalPoint);
                        dStiff2Width = pt2.DistanceTo(optionalPoint);

                        // For a centered plate, each side loses half the plate thickness. For
                        // example, edges 120 and 80 away with thickness 10 give 115 and 75, and
                        // nStiffener 1 or 2 then zeroes the unused side. For an off-center plate,
                        // only the first width is reduced by the full thickness, unless nStiffener
                        // is 2.
                        if (fillerData.nGussetPlCentered != 0)
                        {
                            dStiff1Width -= fillerData.dPlateThickness / 2;
                            dStiff2Width -= fillerData.dPlateThickness / 2;

                            if (fillerData.nStiffener == 1)
                            {
                                dStiff2Width = 0;
                            }
                            else if (fillerData.nStiffener == 2)
                            {
                                dStiff1Width = 0;
                            }
                        }
                        else
                        {
                            if (fillerData.nStiffener == 1)
                            {
                                dStiff2Width = 0;
                                dStiff1Width -= fillerData.dPlateThickness;
                            }
                            else if (fillerData.nStiffener == 2)
                            {
                                dStiff1Width = 0;
                            }
                            else
                            {
                                dStiff1Width -= fillerData.dPlateThickness;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // This fallback repeats the outline construction, flattened onto the plane through
                // the projected diagonal origin. Its hits are sorted along rotx rather than
                // sortAxis.
                AstSTEELAUTOMATIONLib.IProfType diagProf = diagBeam.getProfType();
                AstSTEELAUTOMATIONLib.IAugPolygon3d outProfAug = diagProf.getOuterAugPolygon(true, 0.0001, false, false);
                outProfAug.TransformBy(diagBeam.getMatSysAsXY2Sys());

                if (diagIntersectionSide == AstSTEELAUTOMATIONLib.eBeamEnd.eBE_Start)
                    outProfAug.TransformBy(diagBeam.PhysicalCSStart.Matrix3d);
                else
                    outProfAug.TransformBy(diagBeam.PhysicalCSEnd.Matrix3d);

                AstSTEELAUTOMATIONLib.IPlane xzPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                xzPlane.CreateFromPointAndNormal(diagCSOrigin, diagXAxis);

                intLine.CreateFromVectorAndPoint(diagCSOrigin, rotAngle);
                outProfAug.orthoProject(xzPlane);
                ptL3d = outProfAug.IntersectWithCurve((AstSTEELAUTOMATIONLib.ICurve3d)intLine);

                if (ptL3d.Count > 0)
                {
                    // The sorted outline hits give the diagonal's bounds. They are centered and
                    // projected onto the chord plane exactly as in the main route.
                    Utils.SortPoints(ref ptL3d, rotx);
                    pt1 = ptL3d[0];
                    pt2 = ptL3d[ptL3d.Count - 1];

                    // Recalculation of gusset points in case is centered on its beam
                    AstSTEELAUTOMATIONLib.IPoint3d optionalPoint = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    AstSTEELAUTOMATIONLib.IVector3d halfVec;
                    double halfDist;

                    if (fillerData.nGussetPlCentered != 0)
                    {
                        halfVec = pt1.Subtract(pt2);
                        halfDist = pt1.DistanceTo(pt2) / 2;
                        halfVec.Normalize();
                        halfVec.Multiply(-halfDist);
                        pt1.Add(halfVec);
                    }

                    diagPl.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, shadeVec);

                    pt1.Project(diagPl, diagXAxis);

                    optionalPoint.setFrom(pt1);

                    // Here the chord is not intersected. The two edges are taken as points half
                    // the chord's web or flange thickness either side of the chord axis.
                    AstSTEELAUTOMATIONLib.IPoint3d lineBeamPoint = mainBeam.PhysicalCSMid.Origin;
                    AstSTEELAUTOMATIONLib.IVector3d diagBeamRotAxis = diagBeam.PhysicalCSMid.YAxis;
                    AstSTEELAUTOMATIONLib.IVector3d diagBeamTurnAxis = diagBeam.PhysicalCSMid.ZAxis;
                    AstSTEELAUTOMATIONLib.IVector3d mainBeamRotAxis = mainBeam.PhysicalCSMid.YAxis;
                    AstSTEELAUTOMATIONLib.IVector3d mainBeamRotAngle = mainBeam.PhysicalCSMid.ZAxis;
                    bool bOnWeb = mainBeamRotAxis.IsParallelWith(diagBeamRotAxis);
                    bool bOnFlang = mainBeamRotAxis.IsParallelWith(diagBeamTurnAxis);

                    AstSTEELAUTOMATIONLib.IProfType prof = mainBeam.getProfType();
                    double dinsig;

                    // The chord's web thickness is used if its Y axis is parallel to the
                    // diagonal's Y or Z axis, otherwise its flange thickness.
                    if (bOnWeb || bOnFlang)
                        dinsig = prof.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ePCD_web_t);
                    else
                        dinsig = prof.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ePCD_flang_t);

                    AstSTEELAUTOMATIONLib.IPoint3d ptHalfWayUP = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    AstSTEELAUTOMATIONLib.IPoint3d ptHalfWayDOWN = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    AstSTEELAUTOMATIONLib.IPlane plTemp = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                    // The chord's mid origin is dropped onto the plane through pt1 normal to the
                    // chord axis, which gives the chord axis point level with the measuring
                    // origin.
                    plTemp.CreateFromPointAndNormal(pt1, mainBeam.PhysicalCSMid.XAxis);
                    lineBeamPoint.orthoProject(plTemp);

                    ptHalfWayUP.setFrom(lineBeamPoint);
                    ptHalfWayDOWN.setFrom(lineBeamPoint);
                    // rotAngle is scaled to half the thickness, added for the upper point, negated
                    // for the lower one, then negated back. It ends with length dinsig / 2 in its
                    // original direction.
                    rotAngle.Normalize();
                    rotAngle.Multiply(dinsig / 2);
                    ptHalfWayUP.Add(rotAngle);
                    rotAngle.Multiply(-1);
                    ptHalfWayDOWN.Add(rotAngle);

                    AstSTEELAUTOMATIONLib.IPoint3dArray ptsDir = (AstSTEELAUTOMATIONLib.IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                    ptsDir.Add(ptHalfWayDOWN);
                    ptsDir.Add(ptHalfWayUP);

                    rotAngle.Multiply(-1);
                    pt1 = ptsDir[0];
                    pt2 = ptsDir[1];

                    // Sorting the two points along rotx decides which one becomes the first edge.
                    Utils.SortPoints(ref ptsDir, rotx);
                    pt1 = ptsDir[0];
                    pt2 = ptsDir[1];

                    // The widths are the distances from each offset point to the measuring origin.
                    // They are then trimmed and zeroed with the same rules as the main route.
                    dStiff1Width = pt1.DistanceTo(optionalPoint);
                    dStiff2Width = pt2.DistanceTo(optionalPoint);

                    if (fillerData.nGussetPlCentered != 0)
                    {
                        dStiff1Width -= fillerData.dPlateThickness / 2;
                        dStiff2Width -= fillerData.dPlateThickness / 2;

                        if (fillerData.nStiffener == 1)
                        {
                            dStiff2Width = 0;
                        }
                        else if (fillerData.nStiffener == 2)
                        {
                            dStiff1Width = 0;
                        }
                    }
                    else
                    {
                        if (fillerData.nStiffener == 1)
                        {
                            dStiff2Width = 0;
                            dStiff1Width -= fillerData.dPlateThickness;
                        }
                        else if (fillerData.nStiffener == 2)
                        {
                            dStiff1Width = 0;
                        }
                        else
                        {
                            dStiff1Width -= fillerData.dPlateThickness;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the sum of the running totals of the inner entries, divided by Length - 1. The
        /// first and last entries are never added. Arrays of length 2 or less, including an empty
        /// one, return 0, and a null array throws when Length is read.
        /// </summary>
        private double getWeightCenterCoordinateOnOneDir(double[] dist)
        {
            double weightedSum = 0.0;
            double cumulative = 0.0;
            int n = dist.Length - 1;

            if (n <= 1)
            {
                return 0.0;
            }

            // For example, {0, 2, 3, 5} gives running totals 2 and 5, which sum to 7, and the
            // result is 7 / 3 ≈ 2.333.
            for (int i = 1; i < dist.Length - 1; i++)
            {
                cumulative += dist[i];
                weightedSum += cumulative;
            }

            return weightedSum / n;
        }
    }
}
