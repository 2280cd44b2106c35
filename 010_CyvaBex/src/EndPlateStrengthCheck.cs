/*
 * Runs the strength checks for an end plate under one axial force P and writes each formula, its
 * filled-in values and a pass/fail inequality to a JointDesignReport. The constructor captures the
 * geometry, material and bolt pattern. The caller can then adjust ConnObjIndex,
 * NumberOfIdenticalConnObjs, ColumnSituation and PlateBendingLength before calling Check. Check
 * always verifies the plate-height condition first. It then runs either the bending and shear
 * checks (column situation) or the shear-yielding, shear-rupture and block-shear checks, picking
 * LRFD φ or ASD Ω factors from the standard. Every result is ORed into one CheckState.
 */
using System;
using Ast = AstSTEELAUTOMATIONLib;

namespace CyvaBex
{
    /// <summary>
    /// Strength checks for an end plate.
    /// </summary>
    // 
    //-------------------------------------------------------------------------------
    internal class EndPlateStrengthCheck
    {
        /// <summary>
        /// Destination for every chapter, section, paragraph and inequality produced by the checks.
        /// </summary>
        private JointDesignReport m_Report;
        private UnitFormattableString m_UnitFormattableString;
        /// <summary>
        /// Chooses between the LRFD (multiply by φ) and ASD (divide by Ω) branch in every check.
        /// Any value other than kLRFD takes the ASD path.
        /// </summary>
        private NAStandard m_CheckStandard;
        /// <summary>
        /// Supplies the hole counts nv and nh, the spacings sv and sh, the edge distances evT and
        /// ehR, and the hole sizes used for the net and block-shear areas.
        /// </summary>
        private RectangularBoltPattern m_BoltPattern;
        private DesignSystem m_DesignSystem;
        private double m_dfPlateThickness;
        private double m_dfBeamThickness;
        private double m_dfYieldingStress;
        private double m_dfTensileStrength;
        private double m_dfPlateHeight;
        private double m_dfPlateWidth;
        private double m_dfSecBeamHeight;
        /// <summary>
        /// Index into the per-object hole length arrays of the bolt pattern. It defaults to 0.
        /// </summary>
        private int m_nConnObjIndex;
        /// <summary>
        /// Multiplies every shear and block-shear capacity. It defaults to 1.
        /// </summary>
        private int m_nNumberOfIdenticalConnObjs;
        /// <summary>
        /// Selects which group of checks Check runs. It defaults to false, which gives the
        /// shear/rupture/block-shear group.
        /// </summary>
        private bool m_bColumnSituation;
        /// <summary>
        /// Span used for the bending demand. It starts at 0, which makes the demand moment 0 unless
        /// the caller sets it.
        /// </summary>
        private double m_dfPlateBendingLength;


        /// <summary>
        /// Only the plate material's Fu and Fy are kept, not the Material object. The units manager
        /// is used only to build the string formatter.
        /// </summary>
        public EndPlateStrengthCheck(UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard,
            RectangularBoltPattern BoltPattern, DesignSystem _DesignSystem,
            double dfPlateThickness,
            double dfBeamThickness, double dfPlateHeight, double dfPlateWidth,
            Material plateMaterial, double dfSecBeamHeight)
        {
            m_Report = Report;

            m_dfPlateThickness = dfPlateThickness;
            m_dfPlateHeight = dfPlateHeight;
            m_dfTensileStrength = plateMaterial.Fu;
            m_dfYieldingStress = plateMaterial.Fy;

            m_UnitFormattableString = new UnitFormattableString(UM);
            m_CheckStandard = CheckStandard;
            m_BoltPattern = BoltPattern;
            m_DesignSystem = _DesignSystem;
            m_nConnObjIndex = 0;
            m_nNumberOfIdenticalConnObjs = 1;
            m_dfBeamThickness = dfBeamThickness;
            m_dfSecBeamHeight = dfSecBeamHeight;
            m_dfPlateWidth = dfPlateWidth;
            m_bColumnSituation = false;
            m_dfPlateBendingLength = 0;
        }

