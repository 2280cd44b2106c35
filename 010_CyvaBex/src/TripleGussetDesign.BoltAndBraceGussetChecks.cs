/*
 * Runs the bolt, brace-tension and gusset checks for one diagonal of a triple gusset joint under
 * one load case, writing each as a chapter in the design report. Diagonal index 1 or 2 selects
 * that brace's forces, material, weld length and report prompts, and any other index is treated as
 * diagonal 3. The same index also picks the brace from the joint's input objects. The
 * per-load-case force arrays and the material, eccentricity and geometry fields are read from
 * instance state. Each check's integer result is mapped to OK when it returns zero and to a
 * violation otherwise.
 */
using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;

namespace CyvaBex
{
	// Triple Gusset design module

	public partial class TripleGussetDesign :  INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
	{
		#region Bolt checking

		/// <summary>
		/// Checks the bolts joining the gusset plate to one diagonal's web for the load case at
		/// nTorsorsIndex, and returns OK only when BoltStrengthCheck.Check returns zero.
		/// </summary>
		private eJointStatus checkBolts(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern,
			int nTorsorsIndex, int nDiagIndex)
		{
			eJointStatus retStatus;

			// Index 0 of both arrays holds the gusset plate and index 1 holds the brace web, so Fu
			// and thickness stay paired for bearing on each ply.
			double[] dFu = new double[2];
			double[] dPlateThicknesses = new double[2];
			dPlateThicknesses[0] = fillerData.dPlateThickness;
			dPlateThicknesses[1] = ((IBeam) m_joint.InputObjects[nDiagIndex]).getProfType().getGeometricalData(eProfCommonData.eWebThickness);

			dFu[0] = m_PlateMaterial.Fu;
			if(1 == nDiagIndex)
				dFu[1] = m_Diagonal1Material.Fu;
			else if(2 == nDiagIndex)
				dFu[1] = m_Diagonal2Material.Fu;
			else 
				dFu[1] = m_Diagonal3Material.Fu;

			// A gusset placement value of 2 counts as two identical connections; every other value
			// counts as one.
			int nNumIdenticalConnection = fillerData.nGussetPlCentered == 2 ? 2 : 1;

			// The chapter is added before the check is built so that the check's output lands
			// under this heading.
			if(1 == nDiagIndex)
				Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal1"]);
			else if(2 == nDiagIndex)
				Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal2"]);
			else
				Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal3"]);			
			
			BoltStrengthCheck boltCheck = new BoltStrengthCheck(NAJoints.TripleGusset,
				new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, 
				BoltPattern, dFu, dPlateThicknesses, false, 0);
			boltCheck.ThreadCondition = m_BoltThreadCondition;
			boltCheck.BoltStandard = fillerData.sGDBoltsStandard;
			boltCheck.NumberOfIdenticalConnObjs = nNumIdenticalConnection;
			boltCheck.UseElasticMethod = m_nBoltCheckMethod;
			if(1 == nDiagIndex)
			{
				// An axial force that is negative or equal to zero, as judged by Utils.Equals,
				// marks the bolts as carrying shear only. This flag is set before the sign is
				// dropped below.
				if(m_dfP1[nTorsorsIndex] < 0 || Utils.Equals(m_dfP1[nTorsorsIndex], 0.0))
					boltCheck.OnlyShearForceExists = true;
			}
			else if(2 == nDiagIndex)
			{
				if(m_dfP2[nTorsorsIndex] < 0 || Utils.Equals(m_dfP2[nTorsorsIndex], 0.0))
					boltCheck.OnlyShearForceExists = true;
			}
			else
			{
				if(m_dfP3[nTorsorsIndex] < 0 || Utils.Equals(m_dfP3[nTorsorsIndex], 0.0))
					boltCheck.OnlyShearForceExists = true;
			}

			if(1 == nDiagIndex)
			{
				// Check receives the absolute axial force and the shear, each passed twice. The
				// sign of P reaches it only through the shear-only flag.
				retStatus = 0 == boltCheck.Check(System.Math.Abs(m_dfP1[nTorsorsIndex]),
					System.Math.Abs(m_dfP1[nTorsorsIndex]), m_dfV1[nTorsorsIndex], m_dfV1[nTorsorsIndex])
					? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
			}
			else if(2 == nDiagIndex)
			{
				retStatus = 0 == boltCheck.Check(System.Math.Abs(m_dfP2[nTorsorsIndex]),
					System.Math.Abs(m_dfP2[nTorsorsIndex]), m_dfV2[nTorsorsIndex], m_dfV2[nTorsorsIndex])
					? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
			}
			else
			{
				retStatus = 0 == boltCheck.Check(System.Math.Abs(m_dfP3[nTorsorsIndex]),
					System.Math.Abs(m_dfP3[nTorsorsIndex]), m_dfV3[nTorsorsIndex], m_dfV3[nTorsorsIndex])
					? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
			}
			return retStatus;
		}

