/*
 * Computes the rotational stiffness of a bolted beam-to-column joint and writes every formula,
 * substituted value and result into a shared design report. Check runs the steps in a fixed order.
 * It first finds the component stiffness coefficients for each bolt row, then the lever arm and
 * the equivalent coefficient, then the initial stiffness Sj,ini. From there it classifies the
 * joint by stiffness, finds the elastic and plastic rotation limits and draws a moment–rotation
 * diagram. Geometry, per-row resistances and the stiffener inspector are read straight from
 * fields, so callers must set the properties before Check.
 */
using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using AstDocReport;

namespace EC3JointDesign
{
    /// <summary>
    /// Holds no results between calls. Each Check recomputes everything from the current field
    /// values and appends a new chapter to the report it was given, so calling it twice adds the
    /// chapter twice.
    /// </summary>
    class RotationalStiffnessCheck
    {   
        /// <summary>
        /// Built once from the units manager. It fills prompt templates with values through the
        /// GenericString property.
        /// </summary>
        UnitFormattableString m_UnitFormattableString;

        JointDesignReport m_Report;
        RectangularBoltPattern m_BoltPattern;
        DesignSystem m_DesignSystem;
        EC3Joints m_EC3Joint;
        UnitsManager m_UM;

        ProfileData m_ColumnProfData;
        /// <summary>
        /// Per-bolt-row inputs indexed from 1, with index 0 unused. The row loops in
        /// ComputeStiffnessCoeficients take their count from BeffTrWc and index MinLeff_col and
        /// MinLeff_plate directly, so those two arrays must be at least as long as BeffTrWc. FtrRd
        /// is clamped by Math.Min where it is used.
        /// </summary>
        double[] m_dBeffTrWc;
        double[] m_dMinLeff_col;
        double[] m_dMinLeff_plate;
        double[] m_dFtrRd;
        /// <summary>
        /// These values are cubed in the denominators of k4 and k5: M_col for every row, Mx_plate
        /// for row 1 and M_plate for the other rows. They must be set to non-zero values before
        /// Check.
        /// </summary>
        double m_dM_col;
        double m_dM_plate;
        double m_dMx_plate;

        double m_dBeamFlangeThickness;
        double m_dBeamHeight;
        double m_dPlateThickness;
        double m_dFlangeWeldThickness;
        /// <summary>
        /// Has no initializer, so it starts at 0 and divides the bolt coefficient k10. It must be
        /// set through BoltElongation before Check.
        /// </summary>
        double m_dBoltElongation;
        double m_dBoltVerticalBottomOffset;
        double m_dSecBeamMomentOfInertia;
        double m_dSecBeamLength;
        string m_sBoltStandard;
        string m_sBoltMaterial;
        /// <summary>
        /// Holds three entries. ComputeHorizontalDistances reads entries 1 and 2 as counts of outer
        /// bolt rows and subtracts them from the row count when sizing the lever-arm array.
        /// </summary>
        int[] m_NumberOfOuterBolts;
        Material m_PlateMaterial;
        Material m_BeamMaterial;

        AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;
        string m_sOutputPath;
        StiffenersStrengthCheck m_StiffenerInspector;

        /// <summary>
        /// Stores the collaborators and materials. It sizes each per-row array to length 1, which
        /// makes every row loop run zero times until real arrays are assigned.
        /// </summary>
        public RotationalStiffnessCheck(AstSTEELAUTOMATIONLib.INodeStressAppModule _pCurSMRule, EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report,
            DesignSystem _DesignSystem, RectangularBoltPattern pattern, ProfileData _ColumnProfData, Material _plateMat, Material _secBeamMat)
        {
            // The joint type decides, together with the haunch flags and the sign of the moment,
            // which branch of ComputeHorizontalDistances is used.
            m_EC3Joint = _EC3Joint;
            m_Report = Report;
            m_DesignSystem = _DesignSystem;
            m_BoltPattern = pattern;

            m_dBeffTrWc = new double[1];
            m_dMinLeff_col = new double[1];
            m_dMinLeff_plate = new double[1];
            m_dFtrRd = new double[1];
            m_NumberOfOuterBolts = new int[3];
            m_dM_col = 0.0;
            m_dM_plate = 0.0;
            m_dMx_plate = 0.0;

            m_UM = UM;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_PlateMaterial = _plateMat;
            m_BeamMaterial = _secBeamMat;

            // These geometry defaults stay in effect unless the matching setters overwrite them
            // before Check.
            m_dBeamFlangeThickness = 10.0;
            m_dBeamHeight = 100.0;
            m_dPlateThickness = 10.0;
            m_dFlangeWeldThickness = 4.0;
            m_ColumnProfData = _ColumnProfData;
            m_dBoltVerticalBottomOffset = 0.0; ;
            m_dSecBeamLength = 100.0;
            // This value is passed unchanged to Utils.getBoltTensileStressArea, together with the
            // bolt diameter, to look up the tensile stress area.
            m_sBoltStandard = "6914";
            m_sBoltMaterial = "10.9";

            m_pCurSMRule = _pCurSMRule;
            m_sOutputPath = "";
        }

