/*
 * Checks a bolted angle against a shear load P and writes each step, formula and inequality into a
 * JointDesignReport. The caller builds the object with the angle geometry, its material stresses,
 * the design standard and the bolt pattern, may then set ConnObjIndex, NumberOfIdenticalConnObjs
 * and UseSubSections, and finally calls Check. Check runs the length condition (skipped when
 * checking on the main beam), then shear yielding and shear rupture, then block shear rupture when
 * enabled. Each check derives an area from the angle length, the thickness and the
 * RectangularBoltPattern. It forms a capacity with the LRFD factor phi for NAStandard.kAISC or the
 * ASD divisor Omega otherwise, and combines the CheckState returned by the report's inequality
 * helper into the result with |=.
 */
using System;
using System.Linq;


namespace CyvaBex
{
    /// <summary>
    /// The property setters are only read inside the check methods, so they must be set before
    /// Check is called to take effect.
    /// </summary>
    class AngleStrengthCheck
    {
        //Interne Variablen
        private JointDesignReport m_Report;
        /// <summary>
        /// Built from the UnitsManager passed to the constructor; GenericString.Format uses it to
        /// fill the value placeholders of the report prompts.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        private NAStandard m_CheckStandard;
        private RectangularBoltPattern m_BoltPattern;
        private DesignSystem m_DesignSystem;
        private double m_dfAngleThickness;
        private double m_dfBeamHeight;
        private double m_dfYieldingStress;
        private double m_dfTensileStrength;
        private double m_dfAngleLength;
        /// <summary>
        /// Index into the hole's VertLength and HorizLength arrays, so it must be a valid index
        /// into both; it starts at 0.
        /// </summary>
        private Int32 m_nConnObjIndex;
        /// <summary>
        /// Multiplies every capacity computed below and starts at 1; setting 2 doubles each
        /// resistance that is compared against P.
        /// </summary>
        private Int32 m_nNumberOfIdenticalConnObjs;
        private bool m_bCheckBlockShearRuptureStrength;
        /// <summary>
        /// Selects section headings (false, the default) or subsection headings for the three
        /// strength checks.
        /// </summary>
        private bool m_bUseSubSections;
        /// <summary>
        /// When true, VerifyConditions and its beam-height rule are skipped.
        /// </summary>
        private bool m_bCheckingOnMainBeam;

        public AngleStrengthCheck(UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard,
            RectangularBoltPattern BoltPattern, DesignSystem _DesignSystem,
            double dfAngleThickness, double dfBeamHeight, bool bCheckBlockShearRuptureStrength, double dfAngleLength, double dfTensileStrength, double dfYieldingStress, bool bCheckingOnMainBeam)
        {
            m_Report = Report;
            m_dfAngleThickness = dfAngleThickness;
            m_dfAngleLength = dfAngleLength;
            m_dfTensileStrength = dfTensileStrength;
            m_dfYieldingStress = dfYieldingStress;

            m_UnitFormattableString = new UnitFormattableString(UM);
            m_CheckStandard = CheckStandard;
            m_BoltPattern = BoltPattern;
            m_DesignSystem = _DesignSystem;
            m_nConnObjIndex = 0;
            m_nNumberOfIdenticalConnObjs = 1;
            m_dfBeamHeight = dfBeamHeight;
            m_bCheckBlockShearRuptureStrength = bCheckBlockShearRuptureStrength;
            m_bCheckingOnMainBeam = bCheckingOnMainBeam;
            m_bUseSubSections = false;
        }

        private UnitFormattableString GenericString
        {
            get { return m_UnitFormattableString; }
        }

        private void AddReportChapter(string Line) { m_Report.AddChapter(Line); }
        private void AddReportSection(string Line) { m_Report.AddSection(Line); }
        private void AddReportLine(string Line) { m_Report.AddParagraph(Line); }
        private void AddReportSubSection(string Line) { m_Report.AddSubSection(Line); }


