/*
 * Checks the bolts of a moment end-plate style connection and writes each step to a
 * JointDesignReport. Check is the entry point. Unless the joint is a bracing-to-plate or
 * single-gusset joint, it first runs the geometric conditions: flange distance, middle gauge, edge
 * distances through VerifyEdgeDistances, and spacing. It then adds a section heading and runs the
 * combined shear and tension strength test in VerifyBolts. Every test returns a CheckState that is
 * OR-combined into one result. Bolt counts, lever arm, bolt standard, thread condition, gauge
 * limit and bolt offsets live in fields that the properties can change before Check is called.
 */
namespace CyvaBex
{
	public class BoltStrengthCheck_MomentEndPlate
	{
		// Fields
		NAJoints m_NAJoint;
		UnitFormattableString m_UnitFormattableString;
		NAStandard m_CheckStandard;
		JointDesignReport m_Report;
		eBoltThreadCondition m_ThreadCondition;
		DesignSystem m_DesignSystem;
		RectangularBoltPattern m_BoltPattern;
		/// <summary>
		/// Thicknesses of the two connected objects. Index 0 feeds the top edge limit and index 1
		/// the bottom edge limit, and the spacing limits read both, so the array needs at least two
		/// entries.
		/// </summary>
		double[] m_ConnObjThickness;
		string m_sBoltStandard;
		/// <summary>
		/// Divides the moment and axial load per bolt in VerifyBolts and multiplies the single-bolt
		/// tensile strength there.
		/// </summary>
		int m_nNumberOfMomentCapableBolts;
		int m_nNumberOfShearCapableBolts;
		double m_dfDistBtwWightCenters;
		/// <summary>
		/// Upper bound for the middle gauge distance in VerifyConditions; it starts at 0 and only
		/// changes through SecBeamWidth.
		/// </summary>
		double m_dfSecBeamWidth;
		/// <summary>
		/// Bolt-to-flange distance that must reach the minimum flange distance computed in
		/// VerifyConditions.
		/// </summary>
		double m_dfBoltFlangeDist;
		// Moment 4E and others verify that only the shear force exists
		bool m_bOnlyShearForceExists;

		// Horizontal offset of the connection bolts
		// 0 = bolts on the left column/beam, 1 = bolts on the right column/beam
		double[] m_BoltHorizontalLeftOffset;
		/// <summary>
		/// Entry 1 of each offset array is added to the horizontal edge distances when bolts are
		/// verified on the column side; both arrays start as two zeros.
		/// </summary>
		double[] m_BoltHorizontalRightOffset;
		// --- End Horizontal offset of the connection bolts

		// Verify bolts on column or beam
		bool m_bVerifyBoltsOnColumn;

		// Methods
		// --- General Checking 

