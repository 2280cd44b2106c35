/*
 * Checks a brace in tension against yielding of the gross area, rupture of the net area and block
 * shear rupture around the bolt group, and writes formulas, values and results to a
 * JointDesignReport. Check always runs the yielding test, and runs the two rupture tests only when
 * the bolt pattern has both rows and columns. Each test picks LRFD or ASD factors from the check
 * standard and OR-combines its CheckState into the result. Sectional area and the number of
 * identical connecting objects are set through properties and scale every capacity; the area
 * starts at 0.
 */
namespace CyvaBex
{
	internal class BraceStrengthCheck
	{
		// Fields
		JointDesignReport m_Report;
		UnitFormattableString m_UnitFormattableString;
		NAStandard m_CheckStandard;
		RectangularBoltPattern m_BoltPattern;
		DesignSystem m_DesignSystem;
		ProfileData m_BraceProfData;
		Material m_BraceMaterial;
		NAJoints m_NAJoint;
		/// <summary>
		/// Multiplies every capacity; it starts at 1.
		/// </summary>
		int m_nNumberOfIdenticalConnObjs;
		/// <summary>
		/// Gross area used by the yielding test and as the base of the net area. It stays 0 until
		/// SectionalArea is set, which gives zero yield capacity.
		/// </summary>
		double m_dSectionalArea;

		public BraceStrengthCheck(NAJoints _NAJoint, UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard, DesignSystem _DesignSystem, RectangularBoltPattern BoltPattern, ProfileData _BraceProfData, Material _BraceMaterial)
		{
			m_Report = Report;
			m_UnitFormattableString = new UnitFormattableString(UM);
			m_CheckStandard = CheckStandard;
			m_BoltPattern = BoltPattern;
			m_DesignSystem = _DesignSystem;
			m_NAJoint = _NAJoint;

			m_BraceProfData = _BraceProfData;
			m_BraceMaterial = _BraceMaterial;
			m_nNumberOfIdenticalConnObjs = 1;
		}

		UnitFormattableString GenericString
		{
			get { return m_UnitFormattableString; }
		}

		void AddReportChapter(string Line)
		{
			m_Report.AddChapter(Line);
		}

		void AddReportSection(string Line)
		{
			m_Report.AddSection(Line);
		}

		void AddReportLine(string Line)
		{
			m_Report.AddParagraph(Line);
		}

