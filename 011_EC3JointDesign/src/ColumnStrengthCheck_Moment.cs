/*
 * Checks a steel column at a beam-to-column moment joint and writes each step of the working into
 * a JointDesignReport. Check runs CheckColumn and then CheckColumnBuckling, ORing their CheckState
 * results together. CheckColumn covers web slenderness, web panel shear and web compression.
 * CheckColumnBuckling covers buckling of the web strip under the beam flange force. Beam and plate
 * sizes come through the setters, and stiffener and haunch data come from the
 * StiffenersStrengthCheck object. CheckColumn also writes its design forces and bare-web
 * resistances back into that object.
 */
using System;

namespace EC3JointDesign
{
    class ColumnStrengthCheck_Moment
    {
        //Проверка прочности колонны

        private const double soft_zero = 1e-06;

        /// <summary>
        /// Formats the report formula strings with unit-aware values; built once from the
        /// UnitsManager passed to the constructor.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;

        private JointDesignReport m_Report;
        private DesignSystem m_DesignSystem;
        private EC3Joints m_EC3Joint;
        private UnitsManager m_UM;

        ProfileData m_ColumnProfData;
        Material m_ColumnMaterial;
        Material m_PlateMaterial;
        double m_dBeamFlangeThickness;
        double m_dBeamHeight;
        double m_dPlateThickness;
        /// <summary>
        /// Second moment of area used for the buckling slenderness; it is zero until
        /// BucklingMomentOfInertia is set.
        /// </summary>
        double m_dBucklingMomentOfInertia;
        double m_dFlangeWeldThickness;
        double m_dHaunchHeight;

        /// <summary>
        /// Source of stiffener, haunch and web-plate data and of the stiffener resistances; both
        /// checks read it without a null test, so it must be assigned before Check is called.
        /// </summary>
        StiffenersStrengthCheck m_StiffenerInspector;

        public ColumnStrengthCheck_Moment(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem,
            ProfileData _ColumnProfData, Material _ColumnMaterial,
            Material _PlateMaterial)
        {
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_Report = Report;
            m_DesignSystem = _DesignSystem;
            m_EC3Joint = _EC3Joint;
            m_UM = UM;
            m_ColumnProfData = _ColumnProfData;
            m_ColumnMaterial = _ColumnMaterial;
            m_PlateMaterial = _PlateMaterial;
            // Placeholder beam and weld sizes that stay in use until the property setters
            // overwrite them; with these defaults the lever arm beam height minus flange thickness
            // is 100 - 10 = 90.
            m_dBeamFlangeThickness = 10.0;
            m_dBeamHeight = 100.0;
            m_dPlateThickness = 10;
            m_dFlangeWeldThickness = 4.0;
            m_dBucklingMomentOfInertia = 0.0;
            m_dHaunchHeight = 0.0;
        }

        /// <summary>
        /// Runs CheckColumn first, so its chapter heading comes before the buckling section in the
        /// report. Results are combined with |= so any flag raised by either check survives into
        /// the returned state.
        /// </summary>
        public CheckState Check(double dM, double dN)
        {
            CheckState emReturn = CheckState.kOK;

            emReturn |= CheckColumn(dM, dN);
            emReturn |= CheckColumnBuckling(dM, dN);

            return emReturn;
        }

        /// <summary>
        /// Shared formatter, so every report line uses the same unit conversion.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get { return m_UnitFormattableString; }
        }