		CheckState VerifyConditions()
		{
			// Derives distance limits from the bolt diameter for the metric or the other design
			// system, then reports and tests flange distance, middle gauge, edge distances and
			// minimum and maximum spacing. Metric example: diameter 20 is at most 24, so
			// MinFlgDist = 30; diameter 27 gives a fixed 20.
			CheckState result = CheckState.kOK;
			AddReportSection(Prompts.Instance["Conditions"]);
			double MinFlgDist, MinBoltSpacing, MaxBoltSpacing;
			if (m_DesignSystem == DesignSystem.Metric)
			{
				if (m_BoltPattern.BoltDiameter < 24.0 || Utils.Equals(m_BoltPattern.BoltDiameter, 24.0))
					MinFlgDist = m_BoltPattern.BoltDiameter + 10.0;
				else
					MinFlgDist = 20.0;
				double MinBoltDistance;
				if (OnlyShearForceExists && (Utils.Equals(m_BoltPattern.BoltDiameter, 20.0) || Utils.Equals(m_BoltPattern.BoltDiameter, 22.0) || Utils.Equals(m_BoltPattern.BoltDiameter, 24.0)))
					MinBoltDistance = 30.0;
				else
					MinBoltDistance = Utils.roundValueUp((1.75 * m_BoltPattern.BoltDiameter), 5);
				double MinEdgeDistance = Utils.roundValueUp((2.0 * m_BoltPattern.BoltDiameter), 5);
				MinBoltSpacing = Utils.roundValueUp((3.0 * m_BoltPattern.BoltDiameter), 5);
				// Maximum spacing is the smaller of a fixed cap and 24 times the thinner connected
				// object; thicknesses 10 and 12 give min(305, 240) = 240.
				MaxBoltSpacing = System.Math.Min(305.0, 24.0 * System.Math.Min(m_ConnObjThickness[0], m_ConnObjThickness[1]));
				System.Math.Min(150.0, 12.0 * System.Math.Min(m_ConnObjThickness[0], m_ConnObjThickness[1]));
			}
			else
			{
				// Same structure as the metric branch, with this system's own diameter threshold,
				// offsets, caps and rounding step.
				if (m_BoltPattern.BoltDiameter < 25.4 || Utils.Equals(m_BoltPattern.BoltDiameter, 25.4))
					MinFlgDist = m_BoltPattern.BoltDiameter + 12.7;
				else
					MinFlgDist = 19.049999999999997;
				double MinBoltDistance;
				if (OnlyShearForceExists && (Utils.Equals(m_BoltPattern.BoltDiameter, 19.049999999999997) || Utils.Equals(m_BoltPattern.BoltDiameter, 22.224999999999998) || Utils.Equals(m_BoltPattern.BoltDiameter, 25.4)))
					MinBoltDistance = 31.75;
				else
					MinBoltDistance = Utils.roundValueUp((1.75 * m_BoltPattern.BoltDiameter), 3.175);
				double MinEdgeDistance = Utils.roundValueUp((2.0 * m_BoltPattern.BoltDiameter), 3.175);
				MinBoltSpacing = Utils.roundValueUp((3.0 * m_BoltPattern.BoltDiameter), 3.175);
				MaxBoltSpacing = System.Math.Min(304.79999999999995, 24.0 * System.Math.Min(m_ConnObjThickness[0], m_ConnObjThickness[1]));
				System.Math.Min(152.39999999999998, 12.0 * System.Math.Min(m_ConnObjThickness[0], m_ConnObjThickness[1]));
			}
			// Bolt Conditions
			AddReportLine(Prompts.Instance["Conditions_Bolts_MinFlangeDist"]);
			// Results are OR-combined, so a state raised by one test cannot be cleared by a later
			// one.
			result |= m_Report.Inequality1_GR("Inequality_Distance", MinFlgDist, m_dfBoltFlangeDist);

			double[] uGageDistances = m_BoltPattern.IntermedDistCols;
			AddReportLine(Prompts.Instance["Conditions_Bolts_GaugeDistance"]);
			// Reads the gauge at index nh/2 of IntermedDistCols, so that array must have more than
			// nh/2 entries; with nh = 4 it reads entry 2.
			result |= m_Report.Inequality1_GR("Inequality_Distance", uGageDistances[m_BoltPattern.nh/2], SecBeamWidth);
			result |= VerifyEdgeDistances();
			AddReportLine(Prompts.Instance["Conditions_Bolts_MinSpacing1"]);
			AddReportLine(Prompts.Instance["Conditions_Bolts_MinSpacing2"]);
			result |= m_Report.Inequality1_GR("Inequality_Distance", MinBoltSpacing, m_BoltPattern.MinSpacing);
			AddReportLine(Prompts.Instance["Conditions_Bolts_MaxSpacing1"]);
			AddReportLine(Prompts.Instance["Conditions_Bolts_MaxSpacing2"]);
			// Here the pattern's largest spacing is the first argument and the limit the second,
			// the reverse of the minimum checks above.
			result |= m_Report.Inequality1_GR("Inequality_Distance", m_BoltPattern.MaxSpacing, MaxBoltSpacing);
			return result;
		}

