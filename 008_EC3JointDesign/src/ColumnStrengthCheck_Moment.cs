/*
 * Checks a column at a beam joint for a moment dM and axial force dN, and writes each formula, its
 * numbers and the verdict into a JointDesignReport. Check runs the web checks in CheckColumn
 * first: web slenderness, web panel shear and web compression. It then runs the web buckling check
 * and ORs every CheckState that the report's Inequality returns into one result. Beam, plate and
 * weld sizes come from properties with fixed defaults. Stiffener, haunch and extra resistance
 * values are read from StiffenerInspector, and the shear and compression demands and web-only
 * resistances computed here are written back into it.
 */
using System;

namespace EC3JointDesign
{
//-------------------------------------------------------

    internal class ColumnStrengthCheck_Moment
    {
         /// <summary>
        /// Check class for joint strength column - ext
         /// </summary>
        public ColumnStrengthCheck_Moment(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem, ProfileData _ColumnProfData, Material _ColumnMaterial, Material _PlateMaterial)
        {
            // The formatter built from the units manager renders every number that the checks
            // write into the report.
            m_UnitFormattableString = new UnitFormattableString(UM);
            //
            m_Report = Report;
            m_DesignSystem = _DesignSystem;
            m_EC3Joint = _EC3Joint;
            m_UM = UM;
            m_ColumnProfData = _ColumnProfData;
            m_ColumnMaterial = _ColumnMaterial;
            m_PlateMaterial = _PlateMaterial;
            //
            m_dBeamFlangeThickness = 10;
            // These defaults stay in force unless the properties are set before Check. Every lever
            // arm and the effective width b are derived from them.
            m_dBeamHeight = 100;
            m_dPlateThickness = 10;
            m_dFlangeWeldThickness = 4;

            // With zero inertia the buckling slenderness divides by zero, so
            // BucklingMomentOfInertia has to be given a positive value before a buckling check can
            // run.
            m_dBucklingMomentOfInertia = 0;
        }

        /// <summary>
        /// CheckColumn runs first because it opens the report chapter that the buckling section
        /// follows. Merging with |= keeps any flag raised by either check. Both checks read
        /// StiffenerInspector, so it has to be assigned beforehand.
        /// </summary>
        public CheckState Check(double dM, double dN)
        {
            CheckState res = CheckState.kOK;
            res |= CheckColumn(dM, dN);
            res |= CheckColumnBuckling(dM, dN);
            return res;
        }

        UnitFormattableString GenericString
        {
            get { return m_UnitFormattableString; }

        }
        void AddReportSection(string Line) { m_Report.AddSection(Line); }
        void AddReportLine(string Line) { m_Report.AddParagraph(Line); }
        void AddReportSubSection(string Line) { m_Report.AddSubSection(Line); }

        #region Check_Function

