/*
 * Computes buckling lengths of a bracing gusset and the widths of optional stiffeners. It uses the
 * joint's input objects by position: the main member at index 0, a gusset plate or beam at index
 * 1, and the brace at index 2. The code builds three planes: a cutback plane across the brace, the
 * brace cut plane (cPlane1) and a gusset face plane (cPlane2). It then measures distances from a
 * brace axis point, cenpt, to these planes and to the member solids. Where a solid-body
 * intersection throws, each block falls back to a geometric estimate. Outputs start at zero and
 * stay zero on any early return or empty intersection.
 */
using System;
using System.Linq;
using AstSTEELAUTOMATIONLib;
using System.Windows.Forms;

namespace CyvaBex
{
    public partial class BracingToPlateDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, AstSTEELAUTOMATIONLib.INodeStressAppAutoConnection
    {
        /// <summary>
        /// dWhitmoreLength sets the spacing of two probe points, half on each side of cenpt. From
        /// fillerData the method reads nCutBackLayout, dCutBack, nStiffener, nCentered and
        /// dGussetThickness. The results are dL1, dL2 and dL3, the Whitmore length dLWhitmore, and
        /// the two stiffener widths.
        /// </summary>
        private void computeGussetBucklingLengths(JointFillerData fillerData, double dWhitmoreLength, out double dL1, out double dL2, out double dL3, out double dStiff1Width, out double dStiff2Width, out double dLWhitmore)
        {
            // Every output is zeroed first, so each early return and each intersection with no
            // hits leaves a defined zero.
            dStiff1Width = 0;
            dStiff2Width = 0;
            dLWhitmore = 0;
            dL1 = 0;
            dL2 = 0;
            dL3 = 0;
            // The joint's input list is read by position: index 0 is used as the main member and
            // index 2 as the brace, while index 1 is examined later as either a plate or a beam.
            AstSTEELAUTOMATIONLib.IStraightBeam mbeam = (AstSTEELAUTOMATIONLib.IStraightBeam)((AstSTEELAUTOMATIONLib.IAstObjectsArr)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects)[0];
            AstSTEELAUTOMATIONLib.IStraightBeam cbeam = (AstSTEELAUTOMATIONLib.IStraightBeam)((AstSTEELAUTOMATIONLib.IAstObjectsArr)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects)[2];

            // cenpt starts at the brace's mid-section origin and is later moved onto the cutback
            // plane; zvec is the brace's longitudinal axis.
            AstSTEELAUTOMATIONLib.IPoint3d cenpt = cbeam.PhysicalCSMid.Origin;
            AstSTEELAUTOMATIONLib.IVector3d zvec = cbeam.PhysicalCSMid.XAxis;

            AstSTEELAUTOMATIONLib.eBeamEnd mEnd = new eBeamEnd();
            AstSTEELAUTOMATIONLib.eBeamEnd cEnd = new eBeamEnd();
            AstSTEELAUTOMATIONLib.ICS3d cFlangeCS = null;
            AstSTEELAUTOMATIONLib.ICS3d cWebCS = null;
            // Fills cFlangeCS with the brace's outer cut against the main member, and cEnd with
            // the brace end that is cut; the eBeamEnd locals only serve as ref targets.
            cbeam.getCutOuterCS(true, (AstSTEELAUTOMATIONLib.IBeam)mbeam, ref cFlangeCS, ref cWebCS, ref cEnd, ref mEnd, true);

            AstSTEELAUTOMATIONLib.IVector3d cutnorm = cFlangeCS.ZAxis;
            AstSTEELAUTOMATIONLib.IPoint3d cutpt = cFlangeCS.Origin;
            // zvec is reversed when the cut lies at the brace start, so its sense follows which
            // end meets the main member rather than the beam's start-to-end axis.
            if (cEnd == eBeamEnd.BEAMEND_START)
            {
                zvec.Multiply(-1.0);
            }
            AstSTEELAUTOMATIONLib.IPlane cPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            bool bRotated;
            
            // The rotation flag swaps the two brace cross-section axes: mybeamdir places the
            // Whitmore probe points, and testvec carries the stiffener and fallback lines.
            Utils.isMainBeamRotated(cbeam, mbeam, out bRotated, true);
            AstSTEELAUTOMATIONLib.IVector3d mybeamdir;
            AstSTEELAUTOMATIONLib.IVector3d testvec;
            if (!bRotated)
            {
                mybeamdir = cbeam.PhysicalCSMid.ZAxis;
                testvec = cbeam.PhysicalCSMid.YAxis;
            }
            else
            {
                mybeamdir = cbeam.PhysicalCSMid.YAxis;
                testvec = cbeam.PhysicalCSMid.ZAxis;
            }

            // Flange cutback: the cutback plane goes through whichever flange-center point lies
            // nearest, along zvec, to the cut plane shifted by dCutBack.
            if (fillerData.nCutBackLayout == 0) //Cutback Flange
            {
                AstSTEELAUTOMATIONLib.IPoint3d newcutpt = cFlangeCS.Origin;
                AstSTEELAUTOMATIONLib.IPlane cLineOrPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                // cutnorm is scaled to -dCutBack to shift the cut point, then flipped and
                // renormalized, so it ends as a unit vector in its original direction; for
                // example, dCutBack 50 moves newcutpt 50 against the cut normal.
                cutnorm.Normalize();
                cutnorm.Multiply(-fillerData.dCutBack);
                newcutpt.Add(cutnorm);
                cutnorm.Multiply(-1.0);
                cutnorm.Normalize();
                // The four flange-center reference points are first flattened onto a plane through
                // the main member origin, normal to the brace axis, so they differ only in
                // cross-section position before being pushed along zvec.
                cLineOrPlane.CreateFromPointAndNormal(mbeam.PhysicalCSMid.Origin, zvec);
                AstSTEELAUTOMATIONLib.IPoint3d pt1 = null, pt2 = null, pt3 = null, pt4 = null;
                AstSTEELAUTOMATIONLib.IVector3d vecnorm = null;
                cbeam.getRefAxisWCS(eProfRefAxis.PROFREF_TOPLEFTFLANGE_CENTER, ref pt1, ref vecnorm);
                cbeam.getRefAxisWCS(eProfRefAxis.PROFREF_TOPRIGHTFLANGE_CENTER, ref pt2, ref vecnorm);
                cbeam.getRefAxisWCS(eProfRefAxis.PROFREF_BOTTOMLEFTFLANGE_CENTER, ref pt3, ref vecnorm);
                cbeam.getRefAxisWCS(eProfRefAxis.PROFREF_BOTTOMRIGHTFLANGE_CENTER, ref pt4, ref vecnorm);

                pt1.orthoProject(cLineOrPlane);
                pt2.orthoProject(cLineOrPlane);
                pt3.orthoProject(cLineOrPlane);
                pt4.orthoProject(cLineOrPlane);

                // The same plane object is reused as the shifted cut plane, and a copy of each
                // flange point is projected along zvec onto it.
                cLineOrPlane.CreateFromPointAndNormal(newcutpt, cutnorm);
                AstSTEELAUTOMATIONLib.IPoint3d projpt1 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                AstSTEELAUTOMATIONLib.IPoint3d projpt2 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                AstSTEELAUTOMATIONLib.IPoint3d projpt3 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                AstSTEELAUTOMATIONLib.IPoint3d projpt4 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();

                projpt1.setFrom(pt1);
                projpt1.Project(cLineOrPlane, zvec);
                projpt2.setFrom(pt2);
                projpt2.Project(cLineOrPlane, zvec);
                projpt3.setFrom(pt3);
                projpt3.Project(cLineOrPlane, zvec);
                projpt4.setFrom(pt4);
                projpt4.Project(cLineOrPlane, zvec);
                // Keeps the projected point with the shortest travel along zvec; on a tie the
                // earlier point wins because the comparison is strict.
                double minval = System.Double.MaxValue;
                double testval = pt1.DistanceTo(projpt1);
                if (minval > testval)
                {
                    minval = testval;
                    newcutpt = projpt1;
                }
                testval = pt2.DistanceTo(projpt2);
                if (minval > testval)
                {
                    minval = testval;
                    newcutpt = projpt2;
                }
                testval = pt3.DistanceTo(projpt3);
                if (minval > testval)
                {
                    minval = testval;
                    newcutpt = projpt3;
                }
                testval = pt4.DistanceTo(projpt4);
                if (minval > testval)
                {
                    minval = testval;
                    newcutpt = projpt4;
                }
                // cPlane is perpendicular to the brace axis through the chosen point.
                cPlane.CreateFromPointAndNormal(newcutpt, zvec);
            }
            else
            {
                //Pick the insertion point from Brace Work Line system rather than Main Beam reference line for Cutback Web 
                //bug: #117276 : 1) For beam to beam joint - gussets buckling modes calculations are not correct.
                AstSTEELAUTOMATIONLib.IPoint3d InsPt = cbeam.getSysCSMid().Origin;
                // Web cutback: the brace system-line midpoint is projected along zvec onto a plane
                // through the main member origin parallel to the cut, then moved dCutBack along
                // zvec. zvec is then renormalized so its later uses stay unit length.
                AstSTEELAUTOMATIONLib.IPlane pln = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                pln.CreateFromPointAndNormal(mbeam.PhysicalCSMid.Origin, cutnorm);
                InsPt.Project(pln, zvec);
                zvec.Normalize();
                zvec.Multiply(fillerData.dCutBack);
                InsPt.Add(zvec);
                zvec.Normalize();
                cPlane.CreateFromPointAndNormal(InsPt, zvec);
            }
            // cutnorm and cutpt are reread from the cut coordinate system, so cPlane1, the brace
            // cut plane used for dL1 and dL3, is built from the cut data itself.
            cutnorm = cFlangeCS.ZAxis;
            cutpt = cFlangeCS.Origin;
            // cenpt moves onto the cutback plane, and every later length is measured from this
            // point.
            cenpt.orthoProject(cPlane);
            AstSTEELAUTOMATIONLib.IPlane cPlane1 = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            AstSTEELAUTOMATIONLib.IPlane cPlane2 = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            cPlane1.CreateFromPointAndNormal(cutpt, cutnorm);

            AstSTEELAUTOMATIONLib.IVector3d cutNormal;
            AstSTEELAUTOMATIONLib.IPoint3d cutPoint;
            AstSTEELAUTOMATIONLib.IPlate gplate;
            // Index 1 is either a plate, whose face nearer cenpt defines the gusset plane, or a
            // beam, whose cut against the brace supplies that plane.
            if (((AstSTEELAUTOMATIONLib.IAstObjectsArr)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects)[1].IsKindOf((AstSTEELAUTOMATIONLib.eClassType)eClassType.CLASS_PLATE))
            {
                gplate = (AstSTEELAUTOMATIONLib.IPlate)((AstSTEELAUTOMATIONLib.IAstObjectsArr)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects)[1];
                AstSTEELAUTOMATIONLib.IAugPolygon3d bPoly = gplate.getBaseContour();
                cutNormal = bPoly.Normal();
                cutPoint = gplate.CenterPoint;
                //create plane and project centerpoint onto plane.
                AstSTEELAUTOMATIONLib.ILine3d xLine = (AstSTEELAUTOMATIONLib.ILine3d)new DSCGEOMCOMLib.Line3dClass();
                // A line through the plate center along its normal crosses the solid at both
                // faces; after sorting along the normal, the first and last hits are the opposite
                // faces. With no hits, cutPoint stays at the plate center.
                xLine.CreateFromVectorAndPoint(cutPoint, cutNormal);
                //Computing the cut points using modeler - bug: 117520
                try
                {
                    AstSTEELAUTOMATIONLib.IAstModeler gplateMod = gplate.getAstModeler(eBodyContext.BODYCONTEXT_ACTUALBODY);
                    AstSTEELAUTOMATIONLib.IPoint3dArray gplaterefPts = gplateMod.intersectWithLine(xLine);
                    Utils.SortPoints(ref gplaterefPts, cutNormal);
                    if (gplaterefPts.Count > 0)
                    {
                        AstSTEELAUTOMATIONLib.IPoint3d cutPoint1, cutPoint2;
                        cutPoint1 = gplaterefPts[0];
                        cutPoint2 = gplaterefPts[gplaterefPts.Count - 1];
                        // cPlane is reused as a plane through cenpt parallel to the plate, and the
                        // face with the smaller perpendicular distance to it is kept; for faces 3
                        // and 13 away, the face at 3 wins.
                        cPlane.CreateFromPointAndNormal(cenpt, cutNormal);
                        AstSTEELAUTOMATIONLib.IPoint3d proj1 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        AstSTEELAUTOMATIONLib.IPoint3d proj2 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        proj1.setFrom(cutPoint1);
                        proj2.setFrom(cutPoint2);
                        proj1.orthoProject(cPlane);
                        proj2.orthoProject(cPlane);
                        double DistProj1 = cutPoint1.DistanceTo(proj1);
                        double DistProj2 = cutPoint2.DistanceTo(proj2);
                        if (DistProj1 < DistProj2)
                            cutPoint.setFrom(cutPoint1);
                        else
                            cutPoint.setFrom(cutPoint2);
                    }
                }
                catch
                {
                    //calculate using cutpoint center, that is in between gusset start & end coordinates
                    double thicknessVal = gplate.Thickness;
                    // If the modeler throws, the two faces are estimated as the center point
                    // offset half the thickness each way along the normal (5 either side for a 10
                    // thick plate), and the nearer one is chosen as above.
                    AstSTEELAUTOMATIONLib.IPoint3d cutPoint1 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    AstSTEELAUTOMATIONLib.IPoint3d cutPoint2 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    cutPoint1 = gplate.CenterPoint;
                    cutPoint2 = gplate.CenterPoint;                    
                    cutNormal.Normalize();
                    cutNormal.Multiply(thicknessVal / 2);

                    cutPoint1.Add(cutNormal);
                    // The two flips leave cutNormal at half-thickness length in its original
                    // direction, which is all the sort and the plane below need.
                    cutNormal.Multiply(-1);
                    cutPoint2.Add(cutNormal);
                    cutNormal.Multiply(-1);

                    AstSTEELAUTOMATIONLib.IPoint3dArray jntPtArr = (AstSTEELAUTOMATIONLib.IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                    jntPtArr.Add(cutPoint1);
                    jntPtArr.Add(cutPoint2);

                    Utils.SortPoints(ref jntPtArr, cutNormal);
                    cPlane.CreateFromPointAndNormal(cenpt, cutNormal);
                    AstSTEELAUTOMATIONLib.IPoint3d cutPt1 = jntPtArr[0];
                    AstSTEELAUTOMATIONLib.IPoint3d cutPt2 = jntPtArr[1];
                    AstSTEELAUTOMATIONLib.IPoint3d proj1 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    AstSTEELAUTOMATIONLib.IPoint3d proj2 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    proj1.setFrom(cutPt1);
                    proj2.setFrom(cutPt2);
                    proj1.orthoProject(cPlane);
                    proj2.orthoProject(cPlane);
                    double DistProj1 = cutPt1.DistanceTo(proj1);
                    double DistProj2 = cutPt2.DistanceTo(proj2);
                    if (DistProj1 < DistProj2)
                        cutPoint.setFrom(cutPt1);
                    else
                        cutPoint.setFrom(cutPt2);
                }
            }
            else
            {                
                // For a beam at index 1, the brace's cut against that beam gives the gusset plane;
                // this call overwrites cFlangeCS and cEnd.
                cbeam.getCutOuterCS(true, (AstSTEELAUTOMATIONLib.IBeam)((AstSTEELAUTOMATIONLib.IAstObjectsArr)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).InputObjects)[1], ref cFlangeCS, ref cWebCS, ref cEnd, ref mEnd, true);
                cutPoint = cFlangeCS.Origin;
                cutNormal = cFlangeCS.ZAxis;
            }
            // For dL1, a copy of cenpt is projected onto the cut plane and the gusset plane, then
            // onto two planes through cenpt with normals mybeamdir and mybeamdir×zvec. These
            // normals are perpendicular, so the second projection keeps the point on the first
            // plane and the result lies on their common line through cenpt; dL1 is its distance
            // from cenpt.
            AstSTEELAUTOMATIONLib.IPoint3d tempcen = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            tempcen.setFrom(cenpt);
            cPlane2.CreateFromPointAndNormal(cutPoint, cutNormal);
            tempcen.orthoProject(cPlane1);
            tempcen.orthoProject(cPlane2);
            cPlane.CreateFromPointAndNormal(cenpt, mybeamdir);
            tempcen.orthoProject(cPlane);
            cPlane.CreateFromPointAndNormal(cenpt, mybeamdir.CrossProduct(zvec));
            tempcen.orthoProject(cPlane);
            dL1 = tempcen.DistanceTo(cenpt);
            // L2
            AstSTEELAUTOMATIONLib.IPoint3d farpt1 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d farpt2 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            // Two probe points sit dWhitmoreLength/2 either side of cenpt along mybeamdir; a
            // length of 200 places them 100 each way.
            farpt1.setFrom(cenpt);
            farpt2.setFrom(cenpt);
            mybeamdir.Normalize();
            mybeamdir.Multiply(dWhitmoreLength / 2);
            farpt1.Add(mybeamdir);
            mybeamdir.Normalize();
            mybeamdir.Multiply(-dWhitmoreLength / 2);
            farpt2.Add(mybeamdir);
            // Multiplying by -1 and normalizing returns mybeamdir to a unit vector in its original
            // direction.
            mybeamdir.Multiply(-1);
            mybeamdir.Normalize();
            AstSTEELAUTOMATIONLib.IPoint3d temppt1 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            AstSTEELAUTOMATIONLib.IPoint3d temppt2 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            temppt1.setFrom(farpt1);
            temppt2.setFrom(farpt2);
            // Each probe is pushed along zvec onto the gusset plane, and the shorter of the two
            // travels is dL2.
            temppt1.Project(cPlane2, zvec);
            temppt2.Project(cPlane2, zvec);
            dL2 = Math.Min(farpt1.DistanceTo(temppt1), farpt2.DistanceTo(temppt2));

            // L3
            temppt1.setFrom(farpt1);
            temppt2.setFrom(farpt2);
            // dL3 repeats the same measurement against the brace cut plane cPlane1.
            temppt1.Project(cPlane1, zvec);
            temppt2.Project(cPlane1, zvec);
            dL3 = Math.Min(farpt1.DistanceTo(temppt1), farpt2.DistanceTo(temppt2));
            //LWhitmore
            AstSTEELAUTOMATIONLib.IPoint3d farpt = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
            // The probe nearer the cut plane, judged by the dL3 projections still held in temppt1
            // and temppt2, becomes the start of a line pointing away from cenpt.
            if (farpt1.DistanceTo(temppt1) < farpt2.DistanceTo(temppt2))
            {
                farpt.setFrom(farpt1);
            }
            else
            {
                farpt.setFrom(farpt2);
            }
            AstSTEELAUTOMATIONLib.IVector3d dir = farpt.Subtract(cenpt);
            AstSTEELAUTOMATIONLib.ILine3d myline = (AstSTEELAUTOMATIONLib.ILine3d)new DSCGEOMCOMLib.Line3dClass();
            myline.CreateFromVectorAndPoint(farpt, dir);

            try
            {
                // The line is intersected with the brace's actual solid, and the distance from
                // farpt to the first hit after sorting along dir is dLWhitmore; with no hits it
                // stays 0.
                AstSTEELAUTOMATIONLib.IAstModeler myModeler = cbeam.getAstModeler(eBodyContext.BODYCONTEXT_ACTUALBODY);
                AstSTEELAUTOMATIONLib.IPoint3dArray interPts =
                    myModeler.intersectWithLine(myline);
                if (interPts.Count > 0)
                {
                    Utils.SortPoints(ref interPts, dir);
                    dLWhitmore = farpt.DistanceTo(interPts[0]);
                }
            }
            catch(System.Exception)
            {
                //Modeler is not working for mbotgab - so using surface method - USA bug: TFS(Pro2) - 20675 
                AstSTEELAUTOMATIONLib.IPlane refPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                // In the fallback, two brace profile reference points are flattened onto the
                // cross-section plane at cenpt, then onto a plane through farpt normal to testvec;
                // the first of them after sorting along dir gives dLWhitmore.
                refPlane.CreateFromPointAndNormal(cenpt, cbeam.PhysicalCSMid.XAxis);
                
                bool bIsMainBeamRotated;
                Utils.isMainBeamRotated(cbeam, mbeam, out bIsMainBeamRotated, true);
                AstSTEELAUTOMATIONLib.IPoint3d pt1 = null, pt2 = null;
                AstSTEELAUTOMATIONLib.IPoint3dArray intPtArr = (AstSTEELAUTOMATIONLib.IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                // The rotation flag picks the second reference axis: the bottom center when
                // rotated, otherwise (eProfRefAxis)0.
                if (bIsMainBeamRotated)
                {
                    AstSTEELAUTOMATIONLib.IVector3d norm = null;
                    cbeam.getRefAxisWCS(eProfRefAxis.PROFREF_TOP_CENTER, ref pt1, ref norm);
                    cbeam.getRefAxisWCS(eProfRefAxis.PROFREF_BOT_CENTER, ref pt2, ref norm);

                }
                else
                {
                    AstSTEELAUTOMATIONLib.IVector3d norm = null;
                    cbeam.getRefAxisWCS(eProfRefAxis.PROFREF_TOP_CENTER, ref pt1, ref norm);
                    cbeam.getRefAxisWCS((eProfRefAxis)0, ref pt2, ref norm);
                }
                pt1.orthoProject(refPlane);
                pt2.orthoProject(refPlane);

                AstSTEELAUTOMATIONLib.IPlane pln = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                pln.CreateFromPointAndNormal(farpt, testvec);
                pt1.orthoProject(pln);
                pt2.orthoProject(pln);
                intPtArr.Add(pt1);
                intPtArr.Add(pt2);
                Utils.SortPoints(ref intPtArr, dir);
                dLWhitmore = farpt.DistanceTo(intPtArr[0]);
            }

            // nStiffener 0 means no stiffener and leaves both widths at 0. As the adjustments
            // below show, 1 and 2 each keep one side, and any other value keeps both.
            if (fillerData.nStiffener == 0)
                return;
            // Recomputed against the main member because the beam branch above may have replaced
            // cFlangeCS and cEnd.
            cbeam.getCutOuterCS(true, (AstSTEELAUTOMATIONLib.IBeam)mbeam, ref cFlangeCS, ref cWebCS, ref cEnd, ref mEnd, true);
            AstSTEELAUTOMATIONLib.IVector3d vstiff = cFlangeCS.ZAxis;
            vstiff.Multiply(-1.0);
            vstiff.Normalize();

            AstSTEELAUTOMATIONLib.IPoint3d s1, s2;
            // s1 is the cut end and s2 the far end, so w points along the brace away from the cut.
            if (cEnd == eBeamEnd.BEAMEND_END)
            {
                s1 = cbeam.EndPoint;
                s2 = cbeam.StartPoint;
            }
            else
            {
                s2 = cbeam.EndPoint;
                s1 = cbeam.StartPoint;
            }
            AstSTEELAUTOMATIONLib.IVector3d w = s2.Subtract(s1);
            w.Normalize();
            AstSTEELAUTOMATIONLib.IVector3d u, v, t;
            // A stiffener direction parallel to the brace gives a zero cross product, so no frame
            // can be built and the method returns with zero widths.
            if (!vstiff.IsParallelWith(w))
            {
                u = vstiff.CrossProduct(w);
            }
            else
            {
                return;
            }
            u.Normalize();
            v = u.CrossProduct(w);
            v.Normalize();
            t = u.CrossProduct(vstiff);
            t.Normalize();
            // u and v form a frame across the brace; negating v reverses the order in which the
            // hits below are sorted.
            v.Multiply(-1.0);
            cbeam.getCutOuterCS(true, (AstSTEELAUTOMATIONLib.IBeam)mbeam, ref cFlangeCS, ref cWebCS, ref cEnd, ref mEnd, true);
            AstSTEELAUTOMATIONLib.IVector3d stiffnormal = cFlangeCS.ZAxis;
            stiffnormal.CrossProduct(w);
            myline = (AstSTEELAUTOMATIONLib.ILine3d)new DSCGEOMCOMLib.Line3dClass();
            // The stiffener line runs through cenpt along testvec, across the brace profile.
            myline.CreateFromVectorAndPoint(cenpt, testvec);
            try
            {
                // Profile-body hits give the brace's extent along testvec; after sorting along v,
                // the first and last hits are its two outer edges.
                AstSTEELAUTOMATIONLib.IAstModeler myModeler = cbeam.getAstModeler(eBodyContext.BODYCONTEXT_PROFILEBODY);
                AstSTEELAUTOMATIONLib.IPoint3dArray interPts =
                    myModeler.intersectWithLine(myline);
                if (interPts.Count > 0)
                {
                    Utils.SortPoints(ref interPts, v);
                    AstSTEELAUTOMATIONLib.IPoint3d stiffpt1 = interPts[0];
                    AstSTEELAUTOMATIONLib.IPoint3d stiffpt2 = interPts[interPts.Count - 1];
                    AstSTEELAUTOMATIONLib.IPoint3d tmppt = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    // When centered, stiffpt1 moves half the edge spacing toward stiffpt2, landing
                    // at the midpoint; edges 200 apart shift it by 100.
                    if (fillerData.nCentered != 0)
                    {
                        AstSTEELAUTOMATIONLib.IVector3d ptoff = stiffpt1.Subtract(stiffpt2);
                        double halfwidth = stiffpt1.DistanceTo(stiffpt2) / 2;
                        ptoff.Normalize();
                        ptoff.Multiply(-halfwidth);
                        stiffpt1.Add(ptoff);
                    }
                    // The reference point is pushed along zvec onto a plane through the main
                    // member origin parallel to the cut and kept as tmppt, from which both widths
                    // are measured.
                    cPlane.CreateFromPointAndNormal(mbeam.PhysicalCSMid.Origin, cutnorm);
                    stiffpt1.Project(cPlane, zvec);
                    tmppt.setFrom(stiffpt1);
                    // A line through that point along testvec is cut against the main member's
                    // solid, and its first and last hits bound the two widths; with no hits both
                    // widths stay 0.
                    myModeler = mbeam.getAstModeler(eBodyContext.BODYCONTEXT_ACTUALBODY);
                    myline.CreateFromVectorAndPoint(stiffpt1, testvec);
                    interPts = myModeler.intersectWithLine(myline);
                    if (interPts.Count > 0)
                    {
                        Utils.SortPoints(ref interPts, v);
                        stiffpt1 = interPts[0];
                        stiffpt2 = interPts[interPts.Count - 1];
                        dStiff1Width = stiffpt1.DistanceTo(tmppt);
                        dStiff2Width = stiffpt2.DistanceTo(tmppt);
                        // When centered, each side loses half the gusset thickness, so 150 and 150
                        // with a 10 gusset give 145 each. nStiffener 1 keeps only side 1, and 2
                        // keeps only side 2.
                        if (fillerData.nCentered != 0)
                        {
                            dStiff1Width -= fillerData.dGussetThickness / 2.0;
                            dStiff2Width -= fillerData.dGussetThickness / 2.0;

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
                            // When not centered, the whole gusset thickness comes off side 1.
                            // nStiffener 1 keeps side 1 reduced, 2 keeps side 2 unreduced, and
                            // other values keep both with only side 1 reduced.
                            if (fillerData.nStiffener == 1)
                            {
                                dStiff2Width = 0;
                                dStiff1Width -= fillerData.dGussetThickness;
                            }
                            else if (fillerData.nStiffener == 2)
                            {
                                dStiff1Width = 0;
                            }
                            else
                            {
                                dStiff1Width -= fillerData.dGussetThickness;
                            }
                        }
                    }
                }
            }
            catch(System.Exception)
            {
                //Profile Body IntersectWithLine API is not working , USA Bug:TFS:15922, 15569, TFS:12172
                AstSTEELAUTOMATIONLib.IProfType profTyp = cbeam.getProfType();
                // If the profile-body intersection throws, the brace's outer profile outline is
                // placed in world space at the cut end and flattened onto the plane through cenpt
                // normal to zvec. It is then crossed with the testvec line, and the hits are
                // sorted along u rather than v.
                AstSTEELAUTOMATIONLib.IAugPolygon3d apolygon = profTyp.getOuterAugPolygon(true, 0.0001, false, false);
                apolygon.TransformBy(cbeam.getMatSysAsXY2Sys());
                if (cEnd == eBeamEnd.BEAMEND_START)
                {
                    apolygon.TransformBy(cbeam.PhysicalCSStart.Matrix3d);
                }
                else
                {
                    apolygon.TransformBy(cbeam.PhysicalCSEnd.Matrix3d);
                }
                AstSTEELAUTOMATIONLib.IPlane cplane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                cplane.CreateFromPointAndNormal(cenpt, zvec);
                myline.CreateFromVectorAndPoint(cenpt, testvec);
                apolygon.orthoProject(cplane);
                AstSTEELAUTOMATIONLib.IPoint3dArray interPts = apolygon.IntersectWithCurve((AstSTEELAUTOMATIONLib.ICurve3d)myline);
                if (interPts.Count > 0)
                {
                    Utils.SortPoints(ref interPts, u);
                    AstSTEELAUTOMATIONLib.IPoint3d stiffpt1 = interPts[0];
                    AstSTEELAUTOMATIONLib.IPoint3d stiffpt2 = interPts[interPts.Count - 1];
                    AstSTEELAUTOMATIONLib.IPoint3d tmppt = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    if (fillerData.nCentered != 0)
                    {
                        AstSTEELAUTOMATIONLib.IVector3d ptoff = stiffpt1.Subtract(stiffpt2);
                        double halfwidth = stiffpt1.DistanceTo(stiffpt2) / 2;
                        ptoff.Normalize();
                        ptoff.Multiply(-halfwidth);
                        stiffpt1.Add(ptoff);
                    }
                    // Uses the same midpoint shift and projection onto the main member plane as
                    // the modeler path to produce tmppt.
                    cPlane.CreateFromPointAndNormal(mbeam.PhysicalCSMid.Origin, cutnorm);
                    stiffpt1.Project(cPlane, zvec);
                    tmppt.setFrom(stiffpt1);

                    //Start end Bug:894, checking coordinates of the main member with weblAngle
                    AstSTEELAUTOMATIONLib.IPoint3d mpt5 = mbeam.PhysicalCSMid.Origin;
                    AstSTEELAUTOMATIONLib.IVector3d ycmbH = cbeam.PhysicalCSMid.YAxis;
                    AstSTEELAUTOMATIONLib.IVector3d zcmbH = cbeam.PhysicalCSMid.ZAxis;
                    AstSTEELAUTOMATIONLib.IVector3d xmydir = mbeam.PhysicalCSMid.YAxis;
                    AstSTEELAUTOMATIONLib.IVector3d xmzdir = mbeam.PhysicalCSMid.ZAxis;
                    bool isCMainBeamRotated = xmydir.IsParallelWith(ycmbH);
                    bool isCMainBeamRotatedZAngle = xmydir.IsParallelWith(zcmbH);
                    AstSTEELAUTOMATIONLib.IProfType mprof = mbeam.getProfType();
                    double mpDepth = 0;
                    
                    if (isCMainBeamRotated || isCMainBeamRotatedZAngle)
                    {
                        mpDepth = mprof.getGeometricalData(eProfCommonData.PROFGEOM_WIDTH);
                    }
                    else
                    {
                        mpDepth = mprof.getGeometricalData(eProfCommonData.PROFGEOM_DEPTH);
                    }

                    AstSTEELAUTOMATIONLib.IPlane rplane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
                    rplane.CreateFromPointAndNormal(stiffpt1, mbeam.PhysicalCSMid.XAxis);
                    // The main member origin is moved into the cross-section plane through
                    // stiffpt1, then offset ±mpDepth/2 along testvec, so a depth of 300 gives
                    // points 150 either side.
                    mpt5.orthoProject(rplane);

                    AstSTEELAUTOMATIONLib.IPoint3d mpt6 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass(); 
                    AstSTEELAUTOMATIONLib.IPoint3d mpt7 = (AstSTEELAUTOMATIONLib.IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    mpt6.setFrom(mpt5);
                    mpt7.setFrom(mpt5);
                    testvec.Normalize();
                    testvec.Multiply(mpDepth/2);
                    mpt6.Add(testvec);
                    testvec.Multiply(-1);
                    mpt7.Add(testvec);
                    AstSTEELAUTOMATIONLib.IPoint3dArray mint1 = (AstSTEELAUTOMATIONLib.IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                    mint1.Add(mpt7);
                    mint1.Add(mpt6);
                    // After the two flips, testvec keeps its original direction but stays scaled
                    // to mpDepth/2 rather than unit length.
                    testvec.Multiply(-1);
                    // Sorted along u, the two offset points stand in for the main member's edges,
                    // and their distances from tmppt are the widths.
                    Utils.SortPoints(ref mint1, u);
                    stiffpt1 = mint1[0];
                    stiffpt2 = mint1[1];

                    dStiff1Width = stiffpt1.DistanceTo(tmppt);
                    dStiff2Width = stiffpt2.DistanceTo(tmppt);
                    // The thickness deductions and side selection follow the same rules as the
                    // modeler path above.
                    if (fillerData.nCentered != 0)
                    {
                        dStiff1Width -= fillerData.dGussetThickness / 2.0;
                        dStiff2Width -= fillerData.dGussetThickness / 2.0;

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
                            dStiff1Width -= fillerData.dGussetThickness;
                        }
                        else if (fillerData.nStiffener == 2)
                        {
                            dStiff1Width = 0;
                        }
                        else
                        {
                            dStiff1Width -= fillerData.dGussetThickness;
                        }
                    }
                }
            }
        }
    }
}