		public CheckState Check(double P)
		{
			CheckState result = CheckState.kOK;
			AddReportSection(Prompts.Instance["JCheck_TensionYieldingStrength"]);
			result |= Check_TensionYieldingStrength(P);
			// Rupture and block shear depend on hole counts and spacings, so they are skipped when
			// nv or nh is 0.
			if (m_BoltPattern.nv != 0 && m_BoltPattern.nh != 0)
			{
				AddReportSection(Prompts.Instance["JCheck_TensionRuptureStrength"]);
				result |= Check_TensionRuptureStrength(P);
				AddReportSection(Prompts.Instance["JCheck_BlockShearRuptureStrength"]);
				result |= Check_BlockTensionRuptureStrength(P);
			}
			return result;
		}
		CheckState Check_BlockTensionRuptureStrength(double P)
		{
			CheckState result = CheckState.kOK;
			double FLRFD = 0.75, fForcefEffCoappf = 2.0;
			// Allowance added to each hole's vertical length; the imperial system uses a different
			// value.
			double dBoltHoleDiameter = 2.0;
			if (m_DesignSystem == DesignSystem.Imperial)
				dBoltHoleDiameter = 1.5875;
			// Example with first row distance 40, nh 3, sh 70, tw 10, one object, hole length 22
			// and allowance 2: the gross length 40 + 2*70 = 180 gives 1800, and the net length 180
			// - 2.5*24 = 120 gives 1200.
			double AreaTypeF = (double)this.NumberOfIdenticalConnObjs * (m_BoltPattern.IntermedDistRows[0] + (m_BoltPattern.nh - 1) * m_BoltPattern.sh) * m_BraceProfData.tw;
			double AreaTypeFn = (double)this.NumberOfIdenticalConnObjs * (m_BoltPattern.IntermedDistRows[0] + (m_BoltPattern.nh - 1) * m_BoltPattern.sh - (m_BoltPattern.nh - 0.5) * (m_BoltPattern.Hole.VertLength[0] + dBoltHoleDiameter)) * m_BraceProfData.tw;
			// Uses the smaller of the first and last row distances plus nv - 1 spacings, minus nv
			// - 0.5 holes, times the web thickness.
			double AreaTypeG = (double)this.NumberOfIdenticalConnObjs * (System.Math.Min(m_BoltPattern.IntermedDistRows[0], m_BoltPattern.IntermedDistRows[m_BoltPattern.IntermedDistRows.Length - 1]) + (m_BoltPattern.nv - 1) * m_BoltPattern.sv - ((double)m_BoltPattern.nv - 0.5) * (m_BoltPattern.Hole.VertLength[0] + dBoltHoleDiameter)) * m_BraceProfData.tw;
			// Kt is 1.0 when there are exactly two column distances and 0.5 otherwise.
			double Kt = (m_BoltPattern.IntermedDistCols.Length == 2) ? 1.0 : 0.5;
			double TensileLoad = 0.6 * m_BraceMaterial.Fu * AreaTypeFn + Kt * m_BraceMaterial.Fu * AreaTypeG;
			// Both expressions share the Kt*Fu*AreaTypeG term. One uses 0.6 Fu on the net area and
			// the other 0.6 Fy on the gross area.
			double ShearLoad = 0.6 * m_BraceMaterial.Fy * AreaTypeF + Kt * m_BraceMaterial.Fu * AreaTypeG;
			// Take the minor between both criterions
			double nominalBraceStrength = System.Math.Min(TensileLoad, ShearLoad);
			AddReportLine(Prompts.Instance["JCheck_BraceUltimateBlockShearRuptureStrengthFormula"]);
			AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BraceUltimateBlockShearRuptureStrengthVals"], m_BraceMaterial.Fu, AreaTypeFn, Kt, m_BraceMaterial.Fu, AreaTypeG, m_BraceMaterial.Fy, AreaTypeF, Kt, m_BraceMaterial.Fu, AreaTypeG));
			// Both candidate strengths go to the report, and only their minimum enters the check
			// below.
			m_Report.Inequality2_GO("Inequality_Force", TensileLoad, ShearLoad);

			// Resistant Factor
			AddReportLine(Prompts.Instance["JCheck_RnCalcFormula"]);
			AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"], TensileLoad, ShearLoad, nominalBraceStrength));

			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_BlockTensionRuptureStrengthFormulaBrace"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BlockTensionRuptureStrengthFormulaVals"], P, FLRFD, nominalBraceStrength));
				// LRFD applies a factor of 0.75, while the ASD branch divides by 2.0.
				result |= m_Report.Inequality1_GR("Inequality_Force", P, FLRFD * nominalBraceStrength);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_BlockTensionRuptureStrengthFormulaBrace"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BlockTensionRuptureStrengthFormulaVals"], P, nominalBraceStrength, fForcefEffCoappf));
				result |= m_Report.Inequality1_GR("Inequality_Force", P, nominalBraceStrength / fForcefEffCoappf);
			}
			return result;
		}

		CheckState Check_TensionRuptureStrength(double P)
		{
			CheckState result = CheckState.kOK;
			double FLRFD = 0.75, fForcefEffCoappf = 2.0;
			AddReportLine(Prompts.Instance["JCheck_BraceNetAreaFormula"]);
			// Net Area
			double dBoltHoleDiameter = 2.0;
			if (m_DesignSystem == DesignSystem.Imperial)
				dBoltHoleDiameter = 1.5875;
			// Example with area 2000, nv 3, sv 70, hole length 22, allowance 2 and tw 10: (2*70 -
			// 2*24)*10 = 920 is removed, leaving 1080.
			double AreaCalc = this.m_dSectionalArea - ((double)(m_BoltPattern.nv - 1) * m_BoltPattern.sv - (m_BoltPattern.nv - 1) * (m_BoltPattern.Hole.VertLength[0] + dBoltHoleDiameter)) * m_BraceProfData.tw;
			AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BraceNetAreaVals"], AreaCalc, m_dSectionalArea, m_BoltPattern.nv, m_BoltPattern.sv, m_BoltPattern.nv, m_BoltPattern.Hole.VertLength[0], dBoltHoleDiameter, m_BraceProfData.tw));
			// U is 1.0 only for section type "F" and 0.6 for every other type.
			double U = (m_BraceProfData.SectionType == "F") ? 1.0 : 0.6;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_BraceTensionRupture"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BraceTensionRuptureVals"], P, FLRFD, this.m_nNumberOfIdenticalConnObjs, U, m_BraceMaterial.Fu, AreaCalc));
				result |= m_Report.Inequality1_GR("Inequality_Force", P, FLRFD * (double)this.m_nNumberOfIdenticalConnObjs * U * m_BraceMaterial.Fu * AreaCalc);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_BraceTensionRupture"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BraceTensionRuptureVals"], P, this.m_nNumberOfIdenticalConnObjs, U, m_BraceMaterial.Fu, AreaCalc, fForcefEffCoappf));
				result |= m_Report.Inequality1_GR("Inequality_Force", P, (double)this.m_nNumberOfIdenticalConnObjs * U * m_BraceMaterial.Fu * AreaCalc / fForcefEffCoappf);
			}
			return result;
		}

		CheckState Check_TensionYieldingStrength(double P)
		{
			CheckState result = CheckState.kOK;
			// Yielding uses 0.9 for LRFD and 1.67 for ASD, unlike the 0.75 and 2.0 of the two
			// rupture checks.
			double FLRFD = 0.9, fForcefEffCoappf = 1.67;
			AddReportLine(Prompts.Instance["JCheck_BraceGrossAreaFormula"]);
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_BraceTensionYield"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BraceTensionYieldVals"], P, FLRFD, this.m_nNumberOfIdenticalConnObjs, m_BraceMaterial.Fy, m_dSectionalArea));
				result |= m_Report.Inequality1_GR("Inequality_Force", P, FLRFD * (double)this.m_nNumberOfIdenticalConnObjs * m_BraceMaterial.Fy * m_dSectionalArea);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_BraceTensionYield"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BraceTensionYieldVals"], P, this.m_nNumberOfIdenticalConnObjs, m_BraceMaterial.Fy, m_dSectionalArea, fForcefEffCoappf));
				result |= m_Report.Inequality1_GR("Inequality_Force", P, (double)this.m_nNumberOfIdenticalConnObjs * m_BraceMaterial.Fy * m_dSectionalArea / fForcefEffCoappf);
			}
			return result;
		}

		// Properties
		public int NumberOfIdenticalConnObjs
		{
			get { return m_nNumberOfIdenticalConnObjs; }
			set { m_nNumberOfIdenticalConnObjs = value; }
		}
		public double SectionalArea
		{
			get { return m_dSectionalArea; }
			set { m_dSectionalArea = value; }
		}
	}
}
