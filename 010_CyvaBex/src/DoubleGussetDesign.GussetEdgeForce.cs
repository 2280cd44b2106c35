/*
 * Works out the forces and geometric distances for a gusset plate that joins two diagonal beams to
 * one main beam, using the joint's three input beams. A single long method runs the same steps for
 * each diagonal in turn. It finds where the gusset meets the main-beam face, where it reaches
 * across the diagonal's flange, and how long the weld or bolt group runs along the diagonal. From
 * the two column corners it derives the gusset length at the column and each diagonal's
 * eccentricity, and uses them to split each diagonal's axial load into vertical and horizontal
 * edge forces and a moment per load case. Along the way it also stores several class fields:
 * gusset length, width, eccentricities, emin, Lb, Lf and the bolt offset from the centre.
 */
using System;

using AstSTEELAUTOMATIONLib;


namespace CyvaBex
{
    public partial class DoubleGussetDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, AstSTEELAUTOMATIONLib.INodeStressAppAutoConnection, AstSTEELAUTOMATIONLib.INodeStressAppModuleExtension
    {
        /// <summary>
        /// Returns seven arrays, one entry per load case, and also writes the fields
        /// m_dGussetLengthAtColumn, dEccentricity1, dEccentricity2, emin, m_dGussetWidth, Lb, Lf
        /// and dDistanceBoltsFromCenter. The joint's InputObjects must hold the main beam at index
        /// 0 and the two diagonals at 1 and 2. Many vectors and points here are changed in place by
        /// Multiply, Add and the project calls, so later steps depend on the state earlier steps
        /// left behind.
        /// </summary>
        private void computeGussetEdgeForce(JointFillerData fillerData, RectangularBoltPattern BoltPattern1, RectangularBoltPattern BoltPattern2,
			out double[] V1, out double[] V2, out double[] H1, out double[] H2, out double[] V, out double[] H, out double[] M)
		{
            // Each array is sized to the shorter of the two case-name lists, and the force loop
            // uses the same bound. m_dfP1 and m_dfP2 must therefore have at least that many
            // entries. The arrays are assigned before any early return, so a return leaves them
            // all zero while the class fields keep their earlier values.
            V1 = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
			V2 = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
			H1 = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
			H2 = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
			V = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
			H = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
			M = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
			IPoint3d gussetStartPoint1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d gussetStartPoint2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IStraightBeam mainBeam = (IStraightBeam)m_joint.InputObjects[0];
			IStraightBeam diagBeam1 = (IStraightBeam)m_joint.InputObjects[1];
			IStraightBeam diagBeam2 = (IStraightBeam)m_joint.InputObjects[2];
			IPoint3d diagBeam1Origin = diagBeam1.PhysicalCSMid.Origin;
			IPoint3d diagBeam2Origin = diagBeam2.PhysicalCSMid.Origin;
			IVector3d diagBeam1XAxis = diagBeam1.PhysicalCSMid.XAxis;
			IVector3d diagBeam2XAxis = diagBeam2.PhysicalCSMid.XAxis;
			ICS3d mainBeamOwnedCS1 = null, diagBeam1OwnedCS1 = null, mainBeamOuterCS2 = null, diagBeam2OuterCS2 = null;
			eBeamEnd diagBeamEnd1 = new eBeamEnd(), mainBeamEnd1 = new eBeamEnd();
			// getCutOuterCS fills in a coordinate system on the main beam and one on the diagonal
			// at their cut, plus which end of each beam is involved. Only the main-beam system and
			// the diagonal end are read afterwards.
			diagBeam1.getCutOuterCS(true, (IBeam)mainBeam, ref mainBeamOwnedCS1, ref diagBeam1OwnedCS1, ref diagBeamEnd1, ref mainBeamEnd1, true);
			eBeamEnd diagBeamEnd2 = new eBeamEnd(), mainBeamEnd2 = new eBeamEnd();
			diagBeam2.getCutOuterCS(true, (IBeam)mainBeam, ref mainBeamOuterCS2, ref diagBeam2OuterCS2, ref diagBeamEnd2, ref mainBeamEnd2, true);
			// These names refer to the Z axis and origin of the main-beam-side systems, not the
			// diagonals' own axes. That Z axis is the normal used for the end projection planes
			// below.
			IVector3d diagBeam1EndZAxis = mainBeamOwnedCS1.ZAxis, diagBeam2EndZAxis = mainBeamOuterCS2.ZAxis;
			IPoint3d mainBeamOwnedCS1Origin = mainBeamOwnedCS1.Origin, mainBeamOuterCS2Origin = mainBeamOuterCS2.Origin;
			// Each diagonal's X axis runs from its start to its end. When the connected end is the
			// start, the axis is reversed so that it points toward the connected end in both
			// cases.
			if (diagBeamEnd1 == eBeamEnd.kStart)
				diagBeam1XAxis.Multiply(-1);
			if (diagBeamEnd2 == eBeamEnd.kStart)
				diagBeam2XAxis.Multiply(-1);
			bool diagBeam1Rotated;
			Utils.isMainBeamRotated(diagBeam1, mainBeam, out diagBeam1Rotated, true);
			IVector3d flangeNormal1;
			// For a diagonal that isn't rotated against the main beam, its Z axis is taken as the
			// flange normal, otherwise its Y axis. This direction later sets the line that is cast
			// across the diagonal to find its far face.
			if (!diagBeam1Rotated)
				flangeNormal1 = diagBeam1.PhysicalCSMid.ZAxis;
			else
				flangeNormal1 = diagBeam1.PhysicalCSMid.YAxis;
			bool diagBeam2Rotated;
			Utils.isMainBeamRotated(diagBeam2, mainBeam, out diagBeam2Rotated, true);
			IVector3d flangeNormal2;
			if (!diagBeam2Rotated)
				flangeNormal2 = diagBeam2.PhysicalCSMid.ZAxis;
			else
				flangeNormal2 = diagBeam2.PhysicalCSMid.YAxis;

			// The start point is pushed back along the cut Z axis by dDist2Diag1. The same vector
			// is then reversed and normalised, which restores it to a unit normal pointing the
			// original way for later plane construction.
			IPoint3d startPoint1 = mainBeamOwnedCS1.Origin;
            IPlane offsetPlane1 = (IPlane)new DSCGEOMCOMLib.planeClass();
            diagBeam1EndZAxis.Normalize();
            diagBeam1EndZAxis.Multiply(-fillerData.dDist2Diag1);
            startPoint1.Add(diagBeam1EndZAxis);
            diagBeam1EndZAxis.Multiply(-1);
            diagBeam1EndZAxis.Normalize();
			// This first plane passes through the main beam's mid origin and is normal to the
			// diagonal. It is used only to bring the four profile reference points into a common
			// cross-section before the plane is redefined.
			offsetPlane1.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, diagBeam1XAxis);
			IPoint3d startPoint2 = mainBeamOuterCS2.Origin;
			IPlane offsetPlane2 = (IPlane)new DSCGEOMCOMLib.planeClass();
			diagBeam2EndZAxis.Normalize();
            diagBeam2EndZAxis.Multiply(-fillerData.dDist2Diag2);
            startPoint2.Add(diagBeam2EndZAxis);
            diagBeam2EndZAxis.Multiply(-1);
            diagBeam2EndZAxis.Normalize();
            offsetPlane2.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, diagBeam2XAxis);

