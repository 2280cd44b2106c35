/*
 * Works out, for a gusset joining a main beam to three braces, how each brace force splits along
 * and across the main beam, and the gusset and weld dimensions that go with it. It also builds an
 * oriented coordinate system at a brace end. computeGussetEdgeForce reads the four beams from the
 * joint's input objects and gets each brace's end centre, gusset edge plane and axes from
 * GetParametersDiagonal. It then fills per-load-case force arrays held in class fields. Last, it
 * places weld and bolt reference points to set the shared fields m_dGussetLengthAtColumn, emin,
 * m_dGussetWidth, Lb, Lf and dDistanceBoltsFromCenter. getCoordSystemForTopOfBeam stands apart
 * from that path and returns a new right-handed system.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using System.Resources;


namespace CyvaBex
{
    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        /// The joint's input objects, the case-name arrays and the brace force arrays m_dfP1 to
        /// m_dfP3 must already be set before this is called. Many points and vectors below are
        /// changed in place by Add, Multiply, Normalize and the projections, so the order of the
        /// steps matters. A value read late in the method often carries shifts that were applied to
        /// it much earlier.
        /// </summary>
        void computeGussetEdgeForce(ref JointFillerData fillerData, RectangularBoltPattern BoltPattern1,
            RectangularBoltPattern BoltPattern2, RectangularBoltPattern BoltPattern3)
        {
            // Each result array gets one slot per load case, counted on the shortest of the three
            // case-name arrays. With 5, 4 and 6 names, every array holds 4 entries and the extra
            // cases are ignored. m_dfP1 to m_dfP3 must hold at least that many values.
            m_dfV1 = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];
            m_dfV2 = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];
            m_dfV3 = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];
            m_dfH1 = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];
            m_dfH2 = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];
            m_dfH3 = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];
            m_dfV = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];
            m_dfH = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];
            m_dfM = new double[Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length)];

            int i;
            // Input object 0 is taken as the main beam and objects 1 to 3 as braces 1 to 3. The
            // casts throw if the joint holds fewer than four objects or any of them is not a
            // straight beam.
            IStraightBeam MainBeam = (IStraightBeam)m_joint.InputObjects[0];
            IStraightBeam BraceBeam1 = (IStraightBeam)m_joint.InputObjects[1];
            IStraightBeam BraceBeam2 = (IStraightBeam)m_joint.InputObjects[2];
            IStraightBeam BraceBeam3 = (IStraightBeam)m_joint.InputObjects[3];

            IPoint3d pBraceEndCenter1, pBraceEndCenter2, pBraceEndCenter3, pBraceEndCenter1onMidPlane, pBraceEndCenter2onMidPlane,
                     pBraceEndCenter3onMidPlane, pColEdge1, pColEdge2, pColEdge3, pTmpEdge1, pTmpEdge2, pTmpEdge3;
            IVector3d vDiagAxis1, vDiagAxis2, vDiagAxis3;
            IPlane PlaneAtEdgeOfGusset1, PlaneAtEdgeOfGusset2, PlaneAtEdgeOfGusset3;

            // Each call fills the per-brace outputs for brace index 1, 2 or 3. fillerData is
            // passed by reference, so a call may change values that the later calls and the steps
            // below read.
            GetParametersDiagonal(ref fillerData, BoltPattern1, 1, out pBraceEndCenter1, out PlaneAtEdgeOfGusset1, out pColEdge1,
                                  out vDiagAxis1, out pTmpEdge1, out pBraceEndCenter1onMidPlane);

            GetParametersDiagonal(ref fillerData, BoltPattern2, 2, out pBraceEndCenter2, out PlaneAtEdgeOfGusset2, out pColEdge2,
                                  out vDiagAxis2, out pTmpEdge2, out pBraceEndCenter2onMidPlane);

            GetParametersDiagonal(ref fillerData, BoltPattern3, 3, out pBraceEndCenter3, out PlaneAtEdgeOfGusset3, out pColEdge3,
                                  out vDiagAxis3, out pTmpEdge3, out pBraceEndCenter3onMidPlane);


            // The raw difference between the two end centres gives the line along which
            // dProjection5 and dProjection6 extend the gusset at its column edge.
            IVector3d vDiagAxis = pBraceEndCenter1.Subtract(pBraceEndCenter3);
            // Values within 0.000001 of zero count as no shift, so rounding noise does not move
            // the end centre.
            if (Math.Abs(fillerData.dProjection5) > 0.000001)
            {
                vDiagAxis.Normalize();
                vDiagAxis.Multiply(fillerData.dProjection5);
                pBraceEndCenter1.Add(vDiagAxis);
            }

            if (Math.Abs(fillerData.dProjection6) > 0.000001)
            {
                // The vector is made to point from brace 1 toward brace 3 before normalising, so
                // that brace 3's end moves away from brace 1. Reusing it is only valid because it
                // still points along the same line after the first block.
                vDiagAxis.Multiply(fillerData.dProjection5 < -0.000001 ? 1 : -1);
                vDiagAxis.Normalize();
                vDiagAxis.Multiply(fillerData.dProjection6);
                pBraceEndCenter3.Add(vDiagAxis);
            }

            // The midpoint is taken after both end-centre shifts, so dProjection5 and dProjection6
            // move it. With shifts of 20 and 0, it moves 10 toward brace 1's side.
            IPoint3d pDiagMiddle = new Point3dClass();
            Utils.getMiddlePoint(pBraceEndCenter1, pBraceEndCenter3, out pDiagMiddle);
            IPoint3d pD1OnMainBeam = BraceBeam1.PhysicalCSMid.Origin;
            IPoint3d pD2OnMainBeam = BraceBeam2.PhysicalCSMid.Origin;
            IPoint3d pD3OnMainBeam = BraceBeam3.PhysicalCSMid.Origin;

            // Each point is moved along its brace's own axis until it reaches that brace's gusset
            // edge plane. This gives the spot where the brace line meets the gusset edge.
            pD1OnMainBeam.Project(PlaneAtEdgeOfGusset1, BraceBeam1.PhysicalCSMid.XAxis);
            pD2OnMainBeam.Project(PlaneAtEdgeOfGusset2, BraceBeam2.PhysicalCSMid.XAxis);
            pD3OnMainBeam.Project(PlaneAtEdgeOfGusset3, BraceBeam3.PhysicalCSMid.XAxis);

            IPlane pMainBeamPlaneTransvToRef1 = new planeClass();

            pMainBeamPlaneTransvToRef1.CreateFromPointAndNormal(pBraceEndCenter1, MainBeam.PhysicalCSMid.YAxis);
            pBraceEndCenter3.orthoProject(pMainBeamPlaneTransvToRef1);
            pD1OnMainBeam.orthoProject(pMainBeamPlaneTransvToRef1);
            pD2OnMainBeam.orthoProject(pMainBeamPlaneTransvToRef1);
            pD3OnMainBeam.orthoProject(pMainBeamPlaneTransvToRef1);
            pDiagMiddle.orthoProject(pMainBeamPlaneTransvToRef1);

            pMainBeamPlaneTransvToRef1.CreateFromPointAndNormal(pBraceEndCenter1, MainBeam.PhysicalCSMid.ZAxis);
            pBraceEndCenter3.orthoProject(pMainBeamPlaneTransvToRef1);
            pD1OnMainBeam.orthoProject(pMainBeamPlaneTransvToRef1);
            pD2OnMainBeam.orthoProject(pMainBeamPlaneTransvToRef1);
            pD3OnMainBeam.orthoProject(pMainBeamPlaneTransvToRef1);
            pDiagMiddle.orthoProject(pMainBeamPlaneTransvToRef1);

            // These are all unsigned distances along the main beam axis. An eccentricity does not
            // show which side of the gusset midpoint a brace's work point lies on.
            m_dGussetLengthAtColumn = pBraceEndCenter1.DistanceTo(pBraceEndCenter3);
            dEccentricity1 = pDiagMiddle.DistanceTo(pD1OnMainBeam);
            dEccentricity2 = pDiagMiddle.DistanceTo(pD2OnMainBeam);
            dEccentricity3 = pDiagMiddle.DistanceTo(pD3OnMainBeam);

            // Axis directions can make the angle come out obtuse, so it is folded into 0 to π/2.
            // For example, 2.0 rad becomes π − 2.0 ≈ 1.14 rad, and the cosine and sine below then
            // stay non-negative for a positive force.
            double d1 = MainBeam.PhysicalCSMid.XAxis.GetAngle(BraceBeam1.PhysicalCSMid.XAxis);
            double d2 = MainBeam.PhysicalCSMid.XAxis.GetAngle(BraceBeam2.PhysicalCSMid.XAxis);
            double d3 = MainBeam.PhysicalCSMid.XAxis.GetAngle(BraceBeam3.PhysicalCSMid.XAxis);

            if (d1 > Math.PI / 2)
                d1 = Math.PI - d1;
            if (d2 > Math.PI / 2)
                d2 = Math.PI - d2;
            if (d3 > Math.PI / 2)
                d3 = Math.PI - d3;

            // For a case where P1 is 100 and brace 1 sits at 60° to the main beam, V1 = 100·cos60°
            // = 50 goes along the main beam and H1 = 100·sin60° ≈ 86.6 goes across it.
            for (i = 0; i < Math.Min(Math.Min(m_sCaseName1.Length, m_sCaseName2.Length), m_sCaseName3.Length); i++)
            {
                m_dfV1[i] = m_dfP1[i] * Math.Cos(d1);
                m_dfV2[i] = m_dfP2[i] * Math.Cos(d2);
                m_dfV3[i] = m_dfP3[i] * Math.Cos(d3);
                m_dfH1[i] = m_dfP1[i] * Math.Sin(d1);
                m_dfH2[i] = m_dfP2[i] * Math.Sin(d2);
                m_dfH3[i] = m_dfP3[i] * Math.Sin(d3);

                m_dfV[i] = m_dfV1[i] + m_dfV2[i] + m_dfV3[i];
                // The across components of braces 2 and 3 are taken from brace 1's, and the
                // absolute value is stored. H1 = 86.6, H2 = 40 and H3 = 30 give |86.6 − 40 − 30| =
                // 16.6.
                m_dfH[i] = Math.Abs(m_dfH1[i] - m_dfH2[i] - m_dfH3[i]);
                // Each brace's along-beam component is weighted by its eccentricity from the
                // gusset midpoint, and the sum is divided by 1000. Eccentricities of 250, 0 and
                // 100 with V of 40, 10 and 20 give (10000 + 0 + 2000)/1000 = 12.
                m_dfM[i] = (dEccentricity1 * m_dfV1[i] + dEccentricity2 * m_dfV2[i] + dEccentricity3 * m_dfV3[i]) / 1000;
            }

            ICS3d pFixCSLeft1 = null, pFixCSRight1 = null, pFixCSLeft2 = null, pFixCSRight2 = null, pFixCSLeft3 = null, pFixCSRight3 = null;
            eBeamEnd eNearEndD1 = default(eBeamEnd), eFarEndD1 = default(eBeamEnd), eNearEndD2 = default(eBeamEnd),
                     eFarEndD2 = default(eBeamEnd), eNearEndD3 = default(eBeamEnd), eFarEndD3 = default(eBeamEnd);

            // Each call fills the brace's outer cut coordinate systems against the main beam, and
            // which brace end is near and which is far. pFixCSLeft1 is read at the end of the
            // method, and the near-end values decide the sign of each brace axis below.
            BraceBeam1.getCutOuterCS(true, (IBeam)MainBeam, ref pFixCSLeft1, ref pFixCSRight1, ref eNearEndD1, ref eFarEndD1, true);
            BraceBeam2.getCutOuterCS(true, (IBeam)MainBeam, ref pFixCSLeft2, ref pFixCSRight2, ref eNearEndD2, ref eFarEndD2, true);
            BraceBeam3.getCutOuterCS(true, (IBeam)MainBeam, ref pFixCSLeft3, ref pFixCSRight3, ref eNearEndD3, ref eFarEndD3, true);

            IPoint3d pWeldPointOnBeamFlanges1 = new Point3dClass();
            IPoint3d pWeldPointOnBeamFlanges2 = new Point3dClass();
            IPoint3d pWeldPointOnBeamFlanges3 = new Point3dClass();
            IPoint3d pWeldEndPointOnBeamFlanges1 = new Point3dClass();
            IPoint3d pWeldEndPointOnBeamFlanges2 = new Point3dClass();
            IPoint3d pWeldEndPointOnBeamFlanges3 = new Point3dClass();

            IVector3d vFlangeNormal1 = BraceBeam1.PhysicalCSMid.YAxis;
            IVector3d vWebNormal1 = BraceBeam1.PhysicalCSMid.ZAxis;
            IVector3d vFlangeNormal0 = MainBeam.PhysicalCSMid.YAxis;
            IVector3d vWebNormal0 = MainBeam.PhysicalCSMid.ZAxis;

            bool bIsD1FlangeNormalToMainBm = vFlangeNormal1.IsParallelWith(vFlangeNormal0);
            bool bIsD1FlangeNormalToMainBmW = vFlangeNormal1.IsParallelWith(vWebNormal0);
            bool bIsD1WebNormalToMainBmW = vWebNormal1.IsParallelWith(vFlangeNormal0);

            IVector3d vBeamD1DirCheck;
            if (bIsD1FlangeNormalToMainBm || bIsD1FlangeNormalToMainBmW)
                vBeamD1DirCheck = BraceBeam1.PhysicalCSStart.ZAxis;
            else
                vBeamD1DirCheck = BraceBeam1.PhysicalCSStart.YAxis;

            bool bD1ToMainBeamWeldDirCorrect = vBeamD1DirCheck.IsCodirectionalWith(vDiagAxis1);

            double dD1WeldLength = 0;

            IPoint3d pTmpDWebSideRefAxisPntWCS1 = new Point3dClass();
            IVector3d vRefAxisDir = new Vector3dClass();
            // Only the point on the brace's reference axis is used. The direction written into
            // vRefAxisDir is overwritten by the calls for braces 2 and 3.
            BraceBeam1.getRefAxisWCS(eProfRefAxis.AST_NORMAL, ref pTmpDWebSideRefAxisPntWCS1, ref vRefAxisDir);
            IPlane refPntPmassPbrace1 = new planeClass();
            IVector3d vTmpAxis = BraceBeam1.PhysicalCSMid.XAxis;
            // Reversing the brace X axis when the near end is the beam end ties this axis to the
            // end that getCutOuterCS reported as near. It does not follow the start-to-end
            // direction the beam was modelled with.
            if (eNearEndD1 == eBeamEnd.AST_BEAM_END)
                vTmpAxis.Multiply(-1);
            // The plane passes through brace 1's column edge point and is normal to the brace
            // axis. Projecting along that axis brings the reference-axis point onto the gusset's
            // column-side line. Without bolts, this is also the weld start point.
            refPntPmassPbrace1.CreateFromPointAndNormal(pColEdge1, vTmpAxis);
            pTmpDWebSideRefAxisPntWCS1.Project(refPntPmassPbrace1, vTmpAxis);
            pWeldPointOnBeamFlanges1.setFrom(pTmpDWebSideRefAxisPntWCS1);

            // A bolt pattern counts as present only when both nh and nv are nonzero. Otherwise the
            // brace is handled as welded and keeps the projected point.
            if (BoltPattern1.nh != 0 && BoltPattern1.nv != 0)
            {
                vTmpAxis.Normalize();
                // A zero spacing is replaced by 1, so the point still moves by one unit. With
                // dDistBoltDiag1 = 60 and dEdgeDist1 = 40, the point moves 60 along the brace and
                // 40 across it, to the first bolt.
                vTmpAxis.Multiply(fillerData.dDistBoltDiag1 != 0 ? fillerData.dDistBoltDiag1 : 1);
                pTmpDWebSideRefAxisPntWCS1.Add(vTmpAxis);
                vBeamD1DirCheck.Normalize();
                vBeamD1DirCheck.Multiply(fillerData.dEdgeDist1 != 0 ? fillerData.dEdgeDist1 : 1);
                pTmpDWebSideRefAxisPntWCS1.Add(vBeamD1DirCheck);

                pWeldPointOnBeamFlanges1.setFrom(pTmpDWebSideRefAxisPntWCS1);
                pWeldEndPointOnBeamFlanges1.setFrom(pTmpDWebSideRefAxisPntWCS1);
                if (bD1ToMainBeamWeldDirCorrect == false)
                {
                    vBeamD1DirCheck.Normalize();
                    if (fillerData.dIntermedDistCols1 != 0)
                    {
                        vBeamD1DirCheck.Multiply((fillerData.nGDNoColumnsDiag1 - 1) * fillerData.dIntermedDistCols1);
                        pTmpDWebSideRefAxisPntWCS1.Add(vBeamD1DirCheck);
                    }
                }
            }

            // The copy is projected and the original is kept, so the weld length is the
            // perpendicular distance from the working point to brace 1's gusset edge plane.
            IPoint3d pTmpProj1 = new Point3dClass();

            pTmpProj1.setFrom(pTmpDWebSideRefAxisPntWCS1);
            pTmpProj1.orthoProject(PlaneAtEdgeOfGusset1);
            dD1WeldLength = pTmpDWebSideRefAxisPntWCS1.DistanceTo(pTmpProj1);

            double dD2WeldLength = 0;
            IVector3d vPlaneNormalD1;
            if (bIsD1FlangeNormalToMainBm || bIsD1FlangeNormalToMainBmW)
                vPlaneNormalD1 = BraceBeam1.PhysicalCSMid.YAxis;
            else
                vPlaneNormalD1 = BraceBeam1.PhysicalCSMid.ZAxis;

            IPoint3d pTmpDWebSideRefAxisPntWCS2 = new Point3dClass();

            IVector3d vFlangeNormal2 = BraceBeam2.PhysicalCSMid.YAxis;
            IVector3d vWebNormal2 = BraceBeam2.PhysicalCSMid.ZAxis;

            bool bIsD2FlangeNormalToMainBm = vFlangeNormal2.IsParallelWith(vFlangeNormal0);
            bool bIsD2FlangeNormalToMainBmW = vFlangeNormal2.IsParallelWith(vWebNormal0);

            IVector3d vBeamD2DirCheck;
            if (bIsD2FlangeNormalToMainBm || bIsD2FlangeNormalToMainBmW)
                vBeamD2DirCheck = BraceBeam2.PhysicalCSStart.ZAxis;
            else
                vBeamD2DirCheck = BraceBeam2.PhysicalCSStart.YAxis;

            bool bD2ToMainBeamWeldDirCorrect = vBeamD2DirCheck.IsCodirectionalWith(vDiagAxis2);
            BraceBeam2.getRefAxisWCS(eProfRefAxis.AST_NORMAL, ref pTmpDWebSideRefAxisPntWCS2, ref vRefAxisDir);

            IVector3d vTmpAxis2 = BraceBeam2.PhysicalCSMid.XAxis;
            if (eNearEndD2 == eBeamEnd.AST_BEAM_END)
                vTmpAxis2.Multiply(-1);

            refPntPmassPbrace1.CreateFromPointAndNormal(pColEdge2, vTmpAxis2);
            pTmpDWebSideRefAxisPntWCS2.Project(refPntPmassPbrace1, vTmpAxis2);

            IPlane pMainBeamPlaneTransvToL = new planeClass();

            // Putting brace 2's and brace 3's reference points in the same plane as brace 1's lets
            // their weld lengths and positions be compared at one level.
            pMainBeamPlaneTransvToL.CreateFromPointAndNormal(pTmpDWebSideRefAxisPntWCS1, vPlaneNormalD1);
            pTmpDWebSideRefAxisPntWCS2.orthoProject(pMainBeamPlaneTransvToL);

            pWeldPointOnBeamFlanges2.setFrom(pTmpDWebSideRefAxisPntWCS2);

            // Brace 2's offsets match brace 1's, including the fallback of 1 for zero spacings.
            // The far-column shift is applied only when the check axis is not codirectional and
            // the column spacing is nonzero.
            if (BoltPattern2.nv != 0 && BoltPattern2.nh != 0)
            {
                vTmpAxis2.Normalize();
                vTmpAxis2.Multiply(fillerData.dDistBoltDiag2 != 0 ? fillerData.dDistBoltDiag2 : 1);
                pTmpDWebSideRefAxisPntWCS2.Add(vTmpAxis2);

                vBeamD2DirCheck.Normalize();
                vBeamD2DirCheck.Multiply(fillerData.dEdgeDist2 != 0 ? fillerData.dEdgeDist2 : 1);
                pTmpDWebSideRefAxisPntWCS2.Add(vBeamD2DirCheck);

                pWeldPointOnBeamFlanges2.setFrom(pTmpDWebSideRefAxisPntWCS2);
                pWeldEndPointOnBeamFlanges2.setFrom(pTmpDWebSideRefAxisPntWCS2);

                vBeamD2DirCheck.Normalize();
                if (bD2ToMainBeamWeldDirCorrect == false && fillerData.dIntermedDistCols2 != 0)
                {
                    vBeamD2DirCheck.Multiply((fillerData.nGDNoColumnsDiag2 - 1) * fillerData.dIntermedDistCols2);
                    pTmpDWebSideRefAxisPntWCS2.Add(vBeamD2DirCheck);
                }
            }

            IPoint3d pTmpProj2 = new Point3dClass();
            pTmpProj2.setFrom(pTmpDWebSideRefAxisPntWCS2);
            pTmpProj2.orthoProject(PlaneAtEdgeOfGusset2);
            dD2WeldLength = pTmpDWebSideRefAxisPntWCS2.DistanceTo(pTmpProj2);
            IPoint3d pTmpDWebSideRefAxisPntWCS3 = new Point3dClass();

            // Brace 3 picks its check axis from the flag returned by Utils.isMainBeamRotated, not
            // from the parallel tests used for braces 1 and 2. It also uses its mid-section axes,
            // not its start-section axes. A false flag selects the Z axis.
            Utils.isMainBeamRotated(BraceBeam3, MainBeam, out bool bD3RotateToMain, true);

            IVector3d vBeamD3DirCheck;

            if (!bD3RotateToMain)
                vBeamD3DirCheck = BraceBeam3.PhysicalCSMid.ZAxis;
            else
                vBeamD3DirCheck = BraceBeam3.PhysicalCSMid.YAxis;

            bool bD3ToMainBeamWeldDirCorrect = vBeamD3DirCheck.IsCodirectionalWith(vDiagAxis3);

            BraceBeam3.getRefAxisWCS(eProfRefAxis.AST_NORMAL, ref pTmpDWebSideRefAxisPntWCS3, ref vRefAxisDir);

            IVector3d vTmpAxis3 = BraceBeam3.PhysicalCSMid.XAxis;
            if (eNearEndD3 == eBeamEnd.AST_BEAM_END)
                vTmpAxis3.Multiply(-1);

            refPntPmassPbrace1.CreateFromPointAndNormal(pColEdge3, vTmpAxis3);
            pTmpDWebSideRefAxisPntWCS3.Project(refPntPmassPbrace1, vTmpAxis3);
            pTmpDWebSideRefAxisPntWCS3.orthoProject(pMainBeamPlaneTransvToL);
            pWeldPointOnBeamFlanges3.setFrom(pTmpDWebSideRefAxisPntWCS3);

            if (BoltPattern3.nv != 0 && BoltPattern3.nh != 0)
            {
                vTmpAxis3.Normalize();
                vTmpAxis3.Multiply(fillerData.dDistBoltDiag3 != 0 ? fillerData.dDistBoltDiag3 : 1);
                pTmpDWebSideRefAxisPntWCS3.Add(vTmpAxis3);

                vBeamD3DirCheck.Normalize();
                vBeamD3DirCheck.Multiply(fillerData.dEdgeDist3 != 0 ? fillerData.dEdgeDist3 : 1);
                pTmpDWebSideRefAxisPntWCS3.Add(vBeamD3DirCheck);

                pWeldPointOnBeamFlanges3.setFrom(pTmpDWebSideRefAxisPntWCS3);
                pWeldEndPointOnBeamFlanges3.setFrom(pTmpDWebSideRefAxisPntWCS3);

                vBeamD3DirCheck.Normalize();
                if (bD3ToMainBeamWeldDirCorrect == false && fillerData.dIntermedDistCols3 != 0)
                {
                    vBeamD3DirCheck.Multiply((fillerData.nGDNoColumnsDiag3 - 1) * fillerData.dIntermedDistCols3);
                    pTmpDWebSideRefAxisPntWCS3.Add(vBeamD3DirCheck);
                }
            }

            IPoint3d pTmpProj3 = new Point3dClass();
            pTmpProj3.setFrom(pTmpDWebSideRefAxisPntWCS3);
            pTmpProj3.orthoProject(PlaneAtEdgeOfGusset3);
            double dD3WeldLength = pTmpDWebSideRefAxisPntWCS3.DistanceTo(pTmpProj3);

            // emin keeps the shortest of the three brace weld distances to their gusset edge
            // planes. With 120, 95 and 140 it is 95.
            emin = Math.Min(Math.Min(dD1WeldLength, dD2WeldLength), dD3WeldLength);

            IPlane pPlaneDiagWeldLength = new planeClass();
            IVector3d vFlangeNormal = new Vector3dClass();
            IVector3d vWebNormal = new Vector3dClass();

            if (bIsD1FlangeNormalToMainBm || bIsD1WebNormalToMainBmW)
            {
                vFlangeNormal.setFrom(MainBeam.PhysicalCSMid.YAxis);
                vWebNormal.setFrom(MainBeam.PhysicalCSMid.ZAxis);
            }
            else
            {
                vFlangeNormal.setFrom(MainBeam.PhysicalCSMid.ZAxis);
                vWebNormal.setFrom(MainBeam.PhysicalCSMid.YAxis);
            }
            // pTmpEdge3 is brought into the plane through pTmpEdge1 that is normal to the flange
            // normal, so the two edge points share one level before they are extended.
            pPlaneDiagWeldLength.CreateFromPointAndNormal(pTmpEdge1, vFlangeNormal);
            pTmpEdge3.orthoProject(pPlaneDiagWeldLength);

            // For a bolted brace, the weld length along the brace is the sum of the intermediate
            // row distances. Rows of [70, 70] give 140, and an empty array gives 0. For a welded
            // brace, the filler's weld length is used.
            double dDiagWeldsLength1 = 0;
            if (BoltPattern1.nv != 0 && BoltPattern1.nh != 0)
            {
                for (int j = 0; j < BoltPattern1.IntermedDistRows.Length; j++)
                    dDiagWeldsLength1 += BoltPattern1.IntermedDistRows[j];
            }
            else
                dDiagWeldsLength1 = fillerData.dWeldLength1;

            double dDiagWeldsLength3 = 0;
            if (BoltPattern3.nv != 0 && BoltPattern3.nh != 0)
            {
                for (int j = 0; j < BoltPattern3.IntermedDistRows.Length; j++)
                    dDiagWeldsLength3 += BoltPattern3.IntermedDistRows[j];
            }
            else
                dDiagWeldsLength3 = fillerData.dWeldLength3;

            // Both direction vectors were scaled in place earlier. Each is normalized before every
            // new Multiply, so the earlier scaling does not compound. Any added reuse of these
            // vectors needs the same step.
            vTmpAxis.Normalize();
            vTmpAxis.Multiply(dDiagWeldsLength1);
            pTmpEdge1.Add(vTmpAxis);

            vTmpAxis3.Normalize();
            vTmpAxis3.Multiply(dDiagWeldsLength3);
            pTmpEdge3.Add(vTmpAxis3);

            IPoint3d pStartPointWebWeldDiagFirstEdge = new Point3dClass();
            IPoint3d pEndPointWebWeldDiagFirstEdge = new Point3dClass();
            // Only one of the four flag blocks below runs, chosen by nParallelGussetPlate and
            // nShape being 0 or 1. For any other values none of them runs, and m_dGussetWidth
            // keeps whatever value it already had.
            if ((1 == fillerData.nParallelGussetPlate) && (1 == fillerData.nShape))
            {
                vDiagAxis1.Normalize();
                IVector3d vProjStep = new Vector3dClass();
                vProjStep.setFrom(vDiagAxis1);
                vProjStep.Multiply(fillerData.dProjection2);
                pTmpEdge1.Add(vProjStep);

                vDiagAxis3.Normalize();
                vProjStep.setFrom(vDiagAxis3);
                vProjStep.Multiply(fillerData.dProjection3);
                pTmpEdge3.Add(vProjStep);

                pStartPointWebWeldDiagFirstEdge.setFrom(pTmpEdge1);
                pEndPointWebWeldDiagFirstEdge.setFrom(pTmpEdge3);

                IPlane pCheckDimLength1 = new planeClass();
                // Both points are projected along brace 3's diagonal axis onto brace 1's edge
                // plane. The two heights compared next are slanted distances along that axis, not
                // perpendicular ones.
                pStartPointWebWeldDiagFirstEdge.Project(PlaneAtEdgeOfGusset1, vDiagAxis3);
                pEndPointWebWeldDiagFirstEdge.Project(PlaneAtEdgeOfGusset1, vDiagAxis3);

                double dDimHeight1 = pTmpEdge1.DistanceTo(pStartPointWebWeldDiagFirstEdge);
                double dDimHeight2 = pTmpEdge3.DistanceTo(pEndPointWebWeldDiagFirstEdge);

                // The edge point with the shorter height is moved along its own diagonal axis onto
                // a plane through the other edge point, normal to the web. The width is then the
                // perpendicular distance from that moved point to brace 1's edge plane.
                if (dDimHeight1 < dDimHeight2)
                {
                    pCheckDimLength1.CreateFromPointAndNormal(pTmpEdge3, vWebNormal);
                    pTmpEdge1.Project(pCheckDimLength1, vDiagAxis1);
                    pStartPointWebWeldDiagFirstEdge.setFrom(pTmpEdge1);
                    pStartPointWebWeldDiagFirstEdge.orthoProject(PlaneAtEdgeOfGusset1);
                    m_dGussetWidth = (pTmpEdge1.DistanceTo(pStartPointWebWeldDiagFirstEdge));
                }
                else
                {
                    pCheckDimLength1.CreateFromPointAndNormal(pTmpEdge1, vWebNormal);
                    pTmpEdge3.Project(pCheckDimLength1, vDiagAxis3);
                    pEndPointWebWeldDiagFirstEdge.setFrom(pTmpEdge3);
                    pEndPointWebWeldDiagFirstEdge.orthoProject(PlaneAtEdgeOfGusset1);
                    m_dGussetWidth = (pEndPointWebWeldDiagFirstEdge.DistanceTo(pTmpEdge3));
                }
            }

            // A positive dProjection1 pulls the edge point back against the diagonal axis. In this
            // case the width is taken from brace 1's edge point alone.
            if ((1 == fillerData.nParallelGussetPlate) && (0 == fillerData.nShape))
            {
                if (fillerData.dProjection1 > 0.000001)
                {
                    vDiagAxis1.Normalize();
                    vDiagAxis1.Multiply(-1 * fillerData.dProjection1);
                    pTmpEdge1.Add(vDiagAxis1);
                }

                pStartPointWebWeldDiagFirstEdge.setFrom(pTmpEdge1);
                pStartPointWebWeldDiagFirstEdge.orthoProject(PlaneAtEdgeOfGusset1);
                m_dGussetWidth = (pTmpEdge1.DistanceTo(pStartPointWebWeldDiagFirstEdge));

            }

            // Both edge points are pulled back by their positive projections. The larger
            // perpendicular distance sets the width, so heights of 180 and 210 give 210.
            if ((0 == fillerData.nParallelGussetPlate) && (0 == fillerData.nShape))
            {
                if (fillerData.dProjection1 > 0.000001)
                {
                    vDiagAxis1.Normalize();
                    vDiagAxis1.Multiply(-1 * fillerData.dProjection1);
                    pTmpEdge1.Add(vDiagAxis1);
                }

                if (fillerData.dProjection4 > 0.000001)
                {
                    vDiagAxis3.Normalize();
                    vDiagAxis3.Multiply(-1 * fillerData.dProjection4);
                    pTmpEdge3.Add(vDiagAxis3);
                }

                pStartPointWebWeldDiagFirstEdge.setFrom(pTmpEdge1);
                pEndPointWebWeldDiagFirstEdge.setFrom(pTmpEdge3);
                pStartPointWebWeldDiagFirstEdge.orthoProject(PlaneAtEdgeOfGusset1);
                pEndPointWebWeldDiagFirstEdge.orthoProject(PlaneAtEdgeOfGusset1);
                double dDimHeight1 = pTmpEdge1.DistanceTo(pStartPointWebWeldDiagFirstEdge);
                double dDimHeight2 = pTmpEdge3.DistanceTo(pEndPointWebWeldDiagFirstEdge);
                m_dGussetWidth = Math.Max(dDimHeight1, dDimHeight2);
            }

            // Here the edges are pushed forward by dProjection2 and dProjection3 without a
            // positive-value check. vDiagAxis1 and vDiagAxis3 themselves are scaled, which the
            // earlier copy through vProjStep avoided.
            if ((0 == fillerData.nParallelGussetPlate) && (1 == fillerData.nShape))
            {
                vDiagAxis1.Normalize();
                vDiagAxis1.Multiply(fillerData.dProjection2);
                pTmpEdge1.Add(vDiagAxis1);

                vDiagAxis3.Normalize();
                vDiagAxis3.Multiply(fillerData.dProjection3);
                pTmpEdge3.Add(vDiagAxis3);

                pStartPointWebWeldDiagFirstEdge.setFrom(pTmpEdge1);
                pEndPointWebWeldDiagFirstEdge.setFrom(pTmpEdge3);
                pStartPointWebWeldDiagFirstEdge.orthoProject(PlaneAtEdgeOfGusset1);
                pEndPointWebWeldDiagFirstEdge.orthoProject(PlaneAtEdgeOfGusset1);

                double dDimHeight1 = pTmpEdge1.DistanceTo(pStartPointWebWeldDiagFirstEdge);
                double dDimHeight2 = pTmpEdge3.DistanceTo(pEndPointWebWeldDiagFirstEdge);
                m_dGussetWidth = Math.Max(dDimHeight1, dDimHeight2);
            }

            IProfType MainBeamProfType = MainBeam.getProfType();
            double dWebHeight;

            // The main beam's section depth across the gusset is its profile height or width,
            // chosen by the same orientation tests on brace 1.
            if (bIsD1WebNormalToMainBmW || bIsD1FlangeNormalToMainBm)
                dWebHeight = MainBeamProfType.getGeometricalData(eProfCommonData.AST_PROF_HEIGHT);
            else
                dWebHeight = MainBeamProfType.getGeometricalData(eProfCommonData.AST_PROF_WIDTH);

            // For connection types 2 and 3, the main beam depth is added to the width. A width of
            // 300 on a beam of height 400 becomes 700.
            if (fillerData.nBGConnectionType == 2 || fillerData.nBGConnectionType == 3)
                m_dGussetWidth += dWebHeight;

            // Brace 1's weld start and end points are levelled with brace 2's, using planes normal
            // to the flange normal. The distances Lb and Lf then do not pick up any offset along
            // that normal.
            IPlane pPlaneDiagWeldLength1 = new planeClass();
            pPlaneDiagWeldLength1.CreateFromPointAndNormal(pWeldPointOnBeamFlanges2, vFlangeNormal);
            pWeldPointOnBeamFlanges1.orthoProject(pPlaneDiagWeldLength1);

            pPlaneDiagWeldLength1.CreateFromPointAndNormal(pWeldEndPointOnBeamFlanges2, vFlangeNormal);
            pWeldEndPointOnBeamFlanges1.orthoProject(pPlaneDiagWeldLength1);

            if (BoltPattern1.nh != 0 && BoltPattern1.nv != 0)
            {
                if (bD1ToMainBeamWeldDirCorrect)
                {
                    vBeamD1DirCheck.Normalize();
                    if (fillerData.dIntermedDistCols1 != 0)
                    {
                        vBeamD1DirCheck.Multiply((fillerData.nGDNoColumnsDiag1 - 1) * fillerData.dIntermedDistCols1);
                        pWeldPointOnBeamFlanges1.Add(vBeamD1DirCheck);
                    }
                }

                vTmpAxis.Normalize();
                if (fillerData.dIntermedDistLines1 != 0)
                {
                    // Half the span of the bolt lines puts the point at the middle of the bolt
                    // group. 4 lines spaced 75 apart add (4 − 1)·75/2 = 112.5.
                    vTmpAxis.Multiply((fillerData.nGDNoLinesDiag1 - 1) * fillerData.dIntermedDistLines1 / 2);
                    pWeldPointOnBeamFlanges1.Add(vTmpAxis);
                }
            }
            else
            {
                // A welded brace with a nonzero weld location flag is moved by half its weld
                // length, to the middle of the weld.
                if (fillerData.nDiagGussetWeldLocation1 != 0)
                {
                    vTmpAxis.Normalize();
                    vTmpAxis.Multiply(fillerData.dWeldLength1 / 2);
                    pWeldPointOnBeamFlanges1.Add(vTmpAxis);
                }
            }

            if (BoltPattern3.nv != 0 && BoltPattern3.nh != 0)
            {
                if (bD3ToMainBeamWeldDirCorrect)
                {
                    vBeamD3DirCheck.Normalize();
                    if (fillerData.dIntermedDistCols3 != 0)
                    {
                        vBeamD3DirCheck.Multiply((fillerData.nGDNoColumnsDiag3 - 1) * fillerData.dIntermedDistCols3);
                        pWeldPointOnBeamFlanges3.Add(vBeamD3DirCheck);
                    }
                }

                vTmpAxis3.Normalize();
                if (fillerData.dIntermedDistLines3 != 0)
                {
                    vTmpAxis3.Multiply((fillerData.nGDNoLinesDiag3 - 1) * fillerData.dIntermedDistLines3 / 2);
                    pWeldPointOnBeamFlanges3.Add(vTmpAxis3);
                }
            }
            else
            {
                if (fillerData.nDiagGussetWeldLocation3 != 0)
                {
                    vTmpAxis3.Normalize();
                    vTmpAxis3.Multiply(fillerData.dWeldLength3 / 2);
                    pWeldPointOnBeamFlanges3.Add(vTmpAxis3);
                }
            }

            // Lb is the distance between the mid positions of brace 1's and brace 3's connections.
            Lb = pWeldPointOnBeamFlanges1.DistanceTo(pWeldPointOnBeamFlanges3);

            // This repeats the mid-point steps for the end points, but with the full line span or
            // full weld length, so Lf measures between the far ends. 4 lines at 75 now add 225.
            if (BoltPattern1.nh != 0 && BoltPattern1.nv != 0)
            {
                if (bD1ToMainBeamWeldDirCorrect)
                {
                    vBeamD1DirCheck.Normalize();
                    if (fillerData.dIntermedDistCols1 != 0)
                    {
                        vBeamD1DirCheck.Multiply((fillerData.nGDNoColumnsDiag1 - 1) * fillerData.dIntermedDistCols1);
                        pWeldEndPointOnBeamFlanges1.Add(vBeamD1DirCheck);
                    }
                }

                vTmpAxis.Normalize();
                if (fillerData.dIntermedDistLines1 != 0)
                {
                    vTmpAxis.Multiply((fillerData.nGDNoLinesDiag1 - 1) * fillerData.dIntermedDistLines1);
                    pWeldEndPointOnBeamFlanges1.Add(vTmpAxis);
                }
            }
            else
            {
                if (fillerData.nDiagGussetWeldLocation1 != 0)
                {
                    vTmpAxis.Normalize();
                    vTmpAxis.Multiply(fillerData.dWeldLength1);
                    pWeldEndPointOnBeamFlanges1.Add(vTmpAxis);
                }
            }

            if (BoltPattern3.nv != 0 && BoltPattern3.nh != 0)
            {
                if (bD3ToMainBeamWeldDirCorrect)
                {
                    vBeamD3DirCheck.Normalize();
                    if (fillerData.dIntermedDistCols3 != 0)
                    {
                        vBeamD3DirCheck.Multiply((fillerData.nGDNoColumnsDiag3 - 1) * fillerData.dIntermedDistCols3);
                        pWeldEndPointOnBeamFlanges3.Add(vBeamD3DirCheck);
                    }
                }

                vTmpAxis3.Normalize();
                if (fillerData.dIntermedDistLines3 != 0)
                {
                    vTmpAxis3.Multiply((fillerData.nGDNoLinesDiag3 - 1) * fillerData.dIntermedDistLines3);
                    pWeldEndPointOnBeamFlanges3.Add(vTmpAxis3);
                }
            }
            else
            {
                if (fillerData.nDiagGussetWeldLocation3 != 0)
                {
                    vTmpAxis3.Normalize();
                    vTmpAxis3.Multiply(fillerData.dWeldLength3);
                    pWeldEndPointOnBeamFlanges3.Add(vTmpAxis3);
                }
            }

            Lf = pWeldEndPointOnBeamFlanges1.DistanceTo(pWeldEndPointOnBeamFlanges3);

            // Plane A passes through the main beam's mid origin, with the Z axis of brace 1's left
            // cut system as its normal. The mid-plane brace end centres are moved along their
            // brace axes onto it.
            IVector3d vPlaneANormal = pFixCSLeft1.ZAxis;
            IPoint3d pMainBeamOrigin = MainBeam.PhysicalCSMid.Origin;
            IPlane pPlaneA = new planeClass();
            pPlaneA.CreateFromPointAndNormal(pMainBeamOrigin, vPlaneANormal);
            pBraceEndCenter1onMidPlane.Project(pPlaneA, vTmpAxis);
            pBraceEndCenter3onMidPlane.Project(pPlaneA, vTmpAxis3);
            // Adding half the separation moves brace 1's mid-plane point to the midpoint between
            // the two projected end centres. Ends 300 apart put it 150 from each.
            IVector3d vNormalPlaneIntersectToBotFlange = pBraceEndCenter3onMidPlane.Subtract(pBraceEndCenter1onMidPlane);
            double dDistanceBetweenFlanges = pBraceEndCenter1onMidPlane.DistanceTo(pBraceEndCenter3onMidPlane);
            vNormalPlaneIntersectToBotFlange.Normalize();
            vNormalPlaneIntersectToBotFlange.Multiply(dDistanceBetweenFlanges / 2);
            pBraceEndCenter1onMidPlane.Add(vNormalPlaneIntersectToBotFlange);
            pBraceEndCenter1.orthoProject(pPlaneA);
            pMainBeamPlaneTransvToRef1.CreateFromPointAndNormal(pBraceEndCenter1, MainBeam.PhysicalCSMid.YAxis);
            pBraceEndCenter1onMidPlane.orthoProject(pMainBeamPlaneTransvToRef1);
            pMainBeamPlaneTransvToRef1.CreateFromPointAndNormal(pBraceEndCenter1, MainBeam.PhysicalCSMid.ZAxis);
            pBraceEndCenter1onMidPlane.orthoProject(pMainBeamPlaneTransvToRef1);
            // The result is an unsigned distance along the main beam, from brace 1's end centre to
            // the midpoint between the brace end centres.
            dDistanceBoltsFromCenter = pBraceEndCenter1.DistanceTo(pBraceEndCenter1onMidPlane);

        }

        /// <summary>
        /// nDiagIndex selects an input object of the joint, where 1 to 3 are the braces as cast in
        /// computeGussetEdgeForce. The returned system takes the physical system at the chosen end,
        /// with its axes replaced.
        /// </summary>
        private void getCoordSystemForTopOfBeam(eBeamEnd BeamEnd, int nDiagIndex, out ICS3d cs)
        {
            cs = new CS3dClass();
            IVector3d axis1 = new Vector3dClass();
            IVector3d axis2 = new Vector3dClass();
            IVector3d axis3 = new Vector3dClass();
            IVector3d base1 = new Vector3dClass();
            IVector3d base2 = new Vector3dClass();
            IVector3d base3 = new Vector3dClass();

            base1.Create(1, 0, 0);
            base2.Create(0, 1, 0);
            base3.Create(0, 0, 1);
            IBeam pBeam = (IBeam)m_joint.InputObjects[nDiagIndex];
            ICS3d physcollCs = pBeam.get_PhysicalCSAt(BeamEnd);
            double dZx = 0, dZy = 0, dZz = 0, dRef = 0;
            dZx = physcollCs.ZAxis.x;
            dZy = physcollCs.ZAxis.y;
            dZz = physcollCs.ZAxis.z;
            bool bPerpToZ = false, bPerpToY = false;
            int nPerpToX = 0;
            nPerpToX = (physcollCs.ZAxis.IsPerpendicularTo(base1) == true) ? 1 : 0;
            bPerpToY = physcollCs.ZAxis.IsPerpendicularTo(base2);
            bPerpToZ = physcollCs.ZAxis.IsPerpendicularTo(base3);
            // The Z axis sign is checked on its world Z component, or on its world Y component if
            // Z is perpendicular to world Z, or else on its world X component. For Z = (0.6, 0,
            // −0.8), the reference is −0.8, so the axis is flipped to (−0.6, 0, 0.8). The small
            // tolerance leaves near-zero components unflipped.
            dRef = (bPerpToZ == false) ? dZz : ((bPerpToY == false) ? dZy : dZx);
            if (dRef < -0.00000001)
                physcollCs.ZAxis.Multiply(-1);
            physcollCs.ZAxis.Normalize();
            axis3.setFrom(physcollCs.ZAxis);
            // At the beam end, X is reversed, so it points back along the member rather than past
            // its end.
            if (eBeamEnd.AST_BEAM_END == BeamEnd)
                physcollCs.XAxis.Multiply(-1);
            physcollCs.XAxis.Normalize();
            axis1.setFrom(physcollCs.XAxis);
            // Y is taken as Z × X, which with the fixed X and Z keeps the system right-handed.
            axis2 = axis3.CrossProduct(axis1);
            axis2.Normalize();
            // setFrom copies the end system, including its origin. The three axes are then
            // replaced by the adjusted ones.
            cs.setFrom(physcollCs);
            cs.XAxis = axis1;
            cs.YAxis = axis2;
            cs.ZAxis = axis3;
        }
    }
}
