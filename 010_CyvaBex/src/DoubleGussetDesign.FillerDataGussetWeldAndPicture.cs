/*
 * Sizes the fillet weld between the gusset and its supporting part for one load case, then puts a
 * stored bitmap of the joint into the detailed report. presizeWeldOnGusset works out a weld length
 * from the filler settings or the bolt pattern. It computes a starting throat from the resultant
 * weld stress, then raises the throat in fixed steps, for at most ten tries, until the
 * minimum-size, maximum-size and elastic strength checks pass. It writes the chosen throat back to
 * the joint and to the filler data, and copies its last report chapter into the caller's report.
 * AddJointPicture loads a resource library, saves the picture beside the module output file and
 * adds its file name to the report.
 */
using System;
using AstSTEELAUTOMATIONLib;
using System.Drawing;

namespace CyvaBex
{
	public partial class DoubleGussetDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, AstSTEELAUTOMATIONLib.INodeStressAppAutoConnection, AstSTEELAUTOMATIONLib.INodeStressAppModuleExtension
	{
		/// <summary>
		/// Holds the filler and gusset settings of the joint. It is passed by ref, so
		/// presizeWeldOnGusset can write the final weld throat back into dBeamGussetWeldTh.
		/// </summary>
		struct JointFillerData
		{
			public double dPlateThickness;

			public double dDist2Diag1;
			public double dDist2Diag2;
			
			public double dGap;
			
			public int nChamfer;
			public int nShape;
			
			public double dGDDiameter;
			public string sGDBoltsStandard;
			public string sGDBoltsMaterial;
			public string sGDBoltsSet;
	
			public int nGDNoLinesDiag1;
			public int nGDNoColumnsDiag1;
			public int nGDNoLinesDiag2;
			public int nGDNoColumnsDiag2;
			
			public double dDistBoltDiag1;
			public double dIntermedDistLines1;
			public double dDistBoltGusset1;
			public double dEdgeDist1;
			public double dIntermedDistCols1;
	
			public double dDistBoltDiag2;
			public double dIntermedDistLines2;
			public double dDistBoltGusset2;
			public double dEdgeDist2;
			public double dIntermedDistCols2;
	
			public double dProjection1;
			public double dProjection2;
			public double dProjection3;
			public double dProjection4;
			
			public int	nParallelGussetPlate;
			public double dHeight;
			public double dProjection5;
			public double dProjection6;
			public double dProjection7;
			public double dLength;
			public double dBeamGussetWeldTh;
			public int	nBeamGussetWeldLocation;
			public double dDiagGussetWeldTh1;
			public int	nDiagGussetWeldLocation1;
			public double dWeldLength1;
			public double dDiagGussetWeldTh2;
			public int	nDiagGussetWeldLocation2;
			public double dWeldLength2;
			public int nStiffener;
			public double dStiffThickness;
			public int nCreateEndPlatePg9;
			public double dThicknessPg9;
			public int nWidthLayoutPg9;
			public double dWidthPg9;
			public double dWidthOffset1Pg9;
			public double dWidthOffset2Pg9;
			public int nHeightLayoutPg9;
			public double dHeightPg9;
			public double dHeightOffset1Pg9;
			public double dHeightOffset2Pg9;
			public int	nBoltLayout;
			public int	nBoltsOnGaugeLine;
			public double dGauge;
			public double dEdgeDistance1;
			public double dEdgeDistance2;
			public double dOffset1;
			public int	nNumberOfBolts;
			public double dIntermediateDistance;
			public double dEdgeDistance3;
			public double dEdgeDistance4;
			public double dOffset2;
			public double dBoltsDiameter;
			public string sBoltsStandard;
			public string sBoltsMaterial;
			public string sBoltsSet;
			public int nSlottedParts;
			public int nSlotDirection;
			public double dSlotOffset;
			public double dSlotLength;
			public int	nBGConnectionType;
			public double dBGDiameter;
			public string sBGBoltsStandard;
			public string sBGBoltsMaterial;
			public string sBGBoltsSet;
			public int	nBoltsInGroup1Along;
			public double dDist4Gr1;
			public int	nBoltsInGroup2Along;
			public double dDist4Gr2;
			public int	nBoltsPositionAlong;
			public double dDistBtwGroups;
			public double dDistGussetBoltAlong;
			public double dOffset;
			public int	nCreateBoltsInside;
			public double dTrusquinage;
			public int nNoBoltsAcross;
			public double dDistBtwBoltsAcross;
			public double dDistGussetBoltAcross;
			public int nGussetPlCentered;
			public double width1;
			public double width2;
			
		};