			IPoint3d diagBeamFrontFace = null, diagBeamUpperFace = null, diagBeamBackFace = null, diagBeamLowerFace = null;
			IVector3d diagBeamRefAxisDirection = null;

			diagBeam1.getRefAxisWCS(eProfRefAxis.kAxisFront, ref diagBeamFrontFace, ref diagBeamRefAxisDirection);
			diagBeam1.getRefAxisWCS(eProfRefAxis.kAxisTop, ref diagBeamUpperFace, ref diagBeamRefAxisDirection);
			diagBeam1.getRefAxisWCS(eProfRefAxis.kAxisBack, ref diagBeamBackFace, ref diagBeamRefAxisDirection);
			diagBeam1.getRefAxisWCS(eProfRefAxis.kAxisBottom, ref diagBeamLowerFace, ref diagBeamRefAxisDirection);
			diagBeamFrontFace.orthoProject(offsetPlane1);
			diagBeamUpperFace.orthoProject(offsetPlane1);
			diagBeamBackFace.orthoProject(offsetPlane1);
			diagBeamLowerFace.orthoProject(offsetPlane1);

            // The plane is now redefined through the shifted start point with the cut normal. Each
            // face point is then projected along the diagonal axis onto it.
            offsetPlane1.CreateFromPointAndNormal(startPoint1, diagBeam1EndZAxis);

			IPoint3d startDistPoint1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d startDistPoint2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d startDistPoint3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d startDistPoint4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			startDistPoint1.setFrom(diagBeamFrontFace);
			startDistPoint1.Project(offsetPlane1, diagBeam1XAxis);
			startDistPoint2.setFrom(diagBeamUpperFace);
			startDistPoint2.Project(offsetPlane1, diagBeam1XAxis);
			startDistPoint3.setFrom(diagBeamBackFace);
			startDistPoint3.Project(offsetPlane1, diagBeam1XAxis);
			startDistPoint4.setFrom(diagBeamLowerFace);
			startDistPoint4.Project(offsetPlane1, diagBeam1XAxis);

			// Of the four face reference points, the one with the longest projection distance
			// along the diagonal becomes the start point. That is the face corner reaching
			// furthest from the offset plane. startPoint1 ends up referring to one of the shared
			// startDistPoint objects instead of a copy of it.
			double startDistance = Double.MinValue;
			double testDistance = diagBeamFrontFace.DistanceTo(startDistPoint1);
			if (startDistance < testDistance)
			{
				startDistance = testDistance;
				startPoint1 = startDistPoint1;
			}
			testDistance = diagBeamUpperFace.DistanceTo(startDistPoint2);
			if (startDistance < testDistance)
			{
				startDistance = testDistance;
				startPoint1 = startDistPoint2;
			}
			testDistance = diagBeamBackFace.DistanceTo(startDistPoint3);
			if (startDistance < testDistance)
			{
				startDistance = testDistance;
				startPoint1 = startDistPoint3;
			}
			testDistance = diagBeamLowerFace.DistanceTo(startDistPoint4);
			if (startDistance < testDistance)
			{
				startDistance = testDistance;
				startPoint1 = startDistPoint4;
			}