        /// <summary>
        /// Only dM is used, and only its sign, to choose the compression centre for the lever arms.
        /// Keff comes from ComputeStiffnessCoeficients and feeds the level-arm step. Sj,ini and the
        /// row distances then feed classification, the rotation limits and the diagram, so the
        /// calls cannot be reordered.
        /// </summary>
        public CheckState Check(double dN, double dV, double dM)
        {
            m_Report.AddChapter(Prompts.Instance["JCheck_RotationalStiffness"]);
            
            double dK1, dK2;
            double[] dKeff;
            // dKeff has the same length as BeffTrWc, and entry 0 stays 0.
            ComputeStiffnessCoeficients(out dK1, out dK2, out dKeff);

            // equivalent stiffness coefficient
            double[] dHr;
            double dSj_ini = 0.0;
            ComputeEquivalentStiffnessCoeficients(dM, dKeff, dK1, dK2, out dHr, out dSj_ini);

            // joint classification by stiffness
            JointClasificationByStiffness(dSj_ini);

            // elastic limit of joint rotation
            double dPhiJEl, dPhiJPl, dMjRd;
            RotationElasticLimit(dHr, dSj_ini, out dPhiJEl, out dMjRd);

            // rotational stiffness
            double dSj;
            RotationalStiffness(dSj_ini, dPhiJEl, dMjRd, out dPhiJPl, out dSj);

            // draw diagram
            MomentRotationDiagram momRotDiagram = new MomentRotationDiagram(m_pCurSMRule, m_UM, m_sOutputPath, dMjRd, dPhiJEl, dPhiJPl, dSj, dSj_ini);
            // The diagram is drawn from the moment and the two rotation limits, along with both
            // stiffnesses, so it reflects the values reported above.
            momRotDiagram.DrawDiagram();
            AddReportSection(Prompts.Instance["JCheck_MomentRotationDiagram"]);
            string sImgTitle = "";
            // Only the last backslash-separated segment of the output path goes into the report,
            // so the picture is referenced by file name. With an empty path the segment is empty
            // and no picture line is added.
            string[] dir = m_sOutputPath.Split('\\');
            if (dir.Length - 1 > -1) sImgTitle = dir[dir.Length-1];
            // The picture is added only when that file name ends in ".jpg", which is a
            // case-sensitive comparison.
            if (sImgTitle != null && sImgTitle.EndsWith(".jpg")) AddReportDiagram(sImgTitle);

            // Every path returns kOK. This check reports values and does not compare them against
            // a limit.
            return CheckState.kOK;
        }