        private CheckState CheckColumnBuckling(double dM, double dN)
        {
            CheckState res = CheckState.kOK;
            // Lever arm taken as beam height minus one flange thickness, which is the distance
            // between the two flange centres; for example, 300 and 10 give 290.
            double dTmpH = m_dBeamHeight - m_dBeamFlangeThickness;
            // Flange force from the moment. The axial term keeps its sign, so a negative dN adds
            // to it and a positive dN subtracts. For example, dM=29, dTmpH=290 and dN=-20 give
            // 100+10=110.
            double dF1 = 1000 * Math.Abs(dM) / dTmpH - dN / 2;
            bool bt = StiffenerInspector.Stiffeners.bBottomStiffeners;
            // The web plate weld thickness times the number of web plates is added to tw when the
            // area below is computed.
            double dt = StiffenerInspector.Stiffeners.dWeldThicknessWebPl * StiffenerInspector.Stiffeners.nNoWebPl;
            // Buckling is checked and reported only when the net flange force is positive;
            // otherwise the method returns kOK and writes nothing.
            if (dF1 > 0)
            {
                //f_y=f_y/gamma
                double gamma1 = 1d;
                Utils.getPartialSafetyFactors("gammaM1", out gamma1);
                AddReportSection(Prompts.Instance["JCheck_ColumnBuckling"]);
                AddReportLine(Prompts.Instance["JCheck_ColumnBuckling_Formula"]);
                string strFormula = Prompts.Instance["JCheck_ColumnBuckling_FormulaExt"];
                // The report prints |dN|, so for positive dN the '+' in the template is turned
                // into '-' to match the subtraction used in dF1. Every '+' in the text is swapped.
                if (dN > 0)
                {
                    strFormula = strFormula.Replace('+', '-');
                }
                AddReportLine(strFormula);
                double alpha = 0.49;
                Utils.getImperfectionFactorAlpha("c", out alpha);
                // Area is H times (tw + weld term). With bottom stiffeners present, the area of
                // two bottom stiffener plates (thickness times width) is added.
                double A = m_ColumnProfData.H * (m_ColumnProfData.tw + dt);
                if (bt)
                {
                    A += 2 * StiffenerInspector.Stiffeners.dThicknessBottom * StiffenerInspector.Stiffeners.dWidth;
                }
                // Buckling length is 0.75 of H − 2(tf + R); for example, H=300, tf=10 and R=15
                // give 0.75·250 = 187.5.
                double l_w = 0.75 * (m_ColumnProfData.H - 2 * (m_ColumnProfData.tf + m_ColumnProfData.R));
                double temp = 3.1415927 * Math.Sqrt(m_ColumnMaterial.E / m_ColumnMaterial.Fy);
                // Relative slenderness is the length divided by the radius of gyration sqrt(I/A)
                // times pi·sqrt(E/Fy).
                double l_c = l_w / (Math.Sqrt(m_dBucklingMomentOfInertia / A) * temp);
                // Reduction factor: with l_c=0.2, phie=0.52 and x=1/(0.52+0.48)=1. With l_c=1 and
                // alpha=0.49, phie=1.196 and x≈1/(1.196+0.656)≈0.54. Math.Min caps x at 1.
                double phie = 0.5 * (1 + alpha * (l_c - 0.2) + Math.Pow(l_c, 2));
                double x = Math.Min(1 / (phie + Math.Sqrt(phie * phie - l_c * l_c)), 1);
                double Nb_rd = x * A * m_ColumnMaterial.Fy / gamma1;
                string strTo = GenericString.Format(
                                    Prompts.Instance["JCheck_ColumnBuckling_FormulaVals"],
                                    Math.Abs(dM),
                                    dTmpH,
                                    Math.Abs(dN),
                                    x,
                                    A,
                                    m_ColumnMaterial.Fy,
                                    gamma1);
                // Same sign swap as the formula line, applied after formatting, so every '+' in
                // the formatted values line is replaced.
                if (dN > 0)
                {
                    strTo = strTo.Replace('+', '-');
                }
                AddReportLine(strTo);
                // The flange force is compared against the buckling resistance, and the outcome is
                // merged into the result.
                res |= m_Report.Inequality("Inequality_Force", dF1, Nb_rd);

            }
            return res;
        }