			IPoint3d initialPoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d intersectPoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d initialPoint2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			initialPoint2.setFrom(startPoint1);
			IPlane weldPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
			weldPlane.CreateFromPointAndNormal(startPoint1, diagBeam1XAxis);
            ILine3d refLinePoint = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
			// A line through the start point along the flange normal is cut against the diagonal's
			// body. Of the first and last hits, the one further from the start point is kept as
			// the far edge of the diagonal at the gusset.
			refLinePoint.CreateFromVectorAndPoint(startPoint1, flangeNormal1);
			IPoint3dArray intersectionPoints1;
			try
			{
				intersectionPoints1 = diagBeam1.getAstModeler(eBodyContext.kVirElements).intersectWithLine(refLinePoint);
				if (intersectionPoints1.Count > 0)
				{
					double startDist = intersectionPoints1[0].DistanceTo(startPoint1);
					double endDist = intersectionPoints1[intersectionPoints1.Count - 1].DistanceTo(startPoint1);
					if (startDist > endDist)
						intersectPoint.setFrom(intersectionPoints1[0]);
					else
						intersectPoint.setFrom(intersectionPoints1[intersectionPoints1.Count - 1]);
				}
				else
					return;
			}
			catch (Exception)
			{
                // Used when the body intersection throws. The profile's outer polygon is placed at
                // the connected end, flattened onto a cross-section plane through the start point,
                // and cut with the same line.
                IProfType projectionProfType = diagBeam1.getProfType();
				IAugPolygon3d diagBeamPoly1 = projectionProfType.getOuterAugPolygon(true, 0.0001, false, false);
				diagBeamPoly1.TransformBy(diagBeam1.getMatSysAsXY2Sys());
				if (diagBeamEnd1 == eBeamEnd.kStart)
					diagBeamPoly1.TransformBy(diagBeam1.PhysicalCSStart.Matrix3d);
				else
					diagBeamPoly1.TransformBy(diagBeam1.PhysicalCSEnd.Matrix3d);

				IPlane testPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
				testPlane.CreateFromPointAndNormal(startPoint1, diagBeam1.PhysicalCSMid.XAxis);
				diagBeamPoly1.orthoProject(testPlane);
				IPoint3dArray intersectionPoints1b = diagBeamPoly1.IntersectWithCurve((ICurve3d)refLinePoint);
				if (intersectionPoints1b.Count > 0)
				{
					double startDist = intersectionPoints1b[0].DistanceTo(startPoint1);
					double endDist = intersectionPoints1b[intersectionPoints1b.Count - 1].DistanceTo(startPoint1);
					if (startDist > endDist)
						intersectPoint.setFrom(intersectionPoints1b[0]);
					else
						intersectPoint.setFrom(intersectionPoints1b[intersectionPoints1b.Count - 1]);
				}
				else
					return;

				// Only the direction to the polygon hit is kept. The far point is rebuilt at the
				// profile width or length from the start point, with the choice made by whether
				// the diagonal's Y axis is parallel to either of the main beam's Y or Z axes.
				IVector3d correctionVector = intersectPoint.Subtract(startPoint1);
				IVector3d diagBeamYAxis = diagBeam1.PhysicalCSMid.YAxis;
				IVector3d mainYAxis = mainBeam.PhysicalCSMid.YAxis, mainZAxis = mainBeam.PhysicalCSMid.ZAxis;
				bool diagBeamYIsParallelWithMainBeamY = diagBeamYAxis.IsParallelWith(mainYAxis);
				bool diagBeamYIsParallelWithMainBeamZ = diagBeamYAxis.IsParallelWith(mainZAxis);

                IProfType diagBeamProfType1 = diagBeam1.getProfType();
                double length;
                if (diagBeamYIsParallelWithMainBeamY || diagBeamYIsParallelWithMainBeamZ)
                    length = diagBeamProfType1.getGeometricalData(eProfCommonData.kWidth);
                else
                    length = diagBeamProfType1.getGeometricalData(eProfCommonData.kLength);

				intersectPoint.setFrom(startPoint1);
				correctionVector.Normalize();
				correctionVector.Multiply(length);
				intersectPoint.Add(correctionVector);
			}
			// Shape 0 starts the gusset edge at the near face corner; any other shape starts it at
			// the far edge. gussetStartPoint1 is only given a value in the second case and is read
			// again at the very end.
			if (fillerData.nShape == 0)
				initialPoint.setFrom(startPoint1);
			else
			{
				initialPoint.setFrom(intersectPoint);
				gussetStartPoint1.setFrom(intersectPoint);
			}
			diagBeam1Origin.orthoProject(weldPlane);

			IPlane endProjPlane1 = (IPlane)new DSCGEOMCOMLib.planeClass();
			endProjPlane1.CreateFromPointAndNormal(mainBeamOwnedCS1Origin, diagBeam1EndZAxis);
			IVector3d dirVector1 = intersectPoint.Subtract(startPoint1);
			IVector3d dirVector1b = startPoint1.Subtract(intersectPoint);
			// When the bolt pattern has both rows and columns, the run along the diagonal is the
			// sum of its intermediate row distances; otherwise the weld length is used. For
			// example, rows of 75 and 75 give 150.
			double diagGussetWeldLength1 = 0;
			if (BoltPattern1.nv != 0 && BoltPattern1.nh != 0)
			{
				for (int i = 0; i < BoltPattern1.IntermedDistRows.Length; i++)
					diagGussetWeldLength1 += BoltPattern1.IntermedDistRows[i];
			}
			else

				diagGussetWeldLength1 = fillerData.dWeldLength1;

			diagBeam1XAxis.Normalize();
			diagBeam1XAxis.Multiply(diagGussetWeldLength1);
			// initialPoint2 becomes the column-side corner of the gusset along diagonal 1. It
			// starts at the start point, is carried the weld or bolt run along the diagonal, is
			// optionally pulled by dProjection1 away from the far edge, and is then dropped onto
			// the main-beam face plane.
			initialPoint2.Add(diagBeam1XAxis);
			if (System.Math.Abs(fillerData.dProjection1) > 1e-06)
			{
				dirVector1b.Normalize();
				dirVector1b.Multiply(fillerData.dProjection1);
				initialPoint2.Add(dirVector1b);
			}
			// For chamfer 3 the corner slides onto the face along the diagonal's mid axis instead
			// of being dropped square to the face.
			if (fillerData.nChamfer != 3)
				initialPoint2.orthoProject(endProjPlane1);
			else

				initialPoint2.Project(endProjPlane1, diagBeam1.PhysicalCSMid.XAxis);

