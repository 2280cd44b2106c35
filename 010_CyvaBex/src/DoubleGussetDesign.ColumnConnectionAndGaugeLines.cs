/*
 * Builds the bolt patterns, strength checks and geometry helpers for the side of a double-gusset
 * joint that meets the column, using input object 0 as the column and input 1 or the last input as
 * a diagonal. The two pattern builders fill a RectangularBoltPattern row by row and column by
 * column from the joint's filler data. The plate and weld checks then read that pattern, the
 * gusset length at the column and the force arrays at a given torsor index, and return a joint
 * status. computeDistToGaugeLines4Angles relies on splitGaugePoints, pointsOnSameSideOfPlane and
 * getHighestPt to measure how far a diagonal's gauge line lies from its profile corner.
 * setSituationPresizeValues reads the bolt and diagonal-distance parameters back into the filler
 * data.
 */
using System;
using AstSTEELAUTOMATIONLib;
using ValsaVel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DSCROOTSCOMLib;

namespace CyvaBex
{
	public partial class DoubleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
	{
		/// <summary>
		/// Fills the pattern so that its row distances, added up, run the gusset length at the
		/// column, and its column distances run the column width. Each distance array holds one
		/// more entry than there are bolts in that direction: an edge distance, then the spacings,
		/// then a closing edge distance.
		/// </summary>
		private void getBoltPatternOnColumn(JointFillerData fillerData, out RectangularBoltPattern BoltPattern)
		{
			// the default
			BoltPattern = new RectangularBoltPattern (m_DesignSystem, 0, 0, 16, 2);
			// the gusset center bolts are both a from the diagonal centerline
			int NGColumnBolts = (fillerData.nBoltsInGroup1Along + fillerData.nBoltsInGroup2Along);
			int NGEndBolts;
			// With bolts on both sides of the column centre, the count across doubles. If the
			// trusquinage is zero, the two inner bolts fall on the same line and are counted once.
			// For example, 2 across gives 4 with a trusquinage, or 3 without.
			if(fillerData.nCreateBoltsInside == 1)
			{
				NGEndBolts = 2*fillerData.nNoBoltsAcross-((fillerData.dTrusquinage==0)?(1):(0));
			}
			else
			{
				NGEndBolts = fillerData.nNoBoltsAcross;
			}
			BoltPattern = new RectangularBoltPattern (m_DesignSystem,
				NGColumnBolts,NGEndBolts,
				fillerData.dBGDiameter,2);
			// the first of the column bolts is setback by this amount dDistGussetBoltAlong from the diagonal centerline
			double Ra;
			// Position 0 places the first column row by the bolt distance from the centre, less
			// half the gap between groups and the length of group 1. For example, 200 - 100/2 -
			// (3-1)*50 = 50.
			if(fillerData.nBoltsPositionAlong == 0)
				Ra = dDistanceBoltsFromCenter - (fillerData.dDistBtwGroups/2) - (fillerData.nBoltsInGroup1Along-1)*fillerData.dDist4Gr1;
			else
				Ra = fillerData.dDistGussetBoltAlong;
			// Ra is clamped at zero so that no negative edge distance reaches the pattern.
			if (Ra <0) Ra = 0;
			// the last row of bolts is a from the edge of the gusset
			double Ru = m_dGussetLengthAtColumn - Ra - fillerData.dDistBtwGroups - (fillerData.nBoltsInGroup1Along-1)*fillerData.dDist4Gr1 -
				(fillerData.nBoltsInGroup2Along-1)*fillerData.dDist4Gr2;
			// Ru takes whatever gusset length is left after Ra and both groups. For example, 600 -
			// 50 - 100 - 2*50 - 1*60 = 290.
			if(Ru<0) Ru = 0;
			// (1) distances in rows(along)
			// This is from the diagonal centerline to the centerline of
			//buttom row	
			BoltPattern.IntermedDistRows[0] = Ra;
			//the group 1
			for(int i=1; i < fillerData.nBoltsInGroup1Along; i++)
				BoltPattern.IntermedDistRows[i] = fillerData.dDist4Gr1;
			// the row distance 1 2
			BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along] = fillerData.dDistBtwGroups;
			//the group 2
			for( int i=fillerData.nBoltsInGroup1Along+1; i < fillerData.nBoltsInGroup1Along+fillerData.nBoltsInGroup2Along; i++)
				BoltPattern.IntermedDistRows[i] = fillerData.dDist4Gr2;
			//the last row distance from the end of the gusset, to the centerline from the bottom most row
			BoltPattern.IntermedDistRows[fillerData.nBoltsInGroup1Along+fillerData.nBoltsInGroup2Along] = Ru;
			// (2) distances in columns(across)
			// the first distance here is to the centerline of
			//the first upper-half bottom row
			// the center of the element here
			bool bIsRotated=false;
			double width;
            // The rotation test decides whether the column's flange width (B) or its depth (H) is
            // the dimension the bolts are laid out across.
            Utils.isMainBeamRotated(
                (IBeam)m_joint.InputObjects[0],
                (IBeam)m_joint.InputObjects[1],
                out bIsRotated,true);
			if(!bIsRotated)
				width = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfB);
			else
				width = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfH);
			// CDtrus is the outer edge distance: half the width, less the trusquinage and the span
			// of one half's bolts. For example, 300/2 - 40 - (2-1)*80 = 30.
			double CDtrus = width/2 - fillerData.dTrusquinage - 
				(fillerData.nNoBoltsAcross-1)*fillerData.dDistBtwBoltsAcross;
			// Two cases here according to weldstantion of trusquinage
			double Tb;
			if(fillerData.nCreateBoltsInside == 1)
			{
				Tb = 2*fillerData.dTrusquinage;
			}
			else
			{
				Tb = fillerData.dTrusquinage;
			}
			BoltPattern.IntermedDistCols[0] = CDtrus;

			// normal spacing in the first upper half
			for(int i = 1; i < fillerData.nNoBoltsAcross; i++)
			{
				BoltPattern.IntermedDistCols[i] = fillerData.dDistBtwBoltsAcross;
			}
			// these 2 are defined here to deal with ending the edge distance
			// of second bunch
			int m,n;
			// m is the index of the last half-row entry, and n is the index of the closing edge
			// entry. With 2 bolts across and a trusquinage of 40, the columns become 30, 80, 80,
			// 80, 30, which sum to the 300 width. With no trusquinage they become 70, 80, 80, 70,
			// because the centre bolt is shared.
			if(fillerData.dTrusquinage != 0)
			{
				m = fillerData.nNoBoltsAcross;
				n = 2*m;
				// Tb is the gap between the two inner bolts. It is twice the trusquinage when
				// bolts sit on both sides, because each inner bolt is set back by one trusquinage
				// from the centre.
				BoltPattern.IntermedDistCols[fillerData.nNoBoltsAcross] = Tb;
			}
			else
			{
				m = fillerData.nNoBoltsAcross-1;
				n = 2*fillerData.nNoBoltsAcross-1;
			}

			if(fillerData.nCreateBoltsInside == 1)
			{
				// the second upper-half normal spacing
				for( int i = m+1; i < n; i++)
				{
					BoltPattern.IntermedDistCols[i] = fillerData.dDistBtwBoltsAcross;
				}
				//the edge distance at the second upper-half
				BoltPattern.IntermedDistCols[n] = CDtrus;
			}
			double TolHoles;
			// Both connected parts get round holes of bolt diameter plus the default tolerance.
			// For example, 20 + 2 = 22, with no offset.
			TolHoles = (double)Utils.getDefaultDBL("C401_HoleTolerance");
			for(int i = 0; i < 2;i++)
			{
				BoltPattern.Hole.HorizLength[i] = fillerData.dBGDiameter + TolHoles;
				BoltPattern.Hole.VertLength[i] = fillerData.dBGDiameter + TolHoles;
				BoltPattern.Hole.HorizOffset[i] = 0;
				BoltPattern.Hole.VertOffset[i] = 0;
			}
		}

		/// <summary>
		/// Lays out two bolt columns for an end plate on the column. fillerData is passed by ref
		/// because the bolt count can be raised here, and that new count is also written back to
		/// the joint parameter so that later runs see it. The left and right offsets are worked out
		/// for each width layout, but the method ends by setting both to zero.
		/// </summary>
		private void getBoltPatternOnColumn_PlateConnection(
			ref JointFillerData fillerData,
			out RectangularBoltPattern BoltPattern,
			bool bIncreaseNumberOfRows,
			out double dLeftOffset,
			out double dRightOffset)
		{
			dLeftOffset = 0;
			dRightOffset = 0;
			// the default
			if(bIncreaseNumberOfRows)
			{
				fillerData.nNumberOfBolts = fillerData.nNumberOfBolts + 1;
				// The joint parameter is updated together with the filler data, so that both keep
				// the same row count.
				m_joint.SetJointParam(fillerData.nNumberOfBolts, "NumberOfBolts");
			}

			BoltPattern = new RectangularBoltPattern (m_DesignSystem,
				fillerData.nNumberOfBolts,2,
				fillerData.dBoltsDiameter,2);

			// (1) Set number of bolts in each row
			// (a)compute pg9 height
			double dHeightPg9 = 0;
			// Plate height comes from the layout mode: 0 is the gusset length at the column, 1 is
			// the typed height, 2 is the gusset length plus both offsets, and any other value is
			// the two edge distances plus the bolt span.
			if(fillerData.nHeightLayoutPg9 == 0)
			{
				dHeightPg9 = m_dGussetLengthAtColumn;
			}
			else if(fillerData.nHeightLayoutPg9 == 1)
			{
				dHeightPg9 = fillerData.dHeightPg9;
			}
			else if(fillerData.nHeightLayoutPg9 == 2)
			{
				dHeightPg9 = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
			}
			else
			{
				dHeightPg9 = fillerData.dEdgeDistance3 + fillerData.dEdgeDistance4 + 
					(fillerData.nNumberOfBolts-1)*fillerData.dIntermediateDistance;

			}
			// (b)compute distances between bolts
			double dRemainingHeight =0 ;
			if(fillerData.nHeightLayoutPg9 != 3)
			{
				// The bolt span is centred on the plate height, and dOffset2 then shifts it. For
				// example, with H=400 and 4 bolts at 80, the edge is (400-240)/2 = 80. With an
				// offset of 10, the first entry is 70.
				double dBoltsEdgeDist = (dHeightPg9 - (fillerData.nNumberOfBolts-1)*fillerData.dIntermediateDistance)/2;
				dRemainingHeight += dBoltsEdgeDist - fillerData.dOffset2;
				BoltPattern.IntermedDistRows[0] = dBoltsEdgeDist - fillerData.dOffset2;
			}
			else
			{
				dRemainingHeight += fillerData.dEdgeDistance3;
				BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance3;
			}
			for(int i=1; i < fillerData.nNumberOfBolts; i++)
			{
				dRemainingHeight += fillerData.dIntermediateDistance;
				BoltPattern.IntermedDistRows[i] = fillerData.dIntermediateDistance;
			}
			// The last entry closes the height to exactly dHeightPg9. In the example above it is
			// 400 - (70 + 240) = 90, so the shift moves distance from one end to the other.
			BoltPattern.IntermedDistRows[fillerData.nNumberOfBolts] = dHeightPg9 - dRemainingHeight;

			// (2) Set number of bolts in each column
			bool bIsRotated = false;
			double dProfWidth = 0;
            Utils.isMainBeamRotated(
                (IBeam)m_joint.InputObjects[0],
                (IBeam)m_joint.InputObjects[1],
                out bIsRotated,true);
			// This uses B when the beam is not rotated and H when it is, the same choice as in
			// getBoltPatternOnColumn.
			if(!bIsRotated)
				dProfWidth = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfB);
			else
				dProfWidth = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfH);

			double dGaugeLine = 0;
			double dGauge;
			// When nBoltsOnGaugeLine is 1, the column profile's own gauge-line distance replaces
			// the typed gauge.
			if(fillerData.nBoltsOnGaugeLine == 1)
			{
				Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0],out dGauge,false);
			}
			else
			{
				dGauge = fillerData.dGauge;
			}
			// a)compute pg9 width
			if(fillerData.nWidthLayoutPg9 == 0) // layout on the width of column
			{
				dGaugeLine = dProfWidth;
				// The two columns are centred on the width and shifted by dOffset1. For example, a
				// width of 300, a gauge of 140 and an offset of 5 give 85, 140, 75.
				BoltPattern.IntermedDistCols[0] = (dGaugeLine - dGauge)/2 + fillerData.dOffset1;
				BoltPattern.IntermedDistCols[1] = dGauge;
				BoltPattern.IntermedDistCols[2] = (dGaugeLine - dGauge)/2 - fillerData.dOffset1;
			}
			else if(fillerData.nWidthLayoutPg9 == 1) // layout on the width of pg9 image
			{
				dGaugeLine = fillerData.dWidthPg9;
				dLeftOffset = (dGaugeLine - dProfWidth)/2;
				dRightOffset = dLeftOffset;
				BoltPattern.IntermedDistCols[0] = (dGaugeLine - dGauge)/2 + fillerData.dOffset1;
				BoltPattern.IntermedDistCols[1] = dGauge;
				BoltPattern.IntermedDistCols[2] = (dGaugeLine - dGauge)/2 - fillerData.dOffset1;
			}
			else if(fillerData.nWidthLayoutPg9 == 2) // layout on the offset
			{
				dGaugeLine = dProfWidth - fillerData.dWidthOffset1Pg9 - fillerData.dWidthOffset2Pg9;
				dLeftOffset = -fillerData.dWidthOffset1Pg9;
				dRightOffset = -fillerData.dWidthOffset2Pg9;
				if(fillerData.nBoltLayout == 1) // Symmetrical
				{
					BoltPattern.IntermedDistCols[0] = (dGaugeLine - dGauge)/2 + fillerData.dOffset1;
					BoltPattern.IntermedDistCols[1] = dGauge;
					BoltPattern.IntermedDistCols[2] = (dGaugeLine - dGauge)/2 - fillerData.dOffset1;
				}
				else // Gauge on beam center line
				{
					// In this mode the gauge stays centred on the column profile rather than on
					// the reduced plate width, so each edge distance is the profile half-margin
					// less that side's width offset, shifted by dOffset1 the other way.
					BoltPattern.IntermedDistCols[0] = (dProfWidth - dGauge)/2 - fillerData.dWidthOffset1Pg9 - fillerData.dOffset1;
					BoltPattern.IntermedDistCols[1] = dGauge;
					BoltPattern.IntermedDistCols[2] = (dProfWidth - dGauge)/2 - fillerData.dWidthOffset2Pg9 + fillerData.dOffset1;
				}
			}
			else // edge distance
			{
				// The plate width is built outward from the gauge. The offsets record how far each
				// typed edge distance goes past the profile half-margin.
				dGaugeLine = dGauge + fillerData.dEdgeDistance1 + fillerData.dEdgeDistance2;
				dLeftOffset = fillerData.dEdgeDistance1 - (dProfWidth - dGauge)/2;
				dRightOffset = fillerData.dEdgeDistance2 - (dProfWidth - dGauge)/2;
				BoltPattern.IntermedDistCols[0] = fillerData.dEdgeDistance1;
				BoltPattern.IntermedDistCols[1] = dGauge;
				BoltPattern.IntermedDistCols[2] = fillerData.dEdgeDistance2;
			}
			// (3) Set holes geometry
			double TolHoles;
			TolHoles = (double)Utils.getDefaultDBL("C401_HoleTolerance");
			for(int i = 0; i < 2 ;i++)
			{
				// Index 0 is slotted when nSlottedParts is 2 or 3, and index 1 when it is 1 or 3,
				// so 3 slots both parts and 0 slots neither.
				if((i == 0 && (fillerData.nSlottedParts == 2 || fillerData.nSlottedParts == 3)) ||
					(i == 1 && (fillerData.nSlottedParts == 1 || fillerData.nSlottedParts == 3)))
				{
					// Direction 0 puts the slot length and its offset on the horizontal axis. Any
					// other value puts them on the vertical axis. The other axis keeps a
					// round-hole size.
					if(fillerData.nSlotDirection == 0)
					{
						BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLength;
						BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + TolHoles;
						BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffset;
						BoltPattern.Hole.VertOffset[i] = 0;
					}
					else
					{
						BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + TolHoles;
						BoltPattern.Hole.VertLength[i] = fillerData.dSlotLength;
						BoltPattern.Hole.HorizOffset[i] = 0;
						BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffset;
					}
				}
				else
				{
					BoltPattern.Hole.HorizLength[i] = fillerData.dBoltsDiameter + TolHoles;
					BoltPattern.Hole.VertLength[i] = fillerData.dBoltsDiameter + TolHoles;
					BoltPattern.Hole.HorizOffset[i] = 0;
					BoltPattern.Hole.VertOffset[i] = 0;
				}
			}
			dLeftOffset = 0;
			dRightOffset = 0;
		}
		/// <summary>
		/// Runs a shear strength check on the column end plate, treated as an angle-like part with
		/// the given bolt pattern. It uses the shear value at nTorsorsIndex and turns the check's
		/// result into success (zero) or failure.
		/// </summary>
		private eJointStatus checkPlateOnColumn(
			JointFillerData fillerData,
			JointDesignReport Report,
			RectangularBoltPattern BoltPattern,
			bool bWeldedAtMain,
			int nTorsorsIndex)
		{
			eJointStatus Status = 0;

			double gusThick = 0;
			double gusLength = 0;
			gusThick = fillerData.dThicknessPg9;

			// In gusset layout, the plate length is the sum of every row distance, edges included.
			// That equals the full height the pattern was built for.
			if(fillerData.nCreateEndPlatePg9 == 2) // Gusset layout
			{
				if(BoltPattern.IntermedDistRows.Length > 0)
				{
					for(int i = 0 ;i < BoltPattern.IntermedDistRows.Length ;i++)
					{
						gusLength += BoltPattern.IntermedDistRows[i];
					}
				}
			}
			else
			{
				// Layout values other than 0 and 1, including 3, use the gusset length plus both
				// height offsets here.
				if(fillerData.nHeightLayoutPg9 == 0) // Beam layout
				{
					gusLength = m_dGussetLengthAtColumn;
				}
				else if(fillerData.nHeightLayoutPg9 == 1) // Text layout
				{
					gusLength = fillerData.dHeightPg9;
				}
				else
				{
					gusLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
				}
			}

			// USE HP1050LEFT MATERIAL FROM PLATE
			double fu = 0;
			double fy = 0;
			fu = m_PlateMaterial.Fu;
			fy = m_PlateMaterial.Fy;
			double width;
			// The plate width is always taken from B, whatever the column's rotation.
			width = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfB);
			
			bool blockShear = true;
			// When the plate is welded at the main member, block shear is not checked.
			if (bWeldedAtMain) 
				blockShear = false;

			Report.AddSection(Prompts.Instance["JCheck_ShearStrengthOfThePlate"]);
			AngleStrengthCheck PlateCheck = new AngleStrengthCheck(new UnitsManager(m_joint.Units),Report,m_NAStandard,
				BoltPattern,m_DesignSystem,gusThick,width,blockShear,gusLength, fu , fy, true);
			PlateCheck.NumberOfIdenticalConnObjs = 1;
			PlateCheck.UseSubSections = true;
			// Only the vertical shear force at this torsor index is passed to the check.
			Status = (int)(PlateCheck.Check(m_dfV[nTorsorsIndex])) == 0 ? eJointStatus.eSuccess : eJointStatus.eFailure;
			
			return Status;
		}

		/// <summary>
		/// Splits the bolt rows into an upper moment group and a lower shear group at the average
		/// row distance. It returns the distance between the centroids of the two groups and each
		/// group's bolt count, doubled for the two bolt columns. Worked example: 4 rows spaced 100,
		/// 100, 100 give an average of (0+100+200+300)/4 = 150. Rows at 0 and 100 form the moment
		/// group (centroid 50), and rows at 200 and 300 form the shear group (centroid 50 from the
		/// last row). This gives a distance of 300 - 50 - 50 = 200, with 4 and 4 bolts.
		/// </summary>
		private void computeBoltData4ColumnFlange_BeamSituation(RectangularBoltPattern BoltPattern, 
			out double dfDistBtwWeightCenters,
			out int nNumberOfMomentCapableBolts,
			out int nNumberOfShearCapableBolts)
		{
			// note that this part can be different for varying situations. In case of multiple situations,
			// take every situation's array and calculate shear/moment capable bolts individually
			// nNumberOfMomentCapableBolts and nNumberOfShearCapableBolts are an okay evaluation of the params
			dfDistBtwWeightCenters = 0.0;
			nNumberOfMomentCapableBolts = 0;
			nNumberOfShearCapableBolts = 0;

			// Only the spacings between bolt rows are copied, without the two edge entries, so
			// this buffer limits the pattern to 20 spacings. n is the number of bolt rows.
			double[] dfIntermedDist = new double[20];
			int n = BoltPattern.IntermedDistRows.Length-1;
			double lasts= 0;
			int i;
			for (i = 1; i< BoltPattern.IntermedDistRows.Length-1; i++)
			{
				dfIntermedDist[i-1] = BoltPattern.IntermedDistRows[i];
				lasts+=BoltPattern.IntermedDistRows[i];
			}
			
			double temp=0;
			double total=0;

			// Adds up each row's distance from the first row. The first row's distance of 0 adds
			// nothing, but it is still counted in the divide by n, so total is the mean row
			// position.
			for (i=0;i<n-1;i++)
			{
				total+=(dfIntermedDist[i]+temp);
				temp+=dfIntermedDist[i];
			}
			total /= n;
			
			double M=0;
			double LastM=0;
			bool ContinueFlag=false;
			temp=0;
			int k;
			// Walks down the rows until the running distance reaches the mean. M keeps the sum for
			// the rows before the crossing row, and the count includes the first row.
			for(k = 0; k < n-1; k++)
			{
				LastM=M;
				M+= dfIntermedDist[k]+temp;
				temp+=dfIntermedDist[k];

				if(temp>total|| Utils.Equals(temp,total))
				{
					M=LastM;
					nNumberOfMomentCapableBolts = k+1;
					if(!Utils.Equals(temp,total))
						break;
					else
					{
						ContinueFlag=true;
						break;
					}
				}
			}	
			// If no row reaches the average, nNumberOfMomentCapableBolts stays 0 and the division
			// is skipped.
			if(nNumberOfMomentCapableBolts > 0)
				M/=nNumberOfMomentCapableBolts;
		    double V=0;
			temp=0;
			// When the crossing row sits exactly on the average, it is taken out of the shear
			// group too.
			nNumberOfShearCapableBolts=n-nNumberOfMomentCapableBolts;
			if(ContinueFlag)
				nNumberOfShearCapableBolts-=1;

			// The shear rows are taken from the far end upward, and temp now measures distance
			// from the last row. V therefore ends as that group's centroid measured from the last
			// row.
			for(i = n-2; i >= n-nNumberOfShearCapableBolts; i--)
			{
				V+= dfIntermedDist[i]+temp;
				temp+=dfIntermedDist[i];
			}
			V/=nNumberOfShearCapableBolts;
			// lasts is the span from the first to the last row. Taking away both centroid offsets
			// leaves the distance between the two centroids.
			dfDistBtwWeightCenters = lasts-M-V;
			// Both counts are doubled because the pattern carries two bolts in each row.
			nNumberOfMomentCapableBolts *= 2;
			nNumberOfShearCapableBolts *= 2;
		}

		/// <summary>
		/// Checks the fillet weld between the gusset or end plate and the column. It runs the
		/// minimum-size, maximum-size and elastic strength checks against the forces at
		/// nTorsorsIndex.
		/// </summary>
		private eJointStatus checkWeldOnColumn( JointFillerData fillerData,
			JointDesignReport Report,
			int nTorsorsIndex)
		{
			// default status is eSuccess
			eJointStatus Status = eJointStatus.eSuccess;
			
			// USE HP1050LEFT MATERIAL FROM PLATE
			double g1Thickness = fillerData.dPlateThickness;
			double g1Width = m_dGussetLengthAtColumn;

			double WeldTh = fillerData.dBeamGussetWeldTh;

			// With an end plate, the plate thickness and height take the place of the gusset
			// values. Height layouts 0 and 3 keep the gusset length at the column.
			if(fillerData.nCreateEndPlatePg9 == 1)
			{
				g1Thickness = fillerData.dThicknessPg9;
				if(fillerData.nHeightLayoutPg9 == 1)
				{
					g1Width = fillerData.dHeightPg9;
				}
				else if(fillerData.nHeightLayoutPg9 == 2)
				{
					g1Width = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
				}
			}

			bool bIsRotated=false;
            Utils.isMainBeamRotated(
                (IBeam)m_joint.InputObjects[0],
                (IBeam)m_joint.InputObjects[1],
                out bIsRotated,true);
			// The weld's second face is the column flange, or the web when the column is rotated.
			// Each face is paired with its own material Fu.
			double g2Thickness;
			if(!bIsRotated)
				g2Thickness = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfTf);
			else
				g2Thickness = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfTw);
			
			int NumFaces = 2;
			
			double[] deltaT1 = new double[NumFaces];
			double[] myFu = new double[NumFaces];
			
			deltaT1[0] = g1Thickness;
			deltaT1[1] = g2Thickness;
			myFu[0] = m_PlateMaterial.Fu;
			myFu[1] = m_ColumnMaterial.Fu;
			WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.DoubleGusset,
				new UnitsManager(m_joint.Units),
				Report,
				m_NAStandard,
				m_DesignSystem,
				g1Width,
				WeldTh,
				m_dfFEXX,
				NumFaces,
				deltaT1,
				myFu, false);
			
			if(fillerData.nCreateEndPlatePg9 == 0)
			{
				// Without an end plate, nGussetPlCentered equal to 2 means two identical welded
				// gussets.
				WeldCheck.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
			}
			else
			{
				WeldCheck.NumberOfIdenticalConnObjs = 1;
			}
			
			// The three results are combined with a bitwise OR rather than replaced, so all three
			// checks run and each writes its part of the report.
			Status = (int)(WeldCheck.CheckMinWeldSize()) == 0 ? eJointStatus.eSuccess : eJointStatus.eFailure;

			Status |= (int)(WeldCheck.CheckMaxWeldSize()) == 0 ? eJointStatus.eSuccess : eJointStatus.eFailure;
			
			Status |= (int)(WeldCheck.CheckWeldStrength_ElasticMethod_Bracing(
				m_dfH[nTorsorsIndex],
				m_dfV[nTorsorsIndex],
				m_dfM[nTorsorsIndex])) == 0 ? eJointStatus.eSuccess : eJointStatus.eFailure;

			return Status;

		}
		/// <summary>
		/// Measures, for diagonal 1 (input 1) or the other diagonal (the last input), the distance
		/// from the profile's KLowLeft corner to the gauge line on the connected leg. When the
		/// measured vector does not line up with the expected axis, it falls back to half the
		/// distance to a reference axis.
		/// </summary>
		private double computeDistToGaugeLines4Angles(int nDiagIndex)
		{
			double dDist = 0;
			IBeam diagnBeam;
			IBeam mainBeam;
			mainBeam = (IBeam)m_joint.InputObjects[0];
			if(nDiagIndex == 1)
			{
				diagnBeam = (IBeam)m_joint.InputObjects[1];
			}
			else
			{
				diagnBeam = (IBeam)m_joint.InputObjects[m_joint.InputObjects.Count-1];
			}
			ICS3d mainBeamCS = mainBeam.PhysicalCSStart;
			ICS3d diagnBeamCS = diagnBeam.PhysicalCSStart;
			IVector3d vDirMainBeam = mainBeamCS.XAxis;
			IVector3d vDirDiagnBeam = diagnBeamCS.XAxis;
			IVector3d vNormalToIntersPlane = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
			IVector3d vTemp;
			IPoint3d originPrep;
			IPoint3d orgDiagnBeam;
			IVector3d vNormX = diagnBeamCS.XAxis;
			IVector3d vNormY = diagnBeamCS.YAxis;
			IVector3d vNormZ = diagnBeamCS.ZAxis;
			eBeamEnd mainBeamEnd = default(eBeamEnd);
			eBeamEnd diagnBeamEnd = default(eBeamEnd);

            ICS3d orgCSMain = null, orgCSdiagn = null;

            diagnBeam.getCutOuterCS(false,mainBeam,
                ref orgCSdiagn,
                ref orgCSMain,
                ref diagnBeamEnd,
                ref mainBeamEnd,true);

            orgDiagnBeam = orgCSdiagn.Origin;

            // The diagonal's direction is reversed when its cut end is on the column side, so that
            // the normal below keeps a consistent orientation.
            if(diagnBeamEnd == eBeamEnd.eEndAtPointOnColumnSide)
			{
				vDirDiagnBeam.Multiply(-1);
			}

			originPrep = orgDiagnBeam;
			// The cross product is the normal of the plane that holds the main member and diagonal
			// axes. vTemp lies in that plane, at right angles to the main member.
			vNormalToIntersPlane = vDirMainBeam.CrossProduct(vDirDiagnBeam);

			vTemp = vDirMainBeam.CrossProduct(vNormalToIntersPlane);

			IPlane OperPlane = (IPlane)new DSCGEOMCOMLib.planeClass ();
			IPlane OperPlane1 = (IPlane)new DSCGEOMCOMLib.planeClass ();

			OperPlane.CreateFromPointAndNormal(originPrep, vTemp);
			vNormY.Project(OperPlane);
			// The diagonal's Y axis is projected onto a plane through the cut origin. If it then
			// lies along the normal of the intersection plane, the diagonal counts as orthogonal,
			// and the roles of the Y and Z axes are swapped in the steps below.
			bool isOrthogonal = vNormY.IsParallelWith(vNormalToIntersPlane);

			// vNormY is read again from the beam's system, so the planes below use its Y axis and
			// not the projected one.
			vNormY = diagnBeamCS.YAxis;

			IProfType currProfType = diagnBeam.getProfType();
			// The draft-line points are the profile's gauge-line positions, given in profile
			// coordinates before the transforms in the loop.
			IPoint3dArray aDraftLinePts = currProfType.getDraftLines();
			IPoint3dArray aDraftLinePts1 = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
			int nDraftLinePtSize = aDraftLinePts.Count;
			int i;
			for(i=0;i<nDraftLinePtSize;i++)
			{
				IPoint3d p = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
				p = aDraftLinePts[i];
				// convert to the m_beam sys now
				IMatrix3d myMat = diagnBeam.getMatSysAsXY2Sys();
				p.TransformBy(myMat);
				// go to the world coordinates
				IMatrix3d myMat2 = diagnBeam.PhysicalCSMid.Matrix3d;
				p.TransformBy(myMat2);
				
			}

			IVector3d vDist = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();

			IPoint3d ptKLowLeft = null, ptKLowLeft2 = null;
			IPlane plSplitKLowLeft = (IPlane)new DSCGEOMCOMLib.planeClass();
			IPlane plDirected = (IPlane)new DSCGEOMCOMLib.planeClass();

			// In the orthogonal case, the split plane passes through the Z gauge axis with the Z
			// normal, and the measuring plane takes the Y normal. Otherwise Y and Z swap, and the
			// KStdMiddle axis becomes the target.
			diagnBeam.getRefAxisWCS(eProfRefAxis.eKLowLeft , ref ptKLowLeft, ref vDist);
			if (isOrthogonal)
			{
				diagnBeam.getRefAxisWCS(eProfRefAxis.eGaugeZ , ref ptKLowLeft2, ref vDist);
				plSplitKLowLeft.CreateFromPointAndNormal(ptKLowLeft2, vNormZ);

				diagnBeam.getRefAxisWCS(eProfRefAxis.eGaugeY , ref ptKLowLeft2, ref vDist);
				plDirected.CreateFromPointAndNormal(ptKLowLeft, vNormY);
			}
			else
			{
				diagnBeam.getRefAxisWCS(eProfRefAxis.eGaugeZ , ref ptKLowLeft2, ref vDist);
				plSplitKLowLeft.CreateFromPointAndNormal(ptKLowLeft2, vNormY);

				diagnBeam.getRefAxisWCS(eProfRefAxis.eKStdMiddle , ref ptKLowLeft2, ref vDist);
				plDirected.CreateFromPointAndNormal(ptKLowLeft, vNormZ);
			}
			IVector3d vFinalDist = ptKLowLeft2.Subtract(ptKLowLeft);
			
			// if there are gauge lines --> for example for angles
			if(aDraftLinePts.Count > 0) // just to be sure
			{
				// Only gauge points on the far side of the split plane from KLowLeft are kept. The
				// first of those after sorting along the corner-to-axis direction is then brought
				// into the corner's cross-section plane along the beam axis.
				splitGaugePoints(aDraftLinePts, ptKLowLeft, plSplitKLowLeft, out aDraftLinePts1);

				getHighestPt(aDraftLinePts1, vFinalDist, out ptKLowLeft2);
				
				OperPlane1.CreateFromPointAndNormal(ptKLowLeft, vNormX);
				
				ptKLowLeft2.Project(OperPlane1, vNormX);

				vFinalDist = ptKLowLeft.Subtract(ptKLowLeft2);
			}
			// Projecting onto the measuring plane removes any part that lies outside the leg being
			// measured.
			vFinalDist.Project(plDirected);

			bool b;
			if(isOrthogonal)
			{
				b = vFinalDist.IsParallelWith(vNormZ);
			}
			else
			{
				b = vFinalDist.IsParallelWith(vNormY);
			}

			// the distance to the gauge lines on the angles is directed to the
			// center of the angle when the angle is connected with the edge
			if(b)
				dDist = vFinalDist.Length;
			else
			{
				if(isOrthogonal)
					diagnBeam.getRefAxisWCS(eProfRefAxis.eGaugeY, ref ptKLowLeft2, ref vFinalDist);
				else
					diagnBeam.getRefAxisWCS(eProfRefAxis.eKStdMiddle, ref ptKLowLeft2, ref vFinalDist);
				vFinalDist = ptKLowLeft2.Subtract(ptKLowLeft);
				dDist = vFinalDist.Length;
				dDist *= 0.5;
			}
			return dDist;
		}

		/// <summary>
		/// Copies into a new array each gauge point that does not lie on the same side of plSplit
		/// as ptKLowLeft. The input array is left unchanged.
		/// </summary>
		private void splitGaugePoints(
			IPoint3dArray ptsGauge,
			IPoint3d ptKLowLeft,
			IPlane plSplit,
			out IPoint3dArray ptsGaugeSplitted)
		{
			ptsGaugeSplitted = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
			int nSize = ptsGauge.Count;
			for(int i = 0 ; i < nSize ; i++)
			{
				IPoint3d ptTemp = ptsGauge[i];
				bool bIsPtOnLowLeftSide;
				pointsOnSameSideOfPlane(plSplit, ptKLowLeft, ptTemp, out bIsPtOnLowLeftSide);
				if(!bIsPtOnLowLeftSide)
				{
					ptsGaugeSplitted.Add(ptTemp);
				}
			}
		}

		/// <summary>
		/// Drops each point orthogonally onto the plane and compares the two foot-to-point vectors.
		/// They count as being on the same side when the vectors point the same way within a 0.001
		/// tolerance.
		/// </summary>
		private void pointsOnSameSideOfPlane(
			IPlane plane,
			IPoint3d pt1,
			IPoint3d pt2,
			out bool bPointsOnSameSide)
		{
			IVector3d v1Temp = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
			IVector3d v2Temp = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
			IPoint3d pt1Temp = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3d pt2Temp = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			
			pt1Temp.setFrom(pt1);
            pt2Temp.setFrom(pt2);

            pt1Temp.orthoProject(plane);
            pt2Temp.orthoProject(plane);
			v1Temp = pt1.Subtract(pt1Temp);
			v2Temp = pt2.Subtract(pt2Temp);

			bool b = v1Temp.IsCodirectionalWithTol(v2Temp,0.001);

			if(b)
			{
				bPointsOnSameSide = true;
				return;
			}
            bPointsOnSameSide = false;
		}
		/// <summary>
		/// Sorts copies of the points made with setFrom, so the caller's array keeps its order. It
		/// returns the first point in the order Utils.SortPoints gives along vector.
		/// </summary>
		private void getHighestPt(
			IPoint3dArray points,
			IVector3d vector,
			out IPoint3d ptHighest)
		{
			ptHighest = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
			IPoint3dArray Highestpoints = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
			for(int i = 0 ; i < points.Count ; i++)
			{
				IPoint3d temp = points[i];
				IPoint3d temp1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
				
				temp1.setFrom(temp);
				Highestpoints.Add(temp1);
			}
			Utils.SortPoints(ref Highestpoints, vector);
			ptHighest = Highestpoints[0];
		}

		/// <summary>
		/// Marks the bolt standard, material, set, diameter and both diagonal distances as
		/// situation parameters. It then reads the diameter, using the C401_Diameter default when
		/// it is not set, and each diagonal distance, using 20.0 when it is not set.
		/// </summary>
		private void setSituationPresizeValues(ref JointFillerData fillerData)
		{
			Utils.useSituationParameter(m_joint,"GDBoltsStandard");
			Utils.useSituationParameter(m_joint,"GDBoltsMaterial");
			Utils.useSituationParameter(m_joint,"GDBoltsSet");
			Utils.useSituationParameter(m_joint,"GDDiameter");
			Utils.useSituationParameter(m_joint,"Dist2Diag1");
			Utils.useSituationParameter(m_joint,"Dist2Diag2");
			fillerData.dGDDiameter = (double)Utils.getJointParameter(m_joint,"GDDiameter",Utils.getDefaultDBL("C401_Diameter"));
            fillerData.dDist2Diag1 = (double)Utils.getJointParameter(m_joint, "Dist2Diag1", 20.0);
            fillerData.dDist2Diag2 = (double)Utils.getJointParameter(m_joint, "Dist2Diag2", 20.0);
		}
	}
}
