/*
 * Checks one brace of a double-gusset joint and works out the gusset-plate geometry that this
 * check needs. checkBraceAndGusset reads the chosen diagonal's profile and that load case's stored
 * forces. It runs a bolted brace tension check when a full bolt grid exists, then always runs the
 * gusset check, and merges both outcomes into one eJointStatus. computeGussetBucklingLengths feeds
 * the gusset check by intersecting planes, lines and member bodies around the diagonal's connected
 * end. From these it measures three buckling lengths, a base Whitmore distance and two stiffener
 * widths. Both methods use input object 0 as the column, the diagonal index to pick a brace, and
 * the per-diagonal values held in JointFillerData.
 */
using System;
using System.Drawing.Design;
using System.Windows.Forms;

using Microsoft.Win32;

using AstSTEELAUTOMATIONLib;
using ValsaVel;
using DSCGEOMCOMLib;
using DSCROOTSCOMLib;


namespace CyvaBex
{
	//********************************************************************************
	//	class DoubleGussetDesign
	//********************************************************************************
	public partial class DoubleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
	{
		#region Private functions

		/// <summary>
		/// Returns eMaxStress when every check that runs returns 0, and otherwise includes the
		/// eWarnings bits. nTorsorsIndex selects the load case in the arrays m_dfP1, m_dfP2, m_dfM,
		/// m_dfH1/2 and m_dfV1/2. nDiagIndex selects the input object and which of each paired
		/// field (material, weld length, distances) applies. Only the value 1 means diagonal 1; any
		/// other value is treated as diagonal 2.
		/// </summary>
		private eJointStatus checkBraceAndGusset( JointFillerData fillerData, JointDesignReport Report,
			                                      RectangularBoltPattern BoltPattern, int nTorsorsIndex,
												  int nDiagIndex )
		{	
            // Starting at eMaxStress means that, when the brace check is skipped, the status adds
            // nothing beyond eMaxStress to the gusset result.
            eJointStatus iStatus = eJointStatus.eMaxStress;
			ProfileData   profileData = new ProfileData();
			Utils.setProfileData( (IBeam)m_joint.InputObjects[nDiagIndex], ref profileData );
			double dSectionalArea = Utils.getSectionalArea( ((IBeam)m_joint.InputObjects[nDiagIndex]).getProfType() );
			// Input object 0 is the column and the rest are split between the two diagonals, so
			// each brace counts as that share of identical connected objects.
			int nDiagInputObjs = (m_joint.InputObjects.Count - 1) / 2;

			// The brace tension check runs only when both nh and nv are non-zero. With either
			// count at zero, the method goes straight to the gusset check, which then bases its
			// width on the weld lengths instead of bolts.
			if( BoltPattern.nh != 0 && BoltPattern.nv != 0 )
			{	
				if( 1 == nDiagIndex )
				{			
					Report.AddChapter( Prompts.Instance[ "JCheck_BraceTensionStrengthOnDiagonal1" ] );
				}
			
				else
				{	
					Report.AddChapter( Prompts.Instance[ "JCheck_BraceTensionStrengthOnDiagonal2" ] );
				}

				Material Diagonal;
			
				if( 1 == nDiagIndex )
				{
					Diagonal = m_Diagonal1Material;
				}

				else
				{
					Diagonal = m_Diagonal2Material;
				}

				BraceStrengthCheck StrengthCheck = new BraceStrengthCheck
					           ( NAJoints.DoubleGusset, new UnitsManager(m_joint.Units),
							     Report, m_NAStandard, m_DesignSystem, BoltPattern,
								 profileData, Diagonal );
								   
				StrengthCheck.SectionalArea = dSectionalArea;
				StrengthCheck.NumberOfIdenticalConnObjs = nDiagInputObjs;
				
				if( 1 == nDiagIndex )
				{
					// The brace check gets the absolute axial force, so tension and compression of
					// equal size are checked alike. A return of 0 keeps eMaxStress; any other
					// return gives eWarnings.
					iStatus = (0 == StrengthCheck.Check( Math.Abs(m_dfP1[nTorsorsIndex]) )) ?
						      eJointStatus.eMaxStress : eJointStatus.eWarnings;
				}

				else
				{
					iStatus = (0 == StrengthCheck.Check( Math.Abs(m_dfP2[nTorsorsIndex]) )) ?
						      eJointStatus.eMaxStress : eJointStatus.eWarnings;
				}
			}

			if( 1 == nDiagIndex )
			{			
				Report.AddChapter( Prompts.Instance[ "JCheck_GussetTensionStrengthOnDiagonal1" ] );
			}
			
			else
			{	
				Report.AddChapter( Prompts.Instance[ "JCheck_GussetTensionStrengthOnDiagonal2" ] );
			}
			
			GussetStrengthCheck StrengthCheck2 = new GussetStrengthCheck
					( NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), Report,
					  m_NAStandard, m_DesignSystem, BoltPattern, profileData,
					  m_PlateMaterial, fillerData.dPlateThickness );
					  
			double dSingleWeldLength;
			