			// Diagonal 2 repeats the diagonal-1 steps with its own plane, axis and filler values.
			// The face points and the startDistPoint objects are reused and overwritten here, so
			// the diagonal-1 search must stay before this block.
			diagBeam2.getRefAxisWCS(eProfRefAxis.kAxisFront, ref diagBeamFrontFace, ref diagBeamRefAxisDirection);
			diagBeam2.getRefAxisWCS(eProfRefAxis.kAxisTop, ref diagBeamUpperFace, ref diagBeamRefAxisDirection);
			diagBeam2.getRefAxisWCS(eProfRefAxis.kAxisBack, ref diagBeamBackFace, ref diagBeamRefAxisDirection);
			diagBeam2.getRefAxisWCS(eProfRefAxis.kAxisBottom, ref diagBeamLowerFace, ref diagBeamRefAxisDirection);
			diagBeamFrontFace.orthoProject(offsetPlane2);
			diagBeamUpperFace.orthoProject(offsetPlane2);
			diagBeamBackFace.orthoProject(offsetPlane2);
			diagBeamLowerFace.orthoProject(offsetPlane2);

            offsetPlane2.CreateFromPointAndNormal(startPoint2, diagBeam2EndZAxis);

			startDistPoint1.setFrom(diagBeamFrontFace);
			startDistPoint1.Project(offsetPlane2, diagBeam2XAxis);
			startDistPoint2.setFrom(diagBeamUpperFace);
			startDistPoint2.Project(offsetPlane2, diagBeam2XAxis);
			startDistPoint3.setFrom(diagBeamBackFace);
			startDistPoint3.Project(offsetPlane2, diagBeam2XAxis);
			startDistPoint4.setFrom(diagBeamLowerFace);
			startDistPoint4.Project(offsetPlane2, diagBeam2XAxis);

			startDistance = Double.MinValue;
			testDistance = diagBeamFrontFace.DistanceTo(startDistPoint1);
			if (startDistance < testDistance)
			{
				startDistance = testDistance;
				startPoint2 = startDistPoint1;
			}
			testDistance = diagBeamUpperFace.DistanceTo(startDistPoint2);
			if (startDistance < testDistance)
			{
				startDistance = testDistance;
				startPoint2 = startDistPoint2;
			}
			testDistance = diagBeamBackFace.DistanceTo(startDistPoint3);
			if (startDistance < testDistance)
			{
				startDistance = testDistance;
				startPoint2 = startDistPoint3;
			}
			testDistance = diagBeamLowerFace.DistanceTo(startDistPoint4);
			if (startDistance < testDistance)
			{
				startDistance = testDistance;
				startPoint2 = startDistPoint4;
			}

			IPoint3d initialPoint11 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d intersectPoint1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d initialPoint21 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			initialPoint21.setFrom(startPoint2);
			IPlane weldPlane1 = (IPlane)new DSCGEOMCOMLib.planeClass();
			// The reference line uses diagonal 2's flange normal, and its far hit becomes
			// intersectPoint1. The logic matches the diagonal-1 search, including the early return
			// and the polygon fallback on exception.
			weldPlane1.CreateFromPointAndNormal(startPoint2, diagBeam2XAxis);
			ILine3d refLinePoint11 = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
			refLinePoint11.CreateFromVectorAndPoint(startPoint2, flangeNormal2);
			IPoint3dArray intersectionPoints2a;
			try
			{
				intersectionPoints2a = diagBeam2.getAstModeler(eBodyContext.kVirElements).intersectWithLine(refLinePoint11);
				if (intersectionPoints2a.Count > 0)
				{
					double startDist = intersectionPoints2a[0].DistanceTo(startPoint2);
					double endDist = intersectionPoints2a[intersectionPoints2a.Count - 1].DistanceTo(startPoint2);
					if (startDist > endDist)
						intersectPoint1.setFrom(intersectionPoints2a[0]);
					else
						intersectPoint1.setFrom(intersectionPoints2a[intersectionPoints2a.Count - 1]);
				}
				else
					return;
			}
			catch (Exception)
			{
                IProfType projectionProfType1 = diagBeam2.getProfType();
				IAugPolygon3d diagBeamPoly2 = projectionProfType1.getOuterAugPolygon(true, 0.0001, false, false);
				diagBeamPoly2.TransformBy(diagBeam2.getMatSysAsXY2Sys());
				if (diagBeamEnd2 == eBeamEnd.kStart)
					diagBeamPoly2.TransformBy(diagBeam2.PhysicalCSStart.Matrix3d);
				else
					diagBeamPoly2.TransformBy(diagBeam2.PhysicalCSEnd.Matrix3d);

				IPlane testPlane11 = (IPlane)new DSCGEOMCOMLib.planeClass();
				testPlane11.CreateFromPointAndNormal(startPoint2, diagBeam2.PhysicalCSMid.XAxis);
				diagBeamPoly2.orthoProject(testPlane11);
				IPoint3dArray intersectionPoints2b = diagBeamPoly2.IntersectWithCurve((ICurve3d)refLinePoint11);
				if (intersectionPoints2b.Count > 0)
				{
					double startDist = intersectionPoints2b[0].DistanceTo(startPoint2);
					double endDist = intersectionPoints2b[intersectionPoints2b.Count - 1].DistanceTo(startPoint2);
					if (startDist > endDist)
						intersectPoint1.setFrom(intersectionPoints2b[0]);
					else
						intersectPoint1.setFrom(intersectionPoints2b[intersectionPoints2b.Count - 1]);
				}
				else
					return;
				// The same rebuild as for diagonal 1. The distance is called width here, but it is
				// the profile width or length chosen by the same parallel test.
				IVector3d correctionVector1 = intersectPoint1.Subtract(startPoint2);
				IVector3d diagBeamYAxis1 = diagBeam2.PhysicalCSMid.YAxis;
				IVector3d mainBeamYAxis1 = mainBeam.PhysicalCSMid.YAxis, mainBeamZAxis1 = mainBeam.PhysicalCSMid.ZAxis;
				bool diagBeamYIsParallelWithMainBeamY = diagBeamYAxis1.IsParallelWith(mainBeamYAxis1);
				bool diagBeamYIsParallelWithMainBeamZ = diagBeamYAxis1.IsParallelWith(mainBeamZAxis1);

                IProfType diagBeamProfType1 = diagBeam2.getProfType();
                double width;
                if (diagBeamYIsParallelWithMainBeamY || diagBeamYIsParallelWithMainBeamZ)
                    width = diagBeamProfType1.getGeometricalData(eProfCommonData.kWidth);
                else
                    width = diagBeamProfType1.getGeometricalData(eProfCommonData.kLength);

				intersectPoint1.setFrom(startPoint2);
				correctionVector1.Normalize();
				correctionVector1.Multiply(width);
				intersectPoint1.Add(correctionVector1);
			}
			if (fillerData.nShape == 0)
				initialPoint11.setFrom(startPoint2);
			else
			{
				initialPoint11.setFrom(intersectPoint1);
				gussetStartPoint2.setFrom(intersectPoint1);
			}
			diagBeam2Origin.orthoProject(weldPlane1);

