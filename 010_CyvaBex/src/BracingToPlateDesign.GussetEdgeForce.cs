/*
 * Works out a gusset plate's height and width, then splits each load case's axial force into edge
 * forces and moments at the column and at the second member. The joint's inputs are read by
 * position: 0 is the column, 1 is a plate or beam on the gusset side, and 2 is the main beam. The
 * geometry runs in order. First the half depths edgeOffset1 and edgeOffset2 come from solid-body
 * intersections, falling back to profile data when those throw. Then a work point and work plane
 * are set by the cut-back layout, the gusset-side plane and gusetwidth are measured, and height
 * and width are picked from the filler settings or the measured points. The size is stored in
 * m_dGussetHeight and m_dGussetWidth. A closed-form split then fills the six arrays per load case
 * from m_dfP, which must hold at least as many entries as m_sCaseName.
 */
using System;
using AstSTEELAUTOMATIONLib;
using System.Windows.Forms;
using ValsaVel;
using DSCROOTSCOMLib;
using DSCGEOMCOMLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = AstSTEELAUTOMATIONLib.eProfCommonData;

namespace CyvaBex
{
    /// <summary>
    /// INodeStressAppModule、INodeStressAppAutoConnectionインターフェース実装クラス
    /// </summary>
    public partial class BracingToPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
    {
        /// <summary>
        /// calculate the force on Gusset on Brace edge
        /// </summary>
        private void ComputeGussetEdgeForce(JointFillerData fillerData, RectangularBoltPattern BoltPattern, out double[] Vc, out double[] Hc, out double[] Vb, out double[] Hb, out double[] Mc, out double[] Mb)
        {
            //calc point.
            Vc = new double[m_sCaseName.Length];//Gusset が 下
            Vb = new double[m_sCaseName.Length];//Gusset が上
            Hc = new double[m_sCaseName.Length];//手前
            Hb = new double[m_sCaseName.Length];//奥
            Mc = new double[m_sCaseName.Length];//モーメント1
            Mb = new double[m_sCaseName.Length];//モーメント2
            // edgeOffset1 ends up as half the column depth along the column cut Z axis.
            // edgeOffset2 ends up as half the thickness or depth of the member at input 1. Both
            // are lever arms in the force split at the end of the method.
            double edgeOffset1 = 0;
            double edgeOffset2 = 0;

            // Inputs are taken by slot and cast directly, so slot 0 and slot 2 must hold straight
            // beams.
            IStraightBeam col = (IStraightBeam)((IStressModuleJoint)m_joint).InputObjects[0];
            IStraightBeam mainBeam = (IStraightBeam)((IStressModuleJoint)m_joint).InputObjects[2];

            // pointOrigine3d starts at the main beam's mid physical origin. It is later dropped
            // onto the work plane and, in the geometric layout, pushed along the beam axis before
            // the section line is cast.
            IPoint3d pointOrigine3d = mainBeam.PhysicalCSMid.Origin;
            IVector3d beamAxisX3d = mainBeam.PhysicalCSMid.XAxis;

            ICS3d colCutCs3d = null;
            ICS3d mainBeamCutCs3d = null;
            eBeamEnd isColEnd = default(eBeamEnd);
            eBeamEnd isMainBeamEnd = default(eBeamEnd);

            // The outer cut between the main beam and the column gives colCutCs3d, whose origin
            // and Z axis define the column-side plane used throughout. isColEnd is the end flag
            // reported with it and only drives the axis flip further down.
            mainBeam.getCutOuterCS(true
                , (IBeam)col 
                , ref colCutCs3d
                , ref mainBeamCutCs3d
                , ref isColEnd
                , ref isMainBeamEnd
                , true);

            IVector3d colCutCsVecZ3d = colCutCs3d.ZAxis;
            IPoint3d colCutCsOrigin3d = colCutCs3d.Origin;
            ILine3d colCutLine3d = new Line3dClass();

            // A line through the column cut origin along its Z axis passes through the column
            // body, so its outermost two hits span the column depth in that direction.
            colCutLine3d.CreateFromVectorAndPoint(colCutCsOrigin3d, colCutCsVecZ3d);


            try
            {
                // for JA 1.0.3 exception
                IAstModeler modelder = col.getAstModeler(eBodyContext.ast3DBody | eBodyContext.ast3DPhysical);
                IPoint3dArray intersectPoints3d = modelder.intersectWithLine(colCutLine3d);

                if (intersectPoints3d.Count > 0)
                {
                    // Half the distance between the first and last hits is used; for example, hits
                    // 300 apart give edgeOffset1 = 150.
                    edgeOffset1 = (intersectPoints3d[0].DistanceTo(intersectPoints3d[intersectPoints3d.Count - 1])) / 2;
                }
                else
                {
                    // This fallback uses half the profile shape value, as the catch branch does.
                    // Changing either branch changes edgeOffset1 by a factor of two.
                    edgeOffset1 = col.getProfType().getGeometricalData(eProfCommonData.ast3DProfileShape) / 2;
                }
            }
            catch (Exception)
            {
                bool isRotated;
                // Used when the solid intersection throws. The rotation flag chooses between the
                // two profile dimensions, ast3DProfileShape2 when rotated and ast3DProfileShape
                // otherwise, and half of it becomes edgeOffset1.
                Utils.isMainBeamRotated(col, mainBeam, out isRotated, true);

                if (isRotated)
                {
                    edgeOffset1 = col.getProfType().getGeometricalData(eProfCommonData.ast3DProfileShape2) / 2;
                }
                else
                {
                    edgeOffset1 = col.getProfType().getGeometricalData(eProfCommonData.ast3DProfileShape) / 2;
                }
            }





            //Flip Cut Cs
            if (isColEnd == eBeamEnd.ast_BEAM_END)
                beamAxisX3d.Multiply(-1);

            // beamAxisX3d has been reversed just above when isColEnd equals ast_BEAM_END. Every
            // later projection along the beam axis and every cut-back or addLength step uses that
            // direction.
            IPlane workPlaneCut3d = new planeClass();
            IPoint3d pFactoryCut3d;
            
            // nCutBackLayout 0 measures dCutBack from the column cut plane (gusset head). Any
            // other value measures it from the main beam's mid system origin moved onto the column
            // plane (main beam head).
            if (fillerData.nCutBackLayout == 0)
            {
                //Gusset Head
                pFactoryCut3d = colCutCs3d.Origin;
                IPlane workPlaneCut3dColFlange = new planeClass();

                // colCutCsVecZ3d is scaled in place to move the cut-back point dCutBack against
                // the cut Z axis. It is then flipped and renormalised so that it serves as a unit
                // normal again for the plane at the cut-back point.
                colCutCsVecZ3d.Normalize();
                colCutCsVecZ3d.Multiply(-fillerData.dCutBack);
                pFactoryCut3d.Add(colCutCsVecZ3d);//point head cutback

                //vec to gusset fabrication point
                colCutCsVecZ3d.Multiply(-1.0);
                colCutCsVecZ3d.Normalize();
                // Plane through the column's mid physical origin, normal to the beam axis. The
                // four flange reference points of the main beam are flattened onto it first.
                workPlaneCut3dColFlange.CreateFromPointAndNormal(col.PhysicalCSMid.Origin, beamAxisX3d);

                //Main BeamのCut CSとのintersectポイントを求める
                IPoint3d mainBeamBF3d = null;
                IPoint3d mainBeamLF3d = null;
                IPoint3d mainBeamUF3d = null;
                IPoint3d mainBeamRF3d = null;

                IVector3d tmpVec3d = null;

                // Each call writes one flange corner point; tmpVec3d receives a direction that is
                // not read afterwards. The top-right point is stored in mainBeamBF3d.
                mainBeam.getRefAxisWCS(eProfRefAxis.ast3DReferenceAxisBottomFlangeLeft, ref mainBeamLF3d, ref tmpVec3d);
                mainBeam.getRefAxisWCS(eProfRefAxis.ast3DReferenceAxisBottomFlangeRight, ref mainBeamRF3d, ref tmpVec3d);
                mainBeam.getRefAxisWCS(eProfRefAxis.ast3DReferenceAxisTopFlangeLeft, ref mainBeamUF3d, ref tmpVec3d);
                mainBeam.getRefAxisWCS(eProfRefAxis.ast3DReferenceAxisTopFlangeRight, ref mainBeamBF3d, ref tmpVec3d);

                mainBeamLF3d.orthoProject(workPlaneCut3dColFlange);
                mainBeamRF3d.orthoProject(workPlaneCut3dColFlange);
                mainBeamUF3d.orthoProject(workPlaneCut3dColFlange);
                mainBeamBF3d.orthoProject(workPlaneCut3dColFlange);

                // At this point workPlaneCut3d is the plane through the cut-back point, normal to
                // the column cut Z axis.
                workPlaneCut3d.CreateFromPointAndNormal(pFactoryCut3d, colCutCsVecZ3d);
                
                //Projection
                IPoint3d proLeft = new Point3dClass();
                IPoint3d proRight = new Point3dClass();
                IPoint3d proUp = new Point3dClass();
                IPoint3d proBottom = new Point3dClass();

                proLeft.setFrom(mainBeamLF3d);
                // Each corner is projected along the beam axis onto the cut-back plane. The corner
                // whose projection moves it least is the one nearest that plane.
                proLeft.Project(workPlaneCut3d, beamAxisX3d);

                proRight.setFrom(mainBeamRF3d);
                proRight.Project(workPlaneCut3d, beamAxisX3d);

                proUp.setFrom(mainBeamUF3d);
                proUp.Project(workPlaneCut3d, beamAxisX3d);

                proBottom.setFrom(mainBeamBF3d);
                proBottom.Project(workPlaneCut3d, beamAxisX3d);

                //calc closest point
                double minPoint = double.MaxValue;
                double distPoint = 0;

                distPoint = mainBeamLF3d.DistanceTo(proLeft);
                if (minPoint > distPoint)
                {
                    minPoint = distPoint;
                    pFactoryCut3d = proLeft;
                }

                distPoint = mainBeamRF3d.DistanceTo(proRight);
                if (minPoint > distPoint)
                {
                    minPoint = distPoint;
                    pFactoryCut3d = proRight;
                }

                distPoint = mainBeamUF3d.DistanceTo(proUp);
                if (minPoint > distPoint)
                {
                    minPoint = distPoint;
                    pFactoryCut3d = proUp;
                }

                distPoint = mainBeamBF3d.DistanceTo(proBottom);
                if (minPoint > distPoint)
                {
                    minPoint = distPoint;
                    pFactoryCut3d = proBottom;
                }

                // The final work plane for this layout passes through the chosen projected corner,
                // with the beam axis as its normal.
                workPlaneCut3d.CreateFromPointAndNormal(pFactoryCut3d, beamAxisX3d);
            }
            else
            {
                //Main Beam Head
                IPoint3d mainBeamEnd = mainBeam.getSysCSMid().Origin;
                // The main beam's mid system origin is carried along the beam axis onto the plane
                // through the column centre whose normal is the column cut Z axis.
                IPlane cutPlaneColFlange3d = new planeClass();
                
                cutPlaneColFlange3d.CreateFromPointAndNormal(col.PhysicalCSMid.Origin, colCutCsVecZ3d);
                mainBeamEnd.Project(cutPlaneColFlange3d, beamAxisX3d);

                // Normalising before the scale makes the step exactly dCutBack along the beam
                // axis; for example, 50 moves the point 50. Normalising again afterwards gives a
                // unit normal for the work plane.
                beamAxisX3d.Normalize();
                beamAxisX3d.Multiply(fillerData.dCutBack);
                mainBeamEnd.Add(beamAxisX3d);

                beamAxisX3d.Normalize();

                workPlaneCut3d.CreateFromPointAndNormal(mainBeamEnd, beamAxisX3d);
            }

            // Reassigned from the cut CS because the gusset-head branch scaled and flipped the
            // local vector. Later planes and sorts use the axis as the CS reports it.
            colCutCsVecZ3d = colCutCs3d.ZAxis;
            colCutCsOrigin3d = colCutCs3d.Origin;
            // The main beam origin is dropped onto the work plane, and the gusset's reference
            // points below are measured from it.
            pointOrigine3d.orthoProject(workPlaneCut3d);

            IPlane planeCutColFlange3d = new planeClass();
            IPlane planeLineCutColFlange3d = new planeClass();

            // planeCutColFlange3d passes through the column cut origin with the cut Z axis as its
            // normal. Heights in the geometric layout are measured against it.
            planeCutColFlange3d.CreateFromPointAndNormal(colCutCsOrigin3d, colCutCsVecZ3d);


            IPoint3d gussetEndPointColFlange3d;
            IVector3d plateCutVecZ3d;

            IPlate plate = null;
            IAugPolygon3d contour;
            IPlane plane1 = null;
            IPlane plane2 = null;
            IVector3d vector;

            //variable declaration for plate is contain to plate at out of beam column
            if (((IStressModuleJoint)m_joint).InputObjects[1].IsKindOf(eClassType.ast_PLATE))
            {

                // Plate on the gusset side: edgeOffset2 is half the plate thickness. The
                // gusset-side point is taken on whichever plate face lies nearer the work point.
                plate = (IPlate)((IStressModuleJoint)m_joint).InputObjects[1];
                contour = plate.getBaseContour();
                edgeOffset2 = ((IPlate)((IStressModuleJoint)m_joint).InputObjects[1]).Thickness / 2;

                // The base contour's normal is the plate's thickness direction, so a line along it
                // through the plate centre passes through both faces.
                plateCutVecZ3d = contour.Normal();
                gussetEndPointColFlange3d = plate.CenterPoint;

                colCutLine3d = new Line3dClass();
                colCutLine3d.CreateFromVectorAndPoint(gussetEndPointColFlange3d, plateCutVecZ3d);

                try
                {
                    // for JA 1.0.3 exception
                    IAstModeler modelder = plate.getAstModeler(eBodyContext.ast3DBody | eBodyContext.ast3DPhysical);
                    IPoint3dArray intersectPoints3d = modelder.intersectWithLine(colCutLine3d);
                    // The hits are reordered by Utils.SortPoints against the plate normal before
                    // the first and last are taken as the two faces.
                    Utils.SortPoints(ref intersectPoints3d, plateCutVecZ3d);

                    if (intersectPoints3d.Count > 0)
                    {
                        IPoint3d gusetpoint1 = intersectPoints3d[0];
                        IPoint3d gusetpoint2 = intersectPoints3d[intersectPoints3d.Count - 1];

                        // workPlaneCut3d is rebuilt through pointOrigine3d with the plate normal.
                        // Here it only serves to judge which face is nearer, and it is not read
                        // after this block.
                        workPlaneCut3d.CreateFromPointAndNormal(pointOrigine3d, plateCutVecZ3d);

                        IPoint3d flange1 = new Point3dClass();
                        IPoint3d flange2 = new Point3dClass();
                        flange1.setFrom(gusetpoint1);
                        flange2.setFrom(gusetpoint2);

                        flange1.orthoProject(workPlaneCut3d);
                        flange2.orthoProject(workPlaneCut3d);

                        double dist1 = gusetpoint1.DistanceTo(flange1);
                        double dist2 = gusetpoint2.DistanceTo(flange2);

                        // The face with the smaller distance to that plane is copied into
                        // gussetEndPointColFlange3d. On a tie the second face wins.
                        if (dist1 < dist2)
                        {
                            gussetEndPointColFlange3d.setFrom(gusetpoint1);
                        }
                        else
                        {
                            gussetEndPointColFlange3d.setFrom(gusetpoint2);
                        }
                    }
                }
                catch (Exception)
                {
                    // If the solid intersection throws, the two faces are built from the plate
                    // centre plus and minus half the thickness along the normal. The same
                    // nearest-face choice is then applied to them.
                    IPoint3dArray intersectPoints3d = new Point3dArrayClass();
                    IPoint3d gusetpoint1 = plate.CenterPoint;
                    IPoint3d gusetpoint2 = plate.CenterPoint;

                    plateCutVecZ3d.Normalize();
                    plateCutVecZ3d.Multiply(plate.Thickness / 2);
                    gusetpoint1.Add(plateCutVecZ3d);

                    plateCutVecZ3d.Multiply(-1);
                    gusetpoint2.Add(plateCutVecZ3d);
                    // The second flip restores the normal's original direction, now scaled to half
                    // the thickness. Later code uses plateCutVecZ3d only as a plane normal and
                    // line direction.
                    plateCutVecZ3d.Multiply(-1);

                    intersectPoints3d.Add(gusetpoint1);
                    intersectPoints3d.Add(gusetpoint2);

                    Utils.SortPoints(ref intersectPoints3d, plateCutVecZ3d);

                    if (intersectPoints3d.Count > 0)
                    {
                        gusetpoint1 = intersectPoints3d[0];
                        gusetpoint2 = intersectPoints3d[intersectPoints3d.Count - 1];

                        workPlaneCut3d.CreateFromPointAndNormal(pointOrigine3d, plateCutVecZ3d);

                        IPoint3d flange1 = new Point3dClass();
                        IPoint3d flange2 = new Point3dClass();
                        flange1.setFrom(gusetpoint1);
                        flange2.setFrom(gusetpoint2);

                        flange1.orthoProject(workPlaneCut3d);
                        flange2.orthoProject(workPlaneCut3d);

                        double dist1 = gusetpoint1.DistanceTo(flange1);
                        double dist2 = gusetpoint2.DistanceTo(flange2);

                        if (dist1 < dist2)
                        {
                            gussetEndPointColFlange3d.setFrom(gusetpoint1);
                        }
                        else
                        {
                            gussetEndPointColFlange3d.setFrom(gusetpoint2);
                        }

                    }
                }
            }
            else
            {
                //Column next to Column
                ICS3d gussetCutCs3d = null;

                // Beam on the gusset side: the outer cut between the main beam and that beam
                // supplies the gusset-side origin and normal. This call also overwrites
                // mainBeamCutCs3d, isColEnd and isMainBeamEnd, none of which is read again.
                mainBeam.getCutOuterCS(true
                    , (IBeam)((IStressModuleJoint)m_joint).InputObjects[1]
                    , ref gussetCutCs3d
                    , ref mainBeamCutCs3d
                    , ref isColEnd
                    , ref isMainBeamEnd
                    , true);

                gussetEndPointColFlange3d = gussetCutCs3d.Origin;
                plateCutVecZ3d = gussetCutCs3d.ZAxis;

                try
                {
                    colCutLine3d = new Line3dClass();
                    colCutLine3d.CreateFromVectorAndPoint(gussetEndPointColFlange3d, plateCutVecZ3d);

                    IAstModeler modelder = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[1]).getAstModeler(eBodyContext.ast3DBody | eBodyContext.ast3DPhysical);
                    IPoint3dArray intersectPoints3d = modelder.intersectWithLine(colCutLine3d);

                    if (intersectPoints3d.Count > 0)
                    {
                        // Like edgeOffset1 and the fallback values, this distance is halved,
                        // so it is half the depth of the member.
                        edgeOffset2 = (intersectPoints3d[0].DistanceTo(intersectPoints3d[intersectPoints3d.Count - 1])) / 2;
                    }
                    else
                    {
                        // If the line misses the body, half of ast3DProfileShape is used instead,
                        // matching the column's no-hit fallback.
                        edgeOffset2 = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.ast3DProfileShape) / 2;
                    }
                }
                catch (Exception)
                {
                    bool isRotated;
                    // Same rotation-based choice as for the column, but with the gusset-side beam
                    // passed first and the column second.
                    Utils.isMainBeamRotated((IBeam)((IStressModuleJoint)m_joint).InputObjects[1], (IBeam)((IStressModuleJoint)m_joint).InputObjects[0], out isRotated, true);
                    if (!isRotated)
                    {
                        edgeOffset2 = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.ast3DProfileShape) / 2;
                    }
                    else
                    {
                        edgeOffset2 = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.ast3DProfileShape2) / 2;
                    }
                }
            }

            // planeLineCutColFlange3d is the gusset-side plane. It passes through the chosen face
            // point or cut origin, normal to the member's thickness or cut direction.
            planeLineCutColFlange3d.CreateFromPointAndNormal(gussetEndPointColFlange3d, plateCutVecZ3d);
            
            double gusetwidth = 0;
            
            IPoint3d pMainBeam = new Point3dClass();

            pMainBeam.setFrom(pointOrigine3d);
            pMainBeam.orthoProject(planeCutColFlange3d);
            // pMainBeam ends on the gusset-side plane. When the two planes are perpendicular, the
            // second projection keeps it on the column plane, so it sits on their line of
            // intersection.
            pMainBeam.orthoProject(planeLineCutColFlange3d);

            if (((IStressModuleJoint)m_joint).InputObjects[1].IsKindOf(eClassType.ast_PLATE))
            {
                IPoint3d planeLine1 = new Point3dClass();
                IPoint3d planeLine2 = new Point3dClass();
                IPlate plateSt = (IPlate)((IStressModuleJoint)m_joint).InputObjects[1];
                IPoint3d point = new Point3dClass();

                // The plate's two bounding planes come from getUpperAndLowerPlane. pMainBeam is
                // projected onto each, and then planeLine2 is stepped half the thickness toward
                // planeLine1 to reach mid-thickness.
                plateSt.getUpperAndLowerPlane(ref plane1, ref plane2);
                
                planeLine1.setFrom(pMainBeam);
                planeLine2.setFrom(pMainBeam);

                planeLine1.orthoProject(plane1);
                planeLine2.orthoProject(plane2);
                
                vector = planeLine1.Subtract(planeLine2);
                vector.Normalize();
                vector.Multiply(plateSt.Thickness / 2.0);

                planeLine2.Add(vector);
                
                // The search direction is the column cut Z axis flattened into the gusset-side
                // plane, so the line runs across the plate within that plane.
                vector.setFrom(colCutCsVecZ3d);
                vector.Project(planeLineCutColFlange3d);

                colCutLine3d = new Line3dClass();

                try
                {
                    colCutLine3d.CreateFromVectorAndPoint(planeLine2, vector);

                    // for JA 1.0.3 exception
                    IAstModeler modelder = plateSt.getAstModeler(eBodyContext.ast3DBody | eBodyContext.ast3DPhysical);



                    IPoint3dArray intersectPoints3d = modelder.intersectWithLine(colCutLine3d);
                    // The hits are sorted twice, and the later sort against the column cut Z axis
                    // sets the order. The last point in that order is taken as the plate's far
                    // edge.
                    Utils.SortPoints(ref intersectPoints3d, plateCutVecZ3d);

                    if (intersectPoints3d.Count > 0)
                    {
                        //Sort
                        Utils.SortPoints(ref intersectPoints3d, colCutCsVecZ3d);

                        point = intersectPoints3d[intersectPoints3d.Count - 1];

                        point.orthoProject(planeLineCutColFlange3d);
                        pMainBeam.orthoProject(planeLineCutColFlange3d);

                        // gusetwidth is the distance from pMainBeam to that edge point, after both
                        // are projected onto the gusset-side plane.
                        gusetwidth = point.DistanceTo(pMainBeam);
                    }
                }
                catch (Exception)
                {
                    // If the body intersection throws, the plate's outer polygon is flattened into
                    // the gusset-side plane and crossed with a line from the gusset-side point.
                    // The last hit after sorting is measured the same way.
                    colCutLine3d.CreateFromVectorAndPoint(gussetEndPointColFlange3d, vector);

                    IAugPolygon3d outerLine = plateSt.getOuterAugPolygon();

                    outerLine.orthoProject(planeLineCutColFlange3d);
                    
                    IPoint3dArray intersectPoints3d = outerLine.IntersectWithCurve((ICurve3d)colCutLine3d);

                    if (intersectPoints3d.Count > 0)
                    {
                        Utils.SortPoints(ref intersectPoints3d, colCutCsVecZ3d);

                        point = intersectPoints3d[intersectPoints3d.Count - 1];

                        point.orthoProject(planeLineCutColFlange3d);
                        pMainBeam.orthoProject(planeLineCutColFlange3d);

                        gusetwidth = point.DistanceTo(pMainBeam);
                    }
                }
            }
            else
            {
                IPoint3d proBottomLongidude = new Point3dClass();
                IPoint3d proTopLongitude = new Point3dClass();

                colCutLine3d = new Line3dClass();
                // A line through pMainBeam along the member's cut direction crosses its body. The
                // midpoint of its outermost hits is used as the member's centre; for example, hits
                // 400 apart put the centre 200 from each.
                colCutLine3d.CreateFromVectorAndPoint(pMainBeam, plateCutVecZ3d);

                try
                {

                    IAstModeler modeler = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[1]).getAstModeler(eBodyContext.ast3DBody | eBodyContext.ast3DPhysical);

                    IPoint3dArray intersectPoints3d = modeler.intersectWithLine(colCutLine3d);

                    if (intersectPoints3d.Count > 0)
                    {
                        proBottomLongidude.setFrom(intersectPoints3d[0]);
                        proTopLongitude.setFrom(intersectPoints3d[intersectPoints3d.Count - 1]);

                        //gravity center
                        double span = proBottomLongidude.DistanceTo(proTopLongitude);

                        IVector3d moveGC = proBottomLongidude.Subtract(proTopLongitude);
                        moveGC.Normalize();
                        moveGC.Multiply(span / 2);

                        proTopLongitude.Add(moveGC);

                        // From that centre, a line along the column cut Z axis flattened into the
                        // gusset-side plane gives the far-side point. gusetwidth is measured from
                        // pMainBeam to that point.
                        moveGC.setFrom(colCutCsVecZ3d);
                        moveGC.Project(planeLineCutColFlange3d);

                        colCutLine3d = new Line3dClass();
                        colCutLine3d.CreateFromVectorAndPoint(proTopLongitude, moveGC);

                        intersectPoints3d = modeler.intersectWithLine(colCutLine3d);
                        Utils.SortPoints(ref intersectPoints3d, plateCutVecZ3d);

                        if (intersectPoints3d.Count > 0)
                        {
                            //Sort
                            Utils.SortPoints(ref intersectPoints3d, colCutCsVecZ3d);

                            proBottomLongidude = intersectPoints3d[intersectPoints3d.Count - 1];

                            proBottomLongidude.orthoProject(planeLineCutColFlange3d);
                            pMainBeam.orthoProject(planeLineCutColFlange3d);

                            gusetwidth = proBottomLongidude.DistanceTo(pMainBeam);
                        }
                    }
                }
                catch (Exception)
                {
                    // not model generation

                    IBeam beam = (IBeam)((IStressModuleJoint)m_joint).InputObjects[1];

                    // Without a body intersection, the member's system start and end origins are
                    // sorted against the column cut Z axis. The last one is projected and measured
                    // from pMainBeam.
                    IPoint3dArray intersectPoints3d = new Point3dArrayClass();
                    intersectPoints3d.Add(beam.getSysCSStart().Origin);
                    intersectPoints3d.Add(beam.getSysCSEnd().Origin);

                    Utils.SortPoints(ref intersectPoints3d, colCutCsVecZ3d);
                    proBottomLongidude = intersectPoints3d[intersectPoints3d.Count - 1];
                    proBottomLongidude.orthoProject(planeLineCutColFlange3d);
                    pMainBeam.orthoProject(planeLineCutColFlange3d);
                    gusetwidth = proBottomLongidude.DistanceTo(pMainBeam);
                }
            }

            double height = 0;
            double width = 0;

            // nDistanceLayout 0 takes height from dHeight, and width from dLowerWidth or the
            // measured gusetwidth. For example, dHeight 300 with dOffsetFromPlateBeam 10 gives a
            // height of 290. With nAlignedToBasePlate set, gusetwidth 250 and dProjection 20 give
            // a width of 260.
            if (fillerData.nDistanceLayout == 0)
            {
                //traditinal fabrication
                height = fillerData.dHeight - fillerData.dOffsetFromPlateBeam;
                if (fillerData.nAlignedToBasePlate == 0)
                {
                    width = fillerData.dLowerWidth + fillerData.dProjection;
                }
                else
                {
                    width = gusetwidth + fillerData.dProjection - fillerData.dOffsetFromPlateBeam;
                }
            }
            else
            {
                //calc original fabrication
                IVector3d moveVec3d;
                bool isRotated;

                // The rotation flag chooses which main beam axis the section line runs along
                // (moveVec3d). colCutCsVecZ3d is reused to hold the other axis, which becomes the
                // normal of the plane that p3 and p4 are flattened onto.
                Utils.isMainBeamRotated(mainBeam, col, out isRotated, true);

                if (!isRotated)
                {
                    moveVec3d = mainBeam.PhysicalCSMid.ZAxis;
                    colCutCsVecZ3d = mainBeam.PhysicalCSMid.YAxis;
                }
                else
                {
                    moveVec3d = mainBeam.PhysicalCSMid.YAxis;
                    colCutCsVecZ3d = mainBeam.PhysicalCSMid.ZAxis;
                }



                // addLength is dWeldLengthDiagonalGusset unless the bolt pattern has non-zero nv
                // and nh. In that case it is the sum of IntermedDistRows; for example, rows of 60
                // and 60 give 120.
                double addLength = fillerData.dWeldLengthDiagonalGusset;

                if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
                {
                    addLength = 0;
                    for (int iLp = 0; iLp < BoltPattern.IntermedDistRows.Length; iLp++)
                    {
                        addLength += BoltPattern.IntermedDistRows[iLp];
                    }
                }

                // pointOrigine3d is pushed addLength along the beam axis. beamAxisX3d stays scaled
                // by addLength, and the later Project calls use it only as a direction.
                beamAxisX3d.Normalize();
                beamAxisX3d.Multiply(addLength);

                pointOrigine3d.Add(beamAxisX3d);

                // A line through the shifted point along moveVec3d crosses the main beam section,
                // and its outermost hits bound the section in that direction.
                colCutLine3d.CreateFromVectorAndPoint(pointOrigine3d, moveVec3d);

                try
                {
                    // for JA 1.0.3 exception
                    IAstModeler modelder = mainBeam.getAstModeler(eBodyContext.ast3DBody | eBodyContext.ast3DPhysical);

                    IPoint3dArray intersectPoints3d = modelder.intersectWithLine(colCutLine3d);

                    if (intersectPoints3d.Count > 0)
                    {
                        IPoint3d p1 = intersectPoints3d[0];
                        IPoint3d p2 = intersectPoints3d[intersectPoints3d.Count - 1];
                        IPoint3d flange1 = new Point3dClass();
                        IPoint3d flange2 = new Point3dClass();



                        flange1.setFrom(p1);
                        flange2.setFrom(p2);

                        flange1.orthoProject(planeCutColFlange3d);
                        flange2.orthoProject(planeCutColFlange3d);

                        IPoint3d p3;
                        IPoint3d p4;
                        IVector3d vec3d;

                        // p3 is the hit nearer the column cut plane and p4 is the other one. vec3d
                        // runs from p3 to p4.
                        if (p1.DistanceTo(flange1) < p2.DistanceTo(flange2))
                        {
                            p3 = p1;
                            p4 = p2;
                            vec3d = p2.Subtract(p1);
                        }
                        else
                        {
                            p3 = p2;
                            p4 = p1;
                            vec3d = p1.Subtract(p2);
                        }

                        // Projections of 0.000001 or less count as zero. dProjection1 pushes p3
                        // away from p4 and then vec3d is flipped back, while dProjection2 pushes
                        // p4 further out. For example, hits 200 apart with projections 10 and 15
                        // end 225 apart.
                        if (fillerData.dProjection1 > 0.000001)
                        {
                            vec3d.Normalize();
                            vec3d.Multiply(-fillerData.dProjection1);
                            p3.Add(vec3d);
                            vec3d.Multiply(-1.0);
                        }
                        if (fillerData.dProjection2 > 0.000001)
                        {
                            vec3d.Normalize();
                            vec3d.Multiply(fillerData.dProjection2);
                            p4.Add(vec3d);
                        }


                        IPlane normalPlane = new planeClass();

                        // Both ends are flattened onto the plane through pMainBeam whose normal is
                        // the reused axis, so the distances below are taken within that plane.
                        normalPlane.CreateFromPointAndNormal(pMainBeam, colCutCsVecZ3d);
                        p4.orthoProject(normalPlane);
                        p3.orthoProject(normalPlane);

                        // nShapeAtmainBeam 0 drops p3 straight onto the column cut plane, and 1
                        // slides it there along the beam axis. In both cases height is its
                        // distance from pMainBeam less dOffsetFromPlateBeam; any other value uses
                        // dHeight less the offset.
                        if (fillerData.nShapeAtmainBeam == 0)
                        {
                            p3.orthoProject(planeCutColFlange3d);
                            height = p3.DistanceTo(pMainBeam) - fillerData.dOffsetFromPlateBeam;
                        }
                        else if (fillerData.nShapeAtmainBeam == 1)
                        {
                            p3.Project(planeCutColFlange3d, beamAxisX3d);
                            height = p3.DistanceTo(pMainBeam) - fillerData.dOffsetFromPlateBeam;
                        }
                        else
                        {
                            height = fillerData.dHeight - fillerData.dOffsetFromPlateBeam;
                        }

                        // The width follows the same three cases against the gusset-side plane,
                        // adding dProjection instead of subtracting the offset.
                        if (fillerData.nShapeAtBeamPlate == 0)
                        {
                            p4.orthoProject(planeLineCutColFlange3d);
                            width = p4.DistanceTo(pMainBeam) + fillerData.dProjection;
                        }
                        else if (fillerData.nShapeAtBeamPlate == 1)
                        {
                            p4.Project(planeLineCutColFlange3d, beamAxisX3d);
                            width = p4.DistanceTo(pMainBeam) + fillerData.dProjection;
                        }
                        else
                        {
                            width = fillerData.dLowerWidth + fillerData.dProjection;
                        }
                    }
                }
                catch (Exception)
                {
                    // If the body intersection throws, the main beam's flange reference points are
                    // used. When rotated these are top-left with bottom-right, otherwise top-left
                    // with bottom-left. Both are flattened onto the section plane at
                    // pointOrigine3d and then onto the plane normal to the reused axis.
                    IPlane planeOrigine3d = new planeClass();
                    IPoint3dArray intersectPoints3d = new Point3dArrayClass();
                    IPoint3d pFlange_1 = null;
                    IPoint3d pFlange_2 = null;

                    planeOrigine3d.CreateFromPointAndNormal(pointOrigine3d, mainBeam.PhysicalCSMid.XAxis);

                    bool bWork;

                    Utils.isMainBeamRotated(mainBeam, col, out bWork, true);

                    if (bWork)
                    {
                        mainBeam.getRefAxisWCS(eProfRefAxis.ast3DReferenceAxisTopFlangeLeft, ref pFlange_1, ref moveVec3d);

                        mainBeam.getRefAxisWCS(eProfRefAxis.ast3DReferenceAxisBottomFlangeRight, ref pFlange_2, ref moveVec3d);
                    }
                    else
                    {
                        mainBeam.getRefAxisWCS(eProfRefAxis.ast3DReferenceAxisTopFlangeLeft, ref pFlange_1, ref moveVec3d);

                        mainBeam.getRefAxisWCS(eProfRefAxis.ast3DReferenceAxisBottomFlangeLeft, ref pFlange_2, ref moveVec3d);
                    }

                    pFlange_1.orthoProject(planeOrigine3d);
                    pFlange_2.orthoProject(planeOrigine3d);

                    IPlane plane3d = new planeClass();
                    plane3d.CreateFromPointAndNormal(pointOrigine3d, colCutCsVecZ3d);

                    pFlange_1.orthoProject(plane3d);
                    pFlange_2.orthoProject(plane3d);


                    IPoint3d flange1 = new Point3dClass();
                    IPoint3d flange2 = new Point3dClass();

                    flange1.setFrom(pFlange_1);
                    flange2.setFrom(pFlange_2);

                    flange1.orthoProject(planeCutColFlange3d);
                    flange2.orthoProject(planeCutColFlange3d);

                    IPoint3d p3;
                    IPoint3d p4;
                    IVector3d vec3d;

                    // From here the branch repeats the p3/p4 choice, the projection offsets and
                    // the height and width rules of the intersection branch, applied to these
                    // points.
                    if (pFlange_1.DistanceTo(flange1) < pFlange_2.DistanceTo(flange2))
                    {
                        p3 = pFlange_1;
                        p4 = pFlange_2;
                        vec3d = pFlange_2.Subtract(pFlange_1);
                    }
                    else
                    {
                        p3 = pFlange_2;
                        p4 = pFlange_1;
                        vec3d = pFlange_1.Subtract(pFlange_2);
                    }

                    if (fillerData.dProjection1 > 0.000001)
                    {
                        vec3d.Normalize();
                        vec3d.Multiply(-fillerData.dProjection1);
                        p3.Add(vec3d);
                        vec3d.Multiply(-1.0);
                    }
                    if (fillerData.dProjection2 > 0.000001)
                    {
                        vec3d.Normalize();
                        vec3d.Multiply(fillerData.dProjection2);
                        p4.Add(vec3d);
                    }


                    IPlane normalPlane = new planeClass();

                    normalPlane.CreateFromPointAndNormal(pMainBeam, colCutCsVecZ3d);
                    p4.orthoProject(normalPlane);
                    p3.orthoProject(normalPlane);

                    if (fillerData.nShapeAtmainBeam == 0)
                    {
                        p3.orthoProject(planeCutColFlange3d);
                        height = p3.DistanceTo(pMainBeam) - fillerData.dOffsetFromPlateBeam;
                    }
                    else if (fillerData.nShapeAtmainBeam == 1)
                    {
                        p3.Project(planeCutColFlange3d, beamAxisX3d);
                        height = p3.DistanceTo(pMainBeam) - fillerData.dOffsetFromPlateBeam;
                    }
                    else
                    {
                        height = fillerData.dHeight - fillerData.dOffsetFromPlateBeam;
                    }

                    if (fillerData.nShapeAtBeamPlate == 0)
                    {
                        p4.orthoProject(planeLineCutColFlange3d);
                        width = p4.DistanceTo(pMainBeam) + fillerData.dProjection;
                    }
                    else if (fillerData.nShapeAtBeamPlate == 1)
                    {
                        p4.Project(planeLineCutColFlange3d, beamAxisX3d);
                        width = p4.DistanceTo(pMainBeam) + fillerData.dProjection;
                    }
                    else
                    {
                        width = fillerData.dLowerWidth + fillerData.dProjection;
                    }
                }
            }

            // The gusset size is kept in the class fields, and the same values also drive the
            // force split below.
            m_dGussetHeight = height;
            m_dGussetWidth = width;

            double dHalfWidth = width / 2;
            double dHalfHeight = height / 2;

            // dBeamCenterAngle is the tangent of the angle GetAngle reports between the column and
            // main beam X axes. A 45° angle gives 1.
            double dBeamCenterAngle = Math.Tan(col.PhysicalCSMid.XAxis.GetAngle(mainBeam.PhysicalCSMid.XAxis));
            // Worked case: tan 1, half width and half height 100, edgeOffset1 and edgeOffset2 150.
            // These give dTempA = 150·1 − 150 = 0, dTempB = 100·(1 + 1) = 200 and dTempC = 1 + 1 =
            // 2.
            double dTempA = edgeOffset2 * dBeamCenterAngle - edgeOffset1;

            double dTempB = dHalfWidth * (dBeamCenterAngle + (dHalfWidth / dHalfHeight));

            double dTempC = dBeamCenterAngle * dBeamCenterAngle + Math.Pow(dHalfWidth / dHalfHeight, 2);

            // Continuing the case: VclV = (200 − 0·1)/2 = 100 and HclV = (200·1 + 0·1)/2 = 100.
            // VclV is later compared with the half height and HclV with the half width.
            double VclV = (dTempB - (dTempA * dBeamCenterAngle)) / dTempC;
            double HclV = (dTempB * dBeamCenterAngle + dTempA * Math.Pow(dHalfWidth / dHalfHeight, 2)) / (dTempC);

            // temp is the length of (HclV + edgeOffset1, VclV + edgeOffset2), and every share
            // below is divided by it. In the case this is √(250² + 250²) ≈ 353.55.
            double temp = Math.Sqrt(Math.Pow(HclV + edgeOffset1, 2) + Math.Pow(VclV + edgeOffset2, 2));

            // One pass per load case; m_dfP is read at the same index as m_sCaseName.
            for (int iLoad = 0; iLoad < m_sCaseName.Length; iLoad++)
            {
                // Each force is a distance over temp times |P|, so equal tension and compression
                // give the same result. With P = 1000, Vc and Hb are about 282.8 while Hc and Vb
                // are about 424.3. Vc + Vb and Hc + Hb each equal 1000·cos 45° ≈ 707.1.
                Vc[iLoad] = (VclV / temp) * Math.Abs(m_dfP[iLoad]);
                Hc[iLoad] = (edgeOffset1 / temp) * Math.Abs(m_dfP[iLoad]);

                Vb[iLoad] = (edgeOffset2 / temp) * Math.Abs(m_dfP[iLoad]);
                Hb[iLoad] = (HclV / temp) * Math.Abs(m_dfP[iLoad]);

                //compute M_x and M_y around Gusset (WP) center
                Mc[iLoad] = Math.Abs(Hc[iLoad] * (VclV - dHalfHeight)) / 1000;
                // The moments use the gap between VclV or HclV and the half dimension, taken as an
                // absolute value and divided by 1000. In the worked case both gaps are 0, so Mc
                // and Mb are 0.
                Mb[iLoad] = Math.Abs(Vb[iLoad] * (HclV - dHalfWidth)) / 1000;
            }
        }

    }
}