        /// <summary>
        /// Formatter that fills the numbers into the "...Vals" prompt templates using the units
        /// manager.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }
        //-------------------------------------------------------------------------------
        private void AddReportChapter(string Line)
        {
            m_Report.AddChapter(Line);
        }
        //-------------------------------------------------------------------------------
        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }
        //-------------------------------------------------------------------------------
        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }
        //-------------------------------------------------------------------------------
        public CheckState Check(double P)
        {
            // Starts as kOK, and each check's state is ORed in, so a flag raised by any single
            // check remains in the value returned.
            CheckState retVal = CheckState.kOK;

            // The plate-height condition is checked and reported before either group of strength
            // checks, whatever ColumnSituation holds.
            retVal |= VerifyConditions();
            // A column situation checks plate bending and plate shear. Otherwise the two-sided
            // shear yielding, shear rupture and block shear are checked.
            if (ColumnSituation)
            {
                AddReportSection(Prompts.Instance["JCheck_EndPlateResistanceAtBending"]);
                retVal |= Check_EndPlateResistanceAtBending(P);
                AddReportSection(Prompts.Instance["JCheck_EndPlateResistanceAtShear"]);
                retVal |= Check_EndPlateResistanceAtShear(P);
            }
            else
            {
                AddReportSection(Prompts.Instance["JCheck_ShearYieldingStrength"]);
                retVal |= Check_ShearYieldingStrength(P);
                AddReportSection(Prompts.Instance["JCheck_ShearRuptureStrength"]);
                retVal |= Check_ShearRuptureStrength(P);
                AddReportSection(Prompts.Instance["JCheck_BlockShearRuptureStrength"]);
                retVal |= Check_BlockShearRuptureStrength(P);
            }

            return retVal;
        }
        //-------------------------------------------------------------------------------
        private CheckState Check_ShearYieldingStrength(double P)
        {
            CheckState retVal = CheckState.kOK;
            // φ = 1.0 for LRFD and Ω = 1.5 for ASD, used only in this check.
            double dfPhi = 1.0;
            double dfOmega = 1.5;

            double dfRrn = P;

            // Gross shear area = plate height × thickness, e.g. 300 × 10 = 3000.
            double dfAreaG = m_dfPlateHeight * m_dfPlateThickness;
            AddReportLine(Prompts.Instance["JCheck_GrossAreaFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_GrossAreaFormulaVals"]
                , dfAreaG, m_dfPlateHeight, m_dfPlateThickness));

            if (m_CheckStandard == NAStandard.kLRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthGroupFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthGroupFormulaVals"]
                    , dfRrn, dfPhi, m_dfYieldingStress, dfAreaG, NumberOfIdenticalConnObjs, 2));

                // The capacity counts two shear planes per object, e.g. 1.0 × 1 × 2 × 0.6 × Fy 250
                // × 3000 = 900000, compared against P.
                retVal |= m_Report.Inequality1_GR("Inequality_Force", dfRrn, dfPhi 
                    * NumberOfIdenticalConnObjs * 2.0
                    * 0.6 * m_dfYieldingStress * dfAreaG);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthGroupFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthGroupFormulaVals"]
                    , dfRrn, m_dfYieldingStress, dfAreaG, dfOmega, NumberOfIdenticalConnObjs, 2));

                // With the same inputs, the ASD capacity is 1 × 2 × 0.6 × 250 × 3000 / 1.5 =
                // 600000.
                retVal |= m_Report.Inequality1_GR("Inequality_Force", dfRrn, NumberOfIdenticalConnObjs *
                    2 * 0.6 * m_dfYieldingStress * dfAreaG / dfOmega);
            }

            

            return retVal;
        }
        //-------------------------------------------------------------------------------
        private CheckState Check_ShearRuptureStrength(double P)
        {
            CheckState retVal = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2.0;

            // Net area removes nv holes, each enlarged by the safety tolerance, from the plate
            // height. For example, height 300, nv 3, hole 22 + 2 and thickness 10 give (300 − 72)
            // × 10 = 2280.
            double dfAreaN = ((m_dfPlateHeight) -
                m_BoltPattern.nv * (m_BoltPattern.Hole.VertLength[ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfPlateThickness;
            AddReportLine(Prompts.Instance["JCheck_NetAreaFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_NetAreaFormulaVals"]
                , dfAreaN, m_dfPlateHeight, m_BoltPattern.nv, m_BoltPattern.Hole.VertLength[ConnObjIndex],
                m_BoltPattern.Hole.SafetyTolerance, m_dfPlateThickness));

            if (m_CheckStandard == NAStandard.kLRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_ShearRuptureStrengthGroupFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearRuptureStrengthGroupFormulaVals"]
                    , P, dfPhi, m_dfTensileStrength, dfAreaN, NumberOfIdenticalConnObjs, 2));

                // Rupture uses Fu instead of Fy, e.g. 0.75 × 1 × 2 × 0.6 × 400 × 2280 = 820800.
                retVal |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * NumberOfIdenticalConnObjs *
                     2.0 * 0.6 * m_dfTensileStrength * dfAreaN);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_ShearRuptureStrengthGroupFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearRuptureStrengthGroupFormulaVals"]
                    , P, m_dfTensileStrength, dfAreaN, dfOmega, NumberOfIdenticalConnObjs, 2));

                // With the same inputs, the ASD capacity is 1 × 2 × 0.6 × 400 × 2280 / 2.0 =
                // 547200.
                retVal |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs
                    * 2 * 0.6 * m_dfTensileStrength * dfAreaN / dfOmega);
            }

            return retVal;
        }

        //-------------------------------------------------------------------------------
        private CheckState Check_BlockShearRuptureStrength(double P)
        {
            CheckState retVal = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2.0;

            // Number of vertical shear paths: two, or one when the pattern has a single bolt
            // column.
            int iDist2 = 2;
            if (m_BoltPattern.nh == 1)
            {
                iDist2 = 1;
            }

            // Net shear area along the bolt lines: edge distance plus (nv − 1) spacings, minus nv
            // − 0.5 holes. For example, evT 40, nv 3, sv 80, hole 24 and t 10 give 2 × (40 + 160 −
            // 60) × 10 = 2800.
            double dfAnv = iDist2 * (m_BoltPattern.evT + (m_BoltPattern.nv - 1) * m_BoltPattern.sv
                - (m_BoltPattern.nv - 0.5) * (m_BoltPattern.Hole.VertLength[ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance))
                * m_dfPlateThickness;

            // The tension-area factor drops to 0.5 only when nh / 2 exceeds 1. For example, nh = 2
            // keeps S1 = 1.
            double S1 = 1;
            if (m_BoltPattern.nh / 2 > 1)
            {
                S1 = 0.5;
            }

            // Net tension area for half the bolt columns on each side. For example, nh 2, ehR 40
            // and hole 24 give 2 × (40 + 0 − 0.5 × 24) × 10 = 560.
            double dfAnt = 2.0
                * (m_BoltPattern.ehR + (m_BoltPattern.nh / 2 - 1) * m_BoltPattern.sh
                - (m_BoltPattern.nh / 2 - 0.5) * (m_BoltPattern.Hole.HorizLength[ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance))
                * m_dfPlateThickness;

            // Gross shear area along the same paths without holes, e.g. 2 × (160 + 40) × 10 =
            // 4000.
            double dfAgv = iDist2 * ((m_BoltPattern.nv - 1) * m_BoltPattern.sv + m_BoltPattern.evT)
                * m_dfPlateThickness;

            // Rupture on the net shear area. With Fu 400 this gives 0.6 × 400 × 2800 + 1 × 400 ×
            // 560 = 896000.
            double dfRbs1 = NumberOfIdenticalConnObjs
                * (0.6 * m_dfTensileStrength * dfAnv
                + S1 * m_dfTensileStrength * dfAnt);

            // Yielding on the gross shear area. With Fy 250 this gives 0.6 × 250 × 4000 + 224000 =
            // 824000.
            double dfRbs2 = NumberOfIdenticalConnObjs
                * (0.6 * m_dfYieldingStress * dfAgv
                + S1 * m_dfTensileStrength * dfAnt);

            // The smaller of the two governs. In the example, Rn = min(896000, 824000) = 824000.
            double dfRn1 = System.Math.Min(dfRbs1, dfRbs2);

            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormulaVals"]
                , dfRn1, m_dfTensileStrength, dfAnv, S1, dfAnt, m_dfYieldingStress, dfAgv, NumberOfIdenticalConnObjs));

            // Reports the comparison between the two candidate strengths. Its state is not merged
            // into retVal.
            m_Report.Inequality2_GO("Inequality_Force", dfRbs1, dfRbs2);

            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"]
                , dfRbs1, dfRbs2, dfRn1));

            if (m_CheckStandard == NAStandard.kLRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormulaVals"]
                    , P, dfPhi, dfRn1));

                // With the example numbers, the LRFD capacity is 0.75 × 824000 = 618000.
                retVal |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * dfRn1);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormulaVals"]
                    , P, dfRn1, dfOmega));

                // With the example numbers, the ASD capacity is 824000 / 2.0 = 412000.
                retVal |= m_Report.Inequality1_GR("Inequality_Force", P, dfRn1 / dfOmega);
            }

            return retVal;
        }
        //-------------------------------------------------------------------------------
        private CheckState VerifyConditions()
        {
            CheckState retVal = CheckState.kOK;


            AddReportSection(Prompts.Instance["Conditions"]);

            AddReportLine(Prompts.Instance["Conditions_MinPlateHeight"]);
            // Compares half the secondary beam height with the plate height, e.g. a 400 beam gives
            // 200 against the plate height.
            retVal |= m_Report.Inequality1_GR("Inequality_Distance", 0.5 * m_dfSecBeamHeight, m_dfPlateHeight);

            return retVal;
        }
        //-------------------------------------------------------------------------------
        private CheckState Check_EndPlateResistanceAtBending(double P)
        {
            CheckState retVal = CheckState.kOK;
            double dfPhi = 0.9;
            double dfOmega = 1.67;

            // Plastic moment of the plate section b·t²/4·Fy, scaled by 0.001. For example, 200 ×
            // 10 × 10 / 4 × 250 × 0.001 = 1250.
            double dfMp = m_dfPlateWidth * m_dfPlateThickness * m_dfPlateThickness
                / 4.0 * m_dfYieldingStress * 0.001;

            double dfMp1;
            if (m_CheckStandard == NAStandard.kLRFD)
            {
                // Demand moment is P × L / 4 with the same 0.001 scale, e.g.
                // 10000 × 0.001 × 500 / 4 = 1250.
                dfMp1 = P * 0.001
                    * m_dfPlateBendingLength / 4.0;
            }
            else
            {
                // The ASD demand moment is the same, e.g. 10000 × 0.001 × 500 / 4 = 1250.
                dfMp1 = P * 0.001
                    * m_dfPlateBendingLength / 4.0;
            }

            AddReportLine(Prompts.Instance["JCheck_NominalStrengthInBendingForEndPlateFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_NominalStrengthInBendingForEndPlateFormulaVals"]
                , dfMp, m_dfPlateWidth, m_dfPlateThickness, m_dfPlateThickness, m_dfYieldingStress));

            if (m_CheckStandard == NAStandard.kLRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_EndPlateResistanceAtBendingFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_EndPlateResistanceAtBendingFormulaVals"]
                    , dfMp1, dfPhi, dfMp));

                // With the example numbers, the LRFD capacity is 0.9 × 1250 = 1125, compared
                // against the demand moment.
                retVal |= m_Report.Inequality1_GR("Inequality_Moment", dfMp1, dfPhi * dfMp);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_EndPlateResistanceAtBendingFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_EndPlateResistanceAtBendingFormulaVals"]
                    , dfMp1, dfMp, dfOmega));
                
                // With the example numbers, the ASD capacity is 1250 / 1.67 ≈ 748.5.
                retVal |= m_Report.Inequality1_GR("Inequality_Moment", dfMp1, dfMp / dfOmega);
            }
            return retVal;
        }
        //-------------------------------------------------------------------------------
        private CheckState Check_EndPlateResistanceAtShear(double P)
        {
            CheckState retVal = CheckState.kOK;
            double dfPhi = 0.9;
            double dfOmega = 1.67;

            // Plate shear strength uses width, not height, and no 0.001 scale. For example, 200 ×
            // 10 × 0.6 × 250 = 300000.
            double dfPp = m_dfPlateWidth * m_dfPlateThickness * 0.6 * m_dfYieldingStress;
            AddReportLine(Prompts.Instance["JCheck_NominalStrengthInShearForEndPlateFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_NominalStrengthInShearForEndPlateFormulaVals"]
                , dfPp, m_dfPlateWidth, m_dfPlateThickness, m_dfYieldingStress));

            if (m_CheckStandard == NAStandard.kLRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_EndPlateResistanceAtShearFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_EndPlateResistanceAtShearFormulaVals"]
                    , P, dfPhi, dfPp));

                // With the example numbers, the LRFD capacity is 0.9 × 300000 = 270000.
                retVal |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * dfPp);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_EndPlateResistanceAtShearFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_EndPlateResistanceAtShearFormulaVals"]
                    , P, dfPp, dfOmega));

                // With the example numbers, the ASD capacity is 300000 / 1.67 ≈ 179641.
                retVal |= m_Report.Inequality1_GR("Inequality_Force", P, dfPp / dfOmega);
            }

            return retVal;
        }

        //-------------------------------------------------------------------------------
        public int ConnObjIndex
        {
            get
            {
                return m_nConnObjIndex;
            }
            set
            {
                // Must be a valid index into the hole length arrays before Check runs a non-column
                // check, since those checks read VertLength and HorizLength at this index.
                m_nConnObjIndex = value;
            }
        }
        //-------------------------------------------------------------------------------
        public int NumberOfIdenticalConnObjs
        {
            get
            {
                return m_nNumberOfIdenticalConnObjs;
            }
            set
            {
                // Scales the capacities in the shear-yielding, rupture and block-shear checks
                // only. The column-situation checks ignore it.
                m_nNumberOfIdenticalConnObjs = value;
            }
        }
        //-------------------------------------------------------------------------------
        public bool ColumnSituation
        {
            get
            {
                return m_bColumnSituation;
            }
            set
            {
                // Read only by Check, so it must be set before Check is called.
                m_bColumnSituation = value;
            }
        }
        //-------------------------------------------------------------------------------
        public double PlateBendingLength
        {
            get
            {
                return m_dfPlateBendingLength;
            }
            set
            {
                // Read only by the bending check, which runs only when ColumnSituation is true.
                m_dfPlateBendingLength = value;
            }
        }
    }
}
