/*
 * Checks a bolted plate against a shear force P and writes every step of the calculation into a
 * JointDesignReport. Check first runs VerifyConditions, then shear yielding, and only when the
 * bolt pattern has at least one row and one column does it run shear rupture and block shear
 * rupture. Each strength step writes a formula line and a filled-in values line, then compares P
 * with a capacity: phi times nominal under LRFD, otherwise nominal divided by Omega. Every step
 * returns a CheckState that is OR-ed into the overall result, and ConnObjIndex and
 * NumberOfIdenticalConnObjs should be set before Check because each step reads them.
 */
using System;
using System.Linq;
namespace CyvaBex
{
    class PlateStrengthCheck
    {
        private JointDesignReport m_Report;
        private UnitFormattableString m_UnitFormattableString;
        private NAStandard m_CheckStandard;
        private RectangularBoltPattern m_BoltPattern;
        private DesignSystem m_DesignSystem;
        /// <summary>
        /// Plate and beam dimensions and the two material strengths are taken once in the
        /// constructor, so the checks use the values the Material held at that moment.
        /// </summary>
        private double m_dfThickness;
        private double m_dfBeamThickness;
        private double m_dfYieldingStress;
        private double m_dfTensileStrength;
        private double m_dfHeight;
        /// <summary>
        /// Selects which entry of Hole.VertLength and Hole.HorizLength the rupture checks use; it
        /// starts at 0.
        /// </summary>
        private int m_nConnObjIndex;
        /// <summary>
        /// Multiplies every nominal capacity; it starts at 1, so one connection object is assumed
        /// unless the caller sets it.
        /// </summary>
        private int m_nNumberOfIdenticalConnObjs;
        public PlateStrengthCheck(UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard, RectangularBoltPattern BoltPattern, DesignSystem _DesignSystem, double Thickness, double BeamThickness, double Height, Material plateMaterial)
        {
            m_Report = Report;
            m_dfThickness = Thickness;
            m_dfHeight = Height;
            m_dfTensileStrength = plateMaterial.Fu;
            m_dfYieldingStress = plateMaterial.Fy;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_CheckStandard = CheckStandard;
            m_BoltPattern = BoltPattern;
            m_DesignSystem = _DesignSystem;
            m_nConnObjIndex = 0;
            m_nNumberOfIdenticalConnObjs = 1;
            m_dfBeamThickness = BeamThickness;
        }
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
        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }
        /// <summary>
        /// P is the design force that every capacity is compared with, and it must be in the same
        /// units as the strengths times the areas.
        /// </summary>
        public CheckState Check(double P)
        {
            // The results are combined with a bitwise OR, so a flag raised by any sub-check stays
            // in the returned state.
            CheckState state = CheckState.kOK;
            state |= VerifyConditions();

            AddReportSection(Prompts.Instance["JCheck_ShearYieldingStrength"]);
            state |= Check_ShearYieldingStrength(P);
            // With no bolt rows or columns there are no holes to deduct, so only the gross-section
            // yielding check is reported.
            if (m_BoltPattern.nv > 0 && m_BoltPattern.nh > 0)
            {
                AddReportSection(Prompts.Instance["JCheck_ShearRuptureStrength"]);
                state |= Check_ShearRuptureStrength(P);
                AddReportSection(Prompts.Instance["JCheck_BlockShearRuptureStrength"]);
                state |= Check_BlockShearRuptureStrength(P);
            }
            return state;
        }
        private CheckState Check_ShearYieldingStrength(double P)
        {
            CheckState state = CheckState.kOK;
            double Fi = 1.00;
            double Omega = 1.50;
            // Gross shear area is height times thickness, for example 300 × 10 = 3000.
            double Ag = m_dfHeight * m_dfThickness;
            AddReportLine(Prompts.Instance["JCheck_GrossAreaFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_GrossAreaFormulaVals"],
                                                                    Ag,
                                                                    m_dfHeight,
                                                                    m_dfThickness));
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaVals"], P, Fi, m_dfYieldingStress, Ag, NumberOfIdenticalConnObjs));
                // LRFD capacity is phi × n × 0.60 × Fy × Ag; with Fy 250, n 1 and Ag 3000 this
                // gives 1.0 × 0.6 × 250 × 3000 = 450000.
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Fi * NumberOfIdenticalConnObjs * 0.60 * m_dfYieldingStress * Ag);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaVals"], P, m_dfYieldingStress, Ag, Omega, NumberOfIdenticalConnObjs));
                // ASD uses the same nominal strength divided by Omega 1.5; with the numbers above
                // this is 450000 / 1.5 = 300000.
                state |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs * 0.60 * m_dfYieldingStress * Ag / Omega);
            }
            return state;
        }
        private CheckState Check_ShearRuptureStrength(double P)
        {
            CheckState state = CheckState.kOK;
            double Fi = 0.75;
            double Omega = 2.00;
            // The net area removes nv holes, each sized as the vertical hole length plus the
            // tolerance. For example, height 300, nv 3, hole 22 and tolerance 2 give (300 − 3 ×
            // 24) × 10 = 2280.
            double Anv = (m_dfHeight - (m_BoltPattern.nv) * (m_BoltPattern.Hole.VertLength[this.ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfThickness;
            AddReportLine(Prompts.Instance["JCheck_NetAreaFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_NetAreaFormulaVals"],
                                                                    Anv,
                                                                    m_dfHeight,
                                                                    m_BoltPattern.nv,
                                                                    m_BoltPattern.Hole.VertLength[this.ConnObjIndex],
                                                                    m_BoltPattern.Hole.SafetyTolerance,
                                                                    m_dfThickness));
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_ShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearRuptureStrengthFormulaVals"], P, Fi, m_dfTensileStrength, Anv, NumberOfIdenticalConnObjs));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Fi * NumberOfIdenticalConnObjs * 0.6 * m_dfTensileStrength * Anv);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_ShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearRuptureStrengthFormulaVals"], P, m_dfTensileStrength, Anv, Omega, NumberOfIdenticalConnObjs));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs * 0.6 * m_dfTensileStrength * Anv / Omega);
            }
            return state;
        }
        private CheckState Check_BlockShearRuptureStrength(double P)
        {
            CheckState state = CheckState.kOK;
            double Fi = 0.75;
            double Omega = 2.00;
            // Measured from the top edge distance down, this area deducts nv − 0.5 holes because
            // the last hole on the shear line is cut only halfway.
            double Agv = (m_dfHeight - m_BoltPattern.evT - (m_BoltPattern.nv - 0.5) * (m_BoltPattern.Hole.VertLength[this.ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfThickness;
            double Ubs = 1.00;
            // Ubs drops to 0.5 as soon as there is more than one bolt column, and stays 1.0 for a
            // single column.
            if (m_BoltPattern.nh > 1)
                Ubs = 0.5;
            // The tension length runs from the right edge across nh − 1 spacings and deducts nh −
            // 0.5 horizontal holes. With nh 1, ehR 40, hole 22, tolerance 2 and t 10 it is (40 −
            // 0.5 × 24) × 10 = 280.
            double Ant = (m_BoltPattern.ehR + (m_BoltPattern.nh - 1) * m_BoltPattern.sh - (m_BoltPattern.nh - 0.5) * (m_BoltPattern.Hole.HorizLength[this.ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfThickness;
            // This gross area deducts only the top edge distance and no holes.
            double Agt = (m_dfHeight - m_BoltPattern.evT) * m_dfThickness;
            double Rn1 = NumberOfIdenticalConnObjs * (0.6 * m_dfTensileStrength * Agv + Ubs * m_dfTensileStrength * Ant);
            double Rn2 = NumberOfIdenticalConnObjs * (0.6 * m_dfYieldingStress * Agt + Ubs * m_dfTensileStrength * Ant);
            // The governing nominal strength is the smaller of the two block-shear expressions,
            // and both already include NumberOfIdenticalConnObjs.
            double Rn = Math.Min(Rn1, Rn2);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormulaVals"],
                                                                    Rn,
                                                                    m_dfTensileStrength,
                                                                    Agv,
                                                                    Ubs,
                                                                    Ant,
                                                                    m_dfYieldingStress,
                                                                    Agt,
                                                                    NumberOfIdenticalConnObjs));
            // The value this call returns is not OR-ed into state, so the Rn1 versus Rn2
            // comparison does not change the result of the check.
            m_Report.Inequality2_GO("Inequality_Force", Rn1, Rn2);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"], Rn1, Rn2, Rn));
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormulaVals"], P, Fi, Rn));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Fi * Rn);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormulaVals"], P, Rn, Omega));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Rn / Omega);
            }
            return state;
        }
        private CheckState VerifyConditions()
        {
            CheckState state = CheckState.kOK;
            AddReportSection(Prompts.Instance["Conditions"]);

            // The least allowed value is half the bolt diameter plus the hole tolerance, for
            // example 20 / 2 + 2 = 12.
            double dfMinDistEdgeHole = m_BoltPattern.BoltDiameter / 2 + m_BoltPattern.Hole.SafetyTolerance;
            AddReportLine(Prompts.Instance["Conditions_Plate_MaxThickness"]);
            // The thinner of the plate and the beam is the value compared with that limit.
            state |= m_Report.Inequality1_GR("Inequality_Distance", Math.Min(m_dfThickness, m_dfBeamThickness), dfMinDistEdgeHole);
            return state;
        }
        /// <summary>
        /// Read as an array index by the rupture checks, so it must be a valid index into the hole
        /// length arrays.
        /// </summary>
        public int ConnObjIndex
        {
            get
            {
                return m_nConnObjIndex;
            }
            set
            {
                m_nConnObjIndex = value;
            }
        }
        /// <summary>
        /// Scales the capacities in all three strength checks of this class.
        /// </summary>
        public int NumberOfIdenticalConnObjs
        {
            get
            {
                return m_nNumberOfIdenticalConnObjs;
            }
            set
            {
                m_nNumberOfIdenticalConnObjs = value;
            }
        }
    }
}
