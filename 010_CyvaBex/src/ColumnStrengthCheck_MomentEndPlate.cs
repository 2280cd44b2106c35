/*
 * Checks a column's strength under a concentrated force P from a moment end plate connection, and
 * writes each step into a joint design report. The caller builds the object with column, beam and
 * plate data, then sets the stiffener flags, the three stiffener data structs and dFEXX before
 * calling Check. Check runs panel shear and four local flange and web checks in a fixed order.
 * Each of these stores its nominal strength in a dRn_ field that the stiffener and doubler checks
 * later read back. When a group fails and a matching reinforcement is enabled, Check replaces that
 * group's verdict with the reinforcement checks. The force checks use LRFD factors or ASD
 * divisors, chosen by the standard given at construction.
 */
using System;

namespace CyvaBex
{
	internal class ColumnStrengthCheck_MomentEndPlate
	{
		/// <summary>
		/// Web doubler plate data, read by Check_WebDbl and, for its shear strength, by
		/// Check_TraStiff_Welds. dLength and dThick give the shear area and the slenderness ratio,
		/// dHeight gives the weld length, and nNoStiff and nNoSeams multiply the plate and weld
		/// strengths.
		/// </summary>
		public struct WebDoublerData
		{
			public double dHeight;
			public double dLength;
			/// <summary>
			/// Only a value above zero triggers the minimum extension check and the shear check
			/// against the leftover transverse stiffener force.
			/// </summary>
			public double dTopOffset;
			public double dThick;
			public int nNoStiff;
			public Material sMaterial;
			public double dWeldThick;
			public int nNoSeams;
		}

		/// <summary>
		/// Sloped stiffener data for Check_SlopedStiff. dLength sets both the buckling slenderness
		/// and the web weld length. bFullLen makes the web weld lose two corner clips instead of
		/// one.
		/// </summary>
		public struct SlopedStiffData
		{
			public double dThick;
			public double dWidth;
			public double dLength;
			/// <summary>
			/// Passed straight to Math.Cos, so it is in radians. Every sloped stiffener strength is
			/// scaled by its cosine.
			/// </summary>
			public double dAlpha;
			public Material sMaterial;
			public int nNoStiff;
			public double dWeldThick;
			public int nNoSeams;
			public double dCornerSize;
			public bool bFullLen;
		}

		/// <summary>
		/// Transverse stiffener data for Check_TraStiff and Check_TraStiff_Welds. Flange welds use
		/// dWeldThickFlange and nFlangeWeldNoSeams over the width less one corner clip. Web welds
		/// use dWeldThickWeb and nWebWeldNoSeams over the length less one or two clips, depending
		/// on bFullLen.
		/// </summary>
		public struct TransverseStiffData
		{
			public double dWidth;
			public double dThick;
			public double dLength;
			public double dCornerSize;
			public int nNoStiff;
			public bool bFullLen;
			public Material sMaterial;
			public double dWeldThickFlange;
			public double dWeldThickWeb;
			public int nFlangeWeldNoSeams;
			public int nWebWeldNoSeams;
		}

		/// <summary>
		/// Every heading, formula line and inequality result is written here, in the order the
		/// checks run.
		/// </summary>
		private JointDesignReport m_Report;

		private UnitFormattableString m_UnitFormattableString;

		private NAStandard m_CheckStandard;

		private DesignSystem m_DesignSystem;

		/// <summary>
		/// Public and filled in by the caller after construction. The constructor only sets it to
		/// default, so its numeric fields stay zero until assigned.
		/// </summary>
		public TransverseStiffData traStiff;

		public WebDoublerData webDbl;

		public SlopedStiffData slopStiff;

		/// <summary>
		/// Used only to form the axial yield force A·Fy in the panel shear check.
		/// </summary>
		private double m_dfColumnSectionArea;

		private Material m_ColumnMaterial;

		private ProfileData m_ColumnProfData;

		/// <summary>
		/// Beam profile: its flange thickness feeds the bearing length and the stiffener minimum
		/// thickness, and its width feeds the stiffener minimum width.
		/// </summary>
		private ProfileData m_SecBeamProfData;

		/// <summary>
		/// Used in the bearing length and in the doubler minimum extension 3·k + plate thickness.
		/// </summary>
		private double m_dfPlateThickness;

		private double m_dfWeldThickness;

		/// <summary>
		/// Distance from the beam to the column top. It selects the near-end formula in web
		/// crippling, web local yielding and flange local bending.
		/// </summary>
		private double m_dfDistSecBeam2ColTop;

		/// <summary>
		/// Used only in the transverse stiffener minimum width, as the smaller of beam and plate
		/// width.
		/// </summary>
		private double m_dfPlateWidth;

		/// <summary>
		/// True only for DesignSystem.MM. It selects the metric table in CheckMinWeldSize and the
		/// 2.0 deduction in CheckMaxWeldSize.
		/// </summary>
		private bool m_bMMChecking;

		/// <summary>
		/// Weld metal strength. Every weld strength uses 0.6·dFEXX as the weld stress.
		/// </summary>
		private double m_dfFEXX;

		private bool m_bWebDoubler;

		private bool m_bSlopedStiff;

		private bool m_bTransverseStiff;

		/// <summary>
		/// The five dRn_ fields hold the unfactored nominal strengths written through the out
		/// parameters in Check. The reinforcement checks read them, so they only hold real values
		/// after the local checks have run; until then they stay at the constructor's 0.0.
		/// </summary>
		private double dRn_web_buck;

		private double dRn_fl_bend;

		private double dRn_web_yield;

		private double dRn_web_cripp;

		private double dRn_web_shear;

		/// <summary>
		/// Enabling a reinforcement flag changes the failing local checks from Inequality1_GR with
		/// an info note to Inequality4_GO with a warning. It also lets Check replace the verdict
		/// with the reinforcement checks.
		/// </summary>
		public bool bWebDoubler
		{
			get
			{
				return m_bWebDoubler;
			}
			set
			{
				m_bWebDoubler = value;
			}
		}

		public bool bSlopedStiff
		{
			get
			{
				return m_bSlopedStiff;
			}
			set
			{
				m_bSlopedStiff = value;
			}
		}

		public bool bTransverseStiff
		{
			get
			{
				return m_bTransverseStiff;
			}
			set
			{
				m_bTransverseStiff = value;
			}
		}

		/// <summary>
		/// Must be set before Check runs any weld check, since the constructor never assigns it.
		/// </summary>
		public double dFEXX
		{
			get
			{
				return m_dfFEXX;
			}
			set
			{
				m_dfFEXX = value;
			}
		}