        private UnitFormattableString GenericString { get { return m_UnitFormattableString; } }
        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }
        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }
        private void AddReportDiagram(string Line)
        {
            m_Report.AddPicture(Line);
        }
        private void AddReportLineBold(string Line)
        {
            m_Report.AddParagraphBold(Line);
        }
        private void AddReportSubSection(string Line)
        {
            m_Report.AddSubSection(Line);
        }

        /// <summary>
        /// Reports and returns the column-side coefficients k1 (web in shear) and k2 (web in
        /// compression), plus one effective coefficient per bolt row. Each row's coefficient
        /// combines k3, k4, k5 and k10 as springs in series. An infinite coefficient is represented
        /// by Double.MaxValue so that later steps can detect it and drop it.
        /// </summary>
        private void ComputeStiffnessCoeficients(out double dK1, out double dK2, out double[] dKeff)
        {
            // Compute initial rotational stiffness coefficients
            dK1 = 0.0;
            dK2 = 0.0;

            double As = 0.0;
            // As depends only on the bolt standard and diameter. Every row shares the same bolt,
            // so k10 is computed once outside the row loop.
            Utils.getBoltTensileStressArea(m_sBoltStandard, m_BoltPattern.BoltDiameter, out As);

            // Example: As = 245 and an elongation length of 50 give k10 = 1.6 × 245 / 50 = 7.84,
            // and that same value is printed for every row.
            double k10 = 1.6 * As / m_dBoltElongation;
            // The web depth between the root radii is H minus twice (tf + R). Example: H = 300, tf
            // = 19, R = 27 gives df = 300 − 92 = 208. It divides k2 and k3.
            double df = m_ColumnProfData.H - 2 * (m_ColumnProfData.tf+m_ColumnProfData.R);

            AddReportSection(Prompts.Instance["JCheck_RotationalStiff_Initial"]);

            AddReportSubSection(Prompts.Instance["JCheck_RotationalStiff_Basic"]);
            AddReportLine(Prompts.Instance["JCheck_RotationalStiff_k1"]);
            // k1 is treated as infinite only when both top and bottom stiffeners are present.
            // Having just one of them still uses the finite formula.
            if (StiffenerInspector.Stiffeners.bTopStiffeners && StiffenerInspector.Stiffeners.bBottomStiffeners)
            {
                dK1 = Double.MaxValue;
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_ki_inf"], 1));
            }
            else
            {
                // Formula 6.33.a
                AddReportLine(Prompts.Instance["JCheck_RotationalStiff_k1_Formula"]);

                // The shear area is the column web area H·tw plus any web doubler plate area taken
                // from the stiffener inspector.
                double beta = m_ColumnProfData.H * m_ColumnProfData.tw +
                    StiffenerInspector.Stiffeners.dWidthWebPl * StiffenerInspector.Stiffeners.dThicknessWebPl;

                // hi is the vertical distance used for the shear lever arm. It combines the
                // pattern's vertical length, the distance entry at index nv, the bottom offset and
                // half the beam flange. When more than two distance entries exist, half of the
                // first row spacing is also removed.
                double hi = m_BoltPattern.VertLength + m_BoltPattern.IntermedDistRows[m_BoltPattern.nv] - 
                    m_dBoltVerticalBottomOffset - m_dBeamFlangeThickness / 2;
                if (m_BoltPattern.IntermedDistRows.Length > 2)
                {
                    hi -= m_BoltPattern.IntermedDistRows[1] / 2;
                }
                // The literal 1 is the transformation parameter. It is also printed in the values
                // line, so changing it here requires changing it there too.
                dK1 = 0.38 * beta / (1 * hi);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k1_Formula_Values"], beta, 1, hi));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_ki_Value"], 1, dK1));
            }

            AddReportLine(Prompts.Instance["JCheck_RotationalStiff_k2"]);
            // k2 depends only on the bottom stiffener. A top-only stiffener leaves k2 finite.
            if (StiffenerInspector.Stiffeners.bBottomStiffeners)
            {
                dK2 = Double.MaxValue;
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_ki_inf"], 2));
            }
            else
            {
                // Formula 6.35.a
                AddReportLine(Prompts.Instance["JCheck_RotationalStiff_k2_Formula"]);

                // The effective compression width spreads through the beam flange, the fillet
                // welds (√2 times the throat thickness on each side), five times the column
                // flange-plus-root-radius, and the end plate.
                double beta = m_dBeamFlangeThickness + 2 * Math.Sqrt(2) * m_dFlangeWeldThickness +
                              5 * (m_ColumnProfData.tf + m_ColumnProfData.R) +
                              m_dPlateThickness;

                // Both k2 and k3 multiply the column web thickness by twc_WebDoublerInfluence, so
                // a web doubler raises both coefficients by the same factor.
                dK2 = 0.7 * beta * m_ColumnProfData.tw * StiffenerInspector.twc_WebDoublerInfluence / df;
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k2_Formula_Values"], beta, m_ColumnProfData.tw * StiffenerInspector.twc_WebDoublerInfluence, df));

                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_ki_Value"], 2, dK2));
            }

            // Every per-row array gets its length from BeffTrWc, so assigning a longer BeffTrWc
            // array is what adds rows.
            dKeff = new double[m_dBeffTrWc.Length];

            double[] k5, k4, k3;
            k5 = new double[m_dBeffTrWc.Length];
            k4 = new double[m_dBeffTrWc.Length];
            k3 = new double[m_dBeffTrWc.Length];

            for (int i = 1; i < m_dBeffTrWc.Length; i++)
            {
                AddReportLine("");
                AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_BoltRow_n"], i.ToString()));

                // A row whose effective web width is essentially zero gets an infinite k3. In the
                // series sum below, that adds only 1/Double.MaxValue, which is effectively
                // nothing.
                if (Math.Abs(m_dBeffTrWc[i]) > 1e-06)
                {
                    // Formula 6.34.a
                    AddReportLine(Prompts.Instance["JCheck_RotationalStiff_k3"]);
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k3_Formula"], i, i));
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k3_Formula_Values"], i, m_dBeffTrWc[i],
                        m_ColumnProfData.tw * StiffenerInspector.twc_WebDoublerInfluence, df));

                    k3[i] = 0.7 * m_dBeffTrWc[i] * m_ColumnProfData.tw * StiffenerInspector.twc_WebDoublerInfluence / df;
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_kij_Value"], 3, i, k3[i]));
                }
                else
                {
                    k3[i] = Double.MaxValue;
                }

                // Formula 6.36.a
                AddReportLine(Prompts.Instance["JCheck_RotationalStiff_k4"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k4_Formula"], i));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k4_Formula_Values"], i, m_dMinLeff_col[i],
                    m_ColumnProfData.tf, m_dM_col));

                // Column flange bending stiffness grows with tf³ and shrinks with m³. Example:
                // Leff = 200, tf = 19, m = 30 gives 0.9 × 200 × 6859 / 27000 ≈ 45.7.
                k4[i] = 0.9 * m_dMinLeff_col[i] * Math.Pow(m_ColumnProfData.tf, 3) / Math.Pow(m_dM_col, 3);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_kij_Value"], 4, i, k4[i]));


                // Formula 6.37.a
                AddReportLine(Prompts.Instance["JCheck_RotationalStiff_k5"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k5_Formula"], i));
                // Row 1 uses the plate lever distance Mx_plate, while every other row uses
                // M_plate. Row 1 is therefore assumed to be the row where Mx_plate applies.
                if (i == 1)
                {
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k5_Formula_Values"], i, m_dMinLeff_plate[i],
                    m_dPlateThickness, m_dMx_plate));

                    k5[i] = 0.9 * m_dMinLeff_plate[i] * Math.Pow(m_dPlateThickness, 3) / Math.Pow(m_dMx_plate, 3);
                }
                else
                {
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k5_Formula_Values"], i, m_dMinLeff_plate[i],
                    m_dPlateThickness, m_dM_plate));

                    k5[i] = 0.9 * m_dMinLeff_plate[i] * Math.Pow(m_dPlateThickness, 3) / Math.Pow(m_dM_plate, 3);
                }
                
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_kij_Value"], 5, i, k5[i]));

                // Formula 6.38.a
                AddReportLine(Prompts.Instance["JCheck_RotationalStiff_k10"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k10_Formula"], i));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_k10_Formula_Values"], i, As, m_dBoltElongation));

                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_kij_Value"], 10, i, k10));
            }

            // k3_j - components of stifness coefficient keff

            AddReportSubSection(Prompts.Instance["JCheck_RotationalStiff_Coefficient"]);
            AddReportLine(Prompts.Instance["JCheck_RotationalStiff_Coefficient_Formula"]);

            // The term shared by all rows is collected once: 1/k10. Each row then copies this sum
            // and adds its own 1/k3, 1/k4 and 1/k5. k1 and k2 enter only Sj,ini.
            double dInvKeff1 = 0.0;
            // A near-zero k10 is left out of the sum instead of being divided into.
            if (Math.Abs(k10) > 1e-06) dInvKeff1 += 1.0 / Math.Abs(k10);

            AddReportLine("");
            for (int i = 1; i < m_dBeffTrWc.Length; i++)
            {
                double dInvKeff = dInvKeff1;

                AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_BoltRow_n"], i.ToString()));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_Coefficient_Formula2"], 
                    i, i));

                if (Math.Abs(k3[i]) > 1e-06) dInvKeff += 1.0 / Math.Abs(k3[i]);
                if (Math.Abs(k4[i]) > 1e-06) dInvKeff += 1.0 / Math.Abs(k4[i]);
                if (Math.Abs(k5[i]) > 1e-06) dInvKeff += 1.0 / Math.Abs(k5[i]);

                // Example: k3 = 5, k4 = 45.7, k5 = 30 and k10 = 7.84 give 1/keff ≈ 0.2 + 0.0219 +
                // 0.0333 + 0.1276 = 0.383, so keff ≈ 2.61. If all four terms were skipped,
                // dInvKeff would stay 0 and keff would be infinite.
                dKeff[i] = 1.0 / dInvKeff;
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationalStiff_Coefficient_Formula2_Values"],
                    i, dKeff[i]));

                if (i < m_dBeffTrWc.Length - 1) AddReportLine("");
            }
        }

        /// <summary>
        /// Builds the lever arm z and the equivalent coefficient from the per-row Keff and
        /// distances. It then combines them with k1 and k2 into Sj,ini, dropping any coefficient
        /// that equals Double.MaxValue.
        /// </summary>
        private void ComputeEquivalentStiffnessCoeficients(double dM, double[] dKeff, double dK1, double dK2, out double[] dHr, out double dSj_ini)
        {
            ComputeHorizontalDistances(dM, out dHr);

            // levelarm
            AddReportSubSection(Prompts.Instance["JCheck_LevelArm"]);
            AddReportLine(Prompts.Instance["JCheck_LevelArm_Formula"]);

            double sum1 = 0.0, sum2 = 0.0;
            // Rows with a zero distance, including those excluded by ComputeHorizontalDistances,
            // add nothing to either sum. Index 0 is skipped as everywhere else.
            for (int i = 1; i < Math.Min(dHr.Length, dKeff.Length); i++)
            {
                sum1 += dKeff[i] * dHr[i] * dHr[i];
                sum2 += dKeff[i] * dHr[i];
            }
            // z = Σk·h² / Σk·h. Example: keff 5 at h = 300 and keff 4 at h = 200 give 610000 /
            // 2300 ≈ 265.2. If no row has a distance, both sums are 0.
            double dz = sum1 / sum2;
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LevelArm_Vals"], dz));

            // Equivalent stiffness coefficient
            AddReportSubSection(Prompts.Instance["JCheck_EquivStiffCoef"]);
            AddReportLine(Prompts.Instance["JCheck_EquivStiffCoef_Formula"]);

            // The equivalent coefficient is Σk·h / z. For the example above it is 2300 / 265.2 ≈
            // 8.67.
            double dKeff_d0 = sum2 / dz;
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_EquivStiffCoef_Vals"], dKeff_d0));

            AddReportSubSection(Prompts.Instance["JCheck_InitRotStiff"]);
            // The four branches drop k1, k2 or both from the series sum when they equal
            // Double.MaxValue. This avoids mixing 1/Double.MaxValue into the printed formula.
            if (Math.Abs(dK1 - Double.MaxValue) > 1e-06 && Math.Abs(dK2 - Double.MaxValue) > 1e-06)
            {
                AddReportLine(Prompts.Instance["JCheck_InitRotStiff_Formula"]);
                // Sj,ini = 10⁻³ · E · z² / Σ(1/k). The plate material supplies E, and the same
                // 10⁻³ factor scales the moment in RotationElasticLimit and the stiffness limits
                // in classification.
                dSj_ini = Math.Pow(10, -3) * m_PlateMaterial.E * dz * dz / (1 / dK1 + 1 / dK2 + 1 / dKeff_d0);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_InitRotStiff_Formula_Vals"], m_PlateMaterial.E,
                    dz * dz, 1, dK1, dK2, dKeff_d0));
            }
            else if (Math.Abs(dK1 - Double.MaxValue) > 1e-06)
            {
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_InitRotStiff_Formula2"], 1));
                dSj_ini = Math.Pow(10, -3) * m_PlateMaterial.E * dz * dz / (1 / dK1 + 1 / dKeff_d0);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_InitRotStiff_Formula_Vals3"], m_PlateMaterial.E,
                    dz * dz, 1, dK1, dKeff_d0));
            }
            else if (Math.Abs(dK2 - Double.MaxValue) > 1e-06)
            {
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_InitRotStiff_Formula2"], 2));
                dSj_ini = Math.Pow(10, -3) * m_PlateMaterial.E * dz * dz / (1 / dK2 + 1 / dKeff_d0);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_InitRotStiff_Formula_Vals3"], m_PlateMaterial.E,
                    dz * dz, 1, dK2, dKeff_d0));
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_InitRotStiff_Formula3"]);
                dSj_ini = Math.Pow(10, -3) * m_PlateMaterial.E * dz * dz / (1 / dKeff_d0);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_InitRotStiff_Formula_Vals4"], m_PlateMaterial.E,
                    dz * dz, 1, dKeff_d0));
            }
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_InitRotStiff_Formula_Vals2"], dSj_ini));
        }

        /// <summary>
        /// The design moment is the sum over rows of distance times row tension resistance, scaled
        /// by 10⁻³. Rows with near-zero resistance are skipped. The elastic rotation limit is the
        /// rotation at two thirds of that moment on the initial stiffness.
        /// </summary>
        private void RotationElasticLimit(double[] dHr, double dSj_ini, out double dPhiJEl, out double dMjRd)
        {
            AddReportSubSection(Prompts.Instance["JCheck_RotationElastic"]);
            AddReportLine(Prompts.Instance["JCheck_RotationElastic_Formula"]);

            dMjRd = 0.0;
            for (int i = 1; i < Math.Min(dHr.Length, m_dFtrRd.Length); i++)
            {
                if (Math.Abs(m_dFtrRd[i]) > 1e-06)
                {
                    dMjRd += dHr[i] * m_dFtrRd[i];
                }
            }

            dMjRd = dMjRd * Math.Pow(10, -3);
            // Example: MjRd = 150 and Sj,ini = 30000 give φel = 2/3 × 150 / 30000 ≈ 0.00333.
            dPhiJEl = 2.0 / 3.0 * dMjRd / dSj_ini;

            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationElastic_Formula_Vals"], dMjRd, dSj_ini));
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotationElastic_Formula_Vals2"], dPhiJEl));
        }

        private void RotationalStiffness(double dSj_ini, double dPhiJEl, double dMjRd, out double dPhiJPl, out double dSj)
        {
            AddReportSection(Prompts.Instance["JCheck_UltimatePlRotStiff"]);
            AddReportSubSection(Prompts.Instance["JCheck_UltimatePlRotStiff2"]);
            // The secant stiffness is Sj,ini divided by 1.5^2.7 ≈ 2.99. Example: 30000 becomes
            // about 10040.
            dSj = dSj_ini / Math.Pow(1.5, 2.7);
            AddReportLine(Prompts.Instance["JCheck_UltimatePlRotStiff_Formula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimatePlRotStiff_FormulaVals"], dSj_ini, Math.Pow(1.5, 2.7)));
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimatePlRotStiff_FormulaVals2"], dSj));

            AddReportSubSection(Prompts.Instance["JCheck_RotAtPlLimit"]);
            AddReportLine(Prompts.Instance["JCheck_RotAtPlLimit_Formula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotAtPlLimit_Formula_Vals"], dMjRd, dSj));
            // The plastic rotation is the rotation at the full MjRd on the secant stiffness. It is
            // always larger than φel whenever Sj,ini is positive, because 1/2.99 < 2/3 · ... no
            // wait, φpl = MjRd/Sj = 2.99·MjRd/Sj,ini, which exceeds φel = 0.667·MjRd/Sj,ini.
            dPhiJPl = dMjRd / dSj;
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RotAtPlLimit_Formula_Vals2"], dPhiJPl));

            AddReportSection(Prompts.Instance["JCheck_ElPlRotStiff"]);
            AddReportLine(Prompts.Instance["JCheck_ElPlRotStiff_Formula"]);
            // The slope between the elastic and plastic points is only reported. It is not
            // returned and is not passed to the diagram.
            double dSj_ini1 = (dMjRd - 2.0 / 3.0 * dMjRd) / (dPhiJPl - dPhiJEl);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ElPlRotStiff_Formula_Vals"], dMjRd, dMjRd, dPhiJPl, dPhiJEl));
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ElPlRotStiff_Formula_Vals2"], dSj_ini1));
        }

        /// <summary>
        /// Classifies the joint twice against multiples of 10⁻³·E·I/L of the connected beam: once
        /// for a braced frame (upper bound 8) and once for an unbraced frame (upper bound 25). Both
        /// use a lower bound of 0.5. Zone 1 is at or above the upper bound, zone 2 lies strictly
        /// between the bounds, and zone 3 is everything else.
        /// </summary>
        private void JointClasificationByStiffness(double dSj_ini)
        {
            AddReportSubSection(Prompts.Instance["JCheck_StiffClasification"]);
            
            // braced
            AddReportLine(Prompts.Instance["JCheck_StiffClasification_Braced"]);
            // Example: E = 210000, I = 1e8, L = 5000 give 10⁻³·E·I/L = 4.2e6, so the braced bounds
            // are 3.36e7 and 2.1e6. A value within 1e-6 of the upper bound counts as zone 1.
            if (dSj_ini > 8 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength ||
                Math.Abs(dSj_ini - 8 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength) < 1e-06)
            {
                AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_zi"], 1));
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z1_Comment"]);
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z1"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z1_Values"], 8.0, m_BeamMaterial.E,
                    m_dSecBeamMomentOfInertia, m_dSecBeamLength, dSj_ini));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z1_Values2"],
                    8 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength, dSj_ini));
            }
            else if (0.5 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength < dSj_ini &&
                     dSj_ini < 8 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength)
            {
                AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_zi"], 2));
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z2_Comment"]);
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z2"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z2_Values"],
                    0.5, m_BeamMaterial.E,
                    m_dSecBeamMomentOfInertia, m_dSecBeamLength, dSj_ini,
                    8.0, m_BeamMaterial.E, m_dSecBeamMomentOfInertia, m_dSecBeamLength));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z2_Values2"], 0.5 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength,
                    dSj_ini, 8 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength));
            }
            else
            {
                AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_zi"], 3));
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z3_Comment"]);
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z3"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z3_Values"],
                    dSj_ini, 0.5, m_BeamMaterial.E, m_dSecBeamMomentOfInertia, m_dSecBeamLength));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z1_Values2"],
                    dSj_ini, 0.5 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength));
            }

            AddReportLine("");
            // unbraced
            AddReportLine(Prompts.Instance["JCheck_StiffClasification_UnBraced"]);
            // Same test as the braced case with 25 in place of 8. For the example above the upper
            // bound becomes 1.05e8.
            if (dSj_ini > 25 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength ||
                Math.Abs(dSj_ini - 25 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength) < 1e-06)
            {
                AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_zi"], 1));
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z1_Comment"]);
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z1"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z1_Values"], 25.0, m_BeamMaterial.E,
                    m_dSecBeamMomentOfInertia, m_dSecBeamLength, dSj_ini));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z1_Values2"],
                    25 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength, dSj_ini));
            }
            else if (0.5 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength < dSj_ini &&
                     dSj_ini < 25 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength)
            {
                AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_zi"], 2));
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z2_Comment"]);
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z2"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z2_Values"],
                    0.5, m_BeamMaterial.E,
                    m_dSecBeamMomentOfInertia, m_dSecBeamLength, dSj_ini,
                    25.0, m_BeamMaterial.E, m_dSecBeamMomentOfInertia, m_dSecBeamLength));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z2_Values2"], 0.5 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength,
                    dSj_ini, 25 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength));
            }
            else
            {
                AddReportLineBold(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_zi"], 3));
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z3_Comment"]);
                AddReportLine(Prompts.Instance["JCheck_StiffClasification_z3"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z3_Values"],
                    dSj_ini, 0.5, m_BeamMaterial.E, m_dSecBeamMomentOfInertia, m_dSecBeamLength));
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_StiffClasification_z1_Values2"],
                    dSj_ini, 0.5 * Math.Pow(10, -3) * m_BeamMaterial.E * m_dSecBeamMomentOfInertia / m_dSecBeamLength));
            }
        }

        /// <summary>
        /// Fills dHr with each row's distance from the compression centre by walking the row
        /// spacings from the last entry toward index 1 and accumulating them. Rows whose
        /// accumulated position has not yet reached the compression centre keep 0 and so drop out
        /// of every later sum.
        /// </summary>
        private void ComputeHorizontalDistances(double dM, out double[] dHr)
        {
            // The plain layout is used for moment end plates, for joints without any haunch, and
            // for flange-haunch joints where the haunch is on the side that the moment sign puts
            // in tension. Any other haunch case takes the else branch.
            if (m_EC3Joint == EC3Joints.MomentEndPlate || 
               (!StiffenerInspector.Haunch.bTopHaunch && !StiffenerInspector.Haunch.bBottomHaunch) ||
               (m_EC3Joint == EC3Joints.FlangeHaunch && dM < 0 && StiffenerInspector.Haunch.bBottomHaunch) ||
               (m_EC3Joint == EC3Joints.FlangeHaunch && dM > 0 && StiffenerInspector.Haunch.bTopHaunch))
            {
                dHr = new double[m_BoltPattern.nv - NumberOfOuterBolts[1] + 1];
                // The compression centre here is the bottom offset plus half the beam flange
                // thickness.
                double dTopFlangePos = m_dBoltVerticalBottomOffset + m_dBeamFlangeThickness / 2;
                double pos = 0.0;
                for (int i = (m_BoltPattern.IntermedDistRows.Length-1); i > 0; i--)
                {
                    pos += m_BoltPattern.IntermedDistRows[i];
                    // Example: spacings [0, 50, 80, 60], offset 40, flange 10 give a centre of 45.
                    // The walk yields dHr[3] = 15, dHr[2] = 95 and dHr[1] = 145, each stored only
                    // if the index fits inside dHr.
                    if (pos >= dTopFlangePos && dHr.Length > i)
                    {
                        dHr[i] = pos - dTopFlangePos;
                    }
                }
            }
            else
            {
                // With a haunch in compression, the outer bolts in both NumberOfOuterBolts[1] and
                // [2] are excluded. The compression centre shifts to mid-thickness of the haunch
                // flange on the compression side.
                dHr = new double[m_BoltPattern.nv - NumberOfOuterBolts[1] - NumberOfOuterBolts[2] + 1];
                double dTopFlangePos = this.BoltVerticalBottomOffset;
                double pos = 0.0;
                // With a bottom haunch, a positive moment puts the centre at mid-thickness of the
                // bottom haunch flange, while a negative moment uses the beam flange. With a top
                // haunch, the sign test is the reverse.
                if (StiffenerInspector.Haunch.bBottomHaunch)
                {
                    if (dM > 0)
                        dTopFlangePos += StiffenerInspector.Haunch.dBottomHaunchFlange / 2;
                    else
                        dTopFlangePos += m_dBeamFlangeThickness / 2;
                }
                else
                {
                    if (dM < 0)
                        dTopFlangePos += StiffenerInspector.Haunch.dTopHaunchFlange / 2;
                    else
                        dTopFlangePos += m_dBeamFlangeThickness / 2;
                }
                // Indices above this limit belong to the outer rows that were excluded, so they
                // are never written even when they lie past the compression centre.
                int nBeginLimit = (m_BoltPattern.IntermedDistRows.Length-1)-NumberOfOuterBolts[1]-NumberOfOuterBolts[2];
                for (int i = (m_BoltPattern.IntermedDistRows.Length-1); i > 0 ; i--)
                {
                    pos += m_BoltPattern.IntermedDistRows[i];
                    if (pos >= dTopFlangePos && i <= nBeginLimit)
                    {
                        dHr[i] = pos - dTopFlangePos;
                    }
                }
            }
        }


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
        /// <summary>
        /// Assigning this array sets how many rows every per-row loop visits.
        /// </summary>
        public double [] BeffTrWc
        {
            get { return m_dBeffTrWc; }
            set { m_dBeffTrWc = value; }
        }
        public double[] MinLeff_col
        {
            get { return m_dMinLeff_col; }
            set { m_dMinLeff_col = value; }
        }
        public double[] MinLeff_plate
        {
            get { return m_dMinLeff_plate; }
            set { m_dMinLeff_plate = value; }
        }
        public double[] FtrRd
        {
            get { return m_dFtrRd; }
            set { m_dFtrRd = value; }
        }
        public double M_col
        {
            get { return m_dM_col; }
            set { m_dM_col = value; }
        }
        public double M_plate
        {
            get { return m_dM_plate; }
            set { m_dM_plate = value; }
        }
        public double Mx_plate
        {
            get { return m_dMx_plate; }
            set { m_dMx_plate = value; }
        }
        public double BoltElongation
        {
            get { return m_dBoltElongation; }
            set { m_dBoltElongation = value; }   
        }
        public double BoltVerticalBottomOffset
        {
            get { return m_dBoltVerticalBottomOffset; }
            set { m_dBoltVerticalBottomOffset = value; }
        }
        public string BoltStandard
        {
            get { return m_sBoltStandard; }
            set { m_sBoltStandard = value; }   
        }
        public string BoltMaterial
        {
            get { return m_sBoltMaterial; }
            set { m_sBoltMaterial = value; }
        }
        /// <summary>
        /// Must hold at least three entries, because indices 1 and 2 are read.
        /// </summary>
        public int[] NumberOfOuterBolts
        {
            get { return m_NumberOfOuterBolts; }
            set { m_NumberOfOuterBolts = value; }
        }
        public double SecBeamMomentOfInertia
        {
            get { return m_dSecBeamMomentOfInertia; }
            set { m_dSecBeamMomentOfInertia = value; }
        }
        public double SecBeamLength
        {
            get { return m_dSecBeamLength; }
            set { m_dSecBeamLength = value; }
        }
        /// <summary>
        /// Passed to the moment–rotation diagram. Its last path segment becomes the report picture
        /// name when it ends in ".jpg".
        /// </summary>
        public string DiagramOutputPath
        {
            get { return m_sOutputPath; }
            set { m_sOutputPath = value; }
        }
        /// <summary>
        /// Must be assigned before Check. The stiffener and haunch flags, the doubler dimensions
        /// and twc_WebDoublerInfluence are all read from it.
        /// </summary>
        public StiffenersStrengthCheck StiffenerInspector
        {
            get { return m_StiffenerInspector; }
            set { m_StiffenerInspector = value; }
        }
    }
}