		CheckState VerifyBolts(double M, double P, double V)
		{
			// Computes the tensile stress per moment-capable bolt, reduces the nominal tensile
			// stress by it, then checks V against nV bolts at shear strength plus nM bolts at the
			// reduced tensile strength, factored per LRFD or ASD.
			CheckState result = CheckState.kOK;
			// --- General Checking Steps
			double FshearfForcefEffCoappf = 0.75;		// LRFD
			double fForcefEffCoappf = 2.0;				// ASD
			// Force per bolt is M*1000/(dm*nM) from the moment plus P/nM from the axial load,
			// divided by the bolt area π d²/4. If dm or nM is zero, the double division yields an
			// infinite or NaN value instead of throwing.
			double Apb = (M * 1000.0 / (dm * nM) + P / nM) / (3.1415927 * System.Math.Pow(m_BoltPattern.BoltDiameter, 2.0) / 4.0);	// Tensile stress per bolt

			double NomShearStr = getNominalShearStress(m_CheckStandard);
			double TensileStress;
			Utils.getBoltTensileStress(m_sBoltStandard, out TensileStress);
			double ShearStr = NomShearStr * 3.1415927 * System.Math.Pow(m_BoltPattern.BoltDiameter, 2.0) / 4.0;
			// Stays zero whenever the reduced expression below is zero or negative.
			double NomTensileStress = 0.0;
			#region Nominal Tensile Stress
			// Example with nominal shear 100, tensile stress 100 and Apb 30: LRFD gives 130 -
			// 100*30/(0.75*100) = 90, and min(90, 100) = 90; ASD gives 130 - 2*100*30/100 = 70. An
			// infinite or NaN Apb fails the > 0 test, so the value stays 0.
			if (m_CheckStandard == NAStandard.LRFD)
			{
				if ((1.3 * NomShearStr - NomShearStr * Apb / (FshearfForcefEffCoappf * TensileStress)) > 0)
				{
					NomTensileStress = System.Math.Min(1.3 * NomShearStr - NomShearStr * Apb / (FshearfForcefEffCoappf * TensileStress), NomShearStr);
				}
			}
			else
			{
				if ((1.3 * NomShearStr - fForcefEffCoappf * NomShearStr * Apb / TensileStress) > 0)
				{
					NomTensileStress = System.Math.Min(1.3 * NomShearStr - fForcefEffCoappf * NomShearStr * Apb / TensileStress, NomShearStr);
				}
			}
			#endregion

			double NomTensileStr = NomTensileStress * 3.1415927 * System.Math.Pow(m_BoltPattern.BoltDiameter, 2.0) / 4.0;	// Single Bolt Nominal Tensile Strength

			// Total capacity is nV bolts at full shear strength plus nM bolts at the reduced
			// tensile strength.
			double TotalShearStr = (double)nV * ShearStr;						// Big ShearStr
			double TotalTensileStr = (double)nM * NomTensileStr;				// Big NomTensileStr
			double TotalInteractionStr = TotalShearStr + TotalTensileStr;

			// Final Checking: Compare check results from LRFD/ASD Specifications
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_MomentEndPlateBoltsFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_MomentEndPlateBoltsFormulaVals"], V, FshearfForcefEffCoappf, TotalInteractionStr));
				// LRFD multiplies the total by 0.75, while the ASD branch divides it by 2.0.
				result |= m_Report.Inequality1_GR("Inequality_Force", V, FshearfForcefEffCoappf * TotalInteractionStr);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_MomentEndPlateBoltsFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_MomentEndPlateBoltsFormulaVals"], V, TotalInteractionStr, fForcefEffCoappf));
				result |= m_Report.Inequality1_GR("Inequality_Force", V, TotalInteractionStr / fForcefEffCoappf);
			}
			return result;
		}

		// --- End General Checking


		// --- Properties Requirements
		double getNominalShearStress(NAStandard CheckStandard)
		{
			// The value depends on m_sBoltStandard and m_ThreadCondition, so BoltStandard and
			// ThreadCondition must be set before Check to take effect.
			double NomShearStr = 0;
			Utils.GetNominalShearStressFor(m_sBoltStandard, m_ThreadCondition, out NomShearStr);
			return NomShearStr;
		}
		// --- End Properties Requirements

		UnitFormattableString GenericString
		{
			get { return m_UnitFormattableString; }
		}

		// --- Auxiliary Methods
		void AddReportSection(string Line)
		{
			// These helpers forward to the shared report, so entries appear in the order the
			// checks call them.
			m_Report.AddSection(Line);
		}
		void AddReportLine(string Line)
		{
			m_Report.AddParagraph(Line);
		}
		void AddReportSubSection(string Line)
		{
			m_Report.AddSubSection(Line);
		}
		// --- End Auxiliary

