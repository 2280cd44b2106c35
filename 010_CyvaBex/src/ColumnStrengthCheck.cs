/*
 * Checks a column where a SecBeam connects to it. For each check it computes a nominal strength
 * from the column profile, the column material and the connection geometry, writes the formula and
 * its values to the report, and compares the axial force P with that strength. The constructor
 * only stores its inputs. Check then runs five checks in a fixed order, opening a report section
 * before each one. Every check picks its factor from m_CheckStandard: LRFD multiplies the strength
 * by a resistance factor, and any other standard divides it by a safety factor.
 */
using System;

namespace CyvaBex
{
	internal class ColumnStrengthCheck
	{
		/// <summary>
		/// Stores every input for later use by the checks; UM is used only to build the unit-aware
		/// formatter that prints values into the report.
		/// </summary>
		public ColumnStrengthCheck(UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard, 
			DesignSystem _DesignSystem, double dfColumnSectionArea, Material ColumnMaterial, ProfileData ColumnProfileData, 
			ProfileData SecBeamProfData, double dfPlateThickness, double dfWeldThickness, double dfDistSecBeam2ColTop)
		{
			m_Report = Report;
			m_UnitFormattableString = new UnitFormattableString(UM);
			m_CheckStandard = CheckStandard;
			m_DesignSystem = _DesignSystem;

			m_dfColumnSectionArea = dfColumnSectionArea;
			m_ColumnMaterial = ColumnMaterial;
			m_ColumnProfData = ColumnProfileData;
			m_SecBeamProfData = SecBeamProfData;
			m_dfPlateThickness = dfPlateThickness;
			m_dfWeldThickness = dfWeldThickness;
			m_dfDistSecBeam2ColTop = dfDistSecBeam2ColTop;
		}

		/// <summary>
		/// Perform the all checks
		/// </summary>
		/// <param name="P">[in] axial compression force.</param>
		public CheckState Check(double P)
		{
			// Starts from kOK and ORs in each check's result, so a flag raised by any single check
			// is kept in the combined return value.
			CheckState eFlags = CheckState.kOK;
			// Each section heading is added before its check runs, so the lines that check writes
			// fall under the right heading; reordering these pairs would misfile report lines.
			AddReportSection(Prompts.Instance["JCheck_ColumnWebPanelShear"]);
			eFlags |= Check_ColumnWebPanelShear(P);

			AddReportSection(Prompts.Instance["JCheck_ColumnWebBuckling"]);
			eFlags |= Check_ColumnWebBuckling(P);

			AddReportSection(Prompts.Instance["JCheck_ColumnFlangeLocalBending"]);
			eFlags |= Check_ColumnFlangeLocalBending(P);
			
			AddReportSection(Prompts.Instance["JCheck_ColumnWebLocalYielding"]);
			eFlags |= Check_ColumnWebLocalYielding(P);

			AddReportSection(Prompts.Instance["JCheck_ColumnWebCrippling"]);
			eFlags |= Check_ColumnWebCrippling(P);
			
			return eFlags;
		}

		private UnitFormattableString GenericString
		{
			get { return m_UnitFormattableString; }
		}

		private void AddReportChapter(string Line)
		{
			m_Report.AddChapter(Line);
		}

		private void AddReportSection(string Line)
		{
			m_Report.AddSection(Line);
		}

		private void AddReportLine(string Line)
		{
			m_Report.AddParagraph(Line);
		}