			IPlane projStartPlane1 = (IPlane)new DSCGEOMCOMLib.planeClass();
			IPlane endProjPlane2 = (IPlane)new DSCGEOMCOMLib.planeClass();
			// projStartPlane1 plays the role for diagonal 2 that endProjPlane1 plays for diagonal
			// 1: it is the main-beam face plane that the corner and the bolt distances are
			// measured against.
			projStartPlane1.CreateFromPointAndNormal(mainBeamOuterCS2Origin, diagBeam2EndZAxis);
			IVector3d dirVector2 = intersectPoint1.Subtract(startPoint2);
			IVector3d dirVector2b = startPoint2.Subtract(intersectPoint1);
			double diagGussetWeldLength2 = 0;
			// This is the same rule as for diagonal 1, applied to BoltPattern2 and dWeldLength2.
			if (BoltPattern2.nv != 0 && BoltPattern2.nh != 0)
			{
				for (int i = 0; i < BoltPattern2.IntermedDistRows.Length; i++)
					diagGussetWeldLength2 += BoltPattern2.IntermedDistRows[i];
			}
			else
				diagGussetWeldLength2 = fillerData.dWeldLength2;

			diagBeam2XAxis.Normalize();
			diagBeam2XAxis.Multiply(diagGussetWeldLength2);
			initialPoint21.Add(diagBeam2XAxis);
            // On this side the projection is skipped for chamfer 3. dirVector2b points back
            // toward the start point, so the offset does too.
            if (fillerData.nChamfer != 3 && System.Math.Abs(fillerData.dProjection4) > 1e-06)
            {
                dirVector2b.Normalize();
                dirVector2b.Multiply(fillerData.dProjection4);
                initialPoint21.Add(dirVector2b);
            }
            // The plane normal is dirVector2, which stays unscaled.
            endProjPlane2.CreateFromPointAndNormal(initialPoint21, dirVector2);
            initialPoint21.orthoProject(endProjPlane2);

			if (fillerData.nChamfer != 3)
				initialPoint21.orthoProject(projStartPlane1);
			else
				initialPoint21.Project(projStartPlane1, diagBeam2.PhysicalCSMid.XAxis);

			// Projections 5 and 6 stretch the column edge outward at each end along the line
			// joining the two corners. The second one is made to push the opposite way, whatever
			// the sign of the first.
			IVector3d projectionVector = initialPoint2.Subtract(initialPoint21);
			// A trace of the sign rule. If dProjection5 is -10, the vector was scaled by -10, so
			// it already points from initialPoint2 toward initialPoint21 and the factor 1 keeps it
			// that way. If dProjection5 is +10 or is skipped, the vector points the other way and
			// is reversed. Either way a positive dProjection6 moves initialPoint21 away from
			// initialPoint2.
			if (System.Math.Abs(fillerData.dProjection5) > 1e-06)
			{
				projectionVector.Normalize();
				projectionVector.Multiply(fillerData.dProjection5);
				initialPoint2.Add(projectionVector);
			}
			if (System.Math.Abs(fillerData.dProjection6) > 1e-06)
			{
				projectionVector.Multiply(fillerData.dProjection5 < -1e-06 ? 1 : -1);
				projectionVector.Normalize();
				projectionVector.Multiply(fillerData.dProjection6);
				initialPoint21.Add(projectionVector);
			}
			IPoint3d tmpCtrl;
			// The midpoint of the two column corners is the reference point for both
			// eccentricities.
			Utils.getMiddlePoint(initialPoint2, initialPoint21, out tmpCtrl);
			IPoint3d connectionPoint21 = diagBeam1.PhysicalCSMid.Origin;
			IPoint3d connectionPoint22 = diagBeam2.PhysicalCSMid.Origin;
			// The diagonal axes are carried along their own X axes onto the face planes. This
			// gives the points where each diagonal's centreline meets the main beam.
			connectionPoint21.Project(endProjPlane1, diagBeam1.PhysicalCSMid.XAxis);
			connectionPoint22.Project(projStartPlane1, diagBeam2.PhysicalCSMid.XAxis);
			IPlane projTestPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
			// Projecting onto a plane normal to the main Y axis and then onto one normal to the
			// main Z axis, both through initialPoint2, leaves each point on the line through
			// initialPoint2 parallel to the main beam axis. The distances that follow are
			// therefore measured along the main beam only.
			projTestPlane.CreateFromPointAndNormal(initialPoint2, mainBeam.PhysicalCSMid.YAxis);
			initialPoint21.orthoProject(projTestPlane);
			connectionPoint21.orthoProject(projTestPlane);
			connectionPoint22.orthoProject(projTestPlane);
			tmpCtrl.orthoProject(projTestPlane);
			projTestPlane.CreateFromPointAndNormal(initialPoint2, mainBeam.PhysicalCSMid.ZAxis);
			initialPoint21.orthoProject(projTestPlane);
			connectionPoint21.orthoProject(projTestPlane);
			connectionPoint22.orthoProject(projTestPlane);
			tmpCtrl.orthoProject(projTestPlane);
            m_dGussetLengthAtColumn = initialPoint2.DistanceTo(initialPoint21);
			dEccentricity1 = tmpCtrl.DistanceTo(connectionPoint21);
			dEccentricity2 = tmpCtrl.DistanceTo(connectionPoint22);
			// The angle between each diagonal and the main beam axis is folded into the range 0 to
			// pi/2, so 120 degrees becomes 60. This keeps both cosine and sine non-negative.
			double diagonal1Angle = mainBeam.PhysicalCSMid.XAxis.GetAngle(diagBeam1.PhysicalCSMid.XAxis);
			double diagonal2Angle = mainBeam.PhysicalCSMid.XAxis.GetAngle(diagBeam2.PhysicalCSMid.XAxis);
			if (diagonal1Angle > System.Math.PI/2)
				diagonal1Angle = System.Math.PI - diagonal1Angle;
			if (diagonal2Angle > System.Math.PI/2)
				diagonal2Angle = System.Math.PI - diagonal2Angle;

