/*
 * Computes, for a joint made of a main beam and three connected beams, the distances from each
 * connected beam's body to given shortened gusset points. It writes these as top and bottom
 * lengths at index 0, 1 and 2 of two caller arrays, for input slot 1, the middle slot and the last
 * slot. It first finds the mid beam's section point nearest an offset cut plane and the opposite
 * face along a chosen profile axis. From these it gets the edge distances, the in-between distance
 * and the field m_dDiag2HeightAtGusset. Lengths come from cutting a line between gusset points
 * with each beam's modeler body; if that throws, planes through the shortened points cut the line
 * instead. Shape 1 uses one line per beam and other shapes a single line between the exterior
 * gusset points; finally both exterior gusset points are projected onto the cut plane.
 */
using System;
using AstSTEELAUTOMATIONLib;

namespace EC3JointDesign
{
	public partial class TripleGussetDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, AstSTEELAUTOMATIONLib.INodeStressAppModuleExtension
	{
		/// <summary>
		/// Compute weld lengths for brace bracings
		/// </summary>
		private void ComputeWeldData4MidBracing(JointFillerData fillerData, IPoint3d ptInteriorGusset1, 
			IPoint3d ptInteriorGusset3, ref IPoint3d ptExteriorGusset1, ref IPoint3d ptExteriorGusset3, 
			IPoint3d ptInteriorGussetShort1, IPoint3d ptInteriorGussetShort3, IPoint3d ptExteriorGussetShort1, 
			IPoint3d ptExteriorGussetShort3,			
			ref double dDistFromShortening2MidGusset, ref double dEdgeDistTop, ref double dEdgeDistBottom, 
			ref double dDistBtwBeams, ref double[] dWeldLengthTop, ref double[] dWeldLengthBottom)
		{
			// The scalar outputs start at zero, so an early return below leaves them at zero. The
			// weld length arrays are not reset, and keep the caller's values for any beam whose
			// intersection writes nothing.
			dDistFromShortening2MidGusset = 0;
			dEdgeDistTop = 0.0;
			dEdgeDistBottom = 0.0;
			dDistBtwBeams = 0.0;

			// Slot 0 is the main beam, slot 1 the first beam, slot Count/2 the mid beam and the
			// last slot the third beam. With 4 inputs that is slots 0, 1, 2 and 3; with 5 inputs
			// it is slots 0, 1, 2 and 4.
			IStraightBeam mainBeam = (IStraightBeam)((IStressModuleJoint)m_joint).InputObjects[0];
			IStraightBeam beam1 = (IStraightBeam)((IStressModuleJoint)m_joint).InputObjects[1];
			IStraightBeam beam2 = (IStraightBeam)((IStressModuleJoint)m_joint).InputObjects[(int)((IStressModuleJoint)m_joint).InputObjects.Count / 2];
			IStraightBeam beam3 = (IStraightBeam)((IStressModuleJoint)m_joint).InputObjects[((IStressModuleJoint)m_joint).InputObjects.Count - 1];
            
            // vBeam1 starts as the mid beam's longitudinal axis and is reversed when the cut end
            // is the start, so it points toward the end that getCutOuterCS reports as cut.
            IPoint3d ptCenter = beam2.PhysicalCSMid.Origin;
			IVector3d vBeam1 = beam2.PhysicalCSMid.XAxis;
			ICS3d outerCS = null; ICS3d innerCS = null;
            eBeamEnd eBE1 = default(eBeamEnd);
			eBeamEnd eBE2 = default(eBeamEnd);
            // getCutOuterCS against the main beam fills outerCS and, in eBE1, the cut end of the
            // mid beam. The Z axis and origin of that system define the cut plane used throughout
            // (vAxis, ptAxis).
            beam2.getCutOuterCS(true, mainBeam, ref outerCS, ref innerCS, ref eBE1, ref eBE2, true);
            IVector3d vAxis = outerCS.ZAxis;
			IPoint3d ptAxis = outerCS.Origin;
			ILine3d lineAxis = new DSCGEOMCOMLib.Line3dClass(); lineAxis.CreateFromVectorAndPoint(ptAxis, vAxis);

			if (eBE1 == eBeamEnd.eBE_START)
			{
				vBeam1.Multiply(-1);
			}
		    
            IPlane plane = new DSCGEOMCOMLib.planeClass();
			bool bRotatedAround;
			// Utils.isMainBeamRotated picks which section axis becomes vTubeDirection: Z when not
			// rotated, Y when rotated. The line along it later measures the section depth.
			Utils.isMainBeamRotated(beam2, mainBeam, out bRotatedAround, true);

			IVector3d vTubeDirection;
			IVector3d vTubeIsStacked;
            if (!bRotatedAround)
            {
				vTubeDirection = beam2.PhysicalCSMid.ZAxis;
				vTubeIsStacked = beam2.PhysicalCSMid.YAxis;
            }
            else
            {
				vTubeDirection = beam2.PhysicalCSMid.YAxis;
				vTubeIsStacked = beam2.PhysicalCSMid.ZAxis;
            }

            IPoint3d ptBeamInteriorEntity = new DSCGEOMCOMLib.Point3dClass(); ptBeamInteriorEntity.setFrom(ptAxis);
            IPlane planeDiagonalGussetVert = new DSCGEOMCOMLib.planeClass();
			// The start point is ptAxis moved along the unit cut-plane normal. When |dDist2Diag2|
			// exceeds 1e-6, the normal is scaled by -dDist2Diag2, so 50 moves the point 50 units
			// along -Z. Otherwise the unit normal itself is added, moving the point one unit along
			// +Z.
			vAxis.Normalize();
            if (Math.Abs(fillerData.dDist2Diag2) > 0.000001)
            {
				vAxis.Multiply(-fillerData.dDist2Diag2);
            }
			ptBeamInteriorEntity.Add(vAxis);

			// Flipping and renormalising leaves vAxis as a unit vector from the offset point back
			// toward ptAxis. For dDist2Diag2 = 50 it ends as +Z; for -50 or zero it ends as -Z.
			vAxis.Multiply(-1);
			vAxis.Normalize();
            // The four profile reference-axis points (Zm, Z, Ym, Y) are first flattened onto the
            // mid beam's cross-section plane through its middle origin.
            planeDiagonalGussetVert.CreateFromPointAndNormal(beam2.PhysicalCSMid.Origin, vBeam1);
			IVector3d vRefAxis = null;
            IPoint3d p0 = null; beam2.getRefAxisWCS(eProfRefAxis.ePRA_ZmPosition, ref p0, ref vRefAxis);
			IPoint3d p1 = null; beam2.getRefAxisWCS(eProfRefAxis.ePRA_ZPosition, ref p1, ref vRefAxis);
			IPoint3d p2 = null; beam2.getRefAxisWCS(eProfRefAxis.ePRA_YmPosition, ref p2, ref vRefAxis);
			IPoint3d p3 = null; beam2.getRefAxisWCS(eProfRefAxis.ePRA_YPosition, ref p3, ref vRefAxis);
			p0.orthoProject(planeDiagonalGussetVert);
			p1.orthoProject(planeDiagonalGussetVert);
			p2.orthoProject(planeDiagonalGussetVert);
			p3.orthoProject(planeDiagonalGussetVert);

            // The plane object is reused as the offset cut plane. Each flattened point is pushed
            // along vBeam1 onto it, and the shortest push gives the start point. Strict comparison
            // keeps the earliest of equal candidates, in order p0 to p3.
            planeDiagonalGussetVert.CreateFromPointAndNormal(ptBeamInteriorEntity, vAxis);
            IPoint3d p0_proj = new DSCGEOMCOMLib.Point3dClass(); IPoint3d p1_proj = new DSCGEOMCOMLib.Point3dClass(); IPoint3d p2_proj = new DSCGEOMCOMLib.Point3dClass(); IPoint3d p3_proj = new DSCGEOMCOMLib.Point3dClass();
            p0_proj.setFrom(p0); p0_proj.Project(planeDiagonalGussetVert, vBeam1);
            p1_proj.setFrom(p1); p1_proj.Project(planeDiagonalGussetVert, vBeam1);
            p2_proj.setFrom(p2); p2_proj.Project(planeDiagonalGussetVert, vBeam1);
            p3_proj.setFrom(p3); p3_proj.Project(planeDiagonalGussetVert, vBeam1);
            
			// dMin starts at double.MaxValue, so the first finite distance always passes the first
			// test.
			double dMin = double.MaxValue;
            double dTemp = p0.DistanceTo(p0_proj);
            if (dMin > dTemp)
            {
				dMin = dTemp;
				ptBeamInteriorEntity = p0_proj;
            }

            dTemp = p1.DistanceTo(p1_proj);
            if (dMin > dTemp)
            {
				dMin = dTemp;
				ptBeamInteriorEntity = p1_proj;
            }

            dTemp = p2.DistanceTo(p2_proj);
            if (dMin > dTemp)
            {
				dMin = dTemp;
				ptBeamInteriorEntity = p2_proj;
            }

            dTemp = p3.DistanceTo(p3_proj);
            if (dMin > dTemp)
            {
				dMin = dTemp;
				ptBeamInteriorEntity = p3_proj;
            }
            
			IPoint3d ptExteriorEntity = new DSCGEOMCOMLib.Point3dClass();
			// ptStart holds a copy of the chosen point, because ptBeamInteriorEntity refers to one
			// of the projected point objects.
			IPoint3d ptStart = new DSCGEOMCOMLib.Point3dClass(); ptStart.setFrom(ptBeamInteriorEntity);
			
            // plane is the cross-section plane through the start point; ptCenter is flattened onto
            // it later.
            plane.CreateFromPointAndNormal(ptBeamInteriorEntity, vBeam1);            
            ILine3d lineExp = new DSCGEOMCOMLib.Line3dClass();
            // lineExp runs through the start point along vTubeDirection. Its hits on the mid
            // beam's body give the opposite face.
            lineExp.CreateFromVectorAndPoint(ptBeamInteriorEntity, vTubeDirection);
            
			try
			{
				IPoint3dArray intPts = beam2.getAstModeler(eBodyContext.eBC_NODE_JOINT).intersectWithLine(lineExp);
				if (intPts.Count > 0)
				{
					double dist0 = intPts[0].DistanceTo(ptBeamInteriorEntity);
					double dist1 = intPts[intPts.Count - 1].DistanceTo(ptBeamInteriorEntity);
					// Of the first and last hit, the one farther from the start point is taken as
					// the far face; on a tie the last hit is used.
					if (dist0 > dist1)
					{
						ptExteriorEntity.setFrom(intPts[0]);
					}
					else
					{
						ptExteriorEntity.setFrom(intPts[intPts.Count - 1]);
					}
				}
				else
				{
					// With no hit the method returns at once. The scalar outputs stay zero,
					// m_dDiag2HeightAtGusset is not written and the exterior gusset points are not
					// projected.
					return;
				}
			}
			catch (Exception ex)
			{
				// If the modeler call throws, the profile outline is placed in model space. This
				// uses the beam's system matrix and then the physical system at the cut end, start
				// or end as given by eBE1.
				IProfType profType = beam2.getProfType();
				IAugPolygon3d poly = profType.getOuterAugPolygon(true, 0.0001, false, false);
				poly.TransformBy(beam2.getMatSysAsXY2Sys());
				if (eBE1 == eBeamEnd.eBE_START)
				{
					poly.TransformBy(beam2.PhysicalCSStart.Matrix3d);
				}
				else
				{
					poly.TransformBy(beam2.PhysicalCSEnd.Matrix3d);
				}

				// The outline is flattened onto the section plane at the start point and cut with
				// the same line, using the same farthest-hit rule and the same early return.
				IPlane planePerpInterior = new DSCGEOMCOMLib.planeClass();
				planePerpInterior.CreateFromPointAndNormal(ptBeamInteriorEntity, beam2.PhysicalCSMid.XAxis);
				poly.orthoProject(planePerpInterior);
				IPoint3dArray ptInteriors = poly.IntersectWithCurve(lineExp as ICurve3d);
				if (ptInteriors.Count > 0)
				{
					double dist0 = ptInteriors[0].DistanceTo(ptBeamInteriorEntity);
					double dist1 = ptInteriors[ptInteriors.Count - 1].DistanceTo(ptBeamInteriorEntity);
					if (dist0 > dist1)
					{
						ptExteriorEntity.setFrom(ptInteriors[0]);
					}
					else
					{
						ptExteriorEntity.setFrom(ptInteriors[ptInteriors.Count - 1]);
					}
				}
				else
				{
					return;
				}

				// Only the direction from the start point to the hit is kept. The far point is
				// rebuilt at distance dThick: the profile Y dimension if the mid beam's Y axis is
				// parallel to the main beam's Y or Z, otherwise its Z dimension.
				IVector3d vector = ptExteriorEntity.Subtract( ptBeamInteriorEntity );
				IVector3d vYMid = beam2.PhysicalCSMid.YAxis; IVector3d vZMid = beam2.PhysicalCSMid.ZAxis;
				IVector3d vYMain = mainBeam.PhysicalCSMid.YAxis; IVector3d vZMain = mainBeam.PhysicalCSMid.ZAxis;
				bool bParY = vYMid.IsParallelWith(vYMain); bool bParZ = vYMid.IsParallelWith(vZMain);
				IProfType prof = beam2.getProfType();
				double dThick;
				if (bParY || bParZ)
				{
					dThick = prof.getGeometricalData( eProfCommonData.ePCD_YDim );
				}
				else
				{
					dThick = prof.getGeometricalData( eProfCommonData.ePCD_ZDim );
				}

				ptExteriorEntity.setFrom( ptBeamInteriorEntity );
				vector.Normalize();
				vector.Multiply( dThick );
				ptExteriorEntity.Add( vector );
			}

			// With ptCenter flattened onto the section plane, the top edge distance runs from the
			// beam centre to the start point and the bottom one to the far face.
			ptCenter.orthoProject(plane);
			dEdgeDistTop = ptCenter.DistanceTo(ptStart);
			dEdgeDistBottom = ptCenter.DistanceTo(ptExteriorEntity);
			// dDistBtwBeams is the distance, taken along the mid beam's axis, from the midpoint
			// between start point and far face to the plane through ptAxis with normal vAxis.
			IPlane planeBetween = new DSCGEOMCOMLib.planeClass(); planeBetween.CreateFromPointAndNormal(ptAxis, vAxis);
			IPoint3d ptCenterBetween;
			Utils.getMiddlePoint(ptExteriorEntity, ptStart, out ptCenterBetween);
			IPoint3d ptCenterBetweenProj = new DSCGEOMCOMLib.Point3dClass(); ptCenterBetweenProj.setFrom(ptCenterBetween);
			ptCenterBetweenProj.Project(planeBetween, beam2.PhysicalCSMid.XAxis);
			dDistBtwBeams = ptCenterBetween.DistanceTo(ptCenterBetweenProj);

			// The section depth between start point and far face is stored in the field only when
			// execution reaches this point.
			m_dDiag2HeightAtGusset = ptStart.DistanceTo(ptExteriorEntity);

			// planeGusset equals planeBetween and is used at the very end to project the exterior
			// gusset points.
			IPlane planeGusset = new DSCGEOMCOMLib.planeClass(); planeGusset.CreateFromPointAndNormal(ptAxis, vAxis);

			// Shape 1 measures each beam along its own gusset line. Other shapes cut one line,
			// from exterior gusset 1 to exterior gusset 3, with all three bodies.
			if (fillerData.nShape == 1)
			{
				try
				{
					// With parallel gusset plates, both interior points are moved to the lower
					// level along vAxis. An angle above 1.57079635, just over π/2, means point 3
					// lies lower, so its level is used; otherwise point 1's level is used.
					if (fillerData.nParallelGussetPlate == 1)
					{
						IPoint3d ptTemp = new DSCGEOMCOMLib.Point3dClass();
						IVector3d vAxisTemp = new DSCGEOMCOMLib.Vector3dClass();
						vAxisTemp = ptInteriorGusset3.Subtract(ptInteriorGusset1);
						double dAngle = vAxisTemp.GetAngle(vAxis);
						if (Math.Abs(dAngle) > 1.57079635)
						{
							ptTemp.setFrom(ptInteriorGusset3);
						}
						else
						{
							ptTemp.setFrom(ptInteriorGusset1);
						}
						IPlane planeTemp = new DSCGEOMCOMLib.planeClass();
						planeTemp.CreateFromPointAndNormal(ptTemp, vAxis);
						ptInteriorGusset1.orthoProject(planeTemp);
						ptInteriorGusset3.orthoProject(planeTemp);
					}

					// The first beam's bolt-context body is cut by the line from exterior to
					// interior gusset 1. After Utils.SortPoints along vDirs, the last hit is
					// measured to the exterior shortened point (top) and the first hit to the
					// interior one (bottom).
					IVector3d vDirs = ptInteriorGusset1.Subtract(ptExteriorGusset1);
					lineExp.CreateFromPoints(ptExteriorGusset1, ptInteriorGusset1);
					IAstModeler astModeler = beam1.getAstModeler(eBodyContext.eBC_NODE_BOLT);
					IPoint3dArray intPts = astModeler.intersectWithLine(lineExp);
					Utils.SortPoints(ref intPts, vDirs);
					if (intPts.Count > 0)
					{
						dWeldLengthTop[0] = intPts[intPts.Count - 1].DistanceTo(ptExteriorGussetShort1);
						dWeldLengthBottom[0] = intPts[0].DistanceTo(ptInteriorGussetShort1);
					}

					// The mid beam is cut by the line from interior gusset 3 to 1. Its lengths are
					// measured to the start point and to the far face found above.
					vDirs = ptInteriorGusset1.Subtract(ptInteriorGusset3);
					lineExp.CreateFromPoints(ptInteriorGusset3, ptInteriorGusset1);
					astModeler = beam2.getAstModeler(eBodyContext.eBC_NODE_BOLT);
					intPts = astModeler.intersectWithLine(lineExp);
					Utils.SortPoints(ref intPts, vDirs);
					if (intPts.Count > 0)
					{
						dWeldLengthTop[1] = intPts[intPts.Count - 1].DistanceTo(ptStart);
						dWeldLengthBottom[1] = intPts[0].DistanceTo(ptExteriorEntity);
					}

					// The third beam mirrors the first, using the gusset 3 points.
					vDirs = ptInteriorGusset3.Subtract(ptExteriorGusset3);
					lineExp.CreateFromPoints(ptExteriorGusset3, ptInteriorGusset3);
					astModeler = beam3.getAstModeler(eBodyContext.eBC_NODE_BOLT);
					intPts = astModeler.intersectWithLine(lineExp);
					Utils.SortPoints(ref intPts, vDirs);
					if (intPts.Count > 0)
					{
						dWeldLengthTop[2] = intPts[intPts.Count - 1].DistanceTo(ptExteriorGussetShort3);
						dWeldLengthBottom[2] = intPts[0].DistanceTo(ptInteriorGussetShort3);
					}
				}
				catch (System.Exception ex)
				{
					// If any modeler intersection throws, entries already written stay unless
					// overwritten here. For each beam, two planes through its shortened points cut
					// the gusset line.
					ILine3d line = new DSCGEOMCOMLib.Line3dClass();
					line.CreateFromPoints(ptExteriorGusset1, ptInteriorGusset1);
					IPlane plane0 = new DSCGEOMCOMLib.planeClass();
					IPlane plane1 = new DSCGEOMCOMLib.planeClass();
					IVector3d vZ0 = beam1.PhysicalCSMid.YAxis;
					IVector3d vZ1 = mainBeam.PhysicalCSMid.YAxis;
					IVector3d vZ2 = mainBeam.PhysicalCSMid.ZAxis;
					bool bPar1 = vZ0.IsParallelWith(vZ1); bool bPar2 = vZ0.IsParallelWith(vZ2);
					IVector3d vAxis0;
					// The plane normal is the beam's Z axis when its Y axis is parallel to the
					// main beam's Y or Z, otherwise its Y axis.
					if (bPar1 || bPar2)
					{
						vAxis0 = beam1.PhysicalCSMid.ZAxis;
					}
					else
					{
						vAxis0 = beam1.PhysicalCSMid.YAxis;
					}
					plane0.CreateFromPointAndNormal(ptExteriorGussetShort1, vAxis0);
					plane1.CreateFromPointAndNormal(ptInteriorGussetShort1, vAxis0);
					IPoint3d ptTemp0 = null;
					IPoint3d ptTemp1 = null;
					bool b0 = plane0.intersectWithLine(line, ref ptTemp0);
					bool b1 = plane1.intersectWithLine(line, ref ptTemp1);
                    // This call finds the cut end of this beam and overwrites outerCS, innerCS and
                    // eBE1. For that reason, each beam block calls it again before deriving vR.
                    beam1.getCutOuterCS(true, mainBeam, ref outerCS, ref innerCS, ref eBE1, ref eBE2, true);
					IPoint3d ptStart0 = beam1.PhysicalCSStart.Origin; IPoint3d ptEnd0 = beam1.PhysicalCSEnd.Origin;
					IVector3d vR;
					// vR points from the far end toward the cut end, so it is start minus end when
					// the start is cut.
					if (eBeamEnd.eBE_START == eBE1)
					{
						vR = ptStart0.Subtract(ptEnd0);
					}
					else
					{
						vR = ptEnd0.Subtract(ptStart0);
					}
					IVector3d v0 = ptExteriorGussetShort1.Subtract(ptTemp0);
					IVector3d v1 = ptInteriorGussetShort1.Subtract(ptTemp1);
					// A length is written only if the plane meets the line and the shortened point
					// lies from the intersection toward the cut end. Otherwise the entry keeps its
					// earlier value.
					bool b0Cod = vR.IsCodirectionalWith(v0); bool b1Cod = vR.IsCodirectionalWith(v1);
					if (b0)
					{
						if (b0Cod)
						{
							dWeldLengthTop[0] = ptTemp0.DistanceTo(ptExteriorGussetShort1);
						}
					}
					if (b1)
					{
						if (b1Cod)
						{
							dWeldLengthBottom[0] = ptTemp1.DistanceTo(ptInteriorGussetShort1);						    
						}
					}
					
					// The third beam is handled like the first, on the line from interior to
					// exterior gusset 3.
					line.CreateFromPoints(ptInteriorGusset3, ptExteriorGusset3);
					IVector3d vZ4 = beam3.PhysicalCSMid.YAxis;
					bPar1 = vZ4.IsParallelWith(vZ1); bPar2 = vZ4.IsParallelWith(vZ2);
					IVector3d vAxis2;
					if (bPar1 || bPar2)
					{
						vAxis2 = beam3.PhysicalCSMid.ZAxis;
					}
					else
					{
						vAxis2 = beam3.PhysicalCSMid.YAxis;
					}
					plane0.CreateFromPointAndNormal(ptExteriorGussetShort3, vAxis2);
					plane1.CreateFromPointAndNormal(ptInteriorGussetShort3, vAxis2);
					b0 = plane0.intersectWithLine(line, ref ptTemp0);
					b1 = plane1.intersectWithLine(line, ref ptTemp1);
					v0 = ptExteriorGussetShort3.Subtract(ptTemp0);
					v1 = ptInteriorGussetShort3.Subtract(ptTemp1);
					beam3.getCutOuterCS(true, mainBeam, ref outerCS, ref innerCS, ref eBE1, ref eBE2, true);
					IPoint3d ptStart2 = beam3.PhysicalCSStart.Origin; IPoint3d ptEnd2 = beam3.PhysicalCSEnd.Origin;
					if (eBeamEnd.eBE_START == eBE1)
					{
						vR = ptStart2.Subtract(ptEnd2);
					}
					else
					{
						vR = ptEnd2.Subtract(ptStart2);
					}
					b0Cod = vR.IsCodirectionalWith(v0); b1Cod = vR.IsCodirectionalWith(v1);
					if (b0)
					{
						if (b0Cod)
						{
							dWeldLengthTop[2] = ptTemp0.DistanceTo(ptExteriorGussetShort3);
						}
					}
					if (b1)
					{
						if (b1Cod)
						{
							dWeldLengthBottom[2] = ptTemp1.DistanceTo(ptInteriorGussetShort3);							
						}
					}
					
					// The mid beam comes last here. Its planes go through the start point and the
					// far face, with the normal chosen by the same parallel test.
					IVector3d vZ3 = beam2.PhysicalCSMid.YAxis;
					bPar1 = vZ3.IsParallelWith(vZ1); bPar2 = vZ3.IsParallelWith(vZ2);
					beam2.getProfType();
					IVector3d vAxis1;
					if (bPar1 || bPar2)
					{
						vAxis1 = beam2.PhysicalCSMid.ZAxis;
					}
					else
					{
						vAxis1 = beam2.PhysicalCSMid.YAxis;
					}
                    beam2.getCutOuterCS(true, mainBeam, ref outerCS, ref innerCS, ref eBE1, ref eBE2, true);
					IPoint3d ptStart1 = beam2.PhysicalCSStart.Origin; IPoint3d ptEnd1 = beam2.PhysicalCSEnd.Origin;
					if (eBeamEnd.eBE_START == eBE1)
					{
						vR = ptStart1.Subtract(ptEnd1);
					}
					else
					{
						vR = ptEnd1.Subtract(ptStart1);
					}
					// The levelling is repeated here because the try block may have thrown before
					// reaching it. Applied again to already levelled points, it leaves them at the
					// same level.
					if (fillerData.nParallelGussetPlate == 1)
					{
						IPoint3d ptTemp = new DSCGEOMCOMLib.Point3dClass();
						IVector3d vAxisTemp = new DSCGEOMCOMLib.Vector3dClass();
						vAxisTemp = ptInteriorGusset3.Subtract(ptInteriorGusset1);
						double dAngle = vAxisTemp.GetAngle(vAxis);
						if (Math.Abs(dAngle) > 1.57079635)
						{
							ptTemp.setFrom(ptInteriorGusset3);
						}
						else
						{
							ptTemp.setFrom(ptInteriorGusset1);
						}
						IPlane planeTemp = new DSCGEOMCOMLib.planeClass();
						planeTemp.CreateFromPointAndNormal(ptTemp, vAxis);
						ptInteriorGusset1.orthoProject(planeTemp);
						ptInteriorGusset3.orthoProject(planeTemp);
					}
					line.CreateFromPoints(ptInteriorGusset1, ptInteriorGusset3);
					plane0.CreateFromPointAndNormal(ptStart, vAxis1);
					b0 = plane0.intersectWithLine(line, ref ptTemp0);
					plane1.CreateFromPointAndNormal( ptExteriorEntity, vAxis1 );
					b1 = plane1.intersectWithLine(line, ref ptTemp1);
					// The same cut-end direction test as above decides whether each mid-beam
					// length is written.
					v0 = ptStart.Subtract(ptTemp0);
					v1 = ptExteriorEntity.Subtract(ptTemp1);
					b0Cod = vR.IsCodirectionalWith(v0); b1Cod = vR.IsCodirectionalWith(v1);
					if (b0)
					{
						if (b0Cod)
						{
							dWeldLengthTop[1] = ptTemp0.DistanceTo(ptStart);
						}
					}
					if (b1)
					{
						if (b1Cod)
						{
							dWeldLengthBottom[1] = ptTemp1.DistanceTo(ptExteriorEntity);							
						}
					}
				}
			}
			else
			{
				// Other shapes: the exterior gusset points, passed by ref, are levelled as in
				// shape 1 when plates are parallel.
				try
				{
					if (fillerData.nParallelGussetPlate == 1)
					{
						IPoint3d ptTemp = new DSCGEOMCOMLib.Point3dClass();
						IVector3d vAxisTemp = new DSCGEOMCOMLib.Vector3dClass();
						vAxisTemp = ptExteriorGusset3.Subtract(ptExteriorGusset1);
						double dAngle = vAxisTemp.GetAngle(vAxis);
						if (Math.Abs(dAngle) > 1.57079635)
						{
							ptTemp.setFrom(ptExteriorGusset3);
						}
						else
						{
							ptTemp.setFrom(ptExteriorGusset1);
						}
						IPlane planeTemp = new DSCGEOMCOMLib.planeClass();
						planeTemp.CreateFromPointAndNormal(ptTemp, vAxis);
						ptExteriorGusset1.orthoProject(planeTemp);
						ptExteriorGusset3.orthoProject(planeTemp);
					}

					// vDirs points from exterior gusset 3 toward exterior gusset 1, and every body
					// is cut by this one line.
					IVector3d vDirs = ptExteriorGusset1.Subtract(ptExteriorGusset3);
					lineExp.CreateFromPoints(ptExteriorGusset1, ptExteriorGusset3);
					IAstModeler astModeler = beam1.getAstModeler(eBodyContext.eBC_NODE_BOLT);
                    IPoint3dArray intPts = astModeler.intersectWithLine(lineExp);
					Utils.SortPoints(ref intPts, vDirs);
					if (intPts.Count > 0)
					{
						// For the first beam, top uses the first sorted hit and bottom the last,
						// the reverse of the mid and third beams.
						dWeldLengthTop[0] = intPts[0].DistanceTo(ptExteriorGussetShort1);
						dWeldLengthBottom[0] = intPts[intPts.Count - 1].DistanceTo(ptInteriorGussetShort1);
					}
					
					// The same lineExp is reused unchanged for the mid and third beams.
					astModeler = beam2.getAstModeler(eBodyContext.eBC_NODE_BOLT);
					intPts = astModeler.intersectWithLine(lineExp);
					Utils.SortPoints(ref intPts, vDirs);
					if (intPts.Count > 0)
					{
						dWeldLengthTop[1] = intPts[intPts.Count - 1].DistanceTo(ptStart);
						dWeldLengthBottom[1] = intPts[0].DistanceTo(ptExteriorEntity);
					}
					
					astModeler = beam3.getAstModeler(eBodyContext.eBC_NODE_BOLT);
					intPts = astModeler.intersectWithLine(lineExp);
					Utils.SortPoints(ref intPts, vDirs);
					if (intPts.Count > 0)
					{
						dWeldLengthTop[2] = intPts[intPts.Count - 1].DistanceTo(ptExteriorGussetShort3);
						dWeldLengthBottom[2] = intPts[0].DistanceTo(ptInteriorGussetShort3);
					}
				}
				catch (Exception ex)
				{
					// This block repeats the levelling, then cuts the exterior 1–3 line with
					// planes through each beam's shortened points. It applies the same cut-end
					// direction test as the shape 1 handler.
					if (fillerData.nParallelGussetPlate == 1)
					{
						IPoint3d ptTemp = new DSCGEOMCOMLib.Point3dClass();
						IVector3d vAxisTemp = new DSCGEOMCOMLib.Vector3dClass();
						vAxisTemp = ptExteriorGusset3.Subtract(ptExteriorGusset1);
						double dAngle = vAxisTemp.GetAngle(vAxis);
						if (Math.Abs(dAngle) > 1.57079635)
						{
							ptTemp.setFrom(ptExteriorGusset3);
						}
						else
						{
							ptTemp.setFrom(ptExteriorGusset1);
						}
						IPlane planeTemp = new DSCGEOMCOMLib.planeClass();
						planeTemp.CreateFromPointAndNormal(ptTemp, vAxis);
						ptExteriorGusset1.orthoProject(planeTemp);
						ptExteriorGusset3.orthoProject(planeTemp);
					}
					ILine3d line = new DSCGEOMCOMLib.Line3dClass();
					line.CreateFromPoints(ptExteriorGusset1, ptExteriorGusset3);
					IPlane plane0 = new DSCGEOMCOMLib.planeClass();
					IPlane plane1 = new DSCGEOMCOMLib.planeClass();
					IVector3d vZ0 = beam1.PhysicalCSMid.YAxis;
					IVector3d vZ1 = mainBeam.PhysicalCSMid.YAxis;
					IVector3d vZ2 = mainBeam.PhysicalCSMid.ZAxis;
					bool bPar1 = vZ0.IsParallelWith(vZ1); bool bPar2 = vZ0.IsParallelWith(vZ2);
					IVector3d vAxis0;
					if (bPar1 || bPar2)
					{
						vAxis0 = beam1.PhysicalCSMid.ZAxis;
					}
					else
					{
						vAxis0 = beam1.PhysicalCSMid.YAxis;
					}
					plane0.CreateFromPointAndNormal(ptExteriorGussetShort1, vAxis0);
					plane1.CreateFromPointAndNormal(ptInteriorGussetShort1, vAxis0);
					IPoint3d ptTemp0 = null;
					IPoint3d ptTemp1 = null;
					bool b0 = plane0.intersectWithLine(line, ref ptTemp0);
					bool b1 = plane1.intersectWithLine(line, ref ptTemp1);
                    beam1.getCutOuterCS(true, mainBeam, ref outerCS, ref innerCS, ref eBE1, ref eBE2, true);

					IPoint3d ptStart0 = beam1.PhysicalCSStart.Origin; IPoint3d ptEnd0 = beam1.PhysicalCSEnd.Origin;
					IVector3d vR;
					if (eBeamEnd.eBE_START == eBE1)
					{
						vR = ptStart0.Subtract(ptEnd0);
					}
					else
					{
						vR = ptEnd0.Subtract(ptStart0);
					}
					IVector3d v0 = ptExteriorGussetShort1.Subtract(ptTemp0);
					IVector3d v1 = ptInteriorGussetShort1.Subtract(ptTemp1);
					bool b0Cod = vR.IsCodirectionalWith(v0); bool b1Cod = vR.IsCodirectionalWith(v1);
					if (b0)
					{
						if (b0Cod)
						{
							dWeldLengthTop[0] = ptTemp0.DistanceTo(ptExteriorGussetShort1);
						}
					}
					if (b1)
					{
						if (b1Cod)
						{
							dWeldLengthBottom[0] = ptTemp1.DistanceTo(ptInteriorGussetShort1);							
						}
					}
					
					IVector3d vZ3 = beam2.PhysicalCSMid.YAxis;
					bPar1 = vZ3.IsParallelWith(vZ1); bPar2 = vZ3.IsParallelWith(vZ2);
					IVector3d vAxis1;
					if (bPar1 || bPar2)
					{
						vAxis1 = beam2.PhysicalCSMid.ZAxis;
					}
					else
					{
						vAxis1 = beam2.PhysicalCSMid.YAxis;
					}
					// For the mid beam, the planes pass through the start point and the far face.
					plane0.CreateFromPointAndNormal(ptStart, vAxis1);
					plane1.CreateFromPointAndNormal( ptExteriorEntity, vAxis1 );
					b0 = plane0.intersectWithLine(line, ref ptTemp0);
					b1 = plane1.intersectWithLine(line, ref ptTemp1);
                    beam2.getCutOuterCS(true, mainBeam, ref outerCS, ref innerCS, ref eBE1, ref eBE2, true);

					IPoint3d ptStart1 = beam2.PhysicalCSStart.Origin; IPoint3d ptEnd1 = beam2.PhysicalCSEnd.Origin;
					if (eBeamEnd.eBE_START == eBE1)
					{
						vR = ptStart1.Subtract(ptEnd1);
					}
					else
					{
						vR = ptEnd1.Subtract(ptStart1);
					}
					v0 = ptStart.Subtract(ptTemp0);
					v1 = ptExteriorEntity.Subtract(ptTemp1);
					b0Cod = vR.IsCodirectionalWith(v0); b1Cod = vR.IsCodirectionalWith(v1);
					if (b0)
					{
						if (b0Cod)
						{
							dWeldLengthTop[1] = ptTemp0.DistanceTo(ptStart);
						}
					}
					if (b1)
					{
						if (b1Cod)
						{
							dWeldLengthBottom[1] = ptTemp1.DistanceTo(ptExteriorEntity);							
						}
					}
					
					// The third beam's normal and cut-end direction are found as for the first
					// beam.
					IVector3d vZ4 = beam3.PhysicalCSMid.YAxis;
					bPar1 = vZ4.IsParallelWith(vZ1); bPar2 = vZ4.IsParallelWith(vZ2);
					IVector3d vAxis2;
					if (bPar1 || bPar2)
					{
						vAxis2 = beam3.PhysicalCSMid.ZAxis;
					}
					else
					{
						vAxis2 = beam3.PhysicalCSMid.YAxis;
					}
                    beam3.getCutOuterCS(true, mainBeam, ref outerCS, ref innerCS, ref eBE1, ref eBE2, true);
					IPoint3d ptStart2 = beam3.PhysicalCSStart.Origin; IPoint3d ptEnd2 = beam3.PhysicalCSEnd.Origin;
					if (eBeamEnd.eBE_START == eBE1)
					{
						vR = ptStart2.Subtract(ptEnd2);
					}
					else
					{
						vR = ptEnd2.Subtract(ptStart2);
					}
					plane0.CreateFromPointAndNormal(ptExteriorGussetShort3, vAxis2);
					plane1.CreateFromPointAndNormal(ptInteriorGussetShort3, vAxis2);
					b0 = plane0.intersectWithLine(line, ref ptTemp0);
					b1 = plane1.intersectWithLine(line, ref ptTemp1);
					v0 = ptExteriorGussetShort3.Subtract(ptTemp0);
					v1 = ptInteriorGussetShort3.Subtract(ptTemp1);
					b0Cod = vR.IsCodirectionalWith(v0); b1Cod = vR.IsCodirectionalWith(v1);
					if (b0)
					{
						if (b0Cod)
						{
							dWeldLengthTop[2] = ptTemp0.DistanceTo(ptExteriorGussetShort3);
						}
					}
					if (b1)
					{
						if (b1Cod)
						{
							dWeldLengthBottom[2] = ptTemp1.DistanceTo(ptInteriorGussetShort3);							
						}
					}
				}
            }
			// The mid-gusset distance is the larger of the mid beam's two lengths; for example,
			// top 40 and bottom 55 give 55.
			dDistFromShortening2MidGusset = Math.Max(dWeldLengthTop[1], dWeldLengthBottom[1]);
			// The exterior gusset points, held by ref, end on the plane through ptAxis with normal
			// vAxis.
			ptExteriorGusset1.orthoProject(planeGusset);
            ptExteriorGusset3.orthoProject(planeGusset);
		}
	}
}