		/// <summary>
		/// Only stores its inputs and resets state. The flags, the three stiffener structs and
		/// dFEXX keep their defaults until the caller sets them.
		/// </summary>
		public ColumnStrengthCheck_MomentEndPlate(UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard, DesignSystem _DesignSystem, double dfColumnSectionArea, Material ColumnMaterial, ProfileData ColumnProfileData, ProfileData SecBeamProfData, double dfPlateThickness, double dfWeldThickness, double dfDistSecBeam2ColTop, double dfPlateWidth)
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
			m_dfPlateWidth = dfPlateWidth;
			if (_DesignSystem == DesignSystem.MM)
			{
				m_bMMChecking = true;
			}
			else
			{
				m_bMMChecking = false;
			}
			m_bWebDoubler = false;
			m_bSlopedStiff = false;
			m_bTransverseStiff = false;
			dRn_web_buck = 0.0;
			dRn_fl_bend = 0.0;
			dRn_web_yield = 0.0;
			dRn_web_cripp = 0.0;
			dRn_web_shear = 0.0;
			traStiff = default(TransverseStiffData);
			webDbl = default(WebDoublerData);
			slopStiff = default(SlopedStiffData);
		}

		/// <summary>
		/// Runs the checks in a fixed order and returns both verdicts OR-combined. checkState2
		/// holds panel shear alone, and checkState holds the four local checks. When a group fails
		/// and its reinforcement is enabled, that state is reset to kOK and rebuilt from the
		/// reinforcement checks, so the reinforcement result decides. The local checks must run
		/// first because they fill the dRn_ fields the reinforcement checks read.
		/// </summary>
		public CheckState Check(double P)
		{
			CheckState checkState = CheckState.kOK;
			CheckState checkState2 = CheckState.kOK;
			AddReportSection(Prompts.Instance["JCheck_ColumnWebPanelShear"]);
			// Panel shear runs first, so dRn_web_shear is set before Check_TraStiff_Welds,
			// Check_WebDbl and Check_SlopedStiff read it.
			checkState2 |= Check_ColumnWebPanelShear(P, out dRn_web_shear);
			AddReportSection(Prompts.Instance["JCheck_ColumnWebBuckling"]);
			checkState |= Check_ColumnWebBuckling(P, out dRn_web_buck);
			AddReportSection(Prompts.Instance["JCheck_ColumnFlangeLocalBending"]);
			checkState |= Check_ColumnFlangeLocalBending(P, out dRn_fl_bend);
			AddReportSection(Prompts.Instance["JCheck_ColumnWebLocalYielding"]);
			checkState |= Check_ColumnWebLocalYielding(P, out dRn_web_yield);
			AddReportSection(Prompts.Instance["JCheck_ColumnWebCrippling"]);
			checkState |= Check_ColumnWebCrippling(P, out dRn_web_cripp);
			// Transverse stiffeners are checked only when the combined local state equals kNotOK.
			// If every local check passes, no stiffener chapter is written.
			if (m_bTransverseStiff && checkState == CheckState.kNotOK)
			{
				checkState = CheckState.kOK;
				AddChapter(Prompts.Instance["JCheck_TraStiff"]);
				checkState |= Check_TraStiff(P);
				AddChapter(Prompts.Instance["JCheck_WeldCheckingOnTraStiff"]);
				checkState |= Check_TraStiff_Welds(P);
			}
			// The doubler is tried before the sloped stiffener. If the doubler check passes,
			// checkState2 is kOK and the sloped stiffener block is skipped. If it fails, or the
			// doubler is off, the sloped stiffener result replaces the verdict.
			if (m_bWebDoubler && checkState2 == CheckState.kNotOK)
			{
				checkState2 = CheckState.kOK;
				AddChapter(Prompts.Instance["JCheck_WebDbl"]);
				checkState2 |= Check_WebDbl(P);
			}
			if (m_bSlopedStiff && checkState2 == CheckState.kNotOK)
			{
				checkState2 = CheckState.kOK;
				AddChapter(Prompts.Instance["JCheck_SlopStiff"]);
				checkState2 |= Check_SlopedStiff(P);
			}
			return checkState | checkState2;
		}

		/// <summary>
		/// The unit-aware formatter built from the UnitsManager in the constructor. It fills the
		/// value lines of every formula.
		/// </summary>
		private UnitFormattableString GenericString
		{
			get
			{
				return m_UnitFormattableString;
			}
		}

		private void AddReportChapter(string Line)
		{
			m_Report.AddChapter(Line);
		}

		private void AddReportSection(string Line)
		{
			m_Report.AddSection(Line);
		}

		private void AddReportSubSection(string Line)
		{
			m_Report.AddSubSection(Line);
		}

		private void AddReportLine(string Line)
		{
			m_Report.AddParagraph(Line);
		}

		private void AddChapter(string Line)
		{
			m_Report.AddChapter(Line);
		}

		/// <summary>
		/// Adds a paragraph with a status. The local checks use it for the reinforcement-required
		/// notes.
		/// </summary>
		private void AddParagraph(string sParagraphName, AstDocReport.ParagraphStatus status)
		{
			m_Report.AddParagraph(sParagraphName, status);
		}