		CheckState VerifyEdgeDistances()
		{
			// The minimum edge distance follows the same diameter rule as the bolt distance in
			// VerifyConditions, and each maximum is 12 times one object's thickness, capped.
			// Metric example: thicknesses 10 and 15 give a top limit of min(150, 120) = 120 and a
			// bottom limit of min(150, 180) = 150.
			CheckState result = CheckState.kOK;
			double MinEdgeDistance, MaxEdgeDistanceTop, MaxEdgeDistanceBottom;
			if (m_DesignSystem == DesignSystem.Metric)
			{
				if (OnlyShearForceExists && (Utils.Equals(m_BoltPattern.BoltDiameter, 20.0) || Utils.Equals(m_BoltPattern.BoltDiameter, 22.0) || Utils.Equals(m_BoltPattern.BoltDiameter, 24.0)))
					MinEdgeDistance = 30.0;
				else
					MinEdgeDistance = Utils.roundValueUp((1.75 * m_BoltPattern.BoltDiameter), 5);
				MaxEdgeDistanceTop = System.Math.Min(150.0, 12.0 * m_ConnObjThickness[0]);
				MaxEdgeDistanceBottom = System.Math.Min(150.0, 12.0 * m_ConnObjThickness[1]);
			}
			else
			{
				if (OnlyShearForceExists && (Utils.Equals(m_BoltPattern.BoltDiameter, 19.049999999999997) || Utils.Equals(m_BoltPattern.BoltDiameter, 22.224999999999998) || Utils.Equals(m_BoltPattern.BoltDiameter, 25.4)))
					MinEdgeDistance = 31.75;
				else
					MinEdgeDistance = Utils.roundValueUp((1.75 * m_BoltPattern.BoltDiameter), 3.175);
				MaxEdgeDistanceTop = System.Math.Min(152.39999999999998, 12.0 * m_ConnObjThickness[0]);
				MaxEdgeDistanceBottom = System.Math.Min(152.39999999999998, 12.0 * m_ConnObjThickness[1]);
			}
			// Only the listed end-plate and splice kinds run checks; gable wall end plates and any
			// unlisted kind add nothing here and return kOK.
			switch (m_NAJoint)
			{
				case NAJoints.FrontPlateSplice:
					AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnConnectingObject"]);
					AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
					AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                    // The smallest of the four edge distances must reach the minimum, and the
                    // largest must stay within the top-thickness limit.
                    result |= m_Report.Inequality1_GR("Inequality_Distance", MinEdgeDistance, System.Math.Min(System.Math.Min(m_BoltPattern.ehL, m_BoltPattern.ehR), System.Math.Min(m_BoltPattern.evT, m_BoltPattern.evB)));
					AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
					AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                    result |= m_Report.Inequality1_GR("Inequality_Distance", System.Math.Max(System.Math.Max(m_BoltPattern.ehL, m_BoltPattern.ehR), System.Math.Max(m_BoltPattern.evT, m_BoltPattern.evB)), MaxEdgeDistanceTop);
					break;
				case NAJoints.SingleSideEndPlate:
				case NAJoints.MomentEndPlate:
					// For end plates verified on the column, the horizontal edges are first tested
					// with the index-1 offsets added, against the bottom-thickness limit. The
					// unshifted checks on the connecting object follow in either case.
					if (m_bVerifyBoltsOnColumn)
					{
						AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnBeam"]);
						AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
						AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                        result |= m_Report.Inequality1_GR("Inequality_Distance", MinEdgeDistance, System.Math.Min(m_BoltPattern.ehL + BoltHorizontalLeftOffset[1], m_BoltPattern.ehR + BoltHorizontalRightOffset[1]));
						AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
						AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                        result |= m_Report.Inequality1_GR("Inequality_Distance", System.Math.Max(m_BoltPattern.ehL + BoltHorizontalLeftOffset[1], m_BoltPattern.ehR + BoltHorizontalRightOffset[1]), MaxEdgeDistanceBottom);
					}

					AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnConnectingObject"]);
					AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
					AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
					result |= m_Report.Inequality1_GR("Inequality_Distance", MinEdgeDistance, System.Math.Min(System.Math.Min(m_BoltPattern.ehL, m_BoltPattern.ehR), System.Math.Min(m_BoltPattern.evT, m_BoltPattern.evB)));
					AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
					AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
					result |= m_Report.Inequality1_GR("Inequality_Distance", System.Math.Max(System.Math.Max(m_BoltPattern.ehL, m_BoltPattern.ehR), System.Math.Max(m_BoltPattern.evT, m_BoltPattern.evB)), MaxEdgeDistanceTop);
					break;
				case NAJoints.GableWallEndPlate:
					break;
			}
			return result;
		}