            for (int i = 0; i < System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
			{
				// Each diagonal load splits into an along-the-column part, P cos, and a across
				// part, P sin. For example, P1 = 100 at 60 degrees gives V1 = 50 and H1 of about
				// 86.6. The V parts add, the H parts oppose each other as an absolute difference,
				// and the moment adds each eccentricity times its V, divided by 1000. With e1 =
				// 200, V1 = 50 and V2 = 0, M is 10.
				V1[i] = m_dfP1[i]*System.Math.Cos(diagonal1Angle);
				V2[i] = m_dfP2[i]*System.Math.Cos(diagonal2Angle);
				H1[i] = m_dfP1[i]*System.Math.Sin(diagonal1Angle);
				H2[i] = m_dfP2[i]*System.Math.Sin(diagonal2Angle);
				V[i] = V1[i] + V2[i];
				H[i] = System.Math.Abs(H1[i] - H2[i]);
				M[i] = (dEccentricity1*V1[i] + dEccentricity2*V2[i])/1000;
			}
			IPoint3d diagBeamStartPoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d diagBeamEndPoint = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d circlePoint1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d circlePoint2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IVector3d diagBeam1YAxis = diagBeam1.PhysicalCSMid.YAxis;
			IVector3d mainBeamYAxis = mainBeam.PhysicalCSMid.YAxis, mainBeamZAxis = mainBeam.PhysicalCSMid.ZAxis;
			bool parallelY1 = diagBeam1YAxis.IsParallelWith(mainBeamYAxis), parallelZ1 = diagBeam1YAxis.IsParallelWith(mainBeamZAxis);

            // This cross-section direction is the one in which bolt columns are laid out.
            // testBoltDistance1 records whether it points the same way as the start-to-far-edge
            // direction, and that decides whether the far column is reached now or later.
            IVector3d diagBeam1XStart;
			if (parallelY1 || parallelZ1)
				diagBeam1XStart = diagBeam1.PhysicalCSStart.ZAxis;
			else
				diagBeam1XStart = diagBeam1.PhysicalCSStart.YAxis;
			bool testBoltDistance1 = diagBeam1XStart.IsCodirectionalWith(dirVector1);
			double dimDiagBeam1 = 0;
			IPoint3d diagBeamCCDistances = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IVector3d getWollPointVector = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
			// The profile centre reference point is brought onto the plane normal to the diagonal
			// through its origin, which was projected onto the weld plane above. diagBeam1XAxis is
			// still scaled here, but only its direction matters for a plane normal.
			diagBeam1.getRefAxisWCS(eProfRefAxis.kAxisCC, ref diagBeamCCDistances, ref getWollPointVector);
			IPlane hssCenterPlane21 = (IPlane)new DSCGEOMCOMLib.planeClass();
			hssCenterPlane21.CreateFromPointAndNormal(diagBeam1Origin, diagBeam1XAxis);
			diagBeamCCDistances.Project(hssCenterPlane21, diagBeam1XAxis);
			diagBeamStartPoint.setFrom(diagBeamCCDistances);
			if (BoltPattern1.nh != 0 && BoltPattern1.nv != 0)
			{
				// Each vector is normalised before it is multiplied, because earlier steps left it
				// scaled. Without this, offsets would be compounded.
				diagBeam1XAxis.Normalize();
				if (fillerData.dDistBoltDiag1 != 0)
				{
					diagBeam1XAxis.Multiply(fillerData.dDistBoltDiag1);
					diagBeamCCDistances.Add(diagBeam1XAxis);
				}
				diagBeam1XStart.Normalize();

                if (fillerData.dEdgeDist1 != 0)
                {
                    diagBeam1XStart.Multiply(fillerData.dEdgeDist1);
                    diagBeamCCDistances.Add(diagBeam1XStart);
                }
				diagBeamStartPoint.setFrom(diagBeamCCDistances);
				circlePoint1.setFrom(diagBeamCCDistances);

				// When the column direction opposes the far edge, the point is moved to the last
				// column, (columns - 1) times the spacing. With 3 columns at 80, that is 160.
				// diagBeamStartPoint and circlePoint1 were already taken before this step, so they
				// stay at the first column.
				if (!testBoltDistance1)
				{
					diagBeam1XStart.Normalize();

                    if (fillerData.dIntermedDistCols1 != 0)
                    {
                        diagBeam1XStart.Multiply((fillerData.nGDNoColumnsDiag1 - 1) * fillerData.dIntermedDistCols1);
                        diagBeamCCDistances.Add(diagBeam1XStart);
                    }
				}
			}
            IPoint3d diagBeam1Helper = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			diagBeam1Helper.setFrom(diagBeamCCDistances);
			diagBeam1Helper.orthoProject(endProjPlane1);
			// This is the square distance from the chosen bolt point to the main-beam face. emin
			// takes the smaller of the two diagonals' values.
			dimDiagBeam1 = diagBeamCCDistances.DistanceTo(diagBeam1Helper);
			double dimDiagBeam2 = 0;
			IVector3d refPlaneNormal;
			if (parallelY1 || parallelZ1)
				refPlaneNormal = diagBeam1.PhysicalCSMid.YAxis;
			else
				refPlaneNormal = diagBeam1.PhysicalCSMid.ZAxis;
			IVector3d diagBeam2YAxis = diagBeam2.PhysicalCSMid.YAxis;
			bool parallelY2 = diagBeam2YAxis.IsParallelWith(mainBeamYAxis), parallelZ2 = diagBeam2YAxis.IsParallelWith(mainBeamZAxis);

			IVector3d diagBeam2XStart;
            if (parallelY2 || parallelZ2)
				diagBeam2XStart = diagBeam2.PhysicalCSStart.ZAxis;
			else
				diagBeam2XStart = diagBeam2.PhysicalCSStart.YAxis;
			bool testBoltDistance2 = diagBeam2XStart.IsCodirectionalWith(dirVector2);
			IPoint3d hssCenterPoint1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			diagBeam2.getRefAxisWCS(eProfRefAxis.kAxisCC, ref hssCenterPoint1, ref getWollPointVector);
			hssCenterPlane21.CreateFromPointAndNormal(diagBeam2Origin, diagBeam2XAxis);
			hssCenterPoint1.Project(hssCenterPlane21, diagBeam2XAxis);
            IPlane refPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
            // Diagonal 2's centre point is also flattened onto a plane through diagonal 1's bolt
            // point, with a normal chosen by diagonal 1's parallel test. This puts both bolt
            // points in one plane before their distances are compared.
            refPlane.CreateFromPointAndNormal(diagBeamCCDistances, refPlaneNormal);
            hssCenterPoint1.orthoProject(refPlane);
			diagBeamEndPoint.setFrom(hssCenterPoint1);
			if (BoltPattern2.nv != 0 && BoltPattern2.nh != 0)
			{
				diagBeam2XAxis.Normalize();
                if (fillerData.dDistBoltDiag2 != 0)
                {
                    diagBeam2XAxis.Multiply(fillerData.dDistBoltDiag2);
                    hssCenterPoint1.Add(diagBeam2XAxis);
                }
				diagBeam2XStart.Normalize();

                if (fillerData.dEdgeDist2 != 0)
                {
                    diagBeam2XStart.Multiply(fillerData.dEdgeDist2);
                    hssCenterPoint1.Add(diagBeam2XStart);
                }
				diagBeamEndPoint.setFrom(hssCenterPoint1);
				circlePoint2.setFrom(hssCenterPoint1);
				if (!testBoltDistance2)
				{
					diagBeam2XStart.Normalize();
                    if (fillerData.dIntermedDistCols2 != 0)
                    {
                        diagBeam2XStart.Multiply((fillerData.nGDNoColumnsDiag2 - 1) * fillerData.dIntermedDistCols2);
                        hssCenterPoint1.Add(diagBeam2XStart);
                    }
				}
			}
			IPoint3d diagBeam2Helper = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			diagBeam2Helper.setFrom(hssCenterPoint1);
			diagBeam2Helper.orthoProject(projStartPlane1);
			dimDiagBeam2 = hssCenterPoint1.DistanceTo(diagBeam2Helper);
			emin = System.Math.Min(dimDiagBeam1, dimDiagBeam2);
			diagBeam1XAxis.Normalize();
			diagBeam1XAxis.Multiply(diagGussetWeldLength1);
            // initialPoint and initialPoint11 are the shape-dependent start points carried along
            // the weld or bolt run. The gusset width is the larger of their two distances to the
            // face planes, and egl from the main-beam profile is added for connection types 2 and
            // 3.
            initialPoint.Add(diagBeam1XAxis);
			diagBeam2XAxis.Normalize();
			diagBeam2XAxis.Multiply(diagGussetWeldLength2);
			initialPoint11.Add(diagBeam2XAxis);
			IPoint3d startPointTemp = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d endPointTemp = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			startPointTemp.setFrom(initialPoint);
			endPointTemp.setFrom(initialPoint11);
			startPointTemp.orthoProject(endProjPlane1);
			endPointTemp.orthoProject(projStartPlane1);
			m_dGussetWidth = System.Math.Max(initialPoint.DistanceTo(startPointTemp), initialPoint11.DistanceTo(endPointTemp));
			double egl;
			IVector3d gsVector = mainBeam.PhysicalCSMid.YAxis;
			IVector3d diagBeam12YAxis = diagBeam1.PhysicalCSMid.YAxis, diagBeam12ZAxis = diagBeam1.PhysicalCSMid.ZAxis;
			bool parallelY = gsVector.IsParallelWith(diagBeam12YAxis), perpendicularY = gsVector.IsParallelWith(diagBeam12ZAxis);
            if (parallelY || perpendicularY)
				egl = mainBeam.getProfType().getGeometricalData(eProfCommonData.kLength);
			else
				egl = mainBeam.getProfType().getGeometricalData(eProfCommonData.kWidth);
			if (fillerData.nBGConnectionType == 2 || fillerData.nBGConnectionType == 3)
				m_dGussetWidth += egl;
			// The Lb end points move to the middle of the bolt lines, (lines - 1) times the
			// spacing over 2; for 4 lines at 70, that is 105. They also move to the far column
			// when it wasn't reached earlier. For welds with a nonzero location flag, they move
			// half the weld length instead.
			if (BoltPattern1.nh != 0 && BoltPattern1.nv != 0)
			{
				if (testBoltDistance1)
				{
					diagBeam1XStart.Normalize();
                    if (fillerData.dIntermedDistCols1 != 0)
                    {
                        diagBeam1XStart.Multiply((fillerData.nGDNoColumnsDiag1 - 1) * fillerData.dIntermedDistCols1);
                        diagBeamStartPoint.Add(diagBeam1XStart);
                    }
				}
				diagBeam1XAxis.Normalize();
                if (fillerData.dIntermedDistLines1 != 0)
                {
                    diagBeam1XAxis.Multiply((fillerData.nGDNoLinesDiag1 - 1) * fillerData.dIntermedDistLines1 / 2);
                    diagBeamStartPoint.Add(diagBeam1XAxis);
                }
			}
			else if (fillerData.nDiagGussetWeldLocation1 != 0)
			{
				diagBeam1XAxis.Normalize();
				diagBeam1XAxis.Multiply(fillerData.dWeldLength1/2);
				diagBeamStartPoint.Add(diagBeam1XAxis);
			}
			if (BoltPattern2.nv != 0 && BoltPattern2.nh != 0)
			{
				if (testBoltDistance2)
				{
					diagBeam2XStart.Normalize();

                    if (fillerData.dIntermedDistCols2 != 0)
                    {
                        diagBeam2XStart.Multiply((fillerData.nGDNoColumnsDiag2 - 1) * fillerData.dIntermedDistCols2);
                        diagBeamEndPoint.Add(diagBeam2XStart);
                    }
				}
				diagBeam2XAxis.Normalize();

                if (fillerData.dIntermedDistLines2 != 0)
                {
                    diagBeam2XAxis.Multiply((fillerData.nGDNoLinesDiag2 - 1) * fillerData.dIntermedDistLines2 / 2);
                    diagBeamEndPoint.Add(diagBeam2XAxis);
                }
			}
			else if (fillerData.nDiagGussetWeldLocation2 != 0)
			{
				diagBeam2XAxis.Normalize();
				diagBeam2XAxis.Multiply(fillerData.dWeldLength2/2);
				diagBeamEndPoint.Add(diagBeam2XAxis);
			}
			Lb = diagBeamStartPoint.DistanceTo(diagBeamEndPoint);
			// The Lf end points are moved to the last bolt line, or to the full weld length, so Lf
			// spans the outer ends of the two fastener groups instead of their centres.
			if (BoltPattern1.nh != 0 && BoltPattern1.nv != 0)
			{
				if (testBoltDistance1)
				{
					diagBeam1XStart.Normalize();
                    if (fillerData.dIntermedDistCols1 != 0)
                    {
                        diagBeam1XStart.Multiply((fillerData.nGDNoColumnsDiag1 - 1) * fillerData.dIntermedDistCols1);
                        circlePoint1.Add(diagBeam1XStart);
                    }
				}

				diagBeam1XAxis.Normalize();
                if (fillerData.dIntermedDistLines1 != 0)
                {
                    diagBeam1XAxis.Multiply((fillerData.nGDNoLinesDiag1 - 1) * fillerData.dIntermedDistLines1);
                    circlePoint1.Add(diagBeam1XAxis);
                }
			}
			else if (fillerData.nDiagGussetWeldLocation1 != 0)
			{
				diagBeam1XAxis.Normalize();
				diagBeam1XAxis.Multiply(fillerData.dWeldLength1);
				circlePoint1.Add(diagBeam1XAxis);
			}
			if (BoltPattern2.nv != 0 && BoltPattern2.nh != 0)
			{
				if (testBoltDistance2)
				{
					diagBeam2XStart.Normalize();

                    if (fillerData.dIntermedDistCols2 != 0)
                    {
                        diagBeam2XStart.Multiply((fillerData.nGDNoColumnsDiag2 - 1) * fillerData.dIntermedDistCols2);
                        circlePoint2.Add(diagBeam2XStart);
                    }
				}
				diagBeam2XAxis.Normalize();

                if (fillerData.dIntermedDistLines2 != 0)
                {
                    diagBeam2XAxis.Multiply((fillerData.nGDNoLinesDiag2 - 1) * fillerData.dIntermedDistLines2);
                    circlePoint2.Add(diagBeam2XAxis);
                }
			}
			else if (fillerData.nDiagGussetWeldLocation2 != 0)
			{
				diagBeam2XAxis.Normalize();
				diagBeam2XAxis.Multiply(fillerData.dWeldLength2);
				circlePoint2.Add(diagBeam2XAxis);
			}
			Lf = circlePoint1.DistanceTo(circlePoint2);
			IVector3d globalDir1;
			IPoint3d connectionPoint1 = mainBeam.PhysicalCSMid.Origin;
			IPlane projGussetPlane1 = (IPlane)new DSCGEOMCOMLib.planeClass();
			// Both gusset start points are projected along their diagonal axes onto the plane
			// through the main beam's mid origin. Their midpoint is then taken by moving the first
			// point half the distance toward the second.
			projGussetPlane1.CreateFromPointAndNormal(connectionPoint1, diagBeam1EndZAxis);

			gussetStartPoint1.Project(projGussetPlane1, diagBeam1XAxis);
			gussetStartPoint2.Project(projGussetPlane1, diagBeam2XAxis);
			globalDir1 = gussetStartPoint2.Subtract(gussetStartPoint1);
			double weldWidth1 = gussetStartPoint1.DistanceTo(gussetStartPoint2) / 2;
			globalDir1.Normalize();
			globalDir1.Multiply(weldWidth1);

            gussetStartPoint1.Add(globalDir1);
            // The midpoint is flattened onto the line through the column corner that runs parallel
            // to the main beam axis. dDistanceBoltsFromCenter is its distance from that corner
            // along the main beam.
            initialPoint2.orthoProject(projGussetPlane1);
            projTestPlane.CreateFromPointAndNormal(initialPoint2, mainBeam.PhysicalCSMid.YAxis);
			gussetStartPoint1.orthoProject(projTestPlane);
			projTestPlane.CreateFromPointAndNormal(initialPoint2, mainBeam.PhysicalCSMid.ZAxis);
			gussetStartPoint1.orthoProject(projTestPlane);
			dDistanceBoltsFromCenter = initialPoint2.DistanceTo(gussetStartPoint1);
		}
    }
}
