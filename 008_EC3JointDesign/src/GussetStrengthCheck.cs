/*
 * Checks a gusset plate against one axial force using EC3-style resistance formulas, writing each
 * formula, its values and the outcome into a shared report. The constructor stores the joint,
 * report, bolt pattern, material and thickness, and sets zero geometry defaults; callers set
 * geometry through the public properties before calling Check. Check reloads the partial safety
 * factors, then treats dN > 1e-6 as tension (yielding, ultimate net section, block tearing) and
 * anything else as compression (yielding, buckling). The CheckState of each sub-check is
 * OR-combined into one result.
 */
using System;
using System.Linq;
using EC3JointDesign.Properties;

namespace EC3JointDesign
{
    class GussetStrengthCheck
    {
        #region Private members
        UnitFormattableString m_UnitFormattableString ;
        JointDesignReport m_Report;
        RectangularBoltPattern m_BoltPattern;
        DesignSystem m_DesignSystem;
        EC3Joints m_EC3Joint;
        Material m_GussetMaterial;
        double m_dGussetThickness;
        double m_dDistBtwMembers;
        int m_nNumberOfIdenticalConnObjs;
        double m_dGyrationRadius;
        double m_dBucklingArea;
        double m_dWeldLength;
        double m_dBracingHeightAtGusset;

        /// <summary>
        /// These constructor values are placeholders only: every Check call overwrites all three
        /// through the out parameters of Utils.getPartialSafetyFactors.
        /// </summary>
        double m_dGammaM0;
        double m_dGammaM1;
        double m_dGammaM2;

        #endregion

        public GussetStrengthCheck(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem, RectangularBoltPattern pattern, Material _GussetMaterial, double _dGussetThickness)
        {
            m_EC3Joint = _EC3Joint;

            m_Report = Report;
            m_BoltPattern = pattern;

            // Every check reads m_BoltPattern.nh, nv and spacings without a null test, so a null
            // pattern is replaced here rather than left to fail later.
            if (m_BoltPattern == null)
                m_BoltPattern = new RectangularBoltPattern(_DesignSystem, 0, 0, 0, 2);

            m_UnitFormattableString = new UnitFormattableString(UM);

            m_DesignSystem = _DesignSystem;
            m_GussetMaterial = _GussetMaterial;
            m_dGussetThickness = _dGussetThickness;

            // defaults:
            m_nNumberOfIdenticalConnObjs = 1;
            m_dDistBtwMembers = 0;
            m_dGyrationRadius = 0;
            m_dBucklingArea = 0;
            m_dWeldLength = 0;
            m_dBracingHeightAtGusset = 0;

            // EC3 1993-1-1:6.1
            m_dGammaM0 = 1.0;
            m_dGammaM1 = 1.0;
            // EC3 1993-1-8:6.3
            m_dGammaM2 = 1.25;
        }

        /// <summary>
        /// The sign of dN picks the branch. A value of 0 or anything up to 1e-6 counts as
        /// compression, so zero force still runs the buckling check. Sub-check states are OR-ed
        /// onto kOK, so any failing flag survives into the returned state.
        /// </summary>
        public CheckState Check(double dN)
        {
            // Start assuming it meets the specified standards
            CheckState eCheckState = CheckState.kOK;

            // Check and save the partial safety factors
            Utils.getPartialSafetyFactors("gammaM0", out m_dGammaM0);
            Utils.getPartialSafetyFactors("gammaM1", out m_dGammaM1);
            Utils.getPartialSafetyFactors("gammaM2", out m_dGammaM2);

            // Check the Gusset as per EC3
            AddReportSection(Prompts.Instance["JCheckGusset"]);
            // Tension branch. TensionCompressionYieldingCheck uses the same 1e-6 threshold
            // internally to title its subsection.
            if (dN > 1e-06)
            {
                eCheckState |= TensionCompressionYieldingCheck(dN);
                eCheckState |= TensionUltimateCheck(dN);

                // Check for block-tearing only if we have holes
                if (m_BoltPattern.nh > 0 && m_BoltPattern.nv > 0)
                {
                    // BlockTearingCheck is also called for a single bolt
                    eCheckState |= BlockTearingCheck(dN);
                }
            }
            else
            {
                eCheckState |= TensionCompressionYieldingCheck(dN);
                eCheckState |= CompressionBucklingCheck(dN);
            }

            return eCheckState;
        }