        /// <summary>
        /// Thin wrappers that pick the report heading level: section, paragraph line or subsection.
        /// </summary>
        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }

        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }

        private void AddReportSubSection(string Line)
        {
            m_Report.AddSubSection(Line);
        }

        /// <summary>
        /// Проверка продольного изгиба колонны для случая т.к. определить, какая из полок будет сжатой трудно
        /// </summary>
        /// <param name="dM">Изибающий момент, действующий на колонну</param>
        /// <param name="dN">Продольная сила, действующая на колонну</param>
        /// <returns></returns>
        private CheckState CheckColumnBuckling(double dM, double dN)
        {
            // Demand is the flange force from the moment over the lever arm, minus half the axial
            // force. Example: dM = 50, dh = 90, dN = 100 gives 1000*50/90 - 50 = 505.6. The check
            // and its report lines are produced only when this value is positive; otherwise kOK is
            // returned and nothing is written.
            CheckState emReturn = CheckState.kOK;

            double dh = m_dBeamHeight - m_dBeamFlangeThickness;

            double dV = 1000.0 * Math.Abs(dM) / dh - dN / 2;

            bool bBottom = StiffenerInspector.Stiffeners.bBottomStiffeners;

            // Extra web thickness from the welds of the web plates: weld thickness times the
            // number of plates.
            double dTwc = StiffenerInspector.Stiffeners.dWeldThicknessWebPl * StiffenerInspector.Stiffeners.nNoWebPl;

            if (dV > 0)
            {
                double dgammaM1 = 1.0;
                Utils.getPartialSafetyFactors("gammaM1", out dgammaM1);

                AddReportSection(Prompts.Instance[@"JCheck_ColumnBuckling"]);
                AddReportLine(Prompts.Instance[@"JCheck_ColumnBuckling_Formula"]);

                string sFormula = Prompts.Instance[@"JCheck_ColumnBuckling_FormulaExt"];

                // The stored formula is written for compression, so for positive dN every plus
                // sign in the text is turned into a minus to match the subtraction in dV.
                if (dN > 0)
                {
                    sFormula = sFormula.Replace('+', '-');
                }

                AddReportLine(sFormula);

                double dImperfectionFactor = 0.49;
                Utils.getImperfectionFactorAlpha("c", out dImperfectionFactor);

                // Effective area is the column depth times web thickness plus weld contribution.
                // When bottom stiffeners are present, both stiffener legs (2 * thickness * width)
                // are added as well.
                double dA = m_ColumnProfData.H * (m_ColumnProfData.tw + dTwc);
                
                if (bBottom)
                {
                    dA += 2 * StiffenerInspector.Stiffeners.dThicknessBottom * StiffenerInspector.Stiffeners.dWidth;                    
                }

                // Buckling length is three quarters of the clear web depth between root radii.
                double le = 0.75 * (m_ColumnProfData.H - 2 * (m_ColumnProfData.tf + m_ColumnProfData.R));

                double dLambda = 3.1415927 * Math.Sqrt(m_ColumnMaterial.E / m_ColumnMaterial.Fy);

                // Non-dimensional slenderness: buckling length over the radius of gyration
                // sqrt(I/A), divided by pi*sqrt(E/Fy).
                double lambda = le / 
                    (Math.Sqrt(m_dBucklingMomentOfInertia / dA ) * dLambda);

                double dphi = 0.5 * (1.0 + dImperfectionFactor *(lambda - 0.2) + Math.Pow(lambda, 2.0));

                // Reduction factor capped at 1. Example: lambda = 0.2 gives phi = 0.5*(1 + 0 +
                // 0.04) = 0.52 and xi = 1/(0.52 + sqrt(0.2704 - 0.04)) = 1.0.
                double dxi = Math.Min(1.0 / (dphi + Math.Sqrt(dphi * dphi - lambda * lambda)), 1.0);

                double dVb1Rd = dxi * dA * m_ColumnMaterial.Fy / dgammaM1;

                UnitFormattableString u = GenericString;

                string sFormula2 = Prompts.Instance[@"JCheck_ColumnBuckling_FormulaVals"];

                // The report shows absolute values, and the sign is carried by the plus-to-minus
                // swap below.
                string s = u.Format(sFormula2, Math.Abs(dM), dh, Math.Abs(dN), dxi, dA, m_ColumnMaterial.Fy, dgammaM1);

                if (dN > 0)
                {
                    s = s.Replace('+', '-');
                }

                AddReportLine(s);

                emReturn |= m_Report.Inequality(@"Inequality_Force", dV, dVb1Rd);
            }

            return emReturn;
        }

        /// <summary>
        /// Writes the column chapter and returns the combined state of three checks: the web
        /// slenderness limit, web panel shear and web compression. Along the way it stores the
        /// bare-web design forces and resistances on StiffenerInspector.
        /// </summary>
        private CheckState CheckColumn(double dM, double dN)
        {
            CheckState emReturn = CheckState.kOK;

            double gamma_M0 = 1.0;
            Utils.getPartialSafetyFactors(@"gammaM0", out gamma_M0);

            double gamma_M1 = 1.0;
            Utils.getPartialSafetyFactors(@"gammaM1", out gamma_M1);

            m_Report.AddChapter(Prompts.Instance[@"JCheck_Column"]);

            AddReportSection(Prompts.Instance[@"JCheck_ColumnShear"]);
            AddReportSubSection(Prompts.Instance[@"JCheckBolts_Conditions"]);
            AddReportLine(Prompts.Instance[@"JCheck_ColumnConditions_Formula"]);

            // Clear web depth between the flanges and root radii, also used for the slenderness
            // limit below.
            double hw = m_ColumnProfData.H - 2 * (m_ColumnProfData.tf + m_ColumnProfData.R);
            double epsilon = Math.Sqrt(0.235 / m_ColumnMaterial.Fy);
            AddReportLine(GenericString.Format(Prompts.Instance[@"JCheck_ColumnConditions_Formula_Vals"],
              hw, m_ColumnProfData.tw, 69, epsilon));

            // Slenderness check hw/tw against 69*epsilon. Example: Fy = 0.235 gives epsilon = 1
            // and a limit of 69.
            emReturn |= m_Report.Inequality(@"Inequality",hw/m_ColumnProfData.tw, 69.0 * epsilon);

            // Lever arm between beam flange centres. For a FlangeHaunch joint with at least one
            // haunch, it is rebuilt from half the beam flange plus each haunch height less half
            // its flange. Example: 100 - 10/2 + 50 - 8/2 = 141.
            double dh = m_dBeamHeight - m_dBeamFlangeThickness;

            if (m_EC3Joint == EC3Joints.FlangeHaunch)
            {
                if (StiffenerInspector.Haunch.bTopHaunch || StiffenerInspector.Haunch.bBottomHaunch)
                {
                    dh = m_dBeamHeight - m_dBeamFlangeThickness/2;

                    if (StiffenerInspector.Haunch.bTopHaunch)
                    {
                        dh += StiffenerInspector.Haunch.dTopHaunchHeight - StiffenerInspector.Haunch.dTopHaunchFlange / 2;
                    }

                    if (StiffenerInspector.Haunch.bBottomHaunch)
                    {
                        dh += StiffenerInspector.Haunch.dBottomHaunchHeight - StiffenerInspector.Haunch.dBottomHaunchFlange / 2;
                    }
                }
            }

            double dA = m_ColumnProfData.H  * m_ColumnProfData.tw;

            // Panel shear demand uses signed dM but always adds |dN|/2, unlike the buckling and
            // compression demands.
            double dV = 1000.0 * dM / dh + Math.Abs(dN) / 2;
            double dVwpRd = 0.9 * m_ColumnMaterial.Fy * dA / (Math.Sqrt(3) * gamma_M0);

            // The inspector receives the bare-web demand and resistance before any stiffener
            // contribution is added below.
            StiffenerInspector.VWpEd = dV;
            StiffenerInspector.VWpRd = dVwpRd;

            AddReportSubSection(Prompts.Instance[@"JCheck_ColumnShear2"]);

            // Takes the detailed branch when the column has both top and bottom stiffeners, or
            // when any of the diagonal, web-plate or Morris stiffener resistances exceeds
            // soft_zero while demand is above the bare-web resistance.
            if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners
                || StiffenerInspector.VwpDiagStRd > soft_zero && dV - dVwpRd > 0.0
                || StiffenerInspector.VwbPlRd > soft_zero && dV - dVwpRd > 0.0
                || StiffenerInspector.VwpMorrisStRd > soft_zero && dV - dVwpRd > 0.0)
            {
                // The first two passes only build the short and extended formula text. Their
                // conditions test against the unchanged bare-web dVwpRd.
                string sInfluence1 = "";

                if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners)
                {
                    sInfluence1 = " " + Prompts.Instance[@"JCheck_TensionCompressionStiff_Influence_Formula"];
                }

                if (StiffenerInspector.VwpDiagStRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    sInfluence1 = sInfluence1 + " " + Prompts.Instance[@"JCheck_DiagStiffShear_Influence_Formula"];
                }

                if (StiffenerInspector.VwbPlRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    sInfluence1 = sInfluence1 + " " + Prompts.Instance[@"JCheck_WebPlates_Shear_Influrnce"];
                }

                if (StiffenerInspector.VwpMorrisStRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    sInfluence1 = sInfluence1 + " " + Prompts.Instance[@"JCheck_MorrisStiffShear_Influence_Formula"];
                }

                string sFormula00 = Prompts.Instance[@"JCheck_ColumnShear_Formula"] + sInfluence1;

                AddReportLine(sFormula00);

                sInfluence1 = "";

                if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners)
                {
                    sInfluence1 = Prompts.Instance[@"JCheck_TensionCompressionStiff_Influence_Formula_Extended"];
                }

                if (StiffenerInspector.VwpDiagStRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    sInfluence1 = sInfluence1 + " " + Prompts.Instance[@"JCheck_DiagStiffShear_Influence_Formula_Extended"];
                }

                if (StiffenerInspector.VwbPlRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    sInfluence1 = sInfluence1 + " " + Prompts.Instance[@"JCheck_WebPlates_Shear_Influrnce_Extended"];
                }

                if (StiffenerInspector.VwpMorrisStRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    sInfluence1 = sInfluence1 + " " + Prompts.Instance[@"JCheck_MorrisStiffShear_Influence_Formula_Extended"];
                }

                sFormula00 = Prompts.Instance[@"JCheck_ColumnShear_Formula_Extended"] + sInfluence1;

                AddReportLine(sFormula00);

                string sInfluenceDetail = "";

                double dAStiffenerDiag = 0.0;

                if (StiffenerInspector.Stiffeners.bFullDiagStiffener)
                {
                    // A full diagonal loses its corner snip at both ends, while a partial one
                    // loses it once.
                    dAStiffenerDiag = (StiffenerInspector.Stiffeners.dLengthDiag - 2.0 * StiffenerInspector.Stiffeners.dCornerSizeDiag) *
                        StiffenerInspector.Stiffeners.dThicknessDiag;
                }
                else
                {
                    dAStiffenerDiag = (StiffenerInspector.Stiffeners.dLengthDiag - StiffenerInspector.Stiffeners.dCornerSizeDiag) *
                        StiffenerInspector.Stiffeners.dThicknessDiag;
                }

                double dAStiffenerMorris = (StiffenerInspector.Stiffeners.dLengthMorris - StiffenerInspector.Stiffeners.dCornerSizeMorris) *
                    StiffenerInspector.Stiffeners.dThicknessMorris;

                double dAWebPl = StiffenerInspector.Stiffeners.dWidthWebPl * StiffenerInspector.Stiffeners.dThicknessWebPl;

                // With both stiffener rows present, the column flanges and stiffeners act as a
                // frame. That frame adds min(4*Mtop, 2*Mtop + 2*Mbot)/z to the resistance.
                // Example: Mtop = 100, Mbot = 50, z = 200 gives min(2, 1.5) = 1.5.
                if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners)
                {
                    // Distance between stiffener mid-planes, taken from beam height plus the
                    // HaunchHeight field rather than the haunch data on the inspector.
                    double dZ = m_dBeamHeight + m_dHaunchHeight - StiffenerInspector.Stiffeners.dThicknessTop / 2.0 - StiffenerInspector.Stiffeners.dThicknessBottom / 2.0;

                    double dMepcRdTop = m_ColumnProfData.W * Math.Pow(m_ColumnProfData.tf, 2.0) / 4.0 * m_ColumnMaterial.Fy / gamma_M0;
                    // Bottom term uses the stiffener width and the thinner of the two stiffener
                    // plates, with the stiffener material strength.
                    double dMepcRdBot = StiffenerInspector.Stiffeners.dWidth * 
                        Math.Pow(Math.Min(StiffenerInspector.Stiffeners.dThicknessTop, StiffenerInspector.Stiffeners.dThicknessBottom), 2.0) / 4.0 *
                        StiffenerInspector.Stiffeners.mMaterial.Fy / gamma_M0;

                    dVwpRd += Math.Min(4.0 * dMepcRdTop / dZ, (2.0 * dMepcRdTop + 2.0 * dMepcRdBot) / dZ);

                    sInfluenceDetail = @" " + GenericString.Format(Prompts.Instance[@"JCheck_TensionCompressionStiff_Influence_Formula_Vals"],
                        dMepcRdTop, dZ, dMepcRdTop, dMepcRdBot, dZ);
                }

                // From here each condition is tested against the running dVwpRd. A later
                // contribution is added only while demand still exceeds the resistance accumulated
                // so far.
                if (StiffenerInspector.VwpDiagStRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    dVwpRd += StiffenerInspector.VwpDiagStRd;

                    sInfluenceDetail += @" " + GenericString.Format(Prompts.Instance[@"JCheck_DiagStiffShear_Influence_Formula_Extended_Vals"],
                        2, StiffenerInspector.Stiffeners.mMaterial.Fy, dAStiffenerDiag,
                        Math.Cos(StiffenerInspector.Stiffeners.dAlphaDiag),
                        Math.Sqrt(3.0),
                        gamma_M0);
                }

                if (StiffenerInspector.VwbPlRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    dVwpRd += StiffenerInspector.VwbPlRd;

                    sInfluenceDetail += @" " + GenericString.Format(Prompts.Instance[@"JCheck_WebPlates_Shear_Influrnce_Extended_Vals"],
                        StiffenerInspector.Stiffeners.nNoWebPl, StiffenerInspector.Stiffeners.mMaterial.Fy, dAWebPl,
                        Math.Sqrt(3.0),
                        gamma_M0);
                }

                if (StiffenerInspector.VwpMorrisStRd > soft_zero && dV - dVwpRd > 0.0)
                {
                    dVwpRd += StiffenerInspector.VwpMorrisStRd;

                    sInfluenceDetail += @" " + GenericString.Format(Prompts.Instance[@"JCheck_DiagStiffShear_Influence_Formula_Extended_Vals"],
                        2, StiffenerInspector.Stiffeners.mMaterial.Fy, dAStiffenerMorris,
                        Math.Cos(StiffenerInspector.Stiffeners.dAlphaMorris),
                        Math.Sqrt(3.0),
                        gamma_M0);
                }

                string sFormula1 = GenericString.Format(Prompts.Instance[@"JCheck_ColumnShear_Formula_Extended_Vals"],
                    dM, dh, Math.Abs(dN), 0.9, m_ColumnMaterial.Fy, dA, Math.Sqrt(3.0), gamma_M0) + sInfluenceDetail;

                AddReportLine(sFormula1);

                emReturn |= m_Report.Inequality(@"Inequality_Force", dV, dVwpRd);
            }
            else
            {
                AddReportLine(Prompts.Instance[@"JCheck_ColumnShear_Formula"]);
                AddReportLine(Prompts.Instance[@"JCheck_ColumnShear_Formula_Extended"]);

                string sFormula1 = GenericString.Format(Prompts.Instance[@"JCheck_ColumnShear_Formula_Extended_Vals"],
                    dM, dh, Math.Abs(dN), 0.9, m_ColumnMaterial.Fy, dA, Math.Sqrt(3.0), gamma_M0);

                AddReportLine(sFormula1);

                emReturn |= m_Report.Inequality(@"Inequality_Force", dV, dVwpRd);
            }

            // Compression area is the bare web plus the web-plate cross section, and it replaces
            // the shear area used above.
            dA = m_ColumnProfData.H * m_ColumnProfData.tw + StiffenerInspector.Stiffeners.dWidthWebPl *
                StiffenerInspector.Stiffeners.dThicknessWebPl;

            #region Influence of WebPlate and DoubleWeb on Proc of columns
            // Effective web thickness scaled by the inspector's doubler factor. dss is the bearing
            // length under the beam flange, widened by the flange weld legs, the column flange and
            // root, and the end plate.
            double dTwc = m_ColumnProfData.tw * StiffenerInspector.twc_WebDoublerInfluence;
            double dss = m_dBeamFlangeThickness + 2.0 * Math.Sqrt(2) * m_dFlangeWeldThickness + 5.0 * (m_ColumnProfData.tf + m_ColumnProfData.R) +
                m_dPlateThickness;

            //1. Influence of Web - BExs
            double p = 1.0 / Math.Sqrt(1.0 + 1.3 * Math.Pow(dss * dTwc / dA, 2.0));
            // p, computed just above, is the reduction for the area ratio; w stays fixed at 1.
            double w = 1.0;
            // Web slenderness for the compression zone. Reduction kapa stays 1 up to 0.72; above
            // that it is (dol - 0.2)/dol^2, for example dol = 1 gives 0.8.
            double dol = 0.932 * Math.Sqrt(dss * (m_ColumnProfData.H - 2.0 * (m_ColumnProfData.tf + m_ColumnProfData.R)) *
                m_ColumnMaterial.Fy / (m_ColumnMaterial.E * dTwc * dTwc));
            double kapa = 1.0;
            if (dol > 0.72)
            {
                kapa = (dol - 0.2) / (dol * dol);
            }

            double dR = 0.0;

            // Compression demand subtracts half the axial force for positive dN and adds it
            // otherwise. dM keeps its sign here.
            if (dN > 0)
            {
                dR = 1000.0 * dM / dh - Math.Abs(dN) / 2;
            }
            else
            {
                dR = 1000.0 * dM / dh + Math.Abs(dN) / 2;
            }

            // Two bare-web resistances: one with gamma_M0 and no kapa, one with kapa and gamma_M1.
            // The smaller of the two governs.
            double dBet1Rd0 = p * w * dss * dTwc * m_ColumnMaterial.Fy / gamma_M0;
            double dBetRd0 = p * w * kapa * dss * dTwc * m_ColumnMaterial.Fy / gamma_M1;
            double dBetMinRd0 = Math.Min(dBet1Rd0, dBetRd0);

            // As with shear, the inspector gets the bare-web compression demand and resistance
            // before any stiffener contribution.
            StiffenerInspector.FcWcEd = dR;
            StiffenerInspector.FcWcRd = dBetMinRd0;

            AddReportSection(Prompts.Instance[@"JCheck_ColumnCompression"]);

            double dFcSt = StiffenerInspector.FcStRd;

            // The compression stiffener is dropped when the bare web already carries the demand,
            // so it neither enters the formula nor adds resistance.
            if (dFcSt > soft_zero && dR - Math.Min(dBet1Rd0, dBetRd0) < 0.0)
            {
                dFcSt = 0;
            }

            // Detailed branch runs when a compression stiffener remains, or when the diagonal
            // stiffener is present and demand still exceeds the web plus compression stiffener.
            if (dFcSt > soft_zero || (StiffenerInspector.FcDiagStRd > soft_zero &&
                StiffenerInspector.FcWcEd - StiffenerInspector.FcWcRd - dFcSt > 0.0))
            {
                string sEnit = "";
                string sInfluenceDetail = "";

                if (dFcSt > soft_zero)
                {
                    sEnit = @" " + Prompts.Instance[@"JCheck_CompressionStiff_Influence_Formula"];
                    sInfluenceDetail = @" " + GenericString.Format(Prompts.Instance[@"JCheck_CompressionStiff_Influence_Formula_Vals"], StiffenerInspector.FcStRd);
                    dBetMinRd0 += StiffenerInspector.FcStRd;
                }

                if (StiffenerInspector.FcDiagStRd > soft_zero && StiffenerInspector.FcWcEd - StiffenerInspector.FcWcRd - dFcSt > 0.0)
                {
                    sEnit = sEnit + " " + Prompts.Instance[@"JCheck_DiagonalCompression_Influence_Formula"];
                    sInfluenceDetail += @" " + GenericString.Format(Prompts.Instance[@"JCheck_CompressionStiff_Influence_Formula_Vals"], StiffenerInspector.FcDiagStRd);

                    dBetMinRd0 += StiffenerInspector.FcDiagStRd;
                }

                string sFormula3 = Prompts.Instance[@"JCheck_ColumnCompression_Formula"] + sEnit;

                AddReportLine(sFormula3);

                sFormula3 = Prompts.Instance[@"JCheck_ColumnCompression_Formula_Extended"] + Prompts.Instance[@"JCheck_ColumnCompression_Formula_Extended2"];

                // Extended formula text is written for negative dN. It is sign-swapped for
                // positive dN to match dR.
                if (dN > 0)
                {
                    sFormula3 = sFormula3.Replace(@"+", @"-");
                }

                sFormula3 = sFormula3 + sEnit;

                AddReportLine(sFormula3);

                string sEnit2 = "";

                // Values text uses the stored form only for dN < 0. For dN = 0 the swapped form is
                // shown, which gives the same number because |dN|/2 is zero.
                if (dN < 0)
                {
                    sEnit2 = GenericString.Format(Prompts.Instance[@"JCheck_ColumnCompression_Formula_Extended_Vals"],
                        dM, dh, Math.Abs(dN), p, w, dss, dTwc, m_ColumnMaterial.Fy,
                                gamma_M0, p, w, kapa, dss, dTwc, m_ColumnMaterial.Fy,
                                gamma_M1);
                }
                else
                {
                    sEnit2 = GenericString.Format(Prompts.Instance[@"JCheck_ColumnCompression_Formula_Extended_Vals"].Replace("+", "-"),
                        dM, dh, Math.Abs(dN), p, w, dss, dTwc, m_ColumnMaterial.Fy,
                                gamma_M0, p, w, kapa, dss, dTwc, m_ColumnMaterial.Fy,
                                gamma_M1);
                }

                sEnit2 = sEnit2 + sInfluenceDetail;
                AddReportLine(sEnit2);

                emReturn |= m_Report.Inequality(@"Inequality_Force", dR, dBetMinRd0);
            }
            else
            {
                // Without stiffener contributions, only the bare-web formulas are written and dR
                // is compared with the smaller bare-web resistance.
                AddReportLine(Prompts.Instance[@"JCheck_ColumnCompression_Formula"]);
                string sFormula3 = Prompts.Instance[@"JCheck_ColumnCompression_Formula_Extended"] + Prompts.Instance[@"JCheck_ColumnCompression_Formula_Extended2"];

                if (dN < 0)
                {
                    AddReportLine(sFormula3);
                }
                else
                {                   
                    AddReportLine(sFormula3.Replace("+", "-"));
                }

                if (dN < 0)
                {
                    AddReportLine(GenericString.Format(Prompts.Instance[@"JCheck_ColumnCompression_Formula_Extended_Vals"],
                        dM, dh, Math.Abs(dN), p, w, dss, dTwc, m_ColumnMaterial.Fy,
                                gamma_M0, p, w, kapa, dss, dTwc, m_ColumnMaterial.Fy,
                                gamma_M1));
                }
                else
                {
                    AddReportLine(GenericString.Format(Prompts.Instance[@"JCheck_ColumnCompression_Formula_Extended_Vals"].Replace("+", "-"),
                        dM, dh, Math.Abs(dN), p, w, dss, dTwc, m_ColumnMaterial.Fy,
                                gamma_M0, p, w, kapa, dss, dTwc, m_ColumnMaterial.Fy,
                                gamma_M1));
                }
                

                emReturn |= m_Report.Inequality(@"Inequality_Force", dR, dBetMinRd0);
            }


            #endregion Influence of WebPlate and DoubleWeb on Proc of columns

            return emReturn;
        }

        /// <summary>
        /// Beam and plate dimensions enter the lever arm dh and the bearing length dss. They should
        /// be set before Check, or the constructor defaults are used.
        /// </summary>
        public double BeamFlangeThickness
        {
            get { return m_dBeamFlangeThickness; }
            set { m_dBeamFlangeThickness = value; }
        }

        public double BeamHeight
        {
            get { return m_dBeamHeight; }
            set { m_dBeamHeight = value; }
        }

        public double PlateThickness
        {
            get { return m_dPlateThickness; }
            set { m_dPlateThickness = value; }
        }

        public double FlangeWeldThickness
        {
            get { return m_dFlangeWeldThickness; }
            set { m_dFlangeWeldThickness = value; }
        }

        public StiffenersStrengthCheck StiffenerInspector
        {
            get { return m_StiffenerInspector; }
            set { m_StiffenerInspector = value; }
        }

        /// <summary>
        /// Feeds the radius of gyration in CheckColumnBuckling.
        /// </summary>
        public double BucklingMomentOfInertia
        {
            get { return m_dBucklingMomentOfInertia; }
            set { m_dBucklingMomentOfInertia = value; }
        }

        /// <summary>
        /// Used only in the stiffener frame lever arm dZ. The haunch heights for dh come from
        /// StiffenerInspector.Haunch instead.
        /// </summary>
        public double HaunchHeight
        {
            get { return m_dHaunchHeight; }
            set { m_dHaunchHeight = value; }
        }
    }
}