        /// <summary>
        /// Runs the sub-checks in report order and ORs their CheckState values into one result
        /// starting from kOK, so a state raised by any earlier check stays set in the returned
        /// value.
        /// </summary>
        public CheckState Check(double P)
        {
            CheckState state = CheckState.kOK;

            // The minimum-length rule against the beam height applies only when the angle is not
            // being checked on the main beam.
            if (!m_bCheckingOnMainBeam)
            {
                state |= VerifyConditions();
            }

            // The heading level must be written before the check so that its formula lines fall
            // under this heading in the report.
            if (!m_bUseSubSections)
                AddReportSection(Prompts.Instance["JCheck_ShearYieldingStrength"]);
            else
                AddReportSubSection(Prompts.Instance["JCheck_ShearYieldingStrength"]);
            state |= Check_ShearYieldingStrength(P);

            if (!m_bUseSubSections)
                AddReportSection(Prompts.Instance["JCheck_ShearRuptureStrength"]);
            else
                AddReportSubSection(Prompts.Instance["JCheck_ShearRuptureStrength"]);
            state |= Check_ShearRuptureStrength(P);

            // Block shear is optional; when the flag is false no heading and no block-shear lines
            // are written at all.
            if (m_bCheckBlockShearRuptureStrength)
            {
                if (!m_bUseSubSections)
                    AddReportSection(Prompts.Instance["JCheck_BlockShearRuptureStrength"]);
                else
                    AddReportSubSection(Prompts.Instance["JCheck_BlockShearRuptureStrength"]);
                state |= Check_BlockShearRuptureStrength(P);
            }

            return state;

        }

        //Checking bolted shear strength
        //AISC 360 Table J4.3
        private CheckState Check_ShearYieldingStrength(double P)
        {
            // Example: length 8.5 and thickness 0.25 give Ag 2.125; with yield stress 36 and two
            // identical objects the LRFD capacity is 1.0 * 2 * 0.6 * 36 * 2.125 = 91.8 and the ASD
            // capacity is 2 * 0.6 * 36 * 2.125 / 1.5 = 61.2.
            CheckState state = CheckState.kOK;
            double dfPhi = 1.0;
            double dfOmega = 1.50;

            // Gross shear area is the full angle length times the thickness; bolt holes are not
            // deducted here.
            double dfAg = m_dfAngleLength * m_dfAngleThickness;




            AddReportLine(Prompts.Instance["JCheck_GrossAreaFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_GrossAreaFormulaVals"],
                                                         dfAg,
                                                         m_dfAngleLength, m_dfAngleThickness));