        /// <summary>
        /// Formats report values through the UnitFormattableString built from the constructor's
        /// UnitsManager.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get { return m_UnitFormattableString; }
        }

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

        #region [---------- Prototype Checks ----------]
        /// <summary>
        /// Computes λ1 = π·sqrt(E/fy) and slenderness p = 0.75·DistBtwMembers /
        /// (GyrationRadius·λ1). With curve c's α, it sets φ = 0.5(1 + α(p − 0.2) + p²) and χ =
        /// min(1, 1/(φ + sqrt(φ² − p²))). Resistance is χ·BucklingArea·fy/γM1. Example: p = 0.2
        /// gives φ = 0.52 and sqrt(0.2704 − 0.04) = 0.48, so χ = 1. GyrationRadius must be set
        /// positive first, since p divides by it.
        /// </summary>
        private CheckState CompressionBucklingCheck(double dN)
        {
            CheckState eCheckState = CheckState.kOK;

            // Compression arrives as zero or negative, so the magnitude is compared against the
            // positive resistance.
            dN = System.Math.Abs(dN);

            AddReportSubSection(Prompts.Instance["JCheck_ComprBuck"]);
            AddReportLine(Prompts.Instance["JCheck_ComprBuck_Formula"]);
            AddReportLine(Prompts.Instance["JCheck_ComprBuck_Formula_Extended"]);

            // EC34-1-1: 6.3.1.1
            double root;
            root = 3.1415927 * System.Math.Sqrt(m_GussetMaterial.E / m_GussetMaterial.Fy);
            double p;
            p = 0.75 * m_dDistBtwMembers / (m_dGyrationRadius * root);
            double dAlpha;
            Utils.getImperfectionFactorAlpha("c", out dAlpha);
            double root2;
            root2 = 0.5 * (1.0 + dAlpha * (p - 0.2) + p * p);
            double chi;
            chi = System.Math.Min(1.0, 1.0 / (root2 + System.Math.Sqrt(root2 * root2 - p * p)));

            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ComprBuck_Formula_Vals"],
                dN,
                chi,
                m_dBucklingArea,
                m_GussetMaterial.Fy,
                m_dGammaM1));

            // NumberOfIdenticalConnObjs is not applied here, unlike the other three checks.
            eCheckState = m_Report.Inequality("Inequality_Force", dN,
                chi * m_dBucklingArea * m_GussetMaterial.Fy / m_dGammaM1);
            return eCheckState;
        }


        /// <summary>
        /// Called only when nh and nv are both positive. Tension net area is (nh −
        /// 1)·(IntermedDistCols[1] − d0)·t, which is zero for a single column. Shear net area runs
        /// down the rows, minus (nv − 0.5) holes, and is doubled for more than one column.
        /// Resistance is n·(fu·Ant/γM2 + fy·Anv/(√3·γM0)).
        /// </summary>
        private CheckState BlockTearingCheck(double dN)
        {
            CheckState eCheckState = CheckState.kOK;

            AddReportSubSection(Prompts.Instance["JCheck_ShearTear"]);
            // d0 is the bolt diameter plus the hole's safety tolerance.
            double dBoltHoleDiameter = m_BoltPattern.BoltDiameter + m_BoltPattern.Hole.SafetyTolerance;

            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_BlockTear_Formula"], 1));
            AddReportLine(Prompts.Instance["JCheckBracing_BlockTear_Formula2_Extended"]);

            // Net area subject to tension
            double dTensionArea = 0;
            if (m_BoltPattern.nh > 1)
            {
                dTensionArea += ((m_BoltPattern.nh - 1) * m_BoltPattern.IntermedDistCols[1] -
                    (m_BoltPattern.nh - 1) * dBoltHoleDiameter) * m_dGussetThickness;
            }

            // Net area subject to shear
            double dShearArea = 0;
            if (m_BoltPattern.nv > 1)
            {
                // Example: nv = 3, IntermedDistRows = {40, 70}, d0 = 22, t = 10 gives (40 + 140 −
                // 2.5·22)·10 = 1250.
                dShearArea = (m_BoltPattern.IntermedDistRows[0] + (m_BoltPattern.nv - 1) * m_BoltPattern.IntermedDistRows[1]
                - (m_BoltPattern.nv - 0.5) * dBoltHoleDiameter) * m_dGussetThickness;
            }
            else
            {
                // Check's guard means nv is 1 here, so this is IntermedDistRows[0] minus half a
                // hole, times t.
                dShearArea = (m_BoltPattern.IntermedDistRows[0] - (m_BoltPattern.nv - 0.5) * dBoltHoleDiameter) *
                    m_dGussetThickness; 
            }

            // EC3 1993-1-8: 3.10.2
            if (m_BoltPattern.nh > 1)
                dShearArea *= 2;

            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_BlockTear_Formula2_Vals"],
                dN,
                m_nNumberOfIdenticalConnObjs,
                m_GussetMaterial.Fu,
                dTensionArea,
                m_dGammaM2,
                m_GussetMaterial.Fy,
                dShearArea,
                m_dGammaM0,
                System.Math.Sqrt(3)));

            eCheckState = m_Report.Inequality("Inequality_Force", dN,
                m_nNumberOfIdenticalConnObjs * (m_GussetMaterial.Fu * dTensionArea / m_dGammaM2 +
                                                m_GussetMaterial.Fy * dShearArea / (m_dGammaM0 * System.Math.Sqrt(3))));


            return eCheckState;
        }

        /// <summary>
        /// The net section adds the column span minus holes, (nh − 1)·(IntermedDistCols[1] − d0),
        /// to a 30° spread over the rows, 2·(nv − 1)·IntermedDistRows[1]·tan(π/6), then multiplies
        /// by t. Without bolts it uses t·(BracingHeightAtGusset + 2·WeldLength·tan 30°). Resistance
        /// is 0.9·n·Anet·fu/γM2.
        /// </summary>
        private CheckState TensionUltimateCheck(double dN)
        {
            CheckState eCheckState = CheckState.kOK;

            AddReportSubSection(Prompts.Instance["JCheckBracing_TensonUltim"]);
            AddReportLine(Prompts.Instance["JCheckBracing_TensonUltim_Formula"]);

            double dBoltHoleDiameter = m_BoltPattern.BoltDiameter + m_BoltPattern.Hole.SafetyTolerance;

            // if we don't have bolts current will be zero
            if (m_BoltPattern.nh == 0 || m_BoltPattern.nv == 0)
                dBoltHoleDiameter = 0;

            double dNetArea = 0.0;

            // For bolt pattern (if it exists)
            if (m_BoltPattern.nh != 0 && m_BoltPattern.nv != 0)
            {
                if (m_BoltPattern.nh > 1)
                {
                    dNetArea += (m_BoltPattern.nh - 1) * m_BoltPattern.IntermedDistCols[1] -
                            (m_BoltPattern.nh - 1) * dBoltHoleDiameter;
                }
                if (m_BoltPattern.nv > 1)
                {
                    // Example: nv = 3, IntermedDistRows[1] = 70 gives 2·2·70·0.577 ≈ 161.7 of
                    // spread width.
                    dNetArea += 2 * (m_BoltPattern.nv - 1) * m_BoltPattern.IntermedDistRows[1] *
                            System.Math.Tan(System.Math.PI / 6);
                }
                dNetArea *= m_dGussetThickness;
            }
            else
            {
                // Reached when nh or nv is zero, that is, a welded connection.
                dNetArea = m_dGussetThickness * (m_dBracingHeightAtGusset +
                    2 * m_dWeldLength * System.Math.Tan(System.Math.PI / 6));
            }

            AddReportLine(Prompts.Instance["JCheckBracing_TensonUltim_Formula1_Extended"]);

            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonUltim_Formula1_Vals"],
                dN, m_nNumberOfIdenticalConnObjs, dNetArea, m_GussetMaterial.Fu, m_dGammaM2));

            eCheckState = m_Report.Inequality("Inequality_Force", dN,
                0.9 * m_nNumberOfIdenticalConnObjs * dNetArea * m_GussetMaterial.Fu / m_dGammaM2);
            return eCheckState;
        }


        /// <summary>
        /// Uses the same effective width as TensionUltimateCheck but without hole deductions,
        /// giving a gross area. It compares |dN| so it serves both signs, with resistance
        /// n·A·fy/γM0. Only the subsection title depends on the sign.
        /// </summary>
        private CheckState TensionCompressionYieldingCheck(double dN)
        {
            CheckState eCheckState = CheckState.kOK;
            if (dN > 1e-06)
            {
                AddReportSubSection(Prompts.Instance["JCheckBracing_TensonYield"]);
            }
            else
            {
                AddReportSubSection(Prompts.Instance["JCheckBracing_ComprYield"]);
            }


            AddReportLine(Prompts.Instance["JCheckBracing_TensonYield_Formula"]);
            AddReportLine(Prompts.Instance["JCheckBracing_TensonYield_Formula_Extended"]);

            // Example: nh = 2, IntermedDistCols[1] = 60, nv = 1, t = 10 gives 60·10 = 600, because
            // the row term needs nv > 1.
            double dArea = 0.0;
            if (m_BoltPattern.nh != 0 && m_BoltPattern.nv != 0)
            {
                if (m_BoltPattern.nh > 1)
                {
                    dArea += (m_BoltPattern.nh - 1) * m_BoltPattern.IntermedDistCols[1];
                }

                if (m_BoltPattern.nv > 1)
                {
                    dArea += 2 * (m_BoltPattern.nv - 1) * m_BoltPattern.IntermedDistRows[1] *
                        System.Math.Tan(System.Math.PI / 6);
                }

                dArea *= m_dGussetThickness;
            }
            else
            {
                dArea = m_dGussetThickness * (m_dBracingHeightAtGusset + 2 * m_dWeldLength *
                    System.Math.Tan(System.Math.PI / 6));
            }
            
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonYield_Formula_Vals"],
                System.Math.Abs(dN), m_nNumberOfIdenticalConnObjs, dArea, m_GussetMaterial.Fy, m_dGammaM0));

            eCheckState = m_Report.Inequality("Inequality_Force", System.Math.Abs(dN),
                m_nNumberOfIdenticalConnObjs * dArea * m_GussetMaterial.Fy / m_dGammaM0);
            return eCheckState;
        }
        #endregion

        #region [---------- Public properties ----------]
        /// <summary>
        /// Multiplies the resistance in the yielding, ultimate and block-tearing checks. It
        /// defaults to 1.
        /// </summary>
        public int NumberOfIdenticalConnObjs
        {
            get { return m_nNumberOfIdenticalConnObjs; }
            set { m_nNumberOfIdenticalConnObjs = value; }
        }

        /// <summary>
        /// Used only by the buckling check, scaled by 0.75 to give the length in the slenderness.
        /// </summary>
        public double DistBtwMembers
        {
            get { return m_dDistBtwMembers; }
            set { m_dDistBtwMembers = value; }
        }

        /// <summary>
        /// Used only by the buckling check as the divisor of the slenderness, so it must be
        /// non-zero there.
        /// </summary>
        public double GyrationRadius
        {
            get { return m_dGyrationRadius; }
            set { m_dGyrationRadius = value; }
        }

        /// <summary>
        /// Gross area used only in the buckling resistance χ·A·fy/γM1. Its zero default gives zero
        /// resistance.
        /// </summary>
        public double BucklingArea
        {
            get { return m_dBucklingArea; }
            set { m_dBucklingArea = value; }
        }

        /// <summary>
        /// Read only when the pattern has no bolts (nh or nv zero), where each side adds
        /// WeldLength·tan 30° of spread width.
        /// </summary>
        public double WeldLength
        {
            get { return m_dWeldLength; }
            set { m_dWeldLength = value; }
        }

        /// <summary>
        /// Base width of the boltless effective section in the yielding and ultimate checks.
        /// </summary>
        public double BracingHeightAtGusset
        {
            get { return m_dBracingHeightAtGusset; }
            set { m_dBracingHeightAtGusset = value; }
        }
        #endregion
    }
}