		// --- Constructors
		#region Constructors
		public BoltStrengthCheck_MomentEndPlate(NAJoints _NAJoint, UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard, DesignSystem designSystem, RectangularBoltPattern boltPattern, double[] Thicknesses, double dfDistBtwWeightCenters, int nNumberOfMomentCapableBolts, int nNumberOfShearCapableBolts, double dfBoltFlangeDist, bool bVerifyBoltsOnColumn)
		{
			// Basic
			m_Report = Report;
			// Builds a unit formatter from UM for report values. The bolt standard defaults to
			// ASTM A325, the gauge limit to 0 and the shear-only flag to false, and the thread
			// condition stays at its enum default until the properties set them.
			m_UnitFormattableString = new UnitFormattableString(UM);
			m_CheckStandard = CheckStandard;
			m_DesignSystem = designSystem;
			// End Basic

			m_BoltPattern = boltPattern;

			// Arguments
			m_ConnObjThickness = Thicknesses;
			// Standards
			m_sBoltStandard = "ASTM A325";
			// Check Requirements
			m_nNumberOfMomentCapableBolts = nNumberOfMomentCapableBolts;
			m_nNumberOfShearCapableBolts = nNumberOfShearCapableBolts;
			m_dfDistBtwWightCenters = dfDistBtwWeightCenters;
			m_dfSecBeamWidth = 0;
			m_dfBoltFlangeDist = dfBoltFlangeDist;
			// Moment 4E and others verify that only the shear force exists
			m_bOnlyShearForceExists = false;

			// Horizontal offset of the connection bolts
			m_BoltHorizontalLeftOffset = new double[2];
			// Two zero entries each, matching the index 1 read in VerifyEdgeDistances.
			m_BoltHorizontalRightOffset = new double[2];
			m_bVerifyBoltsOnColumn = bVerifyBoltsOnColumn;
			m_NAJoint = _NAJoint;
			// End Arguments
		}
		#endregion

		#region Main Check Method
		public CheckState Check(double M, double P, double V)
		{
			// Each step appends to the same report, so the order here fixes the report layout:
			// conditions first, then the heading, then the strength test.
			CheckState result = CheckState.kOK;

			// General Checkings
			if (m_NAJoint != NAJoints.BracingToPlate && m_NAJoint != NAJoints.SingleGusset)
				result |= VerifyConditions();

			// Bracing-to-plate and single-gusset joints skip the geometry conditions and get a
			// different section heading.
			if (m_NAJoint != NAJoints.BracingToPlate && m_NAJoint != NAJoints.SingleGusset)
				AddReportSection(Prompts.Instance["JCheck_BoltChecking"]);
			else
				AddReportSection(Prompts.Instance["JCheck_BoltStrengthVerification"]);

			result |= VerifyBolts(M, P, V);

			return result;
		}
		#endregion

		#region Auxiliary Methods & Properties

		// --- Bolt Properties
		public string BoltStandard
		{
			get { return m_sBoltStandard; }
			set { m_sBoltStandard = value; }
		}
		// --- eThreadCondition
		public eBoltThreadCondition ThreadCondition
		{
			get { return m_ThreadCondition; }
			set { m_ThreadCondition = value; }
		}
		// --- Moment capable bolts
		public int nM
		{
			get { return m_nNumberOfMomentCapableBolts; }
			set { m_nNumberOfMomentCapableBolts = value; }
		}
		// --- Shear capable bolts
		public int nV
		{
			get { return m_nNumberOfShearCapableBolts; }
			set { m_nNumberOfShearCapableBolts = value; }
		}
		// --- Distance from Top Train to Tension Train
		public double dm
		{
			// Lever arm that turns M into bolt force in VerifyBolts; M is multiplied by 1000
			// before it is divided by dm times nM.
			get { return m_dfDistBtwWightCenters; }
			set { m_dfDistBtwWightCenters = value; }
		}
		// --- Distance from on Bolts to the opposite Load Direction
		public double SecBeamWidth
		{
			get { return m_dfSecBeamWidth; }
			set { m_dfSecBeamWidth = value; }
		}
		// Moment 4E and others verify that only the shear force exists
		public bool OnlyShearForceExists
		{
			// When true, the listed diameters get a fixed minimum bolt and edge distance instead
			// of the rounded 1.75 times diameter value.
			get { return m_bOnlyShearForceExists; }
			set { m_bOnlyShearForceExists = value; }
		}
		// Horizontal offset of the connection bolts
		public double[] BoltHorizontalLeftOffset
		{
			// A replacement array needs at least two entries, because VerifyEdgeDistances reads
			// index 1.
			get { return m_BoltHorizontalLeftOffset; }
			set { m_BoltHorizontalLeftOffset = value; }
		}
		// Horizontal offset of the connection bolts
		public double[] BoltHorizontalRightOffset
		{
			get { return m_BoltHorizontalRightOffset; }
			set { m_BoltHorizontalRightOffset = value; }
		}

		#endregion
	}
}