		#endregion

		#region Gusset and Brace checking

		/// <summary>
		/// Checks brace tension and then the gusset for one diagonal and load case; results are
		/// combined with bitwise OR rather than overwritten.
		/// </summary>
		private eJointStatus checkBraceAndGusset(JointFillerData fillerData, JointDesignReport Report, 
			RectangularBoltPattern BoltPattern, int nTorsorsIndex, int nDiagIndex)
		{			
			eJointStatus retStatus = eJointStatus.eJS_OK;

			ProfileData profileData = new ProfileData();
			Utils.setProfileData((IBeam) m_joint.InputObjects[nDiagIndex], ref profileData);
			double dSectionalArea = Utils.getSectionalArea(((IBeam) m_joint.InputObjects[nDiagIndex]).getProfType());
			// Input object 0 is the column and the rest are split between the three braces. For
			// the gusset, a placement value of 2 counts as two identical plates sharing the load.
			int nNumIdenticalConnection = fillerData.nGussetPlCentered == 2 ? 2 : 1;

			// The brace tension check runs only when the bolt pattern has both columns and rows;
			// with no bolts only the gusset check below runs.
			if(0 != BoltPattern.nh && 0 != BoltPattern.nv)
			{
				// general tension strength check
				if(1 == nDiagIndex)
					Report.AddChapter(Prompts.Instance["JCheck_BraceTensionStrengthOnDiagonal1"]);
				else if(2 == nDiagIndex)
					Report.AddChapter(Prompts.Instance["JCheck_BraceTensionStrengthOnDiagonal2"]);
				else
					Report.AddChapter(Prompts.Instance["JCheck_BraceTensionStrengthOnDiagonal3"]);

                Material objFyFu;
                if (1 == nDiagIndex) objFyFu = m_Diagonal1Material;
                else if (2 == nDiagIndex) objFyFu = m_Diagonal2Material;
                else objFyFu = m_Diagonal3Material;

				BraceStrengthCheck braceGenCheck = new BraceStrengthCheck(NAJoints.TripleGusset,
					new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
					BoltPattern, profileData, objFyFu);
				braceGenCheck.SectionalArea = dSectionalArea;
				// For example, 7 input objects give (7 - 1) / 3 = 2 identical connection objects
				// per brace.
				braceGenCheck.NumberOfIdenticalConnObjs = (m_joint.InputObjects.Count - 1) / 3;
				if(1 == nDiagIndex)
					retStatus|= 0 == braceGenCheck.Check(
						System.Math.Abs(m_dfP1[nTorsorsIndex])) ? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
				else if(2 == nDiagIndex)
					retStatus|= 0 == braceGenCheck.Check(
						System.Math.Abs(m_dfP2[nTorsorsIndex])) ? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
				else
					retStatus|= 0 == braceGenCheck.Check(
						System.Math.Abs(m_dfP3[nTorsorsIndex])) ? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
			}

			if(1 == nDiagIndex)
				Report.AddChapter(Prompts.Instance["JCheck_GussetTensionStrengthOnDiagonal1"]);
			else if(2 == nDiagIndex)
				Report.AddChapter(Prompts.Instance["JCheck_GussetTensionStrengthOnDiagonal2"]);
			else
				Report.AddChapter(Prompts.Instance["JCheck_GussetTensionStrengthOnDiagonal3"]);

			// gusset check
			GussetStrengthCheck gussetCheck = new GussetStrengthCheck(NAJoints.TripleGusset,
				new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
				BoltPattern, profileData, m_PlateMaterial, fillerData.dPlateThickness);
			// The weld length feeds both the gusset check and the Whitmore width used when there
			// are no bolts.
			double dWeldLength;
			if(1 == nDiagIndex)
				dWeldLength = fillerData.dWeldLength1;
			else if(2 == nDiagIndex)
				dWeldLength = fillerData.dWeldLength2;
			else
				dWeldLength = fillerData.dWeldLength3;

			gussetCheck.SectionalArea = dSectionalArea;
			gussetCheck.NumberOfIdenticalConnObjs = nNumIdenticalConnection;
			gussetCheck.WeldLength = dWeldLength;
			gussetCheck.GussetLength = m_dGussetLengthAtColumn;
			gussetCheck.M = m_dfM[nTorsorsIndex];
            gussetCheck.ForceDiag1 = m_dfP1[nTorsorsIndex];
            gussetCheck.ForceDiag2 = m_dfP2[nTorsorsIndex];

			// Calulate Iy at the bolt cross-line -- Whitmore method (triangular effective width)
            double whitmoreWidth = 0;
            
            if (0 != BoltPattern.nv && 0 != BoltPattern.nh)
            {                
                // Bolted case: the load spreads at 30 degrees on each side over the bolt column
                // length, plus the row spread. For nh = 3, sh = 75, nv = 2, sv = 80 this gives 2 *
                // 75 * 2 * 0.577 + 80 = 253.2.
                whitmoreWidth = (BoltPattern.nh - 1) * BoltPattern.sh * 2 * System.Math.Tan(30.0 * Utils.PI / 180.0) + (BoltPattern.nv - 1) * BoltPattern.sv;
            }
            else
            {                 
                // Welded case: 30 degree spread over the weld length plus the profile depth. A
                // weld of 200 and H = 150 give 2 * 200 * 0.577 + 150 = 380.9.
                whitmoreWidth = 2 * dWeldLength * System.Math.Tan(30.0 * Utils.PI / 180.0) + profileData.H;
            }            

			double L1, L2, L3, m, stiff1Width, stiff2Width, Iy, xBolts;
			// Gives the three buckling lengths, the two stiffener widths and the offset m used for
			// the bolt position.
			computeGussetBucklingLengths(fillerData, whitmoreWidth, out L1, out L2, out L3, out stiff1Width, out stiff2Width, out m, nDiagIndex);
			
			// Position of the middle of the bolt columns, offset by half the stiffener thickness.
			// For m = 50, IntermedDistCols = {40, 75}, nh = 3 and a stiffener thickness of 10: 50
			// + 40 + 2 * 75 / 2 - 5 = 160.
			xBolts = m + ((BoltPattern.nh > 0) ? BoltPattern.IntermedDistCols[0] : 0) + 
				((BoltPattern.nh > 1) ? (BoltPattern.nh - 1) * BoltPattern.IntermedDistCols[1]/2 : 0) - fillerData.dStiffThickness/2;
			    
            // The moment of inertia combines the Whitmore strip of plate thickness with both
            // stiffeners at the bolt position.
            Iy = Utils.getInertialMoment4Bracing(whitmoreWidth, xBolts, stiff1Width, stiff2Width, 
                fillerData.dPlateThickness, fillerData.dStiffThickness);

            gussetCheck.Iy_Whitmore = Iy;
            gussetCheck.Stiff1Width = stiff1Width;
            gussetCheck.Stiff2Width = stiff2Width;
            gussetCheck.StiffThickness = fillerData.dStiffThickness;
            gussetCheck.L1 = L1;
            gussetCheck.L2 = L2;
            gussetCheck.L3 = L3;

            // All three diagonals' H and V for this load case are passed, so the gusset check sees
            // the combined load, not just this diagonal's.
            gussetCheck.H1 = m_dfH1[nTorsorsIndex];
            gussetCheck.H2 = m_dfH2[nTorsorsIndex];
            gussetCheck.H3 = m_dfH3[nTorsorsIndex];
            gussetCheck.V1 = m_dfV1[nTorsorsIndex];
            gussetCheck.V2 = m_dfV2[nTorsorsIndex];
            gussetCheck.V3 = m_dfV3[nTorsorsIndex];
            
            // Eccentricities, emin, Lb and Lf are read from instance fields, so they hold whatever
            // values were last stored there.
            gussetCheck.ecc1 = dEccentricity1;
            gussetCheck.ecc2 = dEccentricity2;
            gussetCheck.ecc3 = dEccentricity3;
            gussetCheck.Emin = emin;
            gussetCheck.Width = m_dGussetWidth;
            gussetCheck.Lb = Lb;
            gussetCheck.Lf = Lf;
            gussetCheck.count = nDiagIndex;
			
			// Unlike the brace check, the gusset check receives the signed axial force, so
			// compression and tension stay distinct.
			if(1 == nDiagIndex)
				retStatus|= 0 == gussetCheck.Check(m_dfP1[nTorsorsIndex]) ? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
			else if(2 == nDiagIndex)
				retStatus|= 0 == gussetCheck.Check(m_dfP2[nTorsorsIndex]) ? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
			else
				retStatus|= 0 == gussetCheck.Check(m_dfP3[nTorsorsIndex]) ? eJointStatus.eJS_OK : eJointStatus.eJS_Violation;
			return retStatus;
		}

		#endregion
	}
}