		/// <summary>
		/// Crippling strength picks one of three formulas. When the connection is more than H/2
		/// below the column top, it uses the 0.8 coefficient. Otherwise it uses 0.4, with the
		/// bearing term chosen by the ratio N/H.
		/// </summary>
		private CheckState Check_ColumnWebCrippling(double P)
		{
			CheckState eFlags = CheckState.kOK;
			double dfSafetyFactorLRFD_Crippling = 0.75;
			double dfSafetyFactorASD_Crippling = 2;
			// Bearing length N is the SecBeam flange thickness plus two plate and two weld
			// thicknesses, e.g. tf=10, plate=12, weld=6 gives 10+24+12=46.
			double dfN = m_SecBeamProfData.tf + 2*m_dfPlateThickness + 2*m_dfWeldThickness;
			// Worked case: H=300 and N=46 give N/H≈0.153, which is at most 0.2. If the distance is
			// at most 150, the middle branch applies with the term 3·N/H. For N/H above 0.2, the
			// last branch uses 4·N/H−0.2 instead.
			double dfWebCripplingStrength;
			// Web Crippling Strength
			if (m_dfDistSecBeam2ColTop > m_ColumnProfData.H/2)
				dfWebCripplingStrength = 0.8 * Math.Pow(m_ColumnProfData.tw, 2) * 
					(1 + 3*(dfN/m_ColumnProfData.H)*Math.Pow(m_ColumnProfData.tw/m_ColumnProfData.tf, 1.5)) *
					Math.Sqrt(m_ColumnMaterial.E*m_ColumnMaterial.Fy*m_ColumnProfData.tf/m_ColumnProfData.tw);
			else if ((dfN/m_ColumnProfData.H < 0.2) || Utils.Equals(dfN/m_ColumnProfData.H, 0.2))
				dfWebCripplingStrength = 0.4 * Math.Pow(m_ColumnProfData.tw, 2) * 
					(1 + 3*(dfN/m_ColumnProfData.H)*Math.Pow(m_ColumnProfData.tw/m_ColumnProfData.tf, 1.5)) *
					Math.Sqrt(m_ColumnMaterial.E*m_ColumnMaterial.Fy*m_ColumnProfData.tf/m_ColumnProfData.tw);
			else
				dfWebCripplingStrength = 0.4 * Math.Pow(m_ColumnProfData.tw, 2) * 
					(1 + (4*dfN/m_ColumnProfData.H - 0.2)*Math.Pow(m_ColumnProfData.tw/m_ColumnProfData.tf, 1.5)) *
					Math.Sqrt(m_ColumnMaterial.E*m_ColumnMaterial.Fy*m_ColumnProfData.tf/m_ColumnProfData.tw);

			//Show the result
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormulaVals"], 
					P, dfSafetyFactorLRFD_Crippling, dfWebCripplingStrength));
				// Passes P and the factored strength φ·Rn to the report's Inequality1_GR and
				// merges the CheckState it returns.
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfSafetyFactorLRFD_Crippling * dfWebCripplingStrength);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormulaVals"], 
					P, dfWebCripplingStrength, dfSafetyFactorASD_Crippling));
				// For ASD the compared capacity is Rn/Ω, e.g. Rn=200 with Ω=2 gives 100.
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfWebCripplingStrength / dfSafetyFactorASD_Crippling);
			}
			
			return eFlags;
		}

		/// <summary>
		/// Local yielding strength is (c·k + N)·Fy·tw. The coefficient c is 5 when the connection
		/// lies more than H below the column top, and 2.5 otherwise.
		/// </summary>
		private CheckState Check_ColumnWebLocalYielding(double P)
		{
			CheckState eFlags = CheckState.kOK;
			double dfSafetyFactorLRFD_WebLocalYielding = 1;
			double dfSafetyFactorASD_WebLocalYielding = 1.5;
			double dfN = m_SecBeamProfData.tf + 2*m_dfPlateThickness + 2*m_dfWeldThickness;
			// Web Local Yielding Strength
			double dfWebLocalYieldingStrength;
			// Example with k=30 and N=46: the far case gives 5·30+46=196, and the near case gives
			// 2.5·30+46=121. So being close to the top lowers the strength.
			if (m_dfDistSecBeam2ColTop > m_ColumnProfData.H)
				dfWebLocalYieldingStrength = (5*m_ColumnProfData.k + dfN) * m_ColumnMaterial.Fy * m_ColumnProfData.tw;
			else
				dfWebLocalYieldingStrength = (2.5*m_ColumnProfData.k + dfN) * m_ColumnMaterial.Fy * m_ColumnProfData.tw;

			//Show the result
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormulaVals"], 
					P, dfSafetyFactorLRFD_WebLocalYielding, dfWebLocalYieldingStrength));
				// With φ=1 the LRFD capacity equals the nominal strength.
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfSafetyFactorLRFD_WebLocalYielding * dfWebLocalYieldingStrength);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormulaVals"],
					P, dfWebLocalYieldingStrength, dfSafetyFactorASD_WebLocalYielding));
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfWebLocalYieldingStrength / dfSafetyFactorASD_WebLocalYielding);
			}
			
			return eFlags;
		}

		/// <summary>
		/// Flange bending strength is 6.25·tf²·Fy, halved when the connection sits within 10·tf of
		/// the column top.
		/// </summary>
		private CheckState Check_ColumnFlangeLocalBending(double P)
		{
			CheckState eFlags = CheckState.kOK;
			double dfSafetyFactorLRFD_FlangeLocalBending = 0.9;
			double dfSafetyFactorASD_FlangeLocalBending = 1.67;
			double dfFlangeLocalBendingStrength = 6.25 * Math.Pow(m_ColumnProfData.tf, 2)*m_ColumnMaterial.Fy;

			// A distance exactly at 10·tf, checked through Utils.Equals, is treated as near, e.g.
			// tf=15 halves the strength for any distance up to 150.
			if ((m_dfDistSecBeam2ColTop < 10*m_ColumnProfData.tf) || Utils.Equals(m_dfDistSecBeam2ColTop, 10*m_ColumnProfData.tf))
				dfFlangeLocalBendingStrength *= 0.5;
			//Show the result
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormulaVals"],
					P, dfSafetyFactorLRFD_FlangeLocalBending, dfFlangeLocalBendingStrength));
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfSafetyFactorLRFD_FlangeLocalBending * dfFlangeLocalBendingStrength);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormulaVals"], 
					P, dfFlangeLocalBendingStrength, dfSafetyFactorASD_FlangeLocalBending));
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfFlangeLocalBendingStrength / dfSafetyFactorASD_FlangeLocalBending);
			}
			
			return eFlags;
		}

		/// <summary>
		/// Web buckling strength is 24·tw³·√(E·Fy)/dw, where dw is the clear web depth used in the
		/// denominator.
		/// </summary>
		private CheckState Check_ColumnWebBuckling(double P)
		{
			CheckState eFlags = CheckState.kOK;
			double dfSafetyFactorLRFD_WebBuckling = 0.9;
			double dfSafetyFactorASD_WebBuckling = 1.67;
			double dfdw = m_ColumnProfData.H;
			// Only a SectionType of exactly "I" subtracts 2·k from H. Any other section type keeps
			// dw equal to the full depth, which gives a lower strength.
			if (m_ColumnProfData.SectionType == "I")
				dfdw = dfdw - 2 * m_ColumnProfData.k;
			double dfWebBucklingStrength = 24*Math.Pow(m_ColumnProfData.tw, 3)*Math.Pow(m_ColumnMaterial.E*m_ColumnMaterial.Fy, 0.5)/dfdw;

			//Show the result
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormulaVals"], 
					P, dfSafetyFactorLRFD_WebBuckling, dfWebBucklingStrength));
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfSafetyFactorLRFD_WebBuckling * dfWebBucklingStrength);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormulaVals"], 
					P, dfWebBucklingStrength, dfSafetyFactorASD_WebBuckling));
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfWebBucklingStrength / dfSafetyFactorASD_WebBuckling);
			}
			
			return eFlags;
		}

		/// <summary>
		/// Panel shear strength is 0.6·Fy·H·tw, reduced once P exceeds 40% of the column's axial
		/// capacity.
		/// </summary>
		private CheckState Check_ColumnWebPanelShear(double P)
		{
			CheckState eFlags = CheckState.kOK;
			double dfSafetyFactorLRFD_WebPanelShear = 0.9;
			double dfSafetyFactorASD_WebPanelShear = 1.67;
			double dfColumnWebPanelStrength;
			// Axial capacity is the section area times Fy.
			double dfTotalAxialCapacity = m_dfColumnSectionArea*m_ColumnMaterial.Fy;
			// Under ASD this capacity is scaled by 0.6. That scaling moves both the 40% threshold
			// and the ratio P/capacity used in the reduction.
			if (m_CheckStandard == NAStandard.ASD)
				dfTotalAxialCapacity *= 0.6;	// ASD allowable
			// At P exactly 0.4·capacity both branches agree, since 1.4−0.4=1. For P/capacity=0.6
			// the factor is 0.8, and above 1.4 the strength turns negative.
			if ((P < 0.4*dfTotalAxialCapacity) || Utils.Equals(P, 0.4*dfTotalAxialCapacity))
				dfColumnWebPanelStrength = 0.6*m_ColumnMaterial.Fy*m_ColumnProfData.H*m_ColumnProfData.tw;
			else
				dfColumnWebPanelStrength = 0.6*m_ColumnMaterial.Fy*m_ColumnProfData.H*m_ColumnProfData.tw*(1.4 - P/dfTotalAxialCapacity);

			
			
			//Show the result
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebCripplingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebCripplingFormulaVals"], 
					P, dfSafetyFactorLRFD_WebPanelShear, dfColumnWebPanelStrength));
				// Here too P is checked against φ·Rn, with φ=0.9, and the returned flags are
				// merged.
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfColumnWebPanelStrength * dfSafetyFactorLRFD_WebPanelShear);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebCripplingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebCripplingFormulaVals"], 
					P, dfColumnWebPanelStrength, dfSafetyFactorASD_WebPanelShear));
				eFlags |= m_Report.Inequality1_GR("Inequality_Force", P, dfColumnWebPanelStrength / dfSafetyFactorASD_WebPanelShear);
			}
			return eFlags;
		}


		// members
		private JointDesignReport		m_Report;
		/// <summary>
		/// Formats numeric values into prompt templates through GenericString.
		/// </summary>
		private UnitFormattableString	m_UnitFormattableString;
		/// <summary>
		/// Selects LRFD factors when equal to NAStandard.LRFD. Any other value takes the ASD path
		/// in the reporting branches, while the panel-shear capacity is scaled only when it equals
		/// ASD.
		/// </summary>
		private NAStandard 				m_CheckStandard; 
		private DesignSystem			m_DesignSystem;
		/// <summary>
		/// Multiplied by Fy in the panel shear check, so it must use units consistent with the
		/// material strength.
		/// </summary>
		private double 					m_dfColumnSectionArea;
		private Material 				m_ColumnMaterial;
		private ProfileData 			m_ColumnProfData;
		private ProfileData 			m_SecBeamProfData;
		private double 					m_dfPlateThickness;
		private double 					m_dfWeldThickness;
		/// <summary>
		/// Distance from the connection to the column top. It is compared with H/2, H and 10·tf to
		/// choose between the near-end and interior strength formulas.
		/// </summary>
		private double 					m_dfDistSecBeam2ColTop;
	}
}