			if( 1 == nDiagIndex )
			{
				dSingleWeldLength = fillerData.dWeldLength1;
			}

			else
			{
				dSingleWeldLength = fillerData.dWeldLength2;
			}

			StrengthCheck2.SectionalArea = dSectionalArea;
			// Two identical gusset plates are counted only when nGussetPlCentered is exactly 2;
			// every other value counts one plate.
			StrengthCheck2.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
			StrengthCheck2.WeldLength    = dSingleWeldLength;
			StrengthCheck2.GussetLength  = m_dGussetLengthAtColumn;
			// Both diagonals' forces and the moment of this load case are passed, whichever
			// diagonal is being checked.
			StrengthCheck2.ForceDiag1    = m_dfP1[nTorsorsIndex];
			StrengthCheck2.ForceDiag2    = m_dfP2[nTorsorsIndex];
			StrengthCheck2.M             = m_dfM[nTorsorsIndex];
			
			double dWhitmoreLength = 0.0;
			
			// With a bolt grid, the width is (nh - 1) spacings sh, doubled and multiplied by tan
			// 30°, plus (nv - 1) spacings sv. For nh = 3, sh = 75, nv = 2 and sv = 80, this gives
			// 2 * 75 * 2 * 0.5774 ≈ 173.2, plus 80, for about 253.2.
			if( BoltPattern.nv != 0 && BoltPattern.nh != 0 )
			{			
				dWhitmoreLength = (BoltPattern.nh - 1) * BoltPattern.sh * 2 * Math.Tan( 30.0 * 3.1415927 / 180.0  ) +
				                  (BoltPattern.nv - 1) * BoltPattern.sv;
			}

			else
			{
				// Without a bolt grid, the width spreads at 30 degrees along the weld on both
				// sides of profileData.H. A 200 weld with H = 150 gives 2 * 200 * 0.5774 + 150 ≈
				// 380.9.
				dWhitmoreLength = 2 * dSingleWeldLength * Math.Tan( 30.0 * 3.1415927 / 180.0  ) + profileData.H;
			}

            double dL1, dL2, dL3, dStiff1Width, dStiff2Width, dLWhitmore;
					  
			// This call must come before Iy_Whitmore and L1 to L3 are set, because it supplies
			// them. When its geometry queries find nothing, every value it returns stays 0.
			computeGussetBucklingLengths( fillerData, dWhitmoreLength, out dL1, out dL2,
				                          out dL3, out dStiff1Width, out dStiff2Width,
										  out dLWhitmore, nDiagIndex );
			// The base Whitmore distance grows by IntermedDistCols[0] when nh > 0 and by half of
			// IntermedDistCols[1] for each column after the first, then loses half the stiffener
			// thickness. For nh = 3, IntermedDistCols = {40, 60} and a stiffener 10 thick: 40 + 2
			// * 60 / 2 - 5 = 95 is added. With nh = 0, only the 5 is taken off.
			dLWhitmore += (BoltPattern.nh > 0 ? BoltPattern.IntermedDistCols[0] : 0.0) +
				          (BoltPattern.nh > 1 ? (BoltPattern.nh - 1) * BoltPattern.IntermedDistCols[1]/2.0 : 0.0) -
                          fillerData.dStiffThickness/2.0;
			StrengthCheck2.Iy_Whitmore =
				Utils.getInertialMoment4Bracing( dWhitmoreLength, dLWhitmore, dStiff1Width,
			                                     dStiff2Width, fillerData.dPlateThickness,
												 fillerData.dStiffThickness );
			StrengthCheck2.Stiff1Width   = dStiff1Width;
			StrengthCheck2.Stiff2Width   = dStiff2Width;
			StrengthCheck2.StiffThickness = fillerData.dStiffThickness;
			StrengthCheck2.L1 = dL1;
			StrengthCheck2.L2 = dL2;
			StrengthCheck2.L3 = dL3;
			StrengthCheck2.H1 = m_dfH1[nTorsorsIndex];
			StrengthCheck2.H2 = m_dfH2[nTorsorsIndex];
			StrengthCheck2.V1 = m_dfV1[nTorsorsIndex];
			StrengthCheck2.V2 = m_dfV2[nTorsorsIndex];
			StrengthCheck2.ecc1 = dEccentricity1;
			StrengthCheck2.ecc2 = dEccentricity2;
			StrengthCheck2.Emin = emin;
			StrengthCheck2.Width = m_dGussetWidth;
			StrengthCheck2.Lb    = Lb;
			StrengthCheck2.Lf    = Lf;
			StrengthCheck2.count = nDiagIndex;
			if( 1 == nDiagIndex )
			{
				// The result is OR-ed in rather than assigned, so no bit set by the brace check is
				// cleared. Unlike the brace check, the gusset check receives the signed force.
				iStatus |= (0 == StrengthCheck2.Check( m_dfP1[nTorsorsIndex] )) ?
					eJointStatus.eMaxStress : eJointStatus.eWarnings;
			}

