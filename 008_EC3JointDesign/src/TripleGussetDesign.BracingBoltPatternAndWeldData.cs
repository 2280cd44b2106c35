using System;
using AstSTEELAUTOMATIONLib;

namespace EC3JointDesign
{
	public partial class TripleGussetDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, AstSTEELAUTOMATIONLib.INodeStressAppModuleExtension
	{
		/// <summary>
		/// Create the bolt pattern of a diagonal (1, 2 or 3) on the gusset. A diagonal without bolts gets an
		/// empty pattern: callers take that as a welded diagonal by testing nv and nh.
		/// </summary>
		private void getBoltPattern(JointFillerData fillerData, out RectangularBoltPattern BoltPattern, int nDiagIndex)
		{
			IBeam columnBeam = (IBeam)m_joint.InputObjects[(object)0];
			IBeam braceBeam;
			int nNoBoltsLinesAlongBrace, nNoBoltsColumnsAcrossBrace;
			double dEdgeDist, dEdgeDistFromColumn;
			double dIntermedDistLines, dIntermedDistCols, dDistFromLastLine;
			if (1 == nDiagIndex)
			{
				braceBeam = (IBeam)m_joint.InputObjects[(object)1];
				nNoBoltsLinesAlongBrace = fillerData.nGDNoLinesDiag1;
				nNoBoltsColumnsAcrossBrace = fillerData.nGDNoColumnsDiag1;
				dEdgeDist = fillerData.dEdgeDist1;
				dEdgeDistFromColumn = fillerData.dDistBoltDiag1;
				dIntermedDistLines = fillerData.dIntermedDistLines1;
				dIntermedDistCols = fillerData.dIntermedDistCols1;
				dDistFromLastLine = fillerData.dDistBoltGusset1;
			}
			else if (2 == nDiagIndex)
			{
				braceBeam = (IBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count / 2)];
				nNoBoltsLinesAlongBrace = fillerData.nGDNoLinesDiag2;
				nNoBoltsColumnsAcrossBrace = fillerData.nGDNoColumnsDiag2;
				dEdgeDist = fillerData.dEdgeDist2;
				dEdgeDistFromColumn = fillerData.dDistBoltDiag2;
				dIntermedDistLines = fillerData.dIntermedDistLines2;
				dIntermedDistCols = fillerData.dIntermedDistCols2;
				dDistFromLastLine = fillerData.dDistBoltGusset2;
			}
			else
			{
				braceBeam = (IBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];
				nNoBoltsLinesAlongBrace = fillerData.nGDNoLinesDiag3;
				nNoBoltsColumnsAcrossBrace = fillerData.nGDNoColumnsDiag3;
				dEdgeDist = fillerData.dEdgeDist3;
				dEdgeDistFromColumn = fillerData.dDistBoltDiag3;
				dIntermedDistLines = fillerData.dIntermedDistLines3;
				dIntermedDistCols = fillerData.dIntermedDistCols3;
				dDistFromLastLine = fillerData.dDistBoltGusset3;
			}
			if (0 == nNoBoltsLinesAlongBrace || 0 == nNoBoltsColumnsAcrossBrace)
			{
				BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, fillerData.dGDDiameter, 2);
				return;
			}
			BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNoBoltsLinesAlongBrace,
					nNoBoltsColumnsAcrossBrace, fillerData.dGDDiameter, 2);

			// Entry 0 is the distance from the end of the diagonal, the inner entries are the bolt
			// pitches and the last one the distance from the last line to the gusset edge.
			BoltPattern.IntermedDistRows[0] = dEdgeDistFromColumn;
			for (int nIndex = 1; nIndex < nNoBoltsLinesAlongBrace; ++nIndex)
				BoltPattern.IntermedDistRows[nIndex] = dIntermedDistLines;
			BoltPattern.IntermedDistRows[nNoBoltsLinesAlongBrace] = dDistFromLastLine;

			// The columns lie across the profile dimension that stands in the gusset plane.
			bool bBeamRotated;
			Utils.isMainBeamRotated(braceBeam, columnBeam, out bBeamRotated, true);
			double dProfileTotalDimension;
			if (bBeamRotated)
				dProfileTotalDimension = braceBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WIDTH);
			else
				dProfileTotalDimension = braceBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_HEIGHT);

			BoltPattern.IntermedDistCols[0] = dEdgeDist;
			for (int nIndex = 1; nIndex < nNoBoltsColumnsAcrossBrace; ++nIndex)
				BoltPattern.IntermedDistCols[nIndex] = dIntermedDistCols;
			// The last gap closes the pattern to the full profile dimension.
			BoltPattern.IntermedDistCols[nNoBoltsColumnsAcrossBrace] = dProfileTotalDimension - dEdgeDist
				- (nNoBoltsColumnsAcrossBrace - 1) * dIntermedDistCols;
		}

		/// <summary>
		/// Compute the weld and gusset data of an outer diagonal (1 or 3) and the corners of the gusset
		/// it makes: the two sides of the diagonal in the gusset plane, at the end of the diagonal
		/// (ptExteriorGussetShort, ptInteriorGussetShort) and at the far end of the connection, dGussetLength
		/// from the column face (ptExteriorGusset, ptInteriorGusset). Exterior is the side away from the middle diagonal.
		/// </summary>
		/// <param name="dWeldLength">[O] Weld length of the diagonal on the gusset</param>
		/// <param name="dWeldThickness">[O] Weld thickness of the diagonal on the gusset</param>
		/// <param name="dGussetLength">[O] Gusset length along the diagonal, from the column face</param>
		private void ComputeWeldData4Bracing(JointFillerData fillerData, RectangularBoltPattern BoltPattern, int nDiagIndex,
			ref double dWeldLength, ref double dWeldThickness, ref double dGussetLength,
			ref IPoint3d ptExteriorGusset, ref IPoint3d ptInteriorGusset,
			ref IPoint3d ptExteriorGussetShort, ref IPoint3d ptInteriorGussetShort)
		{
			IStraightBeam columnBeam = (IStraightBeam)m_joint.InputObjects[(object)0];
			IStraightBeam midBeam = (IStraightBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count / 2)];
			IStraightBeam braceBeam;
			double dDist2Diag;
			if (1 == nDiagIndex)
			{
				braceBeam = (IStraightBeam)m_joint.InputObjects[(object)1];
				dDist2Diag = fillerData.dDist2Diag1;
				dWeldLength = fillerData.dWeldLength1;
				dWeldThickness = fillerData.dDiagGussetWeldTh1;
			}
			else
			{
				braceBeam = (IStraightBeam)m_joint.InputObjects[(object)(m_joint.InputObjects.Count - 1)];
				dDist2Diag = fillerData.dDist2Diag3;
				dWeldLength = fillerData.dWeldLength3;
				dWeldThickness = fillerData.dDiagGussetWeldTh3;
			}

			// Where the diagonal meets the column face, and the direction from the column along the diagonal.
			ICS3d cutCS = null, faceCS = null;
			eBeamEnd eb1 = default(eBeamEnd), eb2 = default(eBeamEnd);
			braceBeam.getCutOuterCS(true, columnBeam, ref cutCS, ref faceCS, ref eb1, ref eb2, true);
			IPoint3d ptOrigin = cutCS.Origin;
			IVector3d vAlong = braceBeam.PhysicalCSMid.XAxis;
			if (eb1 != eBeamEnd.eBeamEndIDStart)
				vAlong.Multiply(-1.0);
			vAlong.Normalize();

			// The profile dimension in the gusset plane and its direction.
			bool bBeamRotated;
			Utils.isMainBeamRotated(braceBeam, columnBeam, out bBeamRotated, true);
			IVector3d vAcross;
			double dProfileWidth;
			if (!bBeamRotated)
			{
				vAcross = braceBeam.PhysicalCSMid.ZAxis;
				dProfileWidth = braceBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_HEIGHT);
			}
			else
			{
				vAcross = braceBeam.PhysicalCSMid.YAxis;
				dProfileWidth = braceBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_WIDTH);
			}
			vAcross.Normalize();

			// The exterior side is the one farther from the middle diagonal.
			IPoint3d ptSideA = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d ptSideB = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IVector3d vHalf = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
			vHalf.setFrom(vAcross);
			vHalf.Multiply(dProfileWidth / 2.0);
			ptSideA.setFrom(ptOrigin); ptSideA.Add(vHalf);
			vHalf.Multiply(-1.0);
			ptSideB.setFrom(ptOrigin); ptSideB.Add(vHalf);
			IPoint3d ptMid = midBeam.PhysicalCSMid.Origin;
			bool bAIsExterior = ptSideA.DistanceTo(ptMid) > ptSideB.DistanceTo(ptMid);

			ptExteriorGusset = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptInteriorGusset = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptExteriorGusset.setFrom(bAIsExterior ? ptSideA : ptSideB);
			ptInteriorGusset.setFrom(bAIsExterior ? ptSideB : ptSideA);

			// The end of the diagonal stands dDist2Diag from the column face.
			IVector3d vToEnd = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
			vToEnd.setFrom(vAlong);
			vToEnd.Multiply(Math.Abs(dDist2Diag));
			ptExteriorGussetShort = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptInteriorGussetShort = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			ptExteriorGussetShort.setFrom(ptExteriorGusset); ptExteriorGussetShort.Add(vToEnd);
			ptInteriorGussetShort.setFrom(ptInteriorGusset); ptInteriorGussetShort.Add(vToEnd);

			// The gusset reaches over the connection: the bolt pattern with its edge distances, or the weld.
			double dConnectionLength = 0.0;
			if (0 != BoltPattern.nv && 0 != BoltPattern.nh)
			{
				for (int nIndex = 0; nIndex < BoltPattern.IntermedDistRows.Length; ++nIndex)
					dConnectionLength += BoltPattern.IntermedDistRows[nIndex];
			}
			else
				dConnectionLength = dWeldLength;
			dGussetLength = Math.Abs(dDist2Diag) + dConnectionLength;
			vToEnd.setFrom(vAlong); vToEnd.Multiply(dGussetLength);
			ptExteriorGusset.Add(vToEnd); ptInteriorGusset.Add(vToEnd);
		}
	}
}
