/*
 * Checks a flange splice plate against an axial force P and writes each step of the calculation
 * into a JointDesignReport. Check runs tension yielding, then tension rupture and block rupture
 * when the bolt pattern has at least one row and one column, and always finishes with compressive
 * strength. Up to two extra plates of equal size can be included through AddPlateHeight and
 * AddPlateThickness, and each of their areas is counted twice. DistBtwCenterBolts gives the
 * buckling length for the compression check. Each step compares P with phi times nominal under
 * LRFD, otherwise with nominal over Omega, and ORs its CheckState into the result.
 */
using System;
using System.Linq;

namespace CyvaBex
{
    class PlateStrengthCheck_FlangeSplice 
    {
        private JointDesignReport m_Report;
        private UnitFormattableString m_UnitFormattableString;
        private NAStandard m_CheckStandard;
        private RectangularBoltPattern m_BoltPattern;
        private DesignSystem m_DesignSystem;
        private double m_dfThickness;
        private Material m_PlateMaterial;
        private double m_dfBeamThickness;
        private double m_dfHeight;
        private int m_nConnObjIndex;
        private int m_nNumberOfIdenticalConnObjs;
        /// <summary>
        /// The extra plate size and the bolt distance start at zero, which means no extra plates
        /// and zero buckling length; they are changed only through their properties.
        /// </summary>
        private double m_dfAddPlateHeight;
        private double m_dfAddPlateThickness;
        private double m_dfDistBtwCenterBolts;
        /// <summary>
        /// Unlike the plain plate check, this one keeps the Material itself, and it reads Fy, Fu
        /// and E from that object each time a check runs.
        /// </summary>
        public PlateStrengthCheck_FlangeSplice(UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard, RectangularBoltPattern BoltPattern, DesignSystem _DesignSystem, double Thickness, double BeamThickness, double Height, Material plateMaterial)
        {
            m_Report = Report;
            m_dfThickness = Thickness;
            m_dfHeight = Height;
            m_PlateMaterial = plateMaterial;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_CheckStandard = CheckStandard;
            m_BoltPattern = BoltPattern;
            m_DesignSystem = _DesignSystem;
            m_nConnObjIndex = 0;
            m_nNumberOfIdenticalConnObjs = 1;
            m_dfBeamThickness = BeamThickness;

            m_dfAddPlateHeight = 0;
            m_dfAddPlateThickness = 0;
            m_dfDistBtwCenterBolts = 0;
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
        /// The properties for the extra plates and for DistBtwCenterBolts must be set before this
        /// call, because every step reads them.
        /// </summary>
        public CheckState Check(double P)
        {
            CheckState state = CheckState.kOK;
            AddReportSection(Prompts.Instance["JCheck_TensionYieldingStrength"]);
            state |= Check_TensionYieldingStrength(P);
            if (m_BoltPattern.nv > 0 && m_BoltPattern.nh > 0)
            {
                AddReportSection(Prompts.Instance["JCheck_TensionRuptureStrength"]);
                state |= Check_TensionRuptureStrength(P);
                AddReportSection(Prompts.Instance["JCheck_BlockShearRuptureStrength"]);
                state |= Check_BlockTensionRuptureStrength(P);
            } 
            // The compression check runs whether or not the bolt pattern has any rows or columns.
            AddReportSection(Prompts.Instance["JCheck_CompresiveStrength"]);
            state |= Check_CompressiveStrength(P);
            return state;
        }
        private CheckState Check_TensionYieldingStrength(double P)
        {
            CheckState state = CheckState.kOK;
            double Fi = 0.90;
            double Omega = 1.67;
            // The extra plates are counted twice. For example, 200 × 12 + 2 × 100 × 10 = 2400 +
            // 2000 = 4400.
            double Ag = m_dfHeight * m_dfThickness + 2 * m_dfAddPlateHeight * m_dfAddPlateThickness;

            // The extended formula text is shown only when the extra plate area is positive and
            // not approximately zero. Otherwise the plain gross-area text is shown, even though Ag
            // uses the same sum.
            if (m_dfAddPlateHeight*m_dfAddPlateThickness > 0 &&
                !Utils.Equals(m_dfAddPlateHeight * m_dfAddPlateThickness, 0))
            {
                AddReportLine(Prompts.Instance["JCheck_GrossAreaExFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_GrossAreaExFormulaVals"],
                                                                    Ag,
                                                                    m_dfHeight,
                                                                    m_dfThickness,
                                                                    m_dfAddPlateHeight,
                                                                    m_dfAddPlateThickness));
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_GrossAreaFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_GrossAreaFormulaVals"],
                                                                    Ag,
                                                                    m_dfHeight,
                                                                    m_dfThickness));
            }
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_TensionYieldingStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_TensionYieldingStrengthFormulaVals"], 
                    P, 
                    Fi, 
                    m_PlateMaterial.Fy, 
                    Ag));
                // Tension yielding under LRFD is 0.90 × Fy × Ag. With Fy 250 and Ag 4400 this is
                // 990000.
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Fi * m_PlateMaterial.Fy * Ag);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_TensionYieldingStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_TensionYieldingStrengthFormulaVals"], 
                    P, 
                    m_PlateMaterial.Fy, 
                    Ag, 
                    Omega));
                // The ASD capacity divides Fy × Ag by 1.67.
                state |= m_Report.Inequality1_GR("Inequality_Force", P, m_PlateMaterial.Fy * Ag / Omega);
            }
            return state;
        }

        private CheckState Check_TensionRuptureStrength(double P)
        {
            CheckState state = CheckState.kOK;
            double Fi = 0.75;
            double Omega = 2.00;
            // Both areas stay 0 unless they are assigned below. So with no extra plates, Anv_Ex
            // adds nothing to the total.
            double Anv = 0;
            double Anv_Ex = 0;

            if (m_DesignSystem == DesignSystem.ISO)
            {
                // The result is the smaller of 0.85·t·h and t times h minus nv oversized
                // holes, each of hole + 2 mm in the ISO case. Only hole entry 0 is
                // used, whatever ConnObjIndex says.
                Anv = Math.Min(0.85 * m_dfThickness * m_dfHeight, (m_dfHeight - (m_BoltPattern.nv) * (m_BoltPattern.Hole.VertLength[0] + 2)) * m_dfThickness);
            }
            else
            {
                // Outside ISO each hole is widened by 1.5875 instead of 2. For example, h 200, nv
                // 4, hole 22 and t 12 give (200 − 4 × 23.5875) × 12 = 1267.8, which is smaller
                // than 0.85 × 12 × 200 = 2040, so 1267.8 is used.
                Anv = Math.Min(0.85 * m_dfThickness * m_dfHeight, (m_dfHeight - (m_BoltPattern.nv) * (m_BoltPattern.Hole.VertLength[0] + 1.5875)) * m_dfThickness);
            }
            // The extra plate net area is computed only when both its thickness and its height are
            // positive and not approximately zero.
            if (m_dfAddPlateThickness > 0 &&
                !Utils.Equals(m_dfAddPlateThickness, 0) &&
                m_dfAddPlateHeight > 0 &&
                !Utils.Equals(m_dfAddPlateHeight, 0))
            {
                if (m_DesignSystem == DesignSystem.ISO)
                {
                    // Each extra plate reads hole entry 2 and deducts nv / 2.0 holes; the division
                    // is done in floating point, so an odd nv gives a half hole.
                    Anv_Ex = Math.Min(0.85 * m_dfAddPlateThickness * m_dfAddPlateHeight,
                                      (m_dfAddPlateHeight - (m_BoltPattern.nv) / 2.0 * (m_BoltPattern.Hole.VertLength[2] + 2)) * m_dfAddPlateThickness);
                }
                else
                {
                    Anv_Ex = Math.Min(0.85 * m_dfAddPlateThickness * m_dfAddPlateHeight,
                                      (m_dfAddPlateHeight - (m_BoltPattern.nv) / 2.0 * (m_BoltPattern.Hole.VertLength[2] + 1.5875)) * m_dfAddPlateThickness);
                }
            }

            // Two extra plates are assumed, so the extra net area is doubled before it is added to
            // the main plate.
            double Anv_Tot = Anv + 2 * Anv_Ex;
            AddReportLine(Prompts.Instance["JCheck_NetAreaExFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_NetAreaExFormulaVals"],
                                                                    Anv_Tot,
                                                                    Anv,
                                                                    Anv_Ex));
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_TensionRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_TensionRuptureStrengthFormulaVals"], 
                    P, 
                    Fi, 
                    m_PlateMaterial.Fu, 
                    Anv_Tot));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Fi * m_PlateMaterial.Fu * Anv_Tot);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_TensionRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_TensionRuptureStrengthFormulaVals"], 
                    P, 
                    m_PlateMaterial.Fu, 
                    Anv_Tot, 
                    Omega));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, m_PlateMaterial.Fu * Anv_Tot / Omega);
            }
            return state;
        }
        private CheckState Check_BlockTensionRuptureStrength(double P)
        {
            CheckState state = CheckState.kOK;
            double Fi = 0.75;
            double Omega = 2.00;
            // The main plate always has two tension paths. The extra plates have one, or two when
            // there are more than three bolt rows.
            int nShearPath = 2;
            int nShearPath_Ex = 1;

            if (3 < m_BoltPattern.nv)
            {
                nShearPath_Ex = 2;
            }
            double Ant = 0;
            double Ant_Ex = 0;
            if (m_DesignSystem == DesignSystem.ISO)
            {

                // Here the holes are sized from the bolt diameter plus 2, not from the Hole
                // lengths. For example, nh 2, sh 70, ehR 40, d 20 and t 12 give 2 × (70 + 40 − 1.5
                // × 22) × 12 = 1848.
                Ant = nShearPath * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR - (m_BoltPattern.nh - 0.5) * (m_BoltPattern.BoltDiameter + 2)) * m_dfThickness;
                Ant_Ex = nShearPath_Ex * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR - (m_BoltPattern.nh - 0.5) * (m_BoltPattern.BoltDiameter + 2)) * m_dfAddPlateThickness;
            }
            else
            {
                Ant = nShearPath * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR - (m_BoltPattern.nh - 0.5) * (m_BoltPattern.BoltDiameter + 1.5875)) * m_dfThickness;
                Ant_Ex = nShearPath_Ex * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR - (m_BoltPattern.nh - 0.5) * (m_BoltPattern.BoltDiameter + 1.5875)) * m_dfAddPlateThickness;
            }
            // As in the rupture check, the extra plate contribution is doubled to account for two
            // plates.
            double Ant_Total = Ant + 2 * Ant_Ex;
            double Ubs = 1.00;
            // Ubs is 0.5 for more than one bolt column and 1.0 otherwise.
            if (m_BoltPattern.nh > 1)
                Ubs = 0.5;
            double Agv, Agv_Ex;
            if (m_DesignSystem == DesignSystem.ISO)
            {
                // The shear length is the smaller of two candidates. One is the sum of both
                // vertical edge distances minus one hole. The other is the height minus those edge
                // distances and nv − 1 bolt diameters.
                Agv = Math.Min(m_BoltPattern.evT + m_BoltPattern.evB - (m_BoltPattern.BoltDiameter + 2), m_dfHeight - m_BoltPattern.evT - m_BoltPattern.evB - (m_BoltPattern.nv - 1) * m_BoltPattern.BoltDiameter) * m_dfThickness;
                // The extra plate variant uses nv / 2 − 1 bolt diameters and the extra plate
                // height and thickness.
                Agv_Ex = Math.Min(m_BoltPattern.evT + m_BoltPattern.evB - (m_BoltPattern.BoltDiameter + 2), m_dfAddPlateHeight - m_BoltPattern.evT - m_BoltPattern.evB - (m_BoltPattern.nv / 2 - 1) * m_BoltPattern.BoltDiameter) * m_dfAddPlateThickness;
            }
            else
            {
                Agv = Math.Min(m_BoltPattern.evT + m_BoltPattern.evB - (m_BoltPattern.BoltDiameter + 1.5875), m_dfHeight - m_BoltPattern.evT - m_BoltPattern.evB - (m_BoltPattern.nv - 1) * m_BoltPattern.BoltDiameter) * m_dfThickness;
                Agv_Ex = Math.Min(m_BoltPattern.evT + m_BoltPattern.evB - (m_BoltPattern.BoltDiameter + 1.5875), m_dfAddPlateHeight - m_BoltPattern.evT - m_BoltPattern.evB - (m_BoltPattern.nv / 2 - 1) * m_BoltPattern.BoltDiameter) * m_dfAddPlateThickness;
            }
            double Agv_Total = Agv + 2 * Agv_Ex;
            // The gross tension area is the net tension length with no hole deduction, multiplied
            // by the number of paths.
            double Agt = nShearPath * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR) * m_dfThickness;
            double Agt_Ex = nShearPath_Ex * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR) * m_dfAddPlateThickness;
            double Agt_Total = Agt + 2 * Agt_Ex;
            // Both expressions share the Ubs × Fu × Agv_Total term and differ only in the first
            // term. Both are multiplied by NumberOfIdenticalConnObjs.
            double Rn1 = NumberOfIdenticalConnObjs * (0.6 * m_PlateMaterial.Fu * Ant_Total + Ubs * m_PlateMaterial.Fu * Agv_Total);
            double Rn2 = NumberOfIdenticalConnObjs * (0.6 * m_PlateMaterial.Fy * Agt_Total + Ubs * m_PlateMaterial.Fu * Agv_Total);
            // The smaller of Rn1 and Rn2 governs and is what the LRFD or ASD comparison uses.
            double Rn = Math.Min(Rn1, Rn2);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormulaVals"],
                                                                    Rn,
                                                                    m_PlateMaterial.Fu,
                                                                    Ant_Total,
                                                                    Ubs,
                                                                    Agv_Total,
                                                                    m_PlateMaterial.Fy,
                                                                    Agt_Total,
                                                                    NumberOfIdenticalConnObjs));
            // The value this call returns is not stored, so only the comparisons at the end of the
            // method affect state.
            m_Report.Inequality2_GO("Inequality_Force", Rn1, Rn2);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"], Rn1, Rn2, Rn));
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_BlockTensionRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BlockTensionRuptureStrengthFormulaVals"], P, Fi, Rn));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Fi * Rn);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_BlockTensionRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BlockTensionRuptureStrengthFormulaVals"], P, Rn, Omega));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Rn / Omega);
            }
            return state;
        }
        private CheckState Check_CompressiveStrength(double P)
        {
            CheckState state = CheckState.kOK;
            double Fi = 0.9;
            double Omega = 1.67;
            // The compression area is the main plate alone; the extra plates are not added.
            double a = m_dfThickness * m_dfHeight;
            double Fcr;
            double KFactor = 0.65;
            double L = m_dfDistBtwCenterBolts;
            // This is the radius of gyration of a rectangle about its thin axis, t / √12. For t 12
            // it is about 3.464.
            double r = m_dfThickness / Math.Pow(12, 0.5);
            // Elastic buckling stress is π² × E / (K L / r)². When L is 0, the default, the
            // divisor is 0 and double arithmetic gives infinity, but then the first branch below
            // applies, and Fe is not used there.
            double Fe = Math.Pow(3.1415927, 2) * m_PlateMaterial.E / Math.Pow(KFactor * L / r, 2);
            // For K L / r of 25 or less, buckling is ignored and Fcr is Fy. For example, L 100 and
            // r 3.464 give 0.65 × 100 / 3.464 ≈ 18.8, which falls in this case.
            if (KFactor * L / r < 25 || Utils.Equals(KFactor * L / r, 25))
            {
                Fcr = m_PlateMaterial.Fy;
            }
            else if (KFactor * L / r < 4.71 * Math.Pow(m_PlateMaterial.E / m_PlateMaterial.Fy, 0.5) || Utils.Equals(KFactor * L / r, 4.71 * Math.Pow(m_PlateMaterial.E / m_PlateMaterial.Fy, 0.5)))
            {
                // This inelastic range ends at 4.71 × √(E / Fy). With E 200000 and Fy 250 the
                // limit is about 133.2.
                Fcr = Math.Pow(0.658, m_PlateMaterial.Fy / Fe) * m_PlateMaterial.Fy;
            }
            else
            {
                // Beyond that limit the elastic value 0.877 × Fe is used.
                Fcr = 0.877 * Fe;
            }
            // The nominal compressive strength is Fcr times the plate area.
            double Pn = Fcr * a;
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_CompressiveStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_CompressiveStrengthFormulaVals"], P, Fi, Pn));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Fi * Pn);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_CompressiveStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_CompressiveStrengthFormulaVals"], P, Pn, Omega));
                state |= m_Report.Inequality1_GR("Inequality_Force", P, Pn / Omega);
            }
            return state;
        }
        private CheckState VerifyConditions()
        {
            CheckState state = CheckState.kOK;
            AddReportSection(Prompts.Instance["Conditions"]);

            double dfMinMaterialThick = 10.00;
            double dfMinDistEdgeHole = m_BoltPattern.BoltDiameter / 2 + m_BoltPattern.Hole.SafetyTolerance;
            if (m_DesignSystem == DesignSystem.Imperial)
            {
                dfMinMaterialThick = 3.0 / 8 * 25.4;
            }
            AddReportLine(Prompts.Instance["Conditions_Plate_MinThickness"]);
            state |= m_Report.Inequality1_GR("Inequality_Distance", dfMinMaterialThick, m_dfThickness);
            AddReportLine(Prompts.Instance["Conditions_Plate_MaxThickness"]);
            state |= m_Report.Inequality1_GR("Inequality_Distance", Math.Min(m_dfThickness, m_dfBeamThickness), dfMinDistEdgeHole);
            return state;
        }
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

        /// <summary>
        /// This is the thickness of each of the two extra plates. While it is 0, the extra terms
        /// drop out of the yielding and rupture areas.
        /// </summary>
        public double AddPlateThickness
        {
            get
            {
                return m_dfAddPlateThickness;
            }
            set
            {
                m_dfAddPlateThickness = value;
            }
        }
        /// <summary>
        /// This is the height of each extra plate. Together with AddPlateThickness it decides
        /// whether the extended gross-area text is reported.
        /// </summary>
        public double AddPlateHeight
        {
            get
            {
                return m_dfAddPlateHeight;
            }
            set
            {
                m_dfAddPlateHeight = value;
            }
        }
        /// <summary>
        /// This value is the unbraced length L in the compression check, so it must be in the same
        /// length unit as the plate thickness.
        /// </summary>
        public double DistBtwCenterBolts
        {
            get
            {
                return m_dfDistBtwCenterBolts;
            }
            set
            {
                m_dfDistBtwCenterBolts = value;
            }
        }
    }
}
