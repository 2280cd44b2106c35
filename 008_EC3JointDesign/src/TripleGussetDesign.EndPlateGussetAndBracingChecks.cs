/*
 * Runs the Eurocode 3 strength checks for a joint with three gusset-connected diagonals. The
 * components checked are the end-plate bolts, the gusset plate, each diagonal member, the
 * diagonal-to-gusset welds and the diagonal-to-gusset bolts. Each method reads profiles from
 * m_joint.InputObjects, with index 0 as the member the end plate bears on and the diagonals at
 * index 1, Count / 2 and Count - 1. It then loads a strength-check object with thicknesses,
 * materials and options from JointFillerData and runs it on the forces stored at nTorsorsIndex. A
 * zero return becomes eOK and any other value eFailed, so the force arrays and material fields
 * must be filled before any of these run.
 */
using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;

namespace EC3JointDesign
{
	public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppModuleExtension
	{
	#region member functions

		/// <summary>
		/// Checks the bolts that join the end plate to the member at input index 0, under the axial
		/// force m_dfNc and shear m_dfVc of the chosen load case; the two offsets feed the second
		/// horizontal bolt offset on each side.
		/// </summary>
		eJointStatus checkBoltsOnEndPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern,
			JointFillerData fillerData, 
			double dLeftOffset, double dRightOffset, int nTorsorsIndex)
		{
			eJointStatus nJointStatus = eJointStatus.eOK;
			
			// Index 0 of both arrays describes the end plate and index 1 the member it bolts onto,
			// paired with the plate and column ultimate strengths below.
			double[] dPlateThickness = new double [2];
			double[] dplateFu = new double[2];
			dPlateThickness[0] = fillerData.dPlateThickness;
			
			bool bRotated = false;
			Utils.isMainBeamRotated(m_joint.InputObjects[0] as IBeam, m_joint.InputObjects[1] as IBeam, out bRotated, true);
			// A rotated member presents its web to the end plate, so the web thickness is used;
			// otherwise the bolts bear on the flange.
			if ( bRotated )
				dPlateThickness[1] = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.eprD_Tw);
			else
				dPlateThickness[1] = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.eprD_Tf);
		
			dplateFu[0] = m_PlateMaterial.Fu;
			dplateFu[1] = m_ColumnMaterial.Fu;

			BoltStrengthCheck boltsCheck = new BoltStrengthCheck(EC3Joints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
																																BoltPattern, dPlateThickness, dplateFu);
			bool bBoltCheckingOnMain = true;
			// ColumnSituation follows the rotation test, true only when the bolts sit on the
			// member's main side.
			if ( bRotated )//web rotated
			{	//bolt checking on minor
				bBoltCheckingOnMain = false;
			}
			boltsCheck.ColumnSituation				= bBoltCheckingOnMain;
			// All vertical offsets and the first horizontal offsets are zero; only the second left
			// and right horizontal entries carry the caller's values.
			boltsCheck.BoltVerticalTopOffset[0]	    = 0;//only one bolt pattern	
			boltsCheck.BoltVerticalTopOffset[1]	    = 0;
			boltsCheck.BoltVerticalBottomOffset[0]	    = 0;
			boltsCheck.BoltVerticalBottomOffset[1]	    = 0;
			boltsCheck.BoltVerticalBottomOffset[2]	    = 0;		
			boltsCheck.BoltHorizontalLeftOffset[0]	    = 0;
			boltsCheck.BoltHorizontalLeftOffset[1]	    = dLeftOffset;
			boltsCheck.BoltHorizontalRightOffset[0]   = 0;
			boltsCheck.BoltHorizontalRightOffset[1]   = dRightOffset;
			boltsCheck.ThreadCondition				= m_BoltThreadCondition;
			boltsCheck.BoltStandard					= fillerData.sBoltsStandard;
			boltsCheck.BoltMaterial					= fillerData.sBoltsMaterial;
			boltsCheck.NumberOfIdenticalConnObjs	= 1;
			boltsCheck.SlottedHoles					= fillerData.nSlottedParts;
			boltsCheck.SlottedDirection				= fillerData.nSlotDirection;
			boltsCheck.BoltCheckingOnMain			= true;
			boltsCheck.BoltPositionForGussetJoints = 2;
			boltsCheck.BeamWebThickness				= (m_joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(eProfCommonData.eprD_Tw);
			// The basic check runs first with the tension and shear of this load case; its outcome
			// is the starting status.
			nJointStatus = ( boltsCheck.Check(0, m_dfNc[nTorsorsIndex], m_dfVc[nTorsorsIndex]) == 0 ) ?
				 eJointStatus.eOK : eJointStatus.eFailed;
			// The combined shear-and-tension verification is added only when the axial force is
			// positive, and its result is OR-ed into the status from the first check.
			if ( m_dfNc[nTorsorsIndex] > 0 )
			{
				nJointStatus |= ( boltsCheck.BoltShearAndTensionVerification(m_dfNc[nTorsorsIndex], m_dfVc[nTorsorsIndex], 0) == 0 ) ?
									eJointStatus.eOK : eJointStatus.eFailed;
			}
			return nJointStatus;
		}

		/// <summary>
		/// Checks the gusset plate of one diagonal (nDiagIndex 1, 2 or 3) under that diagonal's
		/// axial force, adding buckling data when the force is negative.
		/// </summary>
		eJointStatus checkGusset(JointDesignReport Report, RectangularBoltPattern BoltPattern,
														JointFillerData fillerData, double dWeldLengthTop, double dWeldLengthBottom, double dDistBtwBeams, int nTorsorsIndex, int nDiagIndex)
		{
			eJointStatus nJointStatus = eJointStatus.eOK;
			
			// Diagonal 1 sits at input index 1, diagonal 2 at Count / 2 and diagonal 3 at the
			// last index, as in checkBracing.
			int nMainBeamIndex = 1;
			if ( 2 == nDiagIndex )
				nMainBeamIndex = m_joint.InputObjects.Count / 2;
			else if ( 3 == nDiagIndex )
				nMainBeamIndex = m_joint.InputObjects.Count - 1;

			GussetStrengthCheck gussetCheck = new GussetStrengthCheck(EC3Joints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
																																BoltPattern, m_PlateMaterial, fillerData.dPlateThickness);
			gussetCheck.NumberOfIdenticalConnObjs = (fillerData.nGussetPlCentered == 2) ? 2: 1;
			gussetCheck.DistBtwMembers            = dDistBtwBeams;

			// With nh equal to zero the gusset is welded rather than bolted across, so the check
			// takes the mean weld length, e.g. top 200 and bottom 160 give 180. It also takes the
			// diagonal's depth at the gusset, its width W when rotated against index 0 and its
			// height H otherwise.
			if( BoltPattern.nh == 0 )
			{
				gussetCheck.WeldLength				    = (dWeldLengthTop+dWeldLengthBottom) /2;
				bool bMainBeamRotated;
				Utils.isMainBeamRotated(m_joint.InputObjects[nMainBeamIndex] as IBeam, m_joint.InputObjects[0] as IBeam, out bMainBeamRotated, true);
				if ( bMainBeamRotated )
					gussetCheck.BracingHeightAtGusset = (m_joint.InputObjects[nMainBeamIndex] as IBeam).getProfType().
																			 getGeometricalData (eProfCommonData.eprD_W);
				else
					gussetCheck.BracingHeightAtGusset = (m_joint.InputObjects[nMainBeamIndex] as IBeam).getProfType().
																			getGeometricalData (eProfCommonData.eprD_H);
			}
			// A force below -1.0E-6 counts as negative, so values within that tolerance of zero
			// skip the buckling inputs.
			if ( ( 1 == nDiagIndex && m_dfN1[nTorsorsIndex] < -1.0E-6 )||
				 ( 2 == nDiagIndex && m_dfN2[nTorsorsIndex] < -1.0E-6 )||
				 ( 3 == nDiagIndex && m_dfN3[nTorsorsIndex] < -1.0E-6 ))
			{
				double dWlstiff = 0;
				double dWrstiff = 0;
				// Stiffener widths are taken with option 1 from the filler data.
				getStiffenerWidth(fillerData, 1, out dWlstiff, out dWrstiff);
				
				bool bRotated = false;
				Utils.isMainBeamRotated(m_joint.InputObjects[0] as IBeam, m_joint.InputObjects[1] as IBeam, out bRotated, true);
				
				double dBeamFlangeWidth = 0;
				// When the main member is rotated, its flange thickness is taken off each
				// stiffener width, clamped at zero, e.g. 50 - 12 gives 38 while 8 - 12 gives 0.
				if ( bRotated )
				{
					dBeamFlangeWidth   = (m_joint.InputObjects[0] as IBeam).getProfType().getGeometricalData (eProfCommonData.eprD_Tf);
					dWlstiff = Math.Max(0, dWlstiff - dBeamFlangeWidth);
					dWrstiff = Math.Max(0, dWrstiff - dBeamFlangeWidth);
				}
				double bucklingArea = 0;
				// The buckling height is built from DistBtwMembers, WeldLength and
				// BracingHeightAtGusset as already set on gussetCheck. In the bolted case the last
				// two keep whatever gussetCheck holds before this method.
				gussetCheck.GyrationRadius = Utils.getGyrationRadiusAndBucklingArea(getBucklingHeight(fillerData, BoltPattern,  
																																																		gussetCheck.DistBtwMembers, 
																																																		gussetCheck.WeldLength,
																																																		gussetCheck.BracingHeightAtGusset),
																																													fillerData.dPlateThickness, dWlstiff, dWrstiff, fillerData.dStiffThickness,
																																													out bucklingArea);
				gussetCheck.BucklingArea = bucklingArea;
			}
			// The check uses the force array that matches the diagonal, and any value other than 1
			// or 2 reads m_dfN3.
			if ( 1== nDiagIndex )
				nJointStatus = ( gussetCheck.Check(m_dfN1[nTorsorsIndex]) == 0 ) ? eJointStatus.eOK : eJointStatus.eFailed;
			else if ( nDiagIndex == 2 )
				nJointStatus = ( gussetCheck.Check(m_dfN2[nTorsorsIndex]) == 0 ) ? eJointStatus.eOK : eJointStatus.eFailed;
			else
				nJointStatus = ( gussetCheck.Check(m_dfN3[nTorsorsIndex]) == 0 ) ? eJointStatus.eOK : eJointStatus.eFailed;
			
			return nJointStatus;
		}

		/// <summary>
		/// Checks the diagonal member itself under its axial force, with its gross area taken from
		/// the outer polygon of its profile.
		/// </summary>
		eJointStatus checkBracing(JointDesignReport Report, RectangularBoltPattern BoltPattern,
																JointFillerData fillerData, int nTorsorsIndex, int nDiagIndex)
		{
			eJointStatus nJointStatus = eJointStatus.eOK;
			
			IBeam diagBeam = null;
			// Diagonal 1 is input 1, diagonal 2 is input Count / 2, and any other index is taken
			// as the last input.
			if ( 1 == nDiagIndex )
				diagBeam = m_joint.InputObjects[1] as IBeam;
			else if ( nDiagIndex == 2 )
				diagBeam = m_joint.InputObjects[m_joint.InputObjects.Count / 2] as IBeam;
			else
				diagBeam = m_joint.InputObjects[m_joint.InputObjects.Count - 1] as IBeam;
			bool bMainBeamRotated;
			Utils.isMainBeamRotated(diagBeam, m_joint.InputObjects[0] as IBeam, out bMainBeamRotated, true);
			//// -- Area of the diagonal beam
			double dDiagaArea = ((diagBeam.getProfType().getOuterAugPolygon(true,0, false, false)) as IAugPolygon3d).Area;
			//// -- Profile Data of the diagonal beam
			ProfileData	profileData = new ProfileData();
			Utils.setProfileData(diagBeam, ref profileData);
			
			//// -- Check Diagonal Beam Nt
			BracingStrengthCheck bracingCheck = new BracingStrengthCheck(EC3Joints.TripleGusset, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
																																	BoltPattern, profileData, m_DiagonalMaterial, dDiagaArea);
			// Integer division gives the count of identical connected objects, e.g. 7 inputs give
			// (7 - 1) / 3 = 2 and 4 inputs give 1.
			bracingCheck.NumberOfIdenticalConnObjs = ((m_joint.InputObjects.Count - 1)) / 3;
			// A diagonal rotated against the main member meets the gusset with its flange across
			// width W; otherwise it meets it with its web across height H.
			if ( bMainBeamRotated )
			{
				bracingCheck.BracingThicknessAtGusset   = profileData.tf;
				bracingCheck.BracingHeightAtGusset      = profileData.W;
			}
			else
			{
				bracingCheck.BracingThicknessAtGusset   = profileData.tw;
				bracingCheck.BracingHeightAtGusset      = profileData.H;
			}

			if ( 1 == nDiagIndex )
				nJointStatus = ( bracingCheck.Check(m_dfN1[nTorsorsIndex]) == 0) ? eJointStatus.eOK : eJointStatus.eFailed;
			else if ( nDiagIndex == 2 )
				nJointStatus = ( bracingCheck.Check(m_dfN2[nTorsorsIndex]) == 0 ) ? eJointStatus.eOK : eJointStatus.eFailed;
			else
				nJointStatus = ( bracingCheck.Check(m_dfN3[nTorsorsIndex]) == 0 ) ? eJointStatus.eOK : eJointStatus.eFailed;
										  		
			return nJointStatus;
		}

		/// <summary>
		/// Checks the weld between one diagonal and its gusset under the absolute value of that
		/// diagonal's axial force.
		/// </summary>
		eJointStatus checkWeldOnBracing(JointDesignReport Report, RectangularBoltPattern BoltPattern,
																		JointFillerData fillerData, double dWeldLengthTop, double dWeldLengthBottom,
																		double dEdgeDistTop, double dEdgeDistBottom,
																		int nTorsorsIndex, int nDiagIndex)
		{
			eJointStatus nJointStatus = eJointStatus.eOK;
			double dThroatWeldThicknes = 0;
			double dWeldLength = 0;
			bool bEqualWeldSize = true;
			IProfType beamProfType;
			// Diagonals 2 and 3 both take the second throat thickness from the filler data.
			if ( 1 == nDiagIndex )
			{
				beamProfType = (m_joint.InputObjects[1] as IStraightBeam).getProfType();
				dThroatWeldThicknes = fillerData.dDiagGussetWeldTh1;
				dWeldLength = fillerData.dWeldLength1;
				// Welds count as unequal when the diagonal's beam type is "W" or the gusset option
				// equals 1; unequal welds are then checked as a top seam plus an additional bottom
				// seam.
				bEqualWeldSize = (Utils.getBeamType(m_joint.InputObjects[1] as IBeam) == "W" || fillerData.nGussetPlCentered == 1 ) ? false: true;
			}
			else if ( nDiagIndex == 2 )
			{
				beamProfType = (m_joint.InputObjects[m_joint.InputObjects.Count/2] as IStraightBeam).getProfType();
				dThroatWeldThicknes = fillerData.dDiagGussetWeldTh2;
				dWeldLength = Math.Min(dWeldLengthTop, dWeldLengthBottom);
				bEqualWeldSize = (Utils.getBeamType(m_joint.InputObjects[m_joint.InputObjects.Count/2] as IBeam) =="W" || fillerData.nGussetPlCentered == 1 ) ? false: true;
			}
			else
			{
				beamProfType = (m_joint.InputObjects[m_joint.InputObjects.Count-1] as IStraightBeam).getProfType();
				dThroatWeldThicknes = fillerData.dDiagGussetWeldTh2;
				dWeldLength = fillerData.dWeldLength2;
				bEqualWeldSize = (Utils.getBeamType(m_joint.InputObjects[m_joint.InputObjects.Count-1] as IBeam) =="W" || fillerData.nGussetPlCentered == 1 ) ? false: true;
			}
			
			// With the gusset option equal to 1 both weld lengths are doubled before use, e.g. 120
			// top becomes 240.
			if ( fillerData.nGussetPlCentered == 1 )
			{
				dWeldLengthTop *= 2;
				dWeldLengthBottom *= 2;
			}
			// Equal welds are checked on the shorter of the two lengths, e.g. min(240, 200) = 200;
			// unequal welds use the top length here and pass the bottom length separately below.
			if ( bEqualWeldSize )
				dWeldLength = Math.Min(dWeldLengthTop, dWeldLengthBottom);
			else
				dWeldLength = dWeldLengthTop;
			int iNumberOfWeldSeams = 1;
			// loop to find out whether there are 2 identical weld seams at the flange tips, or not
			int nWeldCombineWith = -1;
			// Only the first created object whose role name is "Weld" is inspected; if none exists
			// the seam count stays at 1.
			for(int i=0; i<m_joint.CreatedObjects.Count;++i)
			{
				if(m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld")
				{
					nWeldCombineWith = (m_joint.CreatedObjects[i] as IWeld).IsCombiWelding() ;
					break;
				}
			}
			// Any IsCombiWelding result other than -1 means two seams are checked.
			if ( nWeldCombineWith != -1 )
			{
				iNumberOfWeldSeams = 2;
			}
					

			// Index 0 holds the diagonal material and index 1 the plate material for the welded
			// parts.
			Material[] dPlateg = new Material[2];
			dPlateg[0] = m_DiagonalMaterial; 
			dPlateg[1] = m_PlateMaterial; 
			WeldStrengthCheck weldCheck = new WeldStrengthCheck(EC3Joints.DoubleGusset, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
																																dThroatWeldThicknes, dWeldLength, dPlateg);
			weldCheck.MomentFlangeCase = false;
			weldCheck.NumberOfIdenticalConnObjs = 1;
			weldCheck.NumberOfWeldSeams = iNumberOfWeldSeams;
			// The additional weld takes the same throat thickness as the main one, and the edge
			// distances are passed in top, bottom order.
			if ( !bEqualWeldSize )
			{
				weldCheck.WeldLengthAdditional	= dWeldLengthBottom;
				weldCheck.WeldThicknessAdditional = dThroatWeldThicknes;
				double[] dBEdgeDist = new double[2];
				dBEdgeDist[0] = dEdgeDistTop;
				dBEdgeDist[1] = dEdgeDistBottom;
				weldCheck.BracingEdgeDist = dBEdgeDist;
			}
			weldCheck.BeamData.dHeight = beamProfType.getGeometricalData (eProfCommonData.eprD_H);
			weldCheck.BeamData.dFlange = beamProfType.getGeometricalData (eProfCommonData.eprD_Tf);
			weldCheck.BeamData.dWeb = beamProfType.getGeometricalData (eProfCommonData.eprD_Tw);
			weldCheck.BeamIndex = nDiagIndex;
			// -- Check the two welds (6.2 on EN1993 1-8)
			if (1 == nDiagIndex)
			{
				weldCheck.BeamData.dWidth = m_dDiag1HeightAtGusset;
				nJointStatus = (weldCheck.Check(0, Math.Abs(m_dfN1[nTorsorsIndex]), 0)== 0) ?eJointStatus.eOK : eJointStatus.eFailed ;
			}
			else if (2 == nDiagIndex)
			{
				weldCheck.BeamData.dWidth = m_dDiag2HeightAtGusset;
				nJointStatus = (weldCheck.Check(0, Math.Abs(m_dfN2[nTorsorsIndex]), 0)== 0) ?eJointStatus.eOK : eJointStatus.eFailed ;
			}
			else 
			{
				weldCheck.BeamData.dWidth = m_dDiag3HeightAtGusset;
				nJointStatus = (weldCheck.Check(0, Math.Abs(m_dfN3[nTorsorsIndex]), 0)== 0) ?eJointStatus.eOK : eJointStatus.eFailed ;
			}
			return nJointStatus;
		}

		/// <summary>
		/// Check Bolts Strength.
		/// </summary>
		eJointStatus checkBolts(JointDesignReport Report, RectangularBoltPattern BoltPattern,
														JointFillerData fillerData, int nTorsorsIndex, int nDiagIndex)
		{
			// Checks the bolts between a diagonal and the gusset plates; index 0 of each array
			// describes the gusset and index 1 the diagonal.
			eJointStatus nJointStatus = eJointStatus.eOK;
			double[] dPlateThickness = new double [2];
			double[] dplateFu = new double[2];
			dPlateThickness[0] = fillerData.dPlateThickness;
			
			int iMainBeamIndex = 1;
			if ( 2 == nDiagIndex )
				iMainBeamIndex = m_joint.InputObjects.Count / 2;
			else if ( 3 == nDiagIndex )
				iMainBeamIndex = m_joint.InputObjects.Count - 1;
			bool bRotated = false;
			// When the diagonal is rotated against the column, its bolts bear on the flange rather
			// than on the web, so the second bearing thickness switches to Tf.
			Utils.isMainBeamRotated(m_joint.InputObjects[iMainBeamIndex] as IBeam, m_joint.InputObjects[0] as IBeam, out bRotated, true);
			if ( bRotated )
				dPlateThickness[1] = (m_joint.InputObjects[iMainBeamIndex] as IBeam).getProfType().
				getGeometricalData(eProfCommonData.eprD_Tf);
			else
				dPlateThickness[1] = (m_joint.InputObjects[iMainBeamIndex] as IBeam).getProfType().
					getGeometricalData(eProfCommonData.eprD_Tw);

			// The bearing strengths pair the plate material with the diagonal material.
			dplateFu[0] = m_PlateMaterial.Fu;
			dplateFu[1] = m_DiagonalMaterial.Fu;
			
			BoltStrengthCheck boltsCheck = new BoltStrengthCheck(EC3Joints.DoubleGusset, new UnitsManager(m_joint.Units), Report, m_DesignSystem,
																																BoltPattern, dPlateThickness, dplateFu);
			boltsCheck.ColumnSituation				= true;
			// Shear planes take the larger of the joint's (Count - 1) / 3 and the plate count (2
			// for option 2, else 1), e.g. 7 inputs with one plate give max(2, 1) = 2.
			boltsCheck.NumberOfShearPlanes    = Math.Max((m_joint.InputObjects.Count - 1)/ 3, (fillerData.nGussetPlCentered == 2) ? 2 : 1); 
			boltsCheck.ThreadCondition				= m_BoltThreadCondition;
			boltsCheck.BoltStandard					= fillerData.sGDBoltsStandard;
			boltsCheck.BoltMaterial					= fillerData.sGDBoltsMaterial;
			boltsCheck.NumberOfIdenticalConnObjs	= 1;
			boltsCheck.SlottedHoles					= 0;
			boltsCheck.BoltCheckingOnMain			= true;
			boltsCheck.SecBeamFlange				= (m_joint.InputObjects[iMainBeamIndex] as IBeam).getProfType().getGeometricalData(eProfCommonData.eprD_Tf);
			boltsCheck.BeamWebThickness				= (m_joint.InputObjects[iMainBeamIndex] as IBeam).getProfType().getGeometricalData(eProfCommonData.eprD_Tw);
			// Total bearing thickness on the plate side is one or two gusset thicknesses,
			// depending on the same option.
			boltsCheck.TiSum_OnPlate				= ((fillerData.nGussetPlCentered == 2) ? 2 : 1) * fillerData.dPlateThickness;
			// For a "W" diagonal the beam-side total scales with (Count - 1) / 3 times the bearing
			// thickness; other types count the bearing thickness twice.
			if ( Utils.getBeamType(m_joint.InputObjects[iMainBeamIndex] as IBeam) == "W" )
				boltsCheck.TiSum_OnBeam				= ((m_joint.InputObjects.Count-1) / 3 )* dPlateThickness[1];
			else
				boltsCheck.TiSum_OnBeam             = 2 * dPlateThickness[1];
			boltsCheck.BoltPositionForGussetJoints = 0;
			boltsCheck.BeamIndex = nDiagIndex;
			// As in the other checks, the absolute axial force of the matching diagonal is
			// applied, and any index other than 1 or 2 reads m_dfN3.
			if ( 1 == nDiagIndex )
				nJointStatus = (boltsCheck.Check(0, Math.Abs(m_dfN1[nTorsorsIndex]), 0)==0  ) ? eJointStatus.eOK : eJointStatus.eFailed;
			else if (nDiagIndex == 2 )
				nJointStatus = (boltsCheck.Check(0, Math.Abs(m_dfN2[nTorsorsIndex]), 0)==0  ) ? eJointStatus.eOK : eJointStatus.eFailed;
			else
				nJointStatus = (boltsCheck.Check(0, Math.Abs(m_dfN3[nTorsorsIndex]), 0)==0  ) ? eJointStatus.eOK : eJointStatus.eFailed;
			
			return nJointStatus;
		}
	#endregion //member functions
	}
}