        private CheckState CheckColumn(double dM, double dN)
        {
            CheckState res = CheckState.kOK;
            double gamma0 = 1d;
            Utils.getPartialSafetyFactors("gammaM0", out gamma0);
            double gamma1 = 1f;
            Utils.getPartialSafetyFactors("gammaM1", out gamma1);
            // The chapter opened here heads all column checks, including the buckling section that
            // Check adds afterwards.
            m_Report.AddChapter(Prompts.Instance["JCheck_Column"]);
            AddReportSection(Prompts.Instance["JCheck_ColumnShear"]);
            AddReportSubSection(Prompts.Instance["JCheckBolts_Conditions"]);
            AddReportLine(Prompts.Instance["JCheck_ColumnConditions_Formula"]);
            double temp = m_ColumnProfData.H - 2 * (m_ColumnProfData.tf + m_ColumnProfData.R);
            // For example, Fy=0.235 gives epsilon=1 and a limit of 69, and Fy=0.355 gives
            // epsilon≈0.814 and a limit of about 56.1.
            double epsilon = Math.Sqrt(0.235 / m_ColumnMaterial.Fy);
            AddReportLine(GenericString.Format
                              (
                                  Prompts.Instance["JCheck_ColumnConditions_Formula_Vals"],
                                  temp,
                                  m_ColumnProfData.tw,
                                  69,
                                  epsilon));
            // Web slenderness check: (H − 2(tf+R)) / tw must stay within 69·epsilon.
            res |= m_Report.Inequality("Inequality", temp / m_ColumnProfData.tw, 69 * epsilon);
            // Default lever arm, the same as in the buckling check. It is replaced only for a
            // FlangeHaunch joint with at least one haunch.
            double dTmpH = m_dBeamHeight - m_dBeamFlangeThickness;
            if (m_EC3Joint == EC3Joints.FlangeHaunch)
            {
                if (StiffenerInspector.Haunch.bTopHaunch || StiffenerInspector.Haunch.bBottomHaunch)
                {
                    // With haunches, the arm starts at beam height minus half a flange and adds
                    // each haunch's height minus half its flange. For example, 300 − 5 plus a top
                    // haunch of 150 with flange 10 gives 295 + 145 = 440.
                    dTmpH = m_dBeamHeight - m_dBeamFlangeThickness/2;
                    if (StiffenerInspector.Haunch.bTopHaunch)
                    {
                        dTmpH += (StiffenerInspector.Haunch.dTopHaunchHeight - StiffenerInspector.Haunch.dTopHaunchFlange / 2);
                    }
                    if (StiffenerInspector.Haunch.bBottomHaunch)
                    {
                        dTmpH += (StiffenerInspector.Haunch.dBottomHaunchHeight - StiffenerInspector.Haunch.dBottomHaunchFlange / 2);
                    }
                }
            }
            double Av = m_ColumnProfData.H * m_ColumnProfData.tw;
            // Shear demand uses the signed moment, and half the axial force always adds. For
            // example, dM=29, dTmpH=290 and dN=-20 give 110.
            double Vwp_Ed = 1000 * dM / dTmpH + Math.Abs(dN) / 2;
            // Unstiffened web panel shear resistance: 0.9·Fy·Av / (√3·gamma0).
            double Vwp_Rd = 0.9 * m_ColumnMaterial.Fy * Av / (Math.Sqrt(3) * gamma0);
            // Demand and web-only resistance are stored in the inspector before any stiffener
            // contribution is added, so it sees the bare web values.
            StiffenerInspector.VWpEd = Vwp_Ed;
            StiffenerInspector.VWpRd = Vwp_Rd;
            //Полки и стенка колонны
            AddReportSubSection(Prompts.Instance["JCheck_ColumnShear2"]);

            //Расчет прочности колонны с учетом усилного влияния ребер
            if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners
                || (StiffenerInspector.VwpDiagStRd > tol && (Vwp_Ed - Vwp_Rd > 0)) //Учет влияния диагонального ребра
                || (StiffenerInspector.VwbPlRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                || (StiffenerInspector.VwpMorrisStRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                )
            {
                // This branch is taken when both top and bottom stiffeners exist, or when a
                // diagonal, web-plate or Morris resistance above tol is present while demand
                // exceeds the bare resistance. The first two passes only build the short and
                // extended formula text listing each contributing term.
                string strTStr = "";
                string strStr;
                if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners)
                {
                    strTStr = " " + Prompts.Instance["JCheck_TensionCompressionStiff_Influence_Formula"];
                }
                if (StiffenerInspector.VwpDiagStRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {
                    strTStr = strTStr + " " + Prompts.Instance["JCheck_DiagStiffShear_Influence_Formula"];
                }
                if (StiffenerInspector.VwbPlRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {
                    strTStr = strTStr + " " + Prompts.Instance["JCheck_WebPlates_Shear_Influrnce"];
                }
                if (StiffenerInspector.VwpMorrisStRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {
                    strTStr = strTStr + " " + Prompts.Instance["JCheck_MorrisStiffShear_Influence_Formula"];
                }
                strStr = Prompts.Instance["JCheck_ColumnShear_Formula"] + strTStr;
                AddReportLine(strStr);
                strTStr = "";
                if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners)
                {
                    strTStr = Prompts.Instance["JCheck_TensionCompressionStiff_Influence_Formula_Extended"];
                }
                if (StiffenerInspector.VwpDiagStRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {
                    strTStr = strTStr + " " + Prompts.Instance["JCheck_DiagStiffShear_Influence_Formula"];
                }
                if (StiffenerInspector.VwbPlRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {
                    strTStr = strTStr + " " + Prompts.Instance["JCheck_WebPlates_Shear_Influrnce"];
                }
                if (StiffenerInspector.VwpMorrisStRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {
                    strTStr = strTStr + " " + Prompts.Instance["JCheck_MorrisStiffShear_Influence_Formula"];
                }
                strStr = Prompts.Instance["JCheck_ColumnShear_Formula_Extended"] + strTStr;
                AddReportLine(strStr);

                strTStr = "";
                if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners)
                {
                    //Расчет влияния ребер при работе на сжатие
                    double dMoment = m_dBeamHeight - StiffenerInspector.Stiffeners.dThicknessTop / 2 - StiffenerInspector.Stiffeners.dThicknessBottom / 2;
                    // Flange term: W·tf²/4·Fy/gamma0. The stiffener term uses the thinner of the
                    // top and bottom stiffeners with the stiffener material's Fy.
                    double Mcf_rd = m_ColumnProfData.W * Math.Pow(m_ColumnProfData.tf, 2) / 4 * m_ColumnMaterial.Fy / gamma0;
                    double Msp_rd = StiffenerInspector.Stiffeners.dWidth * Math.Pow(Math.Min(StiffenerInspector.Stiffeners.dThicknessTop, StiffenerInspector.Stiffeners.dThicknessBottom), 2) / 4 * (StiffenerInspector.Stiffeners.mMaterial).Fy / gamma0;
                    // Adds the smaller of 4·Mcf/d and (2·Mcf + 2·Msp)/d, where d is the distance
                    // between stiffener centres. For example, Mcf=2, Msp=1 and d=100 give
                    // min(0.08, 0.06) = 0.06.
                    Vwp_Rd += Math.Min(4 * Mcf_rd / dMoment, (2 * Mcf_rd + 2 * Msp_rd) / dMoment);
                    //Добавление в отчет
                    strTStr = " " +
                        GenericString.Format(
                        Prompts.Instance["JCheck_TensionCompressionStiff_Influence_Formula_Vals"],
                        Mcf_rd,
                        dMoment,
                        Mcf_rd,
                        Msp_rd,
                        dMoment);
                }
                // Each condition is retested against the running Vwp_Rd, so a later contribution
                // is added only while demand still exceeds the resistance gathered so far.
                if (StiffenerInspector.VwpDiagStRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {                    
                    Vwp_Rd += StiffenerInspector.VwpDiagStRd;
                    strTStr = strTStr + " " +
                        GenericString.Format(
                        Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"],
                        StiffenerInspector.VwpDiagStRd);
                }
                if (StiffenerInspector.VwbPlRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {
                    Vwp_Rd += StiffenerInspector.VwbPlRd;
                    strTStr = strTStr + " " +
                        GenericString.Format(
                        Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"],
                        StiffenerInspector.VwbPlRd);
                }
                if (StiffenerInspector.VwpMorrisStRd > tol && (Vwp_Ed - Vwp_Rd > 0))
                {
                    Vwp_Rd += StiffenerInspector.VwpMorrisStRd;
                    strTStr = strTStr + " " +
                        GenericString.Format(
                        Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"],
                        StiffenerInspector.VwpMorrisStRd);
                }
                // The base values line is followed by the value text of every contribution that
                // was actually added.
                string Str4 = GenericString.Format(
                    Prompts.Instance["JCheck_ColumnShear_Formula_Extended_Vals"],
                    dM,
                    dTmpH,
                    Math.Abs(dN),
                    0.9,
                    m_ColumnMaterial.Fy,
                    Av,
                    Math.Sqrt(3),
                    gamma0) + strTStr;
                AddReportLine(Str4);
                res |= m_Report.Inequality("Inequality_Force", Vwp_Ed, Vwp_Rd);
            }
            else
            {                
                // Without stiffener influence, only the plain web formulas and the bare resistance
                // are reported and checked.
                AddReportLine(Prompts.Instance["JCheck_ColumnShear_Formula"]);
                AddReportLine(Prompts.Instance["JCheck_ColumnShear_Formula_Extended"]);
                //
                AddReportLine(GenericString.Format(
                    Prompts.Instance["JCheck_ColumnShear_Formula_Extended_Vals"],
                        dM,
                        dTmpH,
                        Math.Abs(dN),
                        0.9,
                        m_ColumnMaterial.Fy,
                        Av,
                        Math.Sqrt(3),
                        gamma0));
                res |= m_Report.Inequality("Inequality_Force", Vwp_Ed, Vwp_Rd);
            }
            //Стенка колонны
            Av = m_ColumnProfData.H * m_ColumnProfData.tw + StiffenerInspector.Stiffeners.dWidthWebPl * StiffenerInspector.Stiffeners.dThicknessWebPl;
            // Av is reassigned to include one web plate's area. bQ is tw scaled by the inspector's
            // web doubler factor, and both feed the compression resistance below.
            double bQ = m_ColumnProfData.tw * StiffenerInspector.twc_WebDoublerInfluence;
            // Effective width: beam flange + 2√2·weld + 5(tf+R) + plate. For example, 10 + 11.31 +
            // 5·25 + 10 ≈ 156.3.
            double b = m_dBeamFlangeThickness + 2 * Math.Sqrt(2) * m_dFlangeWeldThickness + 5 * (m_ColumnProfData.tf + m_ColumnProfData.R) + m_dPlateThickness;
            // Interaction reduction; for example, b·bQ/Av = 0.5 gives 1/sqrt(1.325) ≈ 0.869.
            double a = 1 / Math.Sqrt(1 + 1.3 * Math.Pow(b * bQ / Av, 2));
            // The omega factor is fixed at 1 here.
            double omega = 1;
            // Web plate slenderness from b, H − 2(tf+R), Fy, E and bQ.
            double lambda = 0.932 * Math.Sqrt(b * (m_ColumnProfData.H - 2 * (m_ColumnProfData.tf + m_ColumnProfData.R)) * m_ColumnMaterial.Fy / (m_ColumnMaterial.E * bQ * bQ));
            double kwc = 1;
            // Above 0.72 the reduction is (λ − 0.2)/λ². λ=1 gives 0.8, and λ=0.72 gives about
            // 1.003, so the switch is nearly continuous.
            if (lambda > 0.72)
            {
                kwc = (lambda - 0.2) / (lambda * lambda);
            }
            double FcWc_Ed = 0;
            // Both branches equal 1000·dM/dTmpH − dN/2. Positive dN reduces the compression force,
            // and zero or negative dN increases it.
            if (dN > 0)
            {
                FcWc_Ed = 1000 * dM / dTmpH - Math.Abs(dN) / 2;
            }
            else
            {
                FcWc_Ed = 1000 * dM / dTmpH + Math.Abs(dN) / 2;
            }
            // Two resistances, one with gamma0 and one with kwc and gamma1; the smaller one
            // governs.
            double veff_wp1 = a * omega * b * bQ * m_ColumnMaterial.Fy / gamma0;
            double veff_wp2 = a * omega * kwc * b * bQ * m_ColumnMaterial.Fy / gamma1;
            double FcWc_Rd = Math.Min(veff_wp1, veff_wp2);
            // Stored before any stiffener or diagonal contribution is added. The diagonal test
            // further down reads these stored values.
            StiffenerInspector.FcWcEd = FcWc_Ed;
            StiffenerInspector.FcWcRd = FcWc_Rd;
            //Расчет стенки колонны и влияния ребер на работу сжатия            
            AddReportSection(Prompts.Instance["JCheck_ColumnCompression"]);
            // Local copy of the compression stiffener resistance. It is set to zero when the web
            // alone already exceeds the demand, so the stiffener then neither counts nor appears
            // in the report.
            double FcStRd = StiffenerInspector.FcStRd;
            if (FcStRd > tol && ((FcWc_Ed - Math.Min(veff_wp1, veff_wp2)) < 0))
            {
                FcStRd = 0;
            }
            // The stiffened path is taken when the stiffener still counts, or when a diagonal
            // resistance exists and the demand exceeds the web resistance plus the stiffener term.
            if ((FcStRd > tol) || ((StiffenerInspector.FcDiagStRd > tol) && ((StiffenerInspector.FcWcEd - StiffenerInspector.FcWcRd - FcStRd) > 0)))
            {
                string temp4 = "";
                string temp2 = "";
                if (FcStRd > tol)
                {
                    temp4 = " " + Prompts.Instance["JCheck_CompressionStiff_Influence_Formula"];
                    temp2 = " " +
                            GenericString.Format(
                            Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"], StiffenerInspector.FcStRd);
                    // The local FcStRd is above tol only when it was not zeroed, so it then equals
                    // the inspector value added here.
                    FcWc_Rd += StiffenerInspector.FcStRd;
                }
                // The diagonal term is added only when the demand exceeds the bare web resistance
                // plus the counted stiffener term.
                if ((StiffenerInspector.FcDiagStRd > tol) && (StiffenerInspector.FcWcEd - StiffenerInspector.FcWcRd - FcStRd) > 0)
                {
                    temp4 = temp4 + " " + Prompts.Instance["JCheck_DiagonalCompression_Influence_Formula"];
                    temp2 = temp2 + " " +
                            GenericString.Format(
                            Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"],
                            StiffenerInspector.FcDiagStRd);
                    FcWc_Rd += StiffenerInspector.FcDiagStRd;
                }

                String str2 = Prompts.Instance["JCheck_ColumnCompression_Formula"] + temp4;
                AddReportLine(str2);
                str2 = Prompts.Instance["JCheck_ColumnCompression_Formula_Extended"] + Prompts.Instance["JCheck_ColumnCompression_Formula_Extended2"];
                // For positive dN every '+' in the joined formula text becomes '-', matching the
                // subtraction in FcWc_Ed.
                if (dN > 0)
                {
                    str2 = str2.Replace("+", "-");
                }
                str2 = str2 + temp4;
                AddReportLine(str2);
                //
                String temp3 = "";
                // Negative dN keeps the template's '+'. Otherwise the swap is done on the template
                // before formatting, so the formatted numbers themselves are left unchanged.
                if (dN < 0)
                {
                    temp3 = GenericString.Format(
                            Prompts.Instance["JCheck_ColumnCompression_Formula_Extended_Vals"],
                            dM,
                            dTmpH,
                            Math.Abs(dN),
                            a,
                            omega,
                            b,
                            bQ,
                            m_ColumnMaterial.Fy,
                            gamma0,
                            a,
                            omega,
                            kwc,
                            b,
                            bQ,
                            m_ColumnMaterial.Fy,
                            gamma1);
                }
                else
                {
                    temp3 = GenericString.Format(
                            Prompts.Instance["JCheck_ColumnCompression_Formula_Extended_Vals"].Replace("+", "-"),
                            dM,
                            dTmpH,
                            Math.Abs(dN),
                            a,
                            omega,
                            b,
                            bQ,
                            m_ColumnMaterial.Fy,
                            gamma0,
                            a,
                            omega,
                            kwc,
                            b,
                            bQ,
                            m_ColumnMaterial.Fy,
                            gamma1);
                }

                temp3 = temp3 + temp2;
                AddReportLine(temp3);
                // Demand is checked against the web resistance plus any added contributions.
                res |= m_Report.Inequality("Inequality_Force", FcWc_Ed, FcWc_Rd);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ColumnCompression_Formula"]);
                // +опорный момент
                String str2 = Prompts.Instance["JCheck_ColumnCompression_Formula_Extended"] + Prompts.Instance["JCheck_ColumnCompression_Formula_Extended2"];
                // When dN is zero the '-' form is printed, but the term is |0|/2, so the numbers
                // match FcWc_Ed.
                if (dN < 0)
                {
                    AddReportLine(str2);
                }
                else
                {
                    AddReportLine(str2.Replace("+", "-"));
                }
                if (dN < 0)
                {
                    AddReportLine(GenericString.Format(
                            Prompts.Instance["JCheck_ColumnCompression_Formula_Extended_Vals"],
                            dM,
                            dTmpH,
                            Math.Abs(dN),
                            a,
                            omega,
                            b,
                            bQ,
                            m_ColumnMaterial.Fy,
                            gamma0,
                            a,
                            omega,
                            kwc,
                            b,
                            bQ,
                            m_ColumnMaterial.Fy,
                            gamma1));
                }
                else
                {
                    AddReportLine(GenericString.Format(
                            Prompts.Instance["JCheck_ColumnCompression_Formula_Extended_Vals"].Replace("+", "-"),
                            dM,
                            dTmpH,
                            Math.Abs(dN),
                            a,
                            omega,
                            b,
                            bQ,
                            m_ColumnMaterial.Fy,
                            gamma0,
                            a,
                            omega,
                            kwc,
                            b,
                            bQ,
                            m_ColumnMaterial.Fy,
                            gamma1));
                }
                res |= m_Report.Inequality("Inequality_Force", FcWc_Ed, FcWc_Rd);
            }

            return res;
        }

        #endregion

        #region Public Field Definitions
        /// <summary>
        /// Thickness of the beam flange
        /// </summary>
        public double BeamFlangeThickness
        {
            // Feeds both lever arms and the effective width b.
            get { return m_dBeamFlangeThickness; }
            set { m_dBeamFlangeThickness = value; }
        }

        /// <summary>
        /// Height of the beam
        /// </summary>
        public double BeamHeight
        {
            // Used for the lever arms and for the distance between the top and bottom stiffeners.
            get { return m_dBeamHeight; }
            set { m_dBeamHeight = value; }
        }

        /// <summary>
        /// Thickness of the plate
        /// </summary>
        public double PlateThickness
        {
            // Enters only the effective width b of the web compression check.
            get { return m_dPlateThickness; }
            set { m_dPlateThickness = value; }
        }

        /// <summary>
        /// Flange weld thickness
        /// </summary>
        public double FlangeWeldThickness
        {
            // Enters the effective width b as 2√2 times its value.
            get { return m_dFlangeWeldThickness; }
            set { m_dFlangeWeldThickness = value; }
        }

        /// <summary>
        /// Stiffeners inspection object
        /// </summary>
        public StiffenersStrengthCheck StiffenerInspector
        {
            // Supplies stiffener, haunch and extra resistance data, and receives the web shear and
            // compression results written by CheckColumn.
            get { return m_StiffenerInspector; }
            set { m_StiffenerInspector = value; }
        }

        public double BucklingMomentOfInertia
        {
            // Used as the inertia in the buckling radius of gyration sqrt(I/A), so it must be
            // positive for that check.
            get { return m_dBucklingMomentOfInertia; }
            set { m_dBucklingMomentOfInertia = value; }
        }

        #endregion

        #region Private Field Definitions
        /// <summary>
        /// Threshold above which a stiffener, web plate or diagonal resistance counts as present.
        /// </summary>
        private const double tol = 1e-06;
        UnitFormattableString m_UnitFormattableString;
        JointDesignReport       m_Report;
        DesignSystem            m_DesignSystem;
        EC3Joints                m_EC3Joint;
        UnitsManager            m_UM;
        ProfileData             m_ColumnProfData;
        Material                m_ColumnMaterial;
        Material                m_PlateMaterial;
        //
        private double m_dBeamFlangeThickness, m_dBeamHeight, m_dPlateThickness;
        private double m_dFlangeWeldThickness;
        private StiffenersStrengthCheck m_StiffenerInspector;
        private double m_dBucklingMomentOfInertia;
        #endregion
    }
//-------------------------------------------------------
}