			else
			{
				iStatus |= (0 == StrengthCheck2.Check( m_dfP2[nTorsorsIndex] )) ?
					eJointStatus.eMaxStress : eJointStatus.eWarnings;
			}
			return iStatus;
		}
		
		/// <summary>
		/// All outputs are zeroed first, so each early return leaves 0 in everything not yet
		/// computed. The returns after the first intersection lose every output. The return for a
		/// diagonal parallel to the gusset normal keeps L1 to L3 and dLWhitmore but leaves both
		/// stiffener widths at 0. m_nDiagIndex picks the input object and the diagonal-1 or
		/// diagonal-2 filler distances by the same "1 or anything else" rule as
		/// checkBraceAndGusset.
		/// </summary>
		private void computeGussetBucklingLengths( JointFillerData fillerData, double dWhitmoreLength,
			                                       out double dL1, out double dL2, out double dL3, 
												   out double dStiff1Width, out double dStiff2Width,
												   out double dLWhitmore,
												   int m_nDiagIndex )
		{
			dStiff1Width = 0.0;
			dStiff2Width = 0.0;
		
			dLWhitmore = 0.0;
			dL1 = 0.0;
			dL2 = 0.0;
			dL3 = 0.0;

			IStraightBeam leftColumn , diagonal;
			
			leftColumn = (IStraightBeam)m_joint.InputObjects[0];
			diagonal   = (IStraightBeam)m_joint.InputObjects[m_nDiagIndex];
			
			IPoint3d  diagMidPoint = diagonal.PhysicalCSMid.Origin;
			IVector3d vecDiag      = diagonal.PhysicalCSMid.XAxis;
			
			ICS3d    gussetCS = null;
			ICS3d    colCS = null;
			eBeamEnd diagMidPointEnd = default(eBeamEnd), colMidPointEnd = default(eBeamEnd);
			// gussetCS is the diagonal's outer cut system against the column. diagMidPointEnd
			// reports which end of the diagonal meets the column.
			diagonal.getCutOuterCS( true, leftColumn, ref gussetCS, ref colCS, ref diagMidPointEnd, ref colMidPointEnd, true );

			IVector3d  normalsOut = gussetCS.ZAxis;
			IPoint3d gussetCSOrigin = gussetCS.Origin;

			// vecDiag is reversed when the diagonal's start is the end at the column. Its
			// direction therefore follows which end meets the column, not how the beam was placed.
			if( diagMidPointEnd == eBeamEnd.eBeamStart )
			{
				vecDiag.Multiply(-1.0);
			}

			IPlane  planeDiag = new planeClass();

			bool bRotated;
			// When bRotated comes back true, the roles of the diagonal's mid Y and Z axes swap.
			// dummyVector1 is the direction for the gusset width search and the Whitmore ends;
			// dummyVector2 is the direction for the stiffener width search.
			Utils.isMainBeamRotated( diagonal, leftColumn, out bRotated, true );
			
			IVector3d dummyVector1, dummyVector2;

			dummyVector1 = diagonal.PhysicalCSMid.ZAxis;
			dummyVector2 = diagonal.PhysicalCSMid.YAxis;
			
			if( bRotated )
			{
				dummyVector1 = diagonal.PhysicalCSMid.YAxis;
				dummyVector2 = diagonal.PhysicalCSMid.ZAxis;
			}

			IPoint3d  directionLinePoint = gussetCS.Origin;
			IPlane   directionPlane     = new planeClass();
			
			//5.7 figure out the direction line to find gusset end
			double moveDistance;

			if( 1 == m_nDiagIndex )
			{
				moveDistance = fillerData.dDist2Diag1;
			}
			
			else
			{
				moveDistance = fillerData.dDist2Diag2;
			}

			// The start point is shifted by moveDistance against the gusset Z axis. normalsOut is
			// then flipped back and normalized, which for a positive distance leaves a unit vector
			// along the original Z.
			normalsOut.Normalize();
			normalsOut.Multiply( -moveDistance );
			
			directionLinePoint.Add(normalsOut);
			
			//5.7.1 find the position of the point that has the max dist to gusset weld planein the column plane.
			normalsOut.Multiply(-1);
			normalsOut.Normalize();
			
			// The diagonal's four reference-axis points are first dropped onto a plane through the
			// column mid origin, normal to the diagonal, so that all of them start from one
			// section level.
			directionPlane.CreateFromPointAndNormal(leftColumn.PhysicalCSMid.Origin,vecDiag);
			
			IPoint3d tempPoint = null,ptend1,ptend2,ptend3,ptend4;
			IVector3d refAxisVector = null;

			diagonal.getRefAxisWCS( eProfRefAxis.eRefAxisLeftInner, ref tempPoint, ref refAxisVector );
			ptend1 = tempPoint;
			
			diagonal.getRefAxisWCS( eProfRefAxis.eRefAxisRightOuter, ref tempPoint, ref refAxisVector );
			ptend2 = tempPoint;
			
			diagonal.getRefAxisWCS( eProfRefAxis.eRefAxisRightInner, ref tempPoint, ref refAxisVector );
			ptend3 = tempPoint;
			
			diagonal.getRefAxisWCS( eProfRefAxis.eRefAxisLeftOuter, ref tempPoint, ref refAxisVector );
			ptend4 = tempPoint;
			
			ptend1.orthoProject( directionPlane );
			ptend2.orthoProject( directionPlane );
			ptend3.orthoProject( directionPlane );
			ptend4.orthoProject( directionPlane );
			
			
			// Each point is projected along vecDiag onto the rebuilt plane through the shifted
			// point. The point with the longest travel is taken as the outermost corner and
			// becomes directionLinePoint.
			directionPlane.CreateFromPointAndNormal( directionLinePoint,normalsOut );
			
			IPoint3d tempPoint1Proj,tempPoint2Proj,tempPoint3Proj,tempPoint4Proj;
			
			tempPoint1Proj = new Point3dClass();
			tempPoint2Proj = new Point3dClass();
			tempPoint3Proj = new Point3dClass();
			tempPoint4Proj = new Point3dClass();
			
			tempPoint1Proj.setFrom(ptend1);
			tempPoint1Proj.Project(directionPlane,vecDiag);
    		
			tempPoint2Proj.setFrom(ptend2);
			tempPoint2Proj.Project(directionPlane,vecDiag);
    		
			tempPoint3Proj.setFrom(ptend3);
			tempPoint3Proj.Project(directionPlane,vecDiag);
    		
			tempPoint4Proj.setFrom(ptend4);
			tempPoint4Proj.Project(directionPlane,vecDiag);
    		
			// Starting at double.MinValue makes the first point always taken. A later point
			// replaces it only when strictly farther, so on a tie the earlier point wins.
			double tempmax = double.MinValue;
			double tempdistance = ptend1.DistanceTo(tempPoint1Proj);
			
			if( tempmax < tempdistance )
			{
				tempmax = tempdistance;
				directionLinePoint = tempPoint1Proj;
			}

			tempdistance = ptend2.DistanceTo(tempPoint2Proj);
			
			if( tempmax < tempdistance )
			{
				tempmax = tempdistance;
				directionLinePoint = tempPoint2Proj;
			}

			tempdistance = ptend3.DistanceTo(tempPoint3Proj);
			
			if( tempmax < tempdistance )
			{
				tempmax = tempdistance;
				directionLinePoint = tempPoint3Proj;
			}
			
			tempdistance = ptend4.DistanceTo(tempPoint4Proj);
			
			if( tempmax < tempdistance )
			{
				tempmax = tempdistance;
				directionLinePoint = tempPoint4Proj;
			}

			//5.7.2 construct this plane, passing through the outermost point of the three points. 
			planeDiag.CreateFromPointAndNormal( directionLinePoint, vecDiag );

			//5.7.3 get the gusset weld plane's  normal and a point on it, gussetCSOrigin      
			IPoint3d  gussetPoint4Width  = new Point3dClass();

            ILine3d varLine = new Line3dClass();
            // Of the first and last hits of this line on the diagonal's bounding box, the one
            // farther from directionLinePoint becomes gussetPoint4Width. When there is no hit, the
            // method returns with every output still 0.
            varLine.CreateFromVectorAndPoint( directionLinePoint, dummyVector1 );
			
			//5.7.4 construct this line,and intersect this line with diagonal,and get the point.
			
			try
			{
                IAstModeler Modeler5_7 = diagonal.getAstModeler( eBodyContext.aeBoundingBox );
				IPoint3dArray ptList = Modeler5_7.intersectWithLine( varLine );
				
				if( ptList.Count > 0 )
				{
					double dis1 = ptList[0].DistanceTo( directionLinePoint );
					double dis2 = ptList[ptList.Count-1].DistanceTo( directionLinePoint );
					
					if( dis1 > dis2 )
					{
						gussetPoint4Width.setFrom( ptList[0] );
					}

					else
					{
						gussetPoint4Width.setFrom( ptList[ptList.Count-1] );
					}
				}
				
				else
				{
					return;
				}
			}
			catch( Exception )
			{
                // If the body intersection throws, the hit is sought on the diagonal's outer
                // profile polygon instead. The polygon is placed at the end meeting the column and
                // flattened onto a plane through directionLinePoint normal to the diagonal.
                IProfType profType = diagonal.getProfType();
                IAugPolygon3d section = profType.getOuterAugPolygon( true, 0.0001, false, false );
                section.TransformBy( diagonal.getMatSysAsXY2Sys() );

				if( diagMidPointEnd == eBeamEnd.eBeamStart )
				{
					section.TransformBy( diagonal.PhysicalCSStart.Matrix3d );
				}
				
				else
				{
					section.TransformBy( diagonal.PhysicalCSEnd.Matrix3d );
				}

				IPlane  plane5_7 = new planeClass();
				plane5_7.CreateFromPointAndNormal( directionLinePoint, diagonal.PhysicalCSMid.XAxis );
				section.orthoProject(plane5_7);
				IPoint3dArray tempPtArray = section.IntersectWithCurve( varLine );
				
				if( tempPtArray.Count > 0 )
				{
					/// Trovo l'intersezione dell'asse diagonale con il contorno
					double dis1 = tempPtArray[0].DistanceTo( directionLinePoint );
					double dis2 = tempPtArray[tempPtArray.Count-1].DistanceTo( directionLinePoint );
					
					if( dis1 > dis2 )
					{
						gussetPoint4Width.setFrom( tempPtArray[0] );
					}

					else
					{
						gussetPoint4Width.setFrom( tempPtArray[tempPtArray.Count-1] );
					}
				}
				
				else
				{
					return;
				}

				// Here the hit only fixes a direction. gussetPoint4Width restarts at
				// directionLinePoint and moves along that direction by the diagonal's flange width
				// when its mid Y axis is parallel to the column's Y or Z axis, and otherwise by
				// its depth.
				IVector3d vector5_7 = gussetPoint4Width.Subtract( directionLinePoint );
				IVector3d linedirection5_7 = diagonal.PhysicalCSMid.YAxis;
				IVector3d tempDir = leftColumn.PhysicalCSMid.YAxis;
				IVector3d tempDir2 = leftColumn.PhysicalCSMid.ZAxis;
				
				bool isrotated = linedirection5_7.IsParallelWith(tempDir);
				bool isdisrotated = linedirection5_7.IsParallelWith(tempDir2);
				
				IProfType profType5_7 = diagonal.getProfType();
				double column_width = 0.0;
				
				if( isrotated || isdisrotated )
				{
					column_width = profType5_7.getGeometricalData( eProfCommonData.eProfCmnFlangeWidth );
				}

				else
				{
					column_width = profType5_7.getGeometricalData( eProfCommonData.eProfCmnDepth );
				}
				
				gussetPoint4Width.setFrom(directionLinePoint);
				vector5_7.Normalize();
				vector5_7.Multiply(column_width);
				gussetPoint4Width.Add(vector5_7);
			}
			
			// normalsOut was scaled and flipped above, so it and the origin are read again from
			// gussetCS before the weld plane is built.
			normalsOut = gussetCS.ZAxis;
			gussetCSOrigin = gussetCS.Origin;
			
			// L1 to L3 are measured from this section: diagMidPoint moved onto the plane through
			// the outermost point, normal to the diagonal.
			diagMidPoint.orthoProject(planeDiag);
			
			//5.9 	 Figure out the distance who equals the weld length from Dist1 ,which bases on the latest midPointGussetProj
			//	5.9.1 construct the plange  for the diagonal on column
			IPlane  planeDiag2 = new planeClass();
			IPlane  whitmorePlane = new planeClass();
			// planeDiag2 is the gusset weld plane, and every buckling length ends on it.
			planeDiag2.CreateFromPointAndNormal(gussetCSOrigin,normalsOut);

			//5.9.2 construct the plange  for diagonal on column, which has the vector of (gussetPoint4Width-directionLinePoint)
			IVector3d diagLineVector = gussetPoint4Width.Subtract(directionLinePoint);
			whitmorePlane.CreateFromPointAndNormal(gussetPoint4Width,diagLineVector);

			vecDiag.Normalize();

			// A zero bolt distance leaves vecDiag at unit length rather than scaling it to zero,
			// so it still gives a direction for the projections below.
			double dDistBolt = ( 1 == m_nDiagIndex ) ? fillerData.dDistBoltDiag1 : fillerData.dDistBoltDiag2;

			if( dDistBolt != 0.0 )
			{
				vecDiag.Multiply( dDistBolt );
			}
			
			IPoint3d p13 = new Point3dClass();
			p13.setFrom( diagMidPoint );
			p13.Add( vecDiag );
			
			IPoint3d p15 = new Point3dClass();
			p15.setFrom( p13 );
			p15.Project( planeDiag2, vecDiag );

			// L1 is the run along the diagonal to the weld plane, measured from the section centre
			// shifted by the bolt distance.
			dL1 = p13.DistanceTo( p15 );

			IPoint3d p16 = new Point3dClass();
			IPoint3d p17 = new Point3dClass();
			IPoint3d p18 = new Point3dClass();
			IPoint3d p19 = new Point3dClass();
			IPoint3d p20 = new Point3dClass();
			
			p16.setFrom( diagMidPoint );
			p17.setFrom( diagMidPoint );
			p16.Add( vecDiag );
			p17.Add( vecDiag );
			
			// p16 and p17 lie half the Whitmore width to each side along dummyVector1, and each is
			// projected along the diagonal onto the weld plane. With runs of 120 and 180, L2 =
			// 120, L3 = 180, and p20 is the point with the 120 run.
			dummyVector1.Normalize();
			dummyVector1.Multiply( dWhitmoreLength/2 );
			p16.Add( dummyVector1 );
			
			dummyVector1.Normalize();
			dummyVector1.Multiply( -dWhitmoreLength/2 );
			p17.Add( dummyVector1 );
			
			// These two steps return dummyVector1 to a unit vector in its first direction.
			dummyVector1.Multiply( -1 );
			dummyVector1.Normalize();
			
			p18.setFrom( p16 );
			p18.Project( planeDiag2, vecDiag );
			p19.setFrom( p17 );
			p19.Project( planeDiag2, vecDiag );
			
			dL2 = Math.Min( p16.DistanceTo(p18), p17.DistanceTo(p19) );
			dL3 = Math.Max( p16.DistanceTo(p18), p17.DistanceTo(p19) );

			if( p16.DistanceTo(p18) < p17.DistanceTo(p19) )
			{
				p20.setFrom( p16 );
			}
			
			else
			{
				p20.setFrom( p17 );
			}
			
			IPoint3d vectorstart = new Point3dClass();
			vectorstart.setFrom( diagMidPoint );
			vectorstart.Add( vecDiag );
			
			// vector points from the shifted centre out to the shorter Whitmore end. dLWhitmore is
			// the distance from p20 to the first bounding-box hit along it, in the order
			// Utils.SortPoints gives; with no hit it stays 0.
			IVector3d vector = p20.Subtract(vectorstart);
			ILine3d  varline = new Line3dClass();
			varline.CreateFromVectorAndPoint(p20, vector);
			
            try
            {
                IAstModeler diagBodyModeler = diagonal.getAstModeler( eBodyContext.aeBoundingBox );
                IPoint3dArray ptArray = diagBodyModeler.intersectWithLine( varline );
    			
                if( ptArray.Count > 0 )
                {
					Utils.SortPoints( ref ptArray, vector );
    				
					double dWhitmoreDist2d = p20.DistanceTo(ptArray[0]);
				
					dLWhitmore = dWhitmoreDist2d;
				}
            }
			catch( Exception )
			{
				// If that intersection throws, the two width points found earlier, each shifted by
				// vecDiag, take the place of the hits, and the first one after sorting is used.
				IPoint3dArray tmpArray = new Point3dArrayClass();
				IPoint3d tmp1 = new Point3dClass();
				IPoint3d tmp2 = new Point3dClass();
				tmp1.setFrom(gussetPoint4Width);
				tmp1.Add(vecDiag);
				
				tmp2.setFrom(directionLinePoint);
				tmp2.Add(vecDiag);
				
				tmpArray.Add(tmp1);
				tmpArray.Add(tmp2);
				Utils.SortPoints( ref tmpArray, vector );
				
				double dWhitmoreDist2d = p20.DistanceTo( tmpArray[0] );
				
				dLWhitmore = dWhitmoreDist2d;
			}
			
			//5.12 stiff thickness
            //5.12.1 get the outsign CS
            IVector3d stiffFrontNormal, stiffLocalXAxis = null, stiffLocalYAxis, stiffLocalZAxis, stiffCSYAxis;
            IPoint3d stiffFirstPoint = null, stiffSecondPoint = null;
            eBeamEnd statrEnd = default(eBeamEnd);

            // The cut system is fetched again. statrEnd reports which diagonal end meets the
            // column for the stiffener geometry.
            diagonal.getCutOuterCS( true, leftColumn, ref gussetCS, ref colCS, ref statrEnd, ref colMidPointEnd, true );
            
            stiffFrontNormal = gussetCS.ZAxis;
            stiffFrontNormal.Multiply(-1);
            stiffFrontNormal.Normalize();
            
            IPoint3d p27, p28;

            // stiffLocalXAxis runs from the diagonal's end at the column toward its other end.
            if( statrEnd == eBeamEnd.eBeamEnd )
            {
                p27 = diagonal.EndPoint;
                p28 = diagonal.StartPoint;
            }

            else
            {
                p28 = diagonal.EndPoint;
                p27 = diagonal.StartPoint;
            }
            
            stiffLocalXAxis = p28.Subtract(p27);
            stiffLocalXAxis.Normalize();

            // A diagonal lying along the gusset normal gives a zero cross product, so no stiffener
            // frame can be built. The method then returns with both stiffener widths still 0.
            bool bParallel = stiffFrontNormal.IsParallelWith(stiffLocalXAxis);
            
            if( bParallel )
            {
                return;
            }
            
            // stiffCSYAxis, normal to both the gusset face and the diagonal, is the direction used
            // to sort every stiffener point.
            stiffCSYAxis = stiffFrontNormal.CrossProduct(stiffLocalXAxis);

            stiffCSYAxis.Normalize();
            stiffLocalZAxis = stiffCSYAxis.CrossProduct(stiffLocalXAxis);
            stiffLocalZAxis.Normalize();
            stiffLocalYAxis = stiffCSYAxis.CrossProduct(stiffFrontNormal);
            stiffLocalYAxis.Normalize();
            stiffLocalXAxis = stiffFrontNormal.CrossProduct(stiffLocalYAxis);
            stiffLocalXAxis.Normalize();
            
            try
            {
                IAstModeler bodyModelColumn = diagonal.getAstModeler( eBodyContext.aePhantom );
                varLine.CreateFromVectorAndPoint( diagMidPoint, dummyVector2 );
                // The line through the section centre along dummyVector2 crosses the diagonal's
                // phantom body. After sorting, the first and last hits bound the diagonal in that
                // direction.
                IPoint3dArray intersectPointList =  bodyModelColumn.intersectWithLine(varLine );
                stiffLocalZAxis.Multiply(-1);

                if( intersectPointList.Count > 0 )
                {
                    Utils.SortPoints( ref intersectPointList, stiffCSYAxis );
    				
                    stiffFirstPoint = intersectPointList[0];
                    stiffSecondPoint = intersectPointList[intersectPointList.Count-1];

                    IPoint3d tempP = new Point3dClass();
                    IVector3d stiffIntersectVector;
                    double tempDist;
    				
                    // For a centred gusset, the first hit moves to the midpoint of the two hits.
                    // Adding minus half their distance times the unit vector from second to first
                    // lands halfway between them.
                    if( fillerData.nGussetPlCentered != 0 )
                    {
                        stiffIntersectVector = stiffFirstPoint.Subtract(stiffSecondPoint);
                        tempDist = stiffFirstPoint.DistanceTo(stiffSecondPoint)/2.0;
                        stiffIntersectVector.Normalize();
                        stiffIntersectVector.Multiply(-tempDist);
                        stiffFirstPoint.Add(stiffIntersectVector);
                    }

                    // tempP is that point projected along the diagonal onto a plane through the
                    // column mid origin, parallel to the gusset face. Both stiffener widths are
                    // measured from tempP.
                    planeDiag.CreateFromPointAndNormal( leftColumn.PhysicalCSMid.Origin, normalsOut );
                    stiffFirstPoint.Project(planeDiag,vecDiag);
                    tempP.setFrom(stiffFirstPoint);
                    
                    // The column's bounding box is cut by a line through tempP along dummyVector2.
                    // After sorting, the first and last hits give the room on each side.
                    IAstModeler diagBodyModeler = leftColumn.getAstModeler( eBodyContext.aeBoundingBox );
                    varLine.CreateFromVectorAndPoint( stiffFirstPoint, dummyVector2 );
    				
                    intersectPointList = diagBodyModeler.intersectWithLine( varLine );

                    if( intersectPointList.Count > 0 )
                    {
                        stiffFirstPoint = intersectPointList[0];
                        stiffSecondPoint = intersectPointList[intersectPointList.Count-1];
                        Utils.SortPoints( ref intersectPointList, stiffCSYAxis );
                        stiffFirstPoint = intersectPointList[0];
                        stiffSecondPoint = intersectPointList[intersectPointList.Count-1];
                        dStiff1Width = stiffFirstPoint.DistanceTo(tempP);
                        dStiff2Width = stiffSecondPoint.DistanceTo(tempP);
    					
                        if( fillerData.nGussetPlCentered != 0 )
                        {
                            // A centred plate takes half its thickness off each side, and
                            // nStiffener 1 or 2 drops the second or first width. Widths of 150 and
                            // 150 with a plate 20 thick become 140 and 140, or 140 and 0 for
                            // nStiffener 1.
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness/2.0;
                            dStiff2Width = dStiff2Width - fillerData.dPlateThickness/2.0;
                            
                            if( fillerData.nStiffener == 1 )
                            {
                                dStiff2Width = 0.0;
                            }
                            
                            else if( fillerData.nStiffener == 2 )
                            {
                                dStiff1Width = 0.0;
                            }
    						
                        }
                        
                        else
                        {
                            // For a plate that is not centred, the full plate thickness comes off
                            // the first width. The exception is nStiffener 2, which drops the
                            // first width and keeps the second as measured.
                            if( fillerData.nStiffener == 1 )
                            {
                                dStiff2Width = 0.0;
                                dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                            }
                            
                            else if( fillerData.nStiffener == 2 )
                            {
                                dStiff1Width = 0.0;
                            }
                            
                            else
                            {
                                dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                            }
                        }
                    }
                }
            }
            catch( Exception )
            {
                // If the phantom-body route throws, the hits come from the diagonal's outer
                // profile polygon instead. It is placed at the end given by statrEnd and flattened
                // onto the section plane through diagMidPoint.
                IProfType profType = diagonal.getProfType();
                IAugPolygon3d section = profType.getOuterAugPolygon( true, 0.0001, false, false );
                section.TransformBy( diagonal.getMatSysAsXY2Sys() );

                if( statrEnd == eBeamEnd.eBeamStart )
                {
                    section.TransformBy( diagonal.PhysicalCSStart.Matrix3d );
                }
                
                else
                {
                    section.TransformBy( diagonal.PhysicalCSEnd.Matrix3d );
                }

                IPlane plane = new planeClass();
                IPoint3dArray ptArray;
                plane.CreateFromPointAndNormal( diagMidPoint, vecDiag );
                varLine.CreateFromVectorAndPoint( diagMidPoint, dummyVector2 );
                section.orthoProject(plane);
                ptArray = section.IntersectWithCurve( varLine );

                if( ptArray.Count > 0 )
                {
                    Utils.SortPoints( ref ptArray, stiffCSYAxis );
                    stiffFirstPoint = ptArray[0];
                    stiffSecondPoint = ptArray[ptArray.Count-1];

                    IPoint3d tempP = new Point3dClass();
                    IVector3d stiffIntersectVector;
                    double tempDist;
                    
                    if( fillerData.nGussetPlCentered != 0 )
                    {
                        stiffIntersectVector = stiffFirstPoint.Subtract(stiffSecondPoint);
                        tempDist = stiffFirstPoint.DistanceTo(stiffSecondPoint)/2.0;
                        stiffIntersectVector.Normalize();
                        stiffIntersectVector.Multiply(-tempDist);
                        stiffFirstPoint.Add(stiffIntersectVector);
                    }

                    planeDiag.CreateFromPointAndNormal( leftColumn.PhysicalCSMid.Origin, normalsOut );
                    stiffFirstPoint.Project(planeDiag,vecDiag);
                    tempP.setFrom(stiffFirstPoint);
                    
                    IPoint3d sweepStartPoint = leftColumn.PhysicalCSMid.Origin;
                    IVector3d refAxisY = diagonal.PhysicalCSMid.YAxis;
                    IVector3d refAxisZ = diagonal.PhysicalCSMid.ZAxis;
                    IVector3d columnAxisY = leftColumn.PhysicalCSMid.YAxis;
                    
                    bool isrotated = columnAxisY.IsParallelWith(refAxisY);
                    bool isdisrotated = columnAxisY.IsParallelWith(refAxisZ);

                    // In this branch the room beside the plate comes from the column profile. Its
                    // flange width is used when the column's mid Y axis is parallel to the
                    // diagonal's Y or Z axis, and its depth otherwise.
                    IProfType profType5_7 = leftColumn.getProfType();
                    double column_width = 0.0;
                    
                    if( isrotated || isdisrotated )
                    {
                        column_width = profType5_7.getGeometricalData( eProfCommonData.eProfCmnFlangeWidth );
                    }

                    else
                    {
                        column_width = profType5_7.getGeometricalData( eProfCommonData.eProfCmnDepth );
                    }

                    IPoint3d sweepPt1 = new Point3dClass();
                    IPoint3d sweepPt2 = new Point3dClass();
                    IPlane stiffPlane = new planeClass();
                    
                    // The column mid origin is moved onto the plane through the adjusted point,
                    // normal to the column axis. Half the column width is then laid off on each
                    // side along dummyVector2, so a 300 wide column puts the two points 150 either
                    // side.
                    stiffPlane.CreateFromPointAndNormal( stiffFirstPoint, leftColumn.PhysicalCSMid.XAxis );
                    sweepStartPoint.orthoProject( stiffPlane );
                    
                    sweepPt1.setFrom(sweepStartPoint);
                    sweepPt2.setFrom(sweepStartPoint);
                    dummyVector2.Normalize();
                    dummyVector2.Multiply( column_width/2.0 );
                    sweepPt1.Add(dummyVector2);
                    dummyVector2.Multiply(-1);
                    
                    sweepPt2.Add(dummyVector2);
                    
                    IPoint3dArray tempArray = new Point3dArrayClass();
                    tempArray.Add(sweepPt2);
                    tempArray.Add(sweepPt1);
    				
                    // This restores dummyVector2's first sign, though it stays scaled to half the
                    // column width.
                    dummyVector2.Multiply(-1);
                    
                    stiffFirstPoint = tempArray[0];
                    stiffSecondPoint = tempArray[1];
                    Utils.SortPoints( ref tempArray, stiffCSYAxis );
                    
                    stiffFirstPoint = tempArray[0];
                    stiffSecondPoint = tempArray[1];
                    
                    dStiff1Width = stiffFirstPoint.DistanceTo(tempP);
                    dStiff2Width = stiffSecondPoint.DistanceTo(tempP);
                    
                    // The same plate-thickness and nStiffener adjustments as in the
                    // body-intersection branch apply here.
                    if( fillerData.nGussetPlCentered != 0 )
                    {
                        dStiff1Width = dStiff1Width - fillerData.dPlateThickness/2.0;
                        dStiff2Width = dStiff2Width - fillerData.dPlateThickness/2.0;
                        
                        if( fillerData.nStiffener == 1 )
                        {
                            dStiff2Width = 0.0;
                        }
                        
                        else if( fillerData.nStiffener == 2 )
                        {
                            dStiff1Width = 0.0;
                        }
                    }

                    else
                    {
                        if( fillerData.nStiffener == 1 )
                        {
                            dStiff2Width = 0.0;
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                        }
                        
                        else if( fillerData.nStiffener == 2 )
                        {
                            dStiff1Width = 0.0;
                        }
                        
                        else
                        {
                            dStiff1Width = dStiff1Width - fillerData.dPlateThickness;
                        }
                    }
                }
            }
		}

		#endregion
	}
}