		/// <summary>
		/// Web crippling strength. The bearing length N is the beam flange thickness plus twice the
		/// plate and twice the weld thickness, e.g. 20 + 2·25 + 2·10 = 90. If the beam is more than
		/// H/2 from the column top, the 0.8 formula applies. Otherwise the 0.4 formula applies,
		/// with 3·N/H when N/H is at most 0.2 and (4·N/H − 0.2) above that. With H = 300 and the
		/// beam near the top, N/H = 0.3 picks the third form.
		/// </summary>
		private CheckState Check_ColumnWebCrippling(double P, out double Rn)
		{
			CheckState result = CheckState.kOK;
			// LRFD resistance factor φ and ASD safety factor Ω for web crippling.
			double dfPhi = 0.75;
			double dfOmega = 2.0;
			double dfBearingLength = m_SecBeamProfData.tf + 2.0 * m_dfPlateThickness + 2.0 * m_dfWeldThickness;
			Rn = 0.0;
			// The comparison is strict, so a distance of exactly H/2 uses the near-end formulas.
			if (m_dfDistSecBeam2ColTop > m_ColumnProfData.H / 2.0)
			{
				Rn = 0.8 * Math.Pow(m_ColumnProfData.tw, 2.0) * (1.0 + 3.0 * (dfBearingLength / m_ColumnProfData.H) * Math.Pow(m_ColumnProfData.tw / m_ColumnProfData.tf, 1.5)) * Math.Sqrt(m_ColumnMaterial.E * m_ColumnMaterial.Fy * m_ColumnProfData.tf / m_ColumnProfData.tw);
			}
			else if (dfBearingLength / m_ColumnProfData.H < 0.2 || Utils.Equals(dfBearingLength / m_ColumnProfData.H, 0.2))
			{
				Rn = 0.4 * Math.Pow(m_ColumnProfData.tw, 2.0) * (1.0 + 3.0 * (dfBearingLength / m_ColumnProfData.H) * Math.Pow(m_ColumnProfData.tw / m_ColumnProfData.tf, 1.5)) * Math.Sqrt(m_ColumnMaterial.E * m_ColumnMaterial.Fy * m_ColumnProfData.tf / m_ColumnProfData.tw);
			}
			else
			{
				Rn = 0.4 * Math.Pow(m_ColumnProfData.tw, 2.0) * (1.0 + (4.0 * dfBearingLength / m_ColumnProfData.H - 0.2) * Math.Pow(m_ColumnProfData.tw / m_ColumnProfData.tf, 1.5)) * Math.Sqrt(m_ColumnMaterial.E * m_ColumnMaterial.Fy * m_ColumnProfData.tf / m_ColumnProfData.tw);
			}
			// LRFD compares P with φ·Rn and ASD compares it with Rn/Ω. Without transverse
			// stiffeners, a failure adds an info note that stiffeners are needed. With stiffeners
			// enabled, the comparison goes through Inequality4_GO and the note becomes a warning,
			// because Check then decides from the stiffener checks.
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormulaVals"], P, dfPhi, Rn));
				if (!m_bTransverseStiff)
				{
					// P is passed first and the factored strength second.
					result |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormulaVals"], P, Rn, dfOmega));
				if (!m_bTransverseStiff)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Web local yielding strength Rn = (c·k + N)·Fy·tw, with N the same bearing length as in
		/// web crippling. c is 5 when the beam is more than H below the column top and 2.5
		/// otherwise. With k = 30 and N = 90 that gives 240·Fy·tw or 165·Fy·tw. Here φ = 1.0 and Ω
		/// = 1.5.
		/// </summary>
		private CheckState Check_ColumnWebLocalYielding(double P, out double Rn)
		{
			CheckState result = CheckState.kOK;
			double dfPhi = 1.0;
			double dfOmega = 1.5;
			double dfBearingLength = m_SecBeamProfData.tf + 2.0 * m_dfPlateThickness + 2.0 * m_dfWeldThickness;
			Rn = 0.0;
			// The comparison is strict, so a distance equal to H uses 2.5·k.
			if (m_dfDistSecBeam2ColTop > m_ColumnProfData.H)
			{
				Rn = (5.0 * m_ColumnProfData.k + dfBearingLength) * m_ColumnMaterial.Fy * m_ColumnProfData.tw;
			}
			else
			{
				Rn = (2.5 * m_ColumnProfData.k + dfBearingLength) * m_ColumnMaterial.Fy * m_ColumnProfData.tw;
			}
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormulaVals"], P, dfPhi, Rn));
				if (!m_bTransverseStiff)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormulaVals"], P, Rn, dfOmega));
				if (!m_bTransverseStiff)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Flange local bending strength is 6.25·tf²·Fy, halved when the beam is within 10·tf of
		/// the column top. With tf = 20 the limit is 200, and a distance of 150 gives
		/// 0.5·6.25·400·Fy = 1250·Fy.
		/// </summary>
		private CheckState Check_ColumnFlangeLocalBending(double P, out double Rn)
		{
			CheckState result = CheckState.kOK;
			double dfPhi = 0.9;
			double dfOmega = 1.67;
			Rn = 0.0;
			Rn = 6.25 * Math.Pow(m_ColumnProfData.tf, 2.0) * m_ColumnMaterial.Fy;
			// Utils.Equals makes the boundary inclusive, so a distance of exactly 10·tf is also
			// halved.
			if (m_dfDistSecBeam2ColTop < 10.0 * m_ColumnProfData.tf || Utils.Equals(m_dfDistSecBeam2ColTop, 10.0 * m_ColumnProfData.tf))
			{
				Rn *= 0.5;
			}
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormulaVals"], P, dfPhi, Rn));
				if (!m_bTransverseStiff)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormulaVals"], P, Rn, dfOmega));
				if (!m_bTransverseStiff)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Web buckling strength is 24·tw³·√(E·Fy)/h, with no end-distance reduction. The same
		/// failure handling as the other local checks follows.
		/// </summary>
		private CheckState Check_ColumnWebBuckling(double P, out double Rn)
		{
			CheckState result = CheckState.kOK;
			double dfPhi = 0.9;
			double dfOmega = 1.67;
			double dfWebDepth = m_ColumnProfData.H;
			// This is an exact, case-sensitive string match. Only section type "I" loses 2·k, e.g.
			// h = 300 − 60 = 240; any other type keeps the full H.
			if (m_ColumnProfData.SectionType == "I")
			{
				dfWebDepth -= 2.0 * m_ColumnProfData.k;
			}
			Rn = 0.0;
			Rn = 24.0 * Math.Pow(m_ColumnProfData.tw, 3.0) * Math.Pow(m_ColumnMaterial.E * m_ColumnMaterial.Fy, 0.5) / dfWebDepth;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebBucklingFormulaVals"], P, dfPhi, Rn));
				if (!m_bTransverseStiff)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebBucklingFormulaVals"], P, Rn, dfOmega));
				if (!m_bTransverseStiff)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_TradStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Panel zone shear strength is 0.6·Fy·H·tw, multiplied by (1.4 − P/Py) once P exceeds
		/// 0.4·Py. For example, P = 0.6·Py gives a factor of 0.8. Failure notes point to a web
		/// doubler or a sloped stiffener.
		/// </summary>
		private CheckState Check_ColumnWebPanelShear(double P, out double Rn)
		{
			CheckState result = CheckState.kOK;
			double dfPhi = 0.9;
			double dfOmega = 1.67;
			Rn = 0.0;
			double dfAxialYieldForce = m_dfColumnSectionArea * m_ColumnMaterial.Fy;
			// Under ASD the axial yield force is taken at 0.6·A·Fy, which also lowers the 0.4·Py
			// threshold.
			if (m_CheckStandard == NAStandard.ASD)
			{
				dfAxialYieldForce *= 0.6;
			}
			if (P < 0.4 * dfAxialYieldForce || Utils.Equals(P, 0.4 * dfAxialYieldForce))
			{
				Rn = 0.6 * m_ColumnMaterial.Fy * m_ColumnProfData.H * m_ColumnProfData.tw;
			}
			else
			{
				Rn = 0.6 * m_ColumnMaterial.Fy * m_ColumnProfData.H * m_ColumnProfData.tw * (1.4 - P / dfAxialYieldForce);
			}
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ColumnWebCripplingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ColumnWebCripplingFormulaVals"], P, dfPhi, Rn));
				// Either reinforcement flag switches this check to the warning form, since either
				// can take over the panel shear verdict in Check.
				if (!m_bSlopedStiff && !m_bWebDoubler)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_WedDbl_or_SlopedStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, dfPhi * Rn);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_WedDbl_or_SlopedStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ColumnWebCripplingFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ColumnWebCripplingFormulaVals"], P, Rn, dfOmega));
				if (!m_bSlopedStiff && !m_bWebDoubler)
				{
					result |= m_Report.Inequality1_GR("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_WedDbl_or_SlopedStiff"], AstDocReport.ParagraphStatus.astParaStatusInfo);
					}
				}
				else
				{
					result |= m_Report.Inequality4_GO("Inequality_Force", P, Rn / dfOmega);
					if (result == CheckState.kNotOK)
					{
						AddParagraph(Prompts.Instance["JRequired_WedDbl_or_SlopedStiff"], AstDocReport.ParagraphStatus.astParaStatusWarning);
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Transverse stiffener checks: four geometric conditions, then shear yielding and
		/// tension/compression strength against the force left over above the governing local
		/// strength. Every result is OR-combined into the return value, and no failure stops the
		/// method early, so the whole report section is always written.
		/// </summary>
		private CheckState Check_TraStiff(double P)
		{
			CheckState result = CheckState.kOK;
			AddReportSection(Prompts.Instance["Conditions"]);
			AddReportSubSection(Prompts.Instance["Conditions_TraStiff_MinWidth"]);
			AddReportLine(Prompts.Instance["Conditions_TraStiff_MinWidthFormula"]);
			AddReportLine(GenericString.Format(Prompts.Instance["Conditions_TraStiff_MinWidthVals"], traStiff.dWidth, Math.Min(m_SecBeamProfData.W, m_dfPlateWidth), m_ColumnProfData.tw));
			// Minimum width is min(beam width, plate width)/3 − tw/2. With widths 200 and 220 and
			// tw = 10, that is 200/3 − 5 ≈ 61.7, which dWidth must reach.
			result |= m_Report.Inequality1_GR("Inequality_Distance", Math.Min(m_SecBeamProfData.W, m_dfPlateWidth) / 3.0 - m_ColumnProfData.tw / 2.0, traStiff.dWidth);
			AddReportSubSection(Prompts.Instance["Conditions_TraStiff_MinThick"]);
			AddReportLine(Prompts.Instance["Conditions_TraStiff_MinThickFormula1"]);
			// Minimum thickness is half the beam flange thickness. No values line is written for
			// this condition.
			result |= m_Report.Inequality1_GR("Inequality_Distance", m_SecBeamProfData.tf / 2.0, traStiff.dThick);
			AddReportSubSection(Prompts.Instance["Conditions_TraStiff_MinLen"]);
			AddReportLine(Prompts.Instance["Conditions_TraStiff_MinLenFormula"]);
			AddReportLine(GenericString.Format(Prompts.Instance["Conditions_TraStiff_MinLenFormulaVals"], m_ColumnProfData.H, m_ColumnProfData.tf, traStiff.dLength));
			// Minimum length is half the clear web depth, (H − 2·tf)/2, e.g. (300 − 40)/2 = 130.
			result |= m_Report.Inequality1_GR("Inequality_Distance", (m_ColumnProfData.H - 2.0 * m_ColumnProfData.tf) / 2.0, traStiff.dLength);
			AddReportSubSection(Prompts.Instance["Conditions_TraStiff_LocalBuck"]);
			AddReportLine(Prompts.Instance["Conditions_TraStiff_LocalBuckFormula"]);
			AddReportLine(GenericString.Format(Prompts.Instance["Conditions_TraStiff_LocalBuckVals"], traStiff.dWidth, traStiff.dThick, traStiff.sMaterial.E, traStiff.sMaterial.Fy));
			// The width-to-thickness ratio is limited to 0.56·√(E/Fy). With E = 200000 and Fy =
			// 250 the limit is about 15.8, so a stiffener 100 wide needs a thickness of about 6.3.
			result |= m_Report.Inequality1_GR("Inequality", traStiff.dWidth / traStiff.dThick, 0.56 * Math.Sqrt(traStiff.sMaterial.E / traStiff.sMaterial.Fy));
			double dfStiffenerForce = 0.0;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				// Force left for the stiffener: the gap between P and the smallest reduced local
				// strength, the one that governs, using the same factors as the local checks (0.9,
				// 0.9, 1.0 and 0.75, or 1.67, 1.67, 1.5 and 2.0). Math.Abs makes this positive even
				// when P is below that strength.
				dfStiffenerForce = Math.Abs(P - Math.Min(Math.Min(dRn_web_buck * 0.9, dRn_fl_bend * 0.9), Math.Min(dRn_web_yield * 1.0, dRn_web_cripp * 0.75)));
			}
			else
			{
				dfStiffenerForce = Math.Abs(P - Math.Min(Math.Min(dRn_web_buck / 1.67, dRn_fl_bend / 1.67), Math.Min(dRn_web_yield / 1.5, dRn_web_cripp / 2.0)));
			}
			double dfStiffenerRn = 0.0;
			// The shear length loses one corner clip, or two when bFullLen is set. With L = 260
			// and c = 15 that is 245 or 230, and Rn = 1.2·Fy·length·t.
			if (traStiff.bFullLen)
			{
				dfStiffenerRn = 1.2 * traStiff.sMaterial.Fy * (traStiff.dLength - 2.0 * traStiff.dCornerSize) * traStiff.dThick;
			}
			else
			{
				dfStiffenerRn = 1.2 * traStiff.sMaterial.Fy * (traStiff.dLength - 1.0 * traStiff.dCornerSize) * traStiff.dThick;
			}
			AddReportSection(Prompts.Instance["JCheck_ShearYieldingStrength"]);
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_ShearYield_TraStiff_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearYield_TraStiff_Vals"], dfStiffenerForce, dfStiffenerRn));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfStiffenerForce, 0.9 * dfStiffenerRn);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_ShearYield_TraStiff_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearYield_TraStiff_Vals"], dfStiffenerForce, dfStiffenerRn));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfStiffenerForce, dfStiffenerRn / 1.67);
			}
			// dfStiffenerRn is reused for tension/compression: 2.0·Fy·(width − one clip)·t. Width
			// 100, clip 15 and t = 10 give 1700·Fy. It uses the same 0.9 and 1.67 factors as the
			// shear check.
			dfStiffenerRn = 2.0 * traStiff.sMaterial.Fy * (traStiff.dWidth - 1.0 * traStiff.dCornerSize) * traStiff.dThick;
			AddReportSection(Prompts.Instance["JCheck_TensionCompressionStrength"]);
			if (m_CheckStandard == NAStandard.LRFD)
			{
				AddReportLine(Prompts.Instance["JCheck_LRFD_TensionCompression_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_TensionCompression_Vals"], dfStiffenerForce, dfStiffenerRn));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfStiffenerForce, 0.9 * dfStiffenerRn);
			}
			else
			{
				AddReportLine(Prompts.Instance["JCheck_ASD_TensionCompression_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_TensionCompression_Vals"], dfStiffenerForce, dfStiffenerRn));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfStiffenerForce, dfStiffenerRn / 1.67);
			}
			return result;
		}

		/// <summary>
		/// Weld checks for the transverse stiffeners: the flange weld on the tension side, the same
		/// flange weld on the compression side, then the web weld. Each section first runs
		/// CheckMinWeldSize against the thinner joined part, then compares strength using 0.75
		/// under LRFD or 1/2.0 under ASD.
		/// </summary>
		private CheckState Check_TraStiff_Welds(double P)
		{
			CheckState checkState = CheckState.kOK;
			// The throat area is the leg times cos(0.785398175) ≈ 0.7071, times the weld length
			// (width less one clip). Leg 8, width 100 and clip 15 give 8·0.7071·85 ≈ 481.
			double dfWeldThroatArea = traStiff.dWeldThickFlange * Math.Cos(0.785398175) * (traStiff.dWidth - 1.0 * traStiff.dCornerSize);
			// Weld strength is 2 × seams × throat area × 0.6·FEXX. The same value serves both the
			// tension and the compression flange weld checks.
			double dfWeldRn = 2 * traStiff.nFlangeWeldNoSeams * dfWeldThroatArea * 0.6 * dFEXX;
			AddReportSection(Prompts.Instance["JCheck_WeldTensStiffFl"]);
			checkState |= CheckMinWeldSize(traStiff.dWeldThickFlange, Math.Min(m_ColumnProfData.tf, traStiff.dThick));
			AddReportSubSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
			if (m_CheckStandard == NAStandard.LRFD)
			{
				// Tension weld demand is 1.5·Fy times the net stiffener area under LRFD. ASD uses
				// 2.0·Fy·area/1.67 instead.
				double dfTensionWeldForce = 1.5 * (traStiff.dWidth - 1.0 * traStiff.dCornerSize) * traStiff.dThick * traStiff.sMaterial.Fy;
				AddReportLine(Prompts.Instance["JCheck_LRFD_WeldTensStiffFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldTensStiffVals"], dfTensionWeldForce, dfWeldRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfTensionWeldForce, dfWeldRn * 0.75);
			}
			else
			{
				double dfTensionWeldForce = 2.0 * (traStiff.dWidth - 1.0 * traStiff.dCornerSize) * traStiff.dThick * traStiff.sMaterial.Fy / 1.67;
				AddReportLine(Prompts.Instance["JCheck_ASD_WeldTensStiffFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_WeldTensStiffVals"], dfTensionWeldForce, dfWeldRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfTensionWeldForce, dfWeldRn / 2.0);
			}
			AddReportSection(Prompts.Instance["JCheck_WeldCompStiffFl"]);
			// The compression side repeats the same minimum size check with the same sizes, under
			// its own heading.
			checkState |= CheckMinWeldSize(traStiff.dWeldThickFlange, Math.Min(m_ColumnProfData.tf, traStiff.dThick));
			AddReportSubSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
			if (m_CheckStandard == NAStandard.LRFD)
			{
				// Compression weld demand is the leftover stiffener force, computed the same way
				// as in Check_TraStiff.
				double dfStiffenerForce = Math.Abs(P - Math.Min(Math.Min(dRn_web_buck * 0.9, dRn_fl_bend * 0.9), Math.Min(dRn_web_yield * 1.0, dRn_web_cripp * 0.75)));
				AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCompStiffFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCompStiffFormulaVals"], dfStiffenerForce, dfWeldRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfStiffenerForce, dfWeldRn * 0.75);
			}
			else
			{
				double dfStiffenerForce = Math.Abs(P - Math.Min(Math.Min(dRn_web_buck / 1.67, dRn_fl_bend / 1.67), Math.Min(dRn_web_yield / 1.5, dRn_web_cripp / 2.0)));
				AddReportLine(Prompts.Instance["JCheck_ASD_WeldCompStiffFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCompStiffFormulaVals"], dfStiffenerForce, dfWeldRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfStiffenerForce, dfWeldRn / 2.0);
			}
			AddReportSection(Prompts.Instance["JCheck_WeldTraStiffWeb"]);
			checkState |= CheckMinWeldSize(traStiff.dWeldThickWeb, Math.Min(m_ColumnProfData.tw, traStiff.dThick));
			// 0.9 under LRFD or 0.5 under ASD scales the capacities that cap the web weld force
			// below.
			double dfReductionFactor = 0.0;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				dfReductionFactor = 0.9;
			}
			else
			{
				dfReductionFactor = 0.5;
			}
			// dfStiffenerAxialRn is the stiffener's axial capacity over the width. dfStiffenerArea is then
			// cut to the full-length net width, so dfStiffenerShearRn is its shear capacity using 0.6·Fy.
			double dfStiffenerArea = (traStiff.dWidth - traStiff.dCornerSize) * traStiff.dThick;
			double dfStiffenerAxialRn = dfReductionFactor * 2.0 * dfStiffenerArea * traStiff.sMaterial.Fy;
			if (traStiff.bFullLen)
			{
				dfStiffenerArea = (traStiff.dWidth - 2.0 * traStiff.dCornerSize) * traStiff.dThick;
			}
			double dfStiffenerShearRn = dfReductionFactor * 2.0 * dfStiffenerArea * traStiff.sMaterial.Fy * 0.6;
			// double.MaxValue keeps the doubler term out of the Math.Min when no doubler is
			// enabled.
			double dfDoublerShearRn = double.MaxValue;
			if (m_bWebDoubler)
			{
				// This reads webDbl, so the doubler data must be set whenever bWebDoubler is true.
				dfDoublerShearRn = dfReductionFactor * webDbl.nNoStiff * 0.6 * webDbl.sMaterial.Fy * webDbl.dLength * webDbl.dThick;
			}
			// The web weld length is the stiffener length less one clip, or two when bFullLen is
			// set, matching the shear area above.
			if (traStiff.bFullLen)
			{
				dfWeldThroatArea = traStiff.dWeldThickWeb * Math.Cos(0.785398175) * (traStiff.dLength - 2.0 * traStiff.dCornerSize);
			}
			else
			{
				dfWeldThroatArea = traStiff.dWeldThickWeb * Math.Cos(0.785398175) * (traStiff.dLength - traStiff.dCornerSize);
			}
			dfWeldRn = 2 * traStiff.nWebWeldNoSeams * dfWeldThroatArea * 0.6 * dFEXX;
			AddReportSubSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
			if (m_CheckStandard == NAStandard.LRFD)
			{
				double dfStiffenerForce = Math.Abs(P - Math.Min(Math.Min(dRn_web_buck * 0.9, dRn_fl_bend * 0.9), Math.Min(dRn_web_yield * 1.0, dRn_web_cripp * 0.75)));
				// The web weld force is the smallest of five values: the leftover force, the
				// stiffener axial capacity, the stiffener shear capacity, the unfactored panel
				// shear strength and the doubler shear capacity. A small value in any of them
				// lowers the weld demand.
				double dfWebWeldForce = Math.Min(Math.Min(Math.Min(dfStiffenerForce, dfStiffenerAxialRn), Math.Min(dfStiffenerShearRn, dRn_web_shear)), dfDoublerShearRn);
				AddReportLine(Prompts.Instance["JCheck_LRFD_WeldTraStiffWebFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldTraStiffWebVals"], dfWebWeldForce, dfWeldRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfWebWeldForce, dfWeldRn * 0.75);
			}
			else
			{
				double dfStiffenerForce = Math.Abs(P - Math.Min(Math.Min(dRn_web_buck / 1.67, dRn_fl_bend / 1.67), Math.Min(dRn_web_yield / 1.5, dRn_web_cripp / 2.0)));
				double dfWebWeldForce = Math.Min(Math.Min(Math.Min(dfStiffenerForce, dfStiffenerAxialRn), Math.Min(dfStiffenerShearRn, dRn_web_shear)), dfDoublerShearRn);
				AddReportLine(Prompts.Instance["JCheck_ASD_WeldTraStiffWebFormula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_WeldTraStiffWebVals"], dfWebWeldForce, dfWeldRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfWebWeldForce, dfWeldRn / 2.0);
			}
			return checkState;
		}

		/// <summary>
		/// Web doubler checks: slenderness, an optional minimum extension, shear yielding against
		/// the panel shear excess, an optional check against the leftover transverse stiffener
		/// force, then minimum and maximum weld size and weld strength.
		/// </summary>
		private CheckState Check_WebDbl(double P)
		{
			CheckState checkState = CheckState.kOK;
			AddReportSection(Prompts.Instance["Conditions"]);
			AddReportSubSection(Prompts.Instance["Conditions_WebDblSlend"]);
			AddReportLine(Prompts.Instance["Conditions_WebDblSlend_Formula"]);
			AddReportLine(GenericString.Format(Prompts.Instance["Conditions_WebDblSlend_Vals"], webDbl.dLength, webDbl.dThick, webDbl.sMaterial.E, webDbl.sMaterial.Fy));
			// dLength/dThick must not exceed 0.56·√(E/Fy), the same limit the transverse stiffener
			// width uses.
			checkState |= m_Report.Inequality1_GR("Inequality", webDbl.dLength / webDbl.dThick, 0.56 * Math.Sqrt(webDbl.sMaterial.E / webDbl.sMaterial.Fy));
			// Only a positive top offset adds the extension condition, offset ≥ 3·k + plate
			// thickness, e.g. 3·30 + 25 = 115.
			if (webDbl.dTopOffset > 0.0)
			{
				AddReportSubSection(Prompts.Instance["Conditions_WebDblMinExt"]);
				AddReportLine(Prompts.Instance["Conditions_WebDblMinExt_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["Conditions_WebDblMinExt_Vals"], webDbl.dTopOffset, m_ColumnProfData.k, m_dfPlateThickness));
				checkState |= m_Report.Inequality1_GR("Inequality_Distance", 3.0 * m_ColumnProfData.k + m_dfPlateThickness, webDbl.dTopOffset);
			}
			AddReportSection(Prompts.Instance["JCheck_ShearYieldingStrength_exCols"]);
			// Shear strength is nNoStiff·0.6·Fy·t·L. Two plates 10 thick and 300 long give
			// 2·0.6·Fy·3000 = 3600·Fy.
			double dfDoublerRn = webDbl.nNoStiff * 0.6 * webDbl.sMaterial.Fy * webDbl.dThick * webDbl.dLength;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				// The excess is |P − 0.9·dRn_web_shear|, the panel shear left over beyond what the
				// column web carries.
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear * 0.9);
				AddReportLine(Prompts.Instance["JCheck_LRFD_ShearYield_WebDbl_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearYield_WebDbl_Vals"], dfPanelShearExcess, dfDoublerRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, 0.9 * dfDoublerRn);
			}
			else
			{
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear / 1.67);
				AddReportLine(Prompts.Instance["JCheck_ASD_ShearYield_WebDbl_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearYield_WebDbl_Vals"], dfPanelShearExcess, dfDoublerRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, dfDoublerRn / 1.67);
			}
			double dfStiffenerForce = 0.0;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				dfStiffenerForce = Math.Abs(P - Math.Min(Math.Min(dRn_web_buck * 0.9, dRn_fl_bend * 0.9), Math.Min(dRn_web_yield * 1.0, dRn_web_cripp * 0.75)));
			}
			else
			{
				dfStiffenerForce = Math.Abs(P - Math.Min(Math.Min(dRn_web_buck / 1.67, dRn_fl_bend / 1.67), Math.Min(dRn_web_yield / 1.5, dRn_web_cripp / 2.0)));
			}
			// Runs only when transverse stiffeners are enabled, the leftover local force is
			// nonzero and the doubler has a top offset. It reuses the tension/compression prompts.
			if (m_bTransverseStiff && dfStiffenerForce > 0.0 && webDbl.dTopOffset > 0.0)
			{
				AddReportSection(Prompts.Instance["JCheck_ShearYieldingStrength_shearF"]);
				if (m_CheckStandard == NAStandard.LRFD)
				{
					AddReportLine(Prompts.Instance["JCheck_LRFD_TensionCompression_Formula"]);
					AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_TensionCompression_Vals"], dfStiffenerForce, dfDoublerRn));
					checkState |= m_Report.Inequality1_GR("Inequality_Force", dfStiffenerForce, 0.9 * dfDoublerRn);
				}
				else
				{
					AddReportLine(Prompts.Instance["JCheck_ASD_TensionCompression_Formula"]);
					AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_TensionCompression_Vals"], dfStiffenerForce, dfDoublerRn));
					checkState |= m_Report.Inequality1_GR("Inequality_Force", dfStiffenerForce, dfDoublerRn / 1.67);
				}
			}
			AddChapter(Prompts.Instance["JCheck_WeldWebDbl"]);
			// Passing true puts the minimum size under a section heading, matching the maximum
			// size section that follows.
			checkState |= CheckMinWeldSize(webDbl.dWeldThick, Math.Min(webDbl.dThick, m_ColumnProfData.tw), true);
			checkState |= CheckMaxWeldSize(webDbl.dWeldThick, webDbl.dThick);
			AddReportSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
			// The weld runs over dHeight. The strength below multiplies its throat area by seams,
			// doubler count and 0.6·FEXX.
			double dfWeldThroatArea = webDbl.dWeldThick * Math.Cos(0.785398175) * webDbl.dHeight;
			double dfWeldStress = 0.6 * dFEXX;
			dfDoublerRn = (double)webDbl.nNoSeams * webDbl.nNoStiff * dfWeldThroatArea * dfWeldStress;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				// The weld demand uses 0.75·dRn_web_shear under LRFD and dRn_web_shear/2.0 under
				// ASD, not the 0.9 and 1.67 of the plate check above.
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear * 0.75);
				AddReportLine(Prompts.Instance["JCheck_LRFD_WeldWebDbl_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldWebDbl_Vals"], dfPanelShearExcess, dfDoublerRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, 0.75 * dfDoublerRn);
			}
			else
			{
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear / 2.0);
				AddReportLine(Prompts.Instance["JCheck_ASD_WeldWebDbl_Formula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_WeldWebDbl_Vals"], dfPanelShearExcess, dfDoublerRn));
				checkState |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, dfDoublerRn / 2.0);
			}
			return checkState;
		}

		/// <summary>
		/// Sloped stiffener checks: compression strength as a column, then the welds to the column
		/// flange and to the column web. Each comparison scales the strength by cos(dAlpha) and
		/// uses the panel shear excess |P − factored dRn_web_shear| as demand.
		/// </summary>
		private CheckState Check_SlopedStiff(double P)
		{
			CheckState result = CheckState.kOK;
			double dfCriticalStress = 0.0;
			// t/√12 is the radius of gyration of a rectangle about its thin axis. t = 12 gives
			// about 3.46, so L = 200 gives a slenderness of about 57.7.
			double dfGyrationRadius = slopStiff.dThick / Math.Sqrt(12.0);
			double dfSlenderness = slopStiff.dLength / dfGyrationRadius;
			// Up to a slenderness of 25, within 1E-06, the full yield stress applies with no
			// buckling reduction.
			if (dfSlenderness < 25.0 || Math.Abs(dfSlenderness - 25.0) < 1E-06)
			{
				dfCriticalStress = slopStiff.sMaterial.Fy;
			}
			else
			{
				// Above 25, Fe = π²E/λ² and the limit 4.71·√(E/Fy) choose between 0.658^(Fy/Fe)·Fy
				// and 0.877·Fe. With E = 200000, Fy = 250 and λ ≈ 57.7, the limit is about 133 and
				// Fe ≈ 592, so the first form gives Fcr ≈ 0.838·250 ≈ 210.
				double dfSlendernessLimit = 4.71 * Math.Sqrt(slopStiff.sMaterial.E / slopStiff.sMaterial.Fy);
				double dfFe = Math.Pow(3.1415927, 2.0) * slopStiff.sMaterial.E / (dfSlenderness * dfSlenderness);
				if (dfSlenderness < dfSlendernessLimit || Math.Abs(dfSlenderness - dfSlendernessLimit) < 1E-06)
				{
					dfCriticalStress = Math.Pow(0.658, slopStiff.sMaterial.Fy / dfFe) * slopStiff.sMaterial.Fy;
				}
				else
				{
					dfCriticalStress = 0.877 * dfFe;
				}
			}
			// The strength is 2.0 × Fcr × width × thickness, checked with 0.9 or 1/1.67 after the
			// cosine scaling.
			double dfStiffenerRn = 2.0 * dfCriticalStress * (slopStiff.dWidth * slopStiff.dThick);
			AddReportSection(Prompts.Instance["JCheck_TensionCompressionStrength"]);
			if (m_CheckStandard == NAStandard.LRFD)
			{
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear * 0.9);
				AddReportLine(Prompts.Instance["JCheck_LRFD_SlopStiff_Fromula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_SlopStiff_Vals"], dfPanelShearExcess, dfStiffenerRn, Math.Cos(slopStiff.dAlpha)));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, 0.9 * dfStiffenerRn * Math.Cos(slopStiff.dAlpha));
			}
			else
			{
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear / 1.67);
				AddReportLine(Prompts.Instance["JCheck_ASD_SlopStiff_Fromula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_SlopStiff_Vals"], dfPanelShearExcess, dfStiffenerRn, Math.Cos(slopStiff.dAlpha)));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, dfStiffenerRn / 1.67 * Math.Cos(slopStiff.dAlpha));
			}
			AddChapter(Prompts.Instance["JCheck_WeldSlopedStiff"]);
			AddReportSection(Prompts.Instance["JCheck_WeldSlopStiff_ColFlange"]);
			result |= CheckMinWeldSize(slopStiff.dWeldThick, Math.Min(slopStiff.dThick, m_ColumnProfData.tf));
			AddReportSubSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
			// The flange weld runs over the width less one clip. Its strength is stiffener count ×
			// seams × throat × 0.6·FEXX.
			double dfWeldThroatArea = slopStiff.dWeldThick * Math.Cos(0.785398175) * (slopStiff.dWidth - slopStiff.dCornerSize);
			double dfWeldStress = 0.6 * dFEXX;
			dfStiffenerRn = (double)slopStiff.nNoStiff * slopStiff.nNoSeams * dfWeldThroatArea * dfWeldStress;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear * 0.9);
				AddReportLine(Prompts.Instance["JCheck_LRFD_WeldSlopStiff_Fromula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldSlopStiff_Vals"], dfPanelShearExcess, dfStiffenerRn, Math.Cos(slopStiff.dAlpha)));
				// The weld uses 0.75 or 1/2.0, while the demand keeps the 0.9 and 1.67 panel shear
				// factors.
				result |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, 0.75 * dfStiffenerRn * Math.Cos(slopStiff.dAlpha));
			}
			else
			{
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear / 1.67);
				AddReportLine(Prompts.Instance["JCheck_ASD_WeldSlopStiff_Fromula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_WeldSlopStiff_Vals"], dfPanelShearExcess, dfStiffenerRn, Math.Cos(slopStiff.dAlpha)));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, dfStiffenerRn / 2.0 * Math.Cos(slopStiff.dAlpha));
			}
			AddReportSection(Prompts.Instance["JCheck_WeldSlopStiff_ColWeb"]);
			// The web weld is checked against the thinner of the stiffener and the column web, not
			// the flange.
			result |= CheckMinWeldSize(slopStiff.dWeldThick, Math.Min(slopStiff.dThick, m_ColumnProfData.tw));
			// The web weld length is dLength less one clip, or two when bFullLen is set.
			if (slopStiff.bFullLen)
			{
				dfWeldThroatArea = slopStiff.dWeldThick * Math.Cos(0.785398175) * (slopStiff.dLength - 2.0 * slopStiff.dCornerSize);
			}
			else
			{
				dfWeldThroatArea = slopStiff.dWeldThick * Math.Cos(0.785398175) * (slopStiff.dLength - slopStiff.dCornerSize);
			}
			AddReportSubSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
			dfWeldStress = 0.6 * dFEXX;
			dfStiffenerRn = (double)slopStiff.nNoStiff * slopStiff.nNoSeams * dfWeldThroatArea * dfWeldStress;
			if (m_CheckStandard == NAStandard.LRFD)
			{
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear * 0.9);
				AddReportLine(Prompts.Instance["JCheck_LRFD_WeldSlopStiff_Fromula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldSlopStiff_Vals"], dfPanelShearExcess, dfStiffenerRn, Math.Cos(slopStiff.dAlpha)));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, 0.75 * dfStiffenerRn * Math.Cos(slopStiff.dAlpha));
			}
			else
			{
				double dfPanelShearExcess = Math.Abs(P - dRn_web_shear / 1.67);
				AddReportLine(Prompts.Instance["JCheck_ASD_WeldSlopStiff_Fromula"]);
				AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_WeldSlopStiff_Vals"], dfPanelShearExcess, dfStiffenerRn, Math.Cos(slopStiff.dAlpha)));
				result |= m_Report.Inequality1_GR("Inequality_Force", dfPanelShearExcess, dfStiffenerRn / 2.0 * Math.Cos(slopStiff.dAlpha));
			}
			return result;
		}

		/// <summary>
		/// Minimum fillet weld size, looked up from the thinner joined part, which dWeldThick must
		/// reach. The MM table uses thresholds 6, 13 and 19 to give 3, 5, 6 or 8. The other table
		/// uses 6.35, 12.7 and about 19.05 to give 3.175, 4.7625, 6.35 or 7.9375. Each boundary is
		/// inclusive, so a 13 mm part in MM needs 5 and a 14 mm part needs 6. bUseRapportSection
		/// chooses a section heading over a subsection heading.
		/// </summary>
		private CheckState CheckMinWeldSize(double dWeldThick, double dConnObjsMinThick, bool bUseRapportSection = false)
		{
			CheckState result = CheckState.kOK;
			if (bUseRapportSection)
			{
				AddReportSection(Prompts.Instance["JCheck_MinimumWeldSize"]);
			}
			else
			{
				AddReportSubSection(Prompts.Instance["JCheck_MinimumWeldSize"]);
			}
			double dfMinWeldSize = 0.0;
			if (m_bMMChecking)
			{
				if (dConnObjsMinThick <= 6.0)
				{
					dfMinWeldSize = 3.0;
				}
				else if (dConnObjsMinThick <= 13.0)
				{
					dfMinWeldSize = 5.0;
				}
				else if (dConnObjsMinThick <= 19.0)
				{
					dfMinWeldSize = 6.0;
				}
				else
				{
					dfMinWeldSize = 8.0;
				}
			}
			else if (dConnObjsMinThick <= 6.35)
			{
				dfMinWeldSize = 3.175;
			}
			else if (dConnObjsMinThick <= 12.7)
			{
				dfMinWeldSize = 4.762499999999999;
			}
			else if (dConnObjsMinThick <= 19.049999999999997)
			{
				dfMinWeldSize = 6.35;
			}
			else
			{
				dfMinWeldSize = 7.9375;
			}
			AddReportLine(Prompts.Instance["JCheck_MinimumWeldSize_Formula"]);
			// The required size is passed first and the actual weld second.
			result |= m_Report.Inequality1_GR("Inequality_Distance", dfMinWeldSize, dWeldThick);
			return result;
		}

		/// <summary>
		/// Maximum weld size is the plate thickness less 2.0 in MM, or less 1.5875 otherwise. A
		/// doubler 10 thick therefore allows 8 or 8.4125.
		/// </summary>
		public CheckState CheckMaxWeldSize(double dWeldThick, double dConnObjThick)
		{
			CheckState result = CheckState.kOK;
			AddReportSection(Prompts.Instance["JCheck_MaximumWeldSize"]);
			double dfMaxWeldSize = 0.0;
			if (m_bMMChecking)
			{
				dfMaxWeldSize = dConnObjThick - 2.0;
			}
			else
			{
				dfMaxWeldSize = dConnObjThick - 1.5875;
			}
			AddReportLine(Prompts.Instance["JCheck_MaximumWeldSize_Formula"]);
			// The actual weld is passed first and the limit second, the reverse of the minimum
			// size check.
			result |= m_Report.Inequality1_GR("Inequality_Distance", dWeldThick, dfMaxWeldSize);
			return result;
		}
	}
}