            // NAStandard.kAISC takes the LRFD branch with phi; every other standard value takes
            // the ASD branch with Omega.
            if (m_CheckStandard == NAStandard.kAISC)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaVals"],
                                                         P, dfPhi, m_dfYieldingStress, dfAg, NumberOfIdenticalConnObjs));
                // The load P is passed first and the factored capacity second.
                state |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * NumberOfIdenticalConnObjs * 0.6 * m_dfYieldingStress * dfAg);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaVals"],
                                                         P, m_dfYieldingStress, dfAg, dfOmega, NumberOfIdenticalConnObjs));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs * 0.6 * m_dfYieldingStress * dfAg / dfOmega);
            }

            return state;
        }


        //Checking bolted ultimate shear strength
        //AISC 360 Table J4.3
        private CheckState Check_ShearRuptureStrength(double P)
        {
            CheckState state = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2.0;

            // Net area deducts nv holes, each hole's vertical length plus the safety tolerance,
            // from the length. Example: length 8.5, nv 3, hole 0.8125, tolerance 0.0625 give 8.5 -
            // 3 * 0.875 = 5.875, times thickness 0.25 gives 1.46875.
            double dfAn = (m_dfAngleLength - m_BoltPattern.nv * (m_BoltPattern.Hole.VertLength[ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfAngleThickness;



            AddReportLine(Prompts.Instance["JCheck_NetAreaFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_NetAreaFormulaVals"],
                                                        dfAn,
                                                        m_dfAngleLength, m_BoltPattern.nv, m_BoltPattern.Hole.VertLength[ConnObjIndex], m_BoltPattern.Hole.SafetyTolerance, m_dfAngleThickness));

            if (m_CheckStandard == NAStandard.kAISC)//LRFD
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_ShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearRuptureStrengthFormulaVals"],
                                            P, dfPhi, m_dfTensileStrength, dfAn, NumberOfIdenticalConnObjs));
                // Uses the tensile strength and net area in place of the yield stress and gross
                // area used for shear yielding.
                state |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * NumberOfIdenticalConnObjs * 0.6 * m_dfTensileStrength * dfAn);

            }
            else//ASD
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_ShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearRuptureStrengthFormulaVals"],
                                           P, m_dfTensileStrength, dfAn, dfOmega, NumberOfIdenticalConnObjs));

                state |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs * 0.6 * m_dfTensileStrength * dfAn / dfOmega);
            }

            return state;
        }


        //Checking bolted block shear strength
        //AISC 360 J4.3
        private CheckState Check_BlockShearRuptureStrength(double P)
        {
            // Block shear follows a path down the bolt line from the top edge distance evT and
            // across to the edge distance ehR. Rn is the smaller of a fracture and a yield variant
            // that share the same tension term.
            CheckState state = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2.0;

            //net area subject to shear
            double dfAnv = (m_dfAngleLength - m_BoltPattern.evT - (m_BoltPattern.nv - 0.5) * (m_BoltPattern.Hole.VertLength[ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfAngleThickness;

            //net area subject to tension
            double dfAnt = (m_BoltPattern.ehR + (m_BoltPattern.nh - 1) * m_BoltPattern.sh - (m_BoltPattern.nh - 0.5) * (m_BoltPattern.Hole.HorizLength[ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfAngleThickness;

            //Factor to allow for non-uniform tension stress distribution
            double Ubs = 1.0;
            // Ubs stays 1.0 for a single bolt column and drops to 0.5 for two or more columns.
            if (m_BoltPattern.nh > 1)
                Ubs = 0.5;

            //Gross area subject to shear
            double dfAgv = (m_dfAngleLength - m_BoltPattern.evT) * m_dfAngleThickness;

            // Both variants scale by NumberOfIdenticalConnObjs and share Ubs * Fu * Ant, so only
            // their shear terms, 0.6 * Fu * Anv against 0.6 * Fy * Agv, decide which one is
            // smaller.
            double dfFacture = NumberOfIdenticalConnObjs * (0.6 * m_dfTensileStrength * dfAnv + Ubs * m_dfTensileStrength * dfAnt);
            double dfYield = NumberOfIdenticalConnObjs * (0.6 * m_dfYieldingStress * dfAgv + Ubs * m_dfTensileStrength * dfAnt);

            double Rn = Math.Min(dfFacture, dfYield);

            //P_Block_shear_yielding_strength
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormulaVals"],
                                                            Rn,
                                                            m_dfTensileStrength, dfAnv, Ubs, dfAnt,
                                                            m_dfYieldingStress, dfAgv, NumberOfIdenticalConnObjs));
            // Passes the two candidates to the report's comparison helper; its result is not
            // combined into state, so only the final P check below affects the return value.
            m_Report.Inequality2_GO("Inequality_Force", dfFacture, dfYield);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"],
                                                            dfFacture, dfYield, Rn));

            if (m_CheckStandard == NAStandard.kAISC)//LRFD
            {

                AddReportLine(Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormulaVals"],
                                            P, dfPhi, Rn));

                state |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * Rn);

            }
            else//ASD
            {

                AddReportLine(Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormulaVals"],
                                            P, Rn, dfOmega));

                state |= m_Report.Inequality1_GR("Inequality_Force", P, Rn / dfOmega);

            }

            return state;

        }

        //Section J3.4
        private CheckState VerifyConditions()
        {
            // Writes its own section heading regardless of UseSubSections and returns only the
            // state of the single length inequality.
            CheckState state = CheckState.kOK;

            AddReportSection(Prompts.Instance["Conditions"]);

            //Angle length should be half of beam height
            AddReportLine(Prompts.Instance["Conditions_MinAngleLength"]);
            // Half the beam height is passed first and the angle length second. Example: beam
            // height 18 gives 9, to be compared with the angle length.
            state |= m_Report.Inequality1_GR("Inequality_Distance", m_dfBeamHeight / 2.0, m_dfAngleLength);

            return state;
        }

        /// <summary>
        /// Read when the net areas are computed, so it must be set before Check.
        /// </summary>
        public Int32 ConnObjIndex
        {
            get { return m_nConnObjIndex; }
            set { m_nConnObjIndex = value; }
        }

        /// <summary>
        /// Scales every capacity in all three strength checks.
        /// </summary>
        public Int32 NumberOfIdenticalConnObjs
        {
            get { return m_nNumberOfIdenticalConnObjs; }
            set { m_nNumberOfIdenticalConnObjs = value; }
        }

        /// <summary>
        /// Also controls whether the strength checks use AddReportSection or AddReportSubSection.
        /// </summary>
        public bool UseSubSections
        {
            get { return m_bUseSubSections; }
            set { m_bUseSubSections = value; }
        }
    }
}