		/// <summary>
		/// Returns eOK when some throat passes every weld check. Otherwise it returns the failed
		/// status found when the original size is checked again.
		/// </summary>
		AstSTEELAUTOMATIONLib.eJointStatus presizeWeldOnGusset(ref JointFillerData fillerData, JointDesignReport Report, 
			ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
		{
			// Failed tries add chapters to this local report rather than to the caller's; only its
			// last chapter is copied into Report at the end.
			JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
			Report2.Name = Prompts.Instance["CurrentReport"];	// "CURRENT REPORT";

			AstSTEELAUTOMATIONLib.eJointStatus joint_status = default(AstSTEELAUTOMATIONLib.eJointStatus);

			double dWeldIntPart = 0;
			double dWeldLength = 0;
			double dThroat = 0;
			double dOriginalWeldSize = 0;
			int iNumberOfLinesAlongOnePart;
			int i;

			// The second welded part is the end plate, so its thickness is the plate thickness
			// from the filler settings.
			dWeldIntPart = fillerData.dThicknessPg9;
			dThroat = fillerData.dBeamGussetWeldTh;

			// When the filler creates the starting plate, the weld length is the sum of the bolt
			// row spacings, e.g. spacings of 75 and 75 give 150. With no spacings the length stays
			// 0.
			if (fillerData.nCreateEndPlatePg9 == 2)	//Filler creates the starting plate
			{
				if (BoltPattern.IntermedDistRows.Length > 0)
				{
					dWeldLength = 0.0;
					for (i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
					{
						dWeldLength += BoltPattern.IntermedDistRows[i];
					}//end for
				}//end if we have a bolt matrix
				iNumberOfLinesAlongOnePart = 2;
			}//end if filler creates the starting plate
			else
			{
				// Layout 1 uses the given height; any value other than 0 or 1 adds both offsets to
				// the gusset length, e.g. 400 + 25 + 25 = 450.
				if (fillerData.nHeightLayoutPg9 == 0)	// whole gusset length
					dWeldLength = m_dGussetLengthAtColumn;
				else if (fillerData.nHeightLayoutPg9 == 1)	// given height
					dWeldLength = fillerData.dHeightPg9;
				else	// gusset length plus offsets
					dWeldLength =
						m_dGussetLengthAtColumn +
						fillerData.dHeightOffset1Pg9 +
						fillerData.dHeightOffset2Pg9;

				iNumberOfLinesAlongOnePart = 2;
			}//end if weld length is total gusset length

			// Kept so the user's size can be restored and checked again if no tried size passes.
			dOriginalWeldSize = dThroat;

			double[] partThicknesses = new double[2];
			double[] partMaterial = new double[2];

			partThicknesses[0] = fillerData.dPlateThickness;
			partThicknesses[1] = dWeldIntPart;
			partMaterial[0] = m_PlateMaterial.Fu;
			partMaterial[1] = m_PlateMaterial.Fu;

			int iNumberOfIdenticalObjects = 1;

			// Second moment of area of one weld line of length L and throat t, t·L³/12; e.g. t =
			// 5, L = 200 gives about 3,333,333.
			double ModJ = dThroat * Math.Pow(dWeldLength, 3.0) / 12.0;
			// Direct stresses from the horizontal and vertical forces are spread evenly over both
			// weld lines.
			double fs1 = m_dfH[nTorsorsIndex] / ((double)(iNumberOfIdenticalObjects * iNumberOfLinesAlongOnePart * dWeldLength * dThroat));
			double fs2 = m_dfV[nTorsorsIndex] / ((double)(iNumberOfIdenticalObjects * iNumberOfLinesAlongOnePart * dWeldLength * dThroat));
			// Bending stress at the weld end, half the length from the centre; the moment is
			// multiplied by 1000 before use.
			double fs3 = (1000.0 * m_dfM[nTorsorsIndex] / ((double)(iNumberOfIdenticalObjects * iNumberOfLinesAlongOnePart * ModJ)) * 0.5 * dWeldLength);
			// The horizontal and bending stresses act along the same axis and are added before
			// combining with the vertical one, e.g. 3 and 4 give 5.
			double dMaxForceInWeld = Math.Pow(Math.Pow((fs1 + fs3), 2.0) + Math.Pow(fs2, 2.0), 0.5);

			double defPhiRn = 0.0;
			// Both branches solve for the throat that carries the peak stress: 0.6·FEXX
			// resistance, with cos 45° relating the throat to the weld. They differ by φ = 0.75
			// for the Canadian code and Ω = 2 for the others.
			if (m_NAStandard == NAStandard.CAN_eStandard) //CANADIAN
			{
				double phi = 0.75;
				defPhiRn = 
					dMaxForceInWeld/(phi * iNumberOfLinesAlongOnePart * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dWeldLength);
			}
			else	//AMERICAN_eStandard, AISC_eStandard, AUSTRALIAN
			{
				double dfOmega = 2.0;
				defPhiRn = dMaxForceInWeld/(iNumberOfLinesAlongOnePart * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dWeldLength / dfOmega);
			}//end if design code = American
			  
			// The computed size only raises the starting throat and never lowers a larger given
			// one.
			if (dThroat < defPhiRn)
				dThroat = defPhiRn;

			int iCounter = 0;

			for (; joint_status != (AstSTEELAUTOMATIONLib.eJointStatus.eOK) && iCounter < 10; iCounter++)
			{
				Report2.AddChapter(Prompts.Instance["JCheck_ColumnGuss2"]);
				Report2.ConnectionCapacity.resetValues();
				
				WeldStrengthCheck WeldCheck2 = new WeldStrengthCheck(NAJoints.DoubleGusset,
					new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, dWeldLength, dThroat, 
					m_dfFEXX, iNumberOfLinesAlongOnePart, partThicknesses, partMaterial, false);
				WeldCheck2.NumberOfIdenticalConnObjs = iNumberOfIdenticalObjects;
				
				// The checks are combined with |=, so a failure in any of the three keeps the
				// status from being eOK.
				joint_status = (WeldCheck2.CheckMinWeldSize() == 0) ? AstSTEELAUTOMATIONLib.eJointStatus.eOK : AstSTEELAUTOMATIONLib.eJointStatus.eFAIL;
				joint_status |= (WeldCheck2.CheckMaxWeldSize() == 0) ? AstSTEELAUTOMATIONLib.eJointStatus.eOK : AstSTEELAUTOMATIONLib.eJointStatus.eFAIL;
				joint_status |= 
					(WeldCheck2.CheckWeldStrength_ElasticMethod_Bracing(
					m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == 0) ? AstSTEELAUTOMATIONLib.eJointStatus.eOK : AstSTEELAUTOMATIONLib.eJointStatus.eFAIL;
				if (joint_status != (AstSTEELAUTOMATIONLib.eJointStatus.eOK))
				{
					// Imperial sizes go up by one unit per try, metric ones by 1.5875 mm; after
					// ten failed tries the loop stops.
					if (m_DesignSystem == DesignSystem.IMPERIAL_eDesignSystem)
						dThroat ++;
					else	//1/16 inch in mm
						dThroat+= 1.5875;
				}//end if joint status not OK
			}//end for it weld not OK

			//At this stage there shall be no more checks than Weld one since connection pieces are no longer checked by NA
			if (joint_status != (AstSTEELAUTOMATIONLib.eJointStatus.eOK))	//no tried size worked
			{
				// With no size passing, the original throat is restored and checked again, so the
				// report and the returned status describe the user's size.
				m_joint.SetJointParam(dOriginalWeldSize, "BeamGussetWeldTh");
				fillerData.dBeamGussetWeldTh = dOriginalWeldSize;
				
				Report2.AddChapter(Prompts.Instance["JCheck_ColumnGuss2"]);
				Report2.ConnectionCapacity.resetValues();
				
				WeldStrengthCheck WeldCheck3 = new WeldStrengthCheck(NAJoints.DoubleGusset,
					new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, dWeldLength, dOriginalWeldSize, 
					m_dfFEXX, iNumberOfLinesAlongOnePart, partThicknesses, partMaterial, false);
				WeldCheck3.NumberOfIdenticalConnObjs = iNumberOfIdenticalObjects;
				
				joint_status = (WeldCheck3.CheckMinWeldSize() == 0) ? AstSTEELAUTOMATIONLib.eJointStatus.eOK : AstSTEELAUTOMATIONLib.eJointStatus.eFAIL;
				joint_status |= (WeldCheck3.CheckMaxWeldSize() == 0) ? AstSTEELAUTOMATIONLib.eJointStatus.eOK : AstSTEELAUTOMATIONLib.eJointStatus.eFAIL;
				joint_status |= 
					(WeldCheck3.CheckWeldStrength_ElasticMethod_Bracing(
					m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == 0) ? AstSTEELAUTOMATIONLib.eJointStatus.eOK : AstSTEELAUTOMATIONLib.eJointStatus.eFAIL;		
			}
			else	//A size worked. Change it to dThroat
			{
				// The first passing throat becomes the joint parameter and the filler value that
				// later code reads.
				m_joint.SetJointParam(dThroat, "BeamGussetWeldTh");
				fillerData.dBeamGussetWeldTh = dThroat;
			}

			// The caller's report gets the capacity values and a new chapter, whose content is
			// replaced by the last chapter of the local report.
			Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
			Report.AddChapter(Prompts.Instance["JCheck_ColumnGuss2"]);
			Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];

			return joint_status;
		}//end method presizeWeldOnGusset

		/// <summary>
		/// Writes the joint bitmap as a JPEG or BMP, depending on the report format, and adds a
		/// reference to it in the report.
		/// </summary>
		private void AddJointPicture(JointDesignReport Report)
		{
			//Show the model
			IntPtr libraryHandle = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, 0x00000002);
			// The library is loaded as a data file (flag 0x2), so only its resources are used,
			// here the DOUBLEGUSSET bitmap.
			Bitmap bmpImage = Bitmap.FromResource (libraryHandle, "DOUBLEGUSSET");
			// The picture takes the module output file name plus an extension chosen by the report
			// format.
			string sGusPicture = m_joint.GetModuleOutputFileName(this);
			string sImageName = "";
			if (m_DetailedReportFormat == eDetailedReportFormat.JPEG_Format)
			{
				sGusPicture += ".jpg";
				bmpImage.Save(sGusPicture, System.Drawing.Imaging.ImageFormat.Jpeg);
			}
			else
			{
				sGusPicture += ".bmp";
				bmpImage.Save(sGusPicture, System.Drawing.Imaging.ImageFormat.Bmp);
			}
			// Only the part after the last backslash is passed to the report. Split always returns
			// at least one element, so the last element is always taken.
			string[] splits = sGusPicture.Split('\\');
			if ( (splits.Length-1) > -1)
				sImageName = splits[splits.Length-1];

			if (sImageName != null)
				Report.AddPicture(sImageName);	
			// The library is released only after the bitmap has been saved.
			FreeLibrary(libraryHandle);
		}//End void AddJntPicture
	}//end class definition
}//end namespace
