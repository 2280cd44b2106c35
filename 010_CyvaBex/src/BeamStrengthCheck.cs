/*
 * Runs strength checks on a bolted beam joint and writes each step into a design report. The
 * covered checks are shear yielding, shear rupture, block shear rupture and, through a separate
 * public call, block tension rupture. The constructor captures the plate geometry, the material
 * strengths and the bolt pattern, and Check runs the sub-checks in a fixed order, opening a report
 * section before each one and OR-ing every returned CheckState into one result. Each sub-check
 * computes an area, writes the formula and its values through prompt keys, then compares the load
 * P with an LRFD capacity (phi times nominal) or, for any other standard, an ASD capacity (nominal
 * over omega). BoltHole holds per-connected-object hole sizes, which the rupture checks read at
 * ConnObjIndex.
 */
using System;
using System.Windows.Forms;
using DSCPROFILESACCESSCOMLib;
using DSCGEOMCOMLib;

namespace CyvaBex
{
    class BeamStrengthCheck
    {
        /// <summary>
        /// All text and inequality results of the checks go here, in the order the methods call
        /// into it.
        /// </summary>
        private JointDesignReport m_Report;
        private UnitFormattableString m_UnitFormattableString;
        private NAStandard m_CheckStandard;
        private RectangularBoltPattern m_BoltPattern;
        private DesignSystem m_DesignSystem;
        private double m_dfThickness;
        private double m_dfConnObjThickness;
        private double m_dfYieldingStress;
        private double m_dfTensileStrength;
        private double m_dfHeight;
        /// <summary>
        /// Both offsets are added to the top and left edge distances, but only in the block shear
        /// rupture check; the constructor starts them at zero.
        /// </summary>
        private double m_dfBoltVerticalTopOffset;
        private double m_dfBoltHorizontalLeftOffset;
        /// <summary>
        /// Index into the BoltHole per-object arrays; with the default of 1 those arrays need at
        /// least two entries.
        /// </summary>
        private int m_nConnObjIndex;
        private bool m_bCheckBlockShearRuptureStrength;
        private NAJoints m_NAJoint;
        /// <summary>
        /// Only Fu and Fy are read from the material; ConnObjThickness is used only by
        /// VerifyConditions, while every area uses Thickness.
        /// </summary>
        public BeamStrengthCheck(NAJoints JointName, UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard, RectangularBoltPattern BoltPattern, DesignSystem _DesignSystem, //This one takes into account the Joint name
                                    double Thickness, double ConnObjThickness, double Height, Material beamMaterial, bool bCheckBlockShearRuptureStrength)
        {
            m_NAJoint = JointName;
            m_Report = Report;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_DesignSystem = _DesignSystem;
            m_dfThickness = Thickness ;
            m_dfHeight = Height;
            m_dfTensileStrength = beamMaterial.Fu;
            m_dfYieldingStress = beamMaterial.Fy;
            m_CheckStandard = CheckStandard;
            m_BoltPattern = BoltPattern;
            m_nConnObjIndex = 1;
            m_dfConnObjThickness = ConnObjThickness;
            m_bCheckBlockShearRuptureStrength = bCheckBlockShearRuptureStrength;
            m_dfBoltVerticalTopOffset = 0;
            m_dfBoltHorizontalLeftOffset = 0;
        }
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
        public double BoltVerticalTopOffset
        {
            get { return m_dfBoltVerticalTopOffset; }
            set { m_dfBoltVerticalTopOffset = value; }
        }
        public double BoltHorizontalLeftOffset
        {
            get { return m_dfBoltHorizontalLeftOffset; }
            set { m_dfBoltHorizontalLeftOffset = value; }
        }
        /// <summary>
        /// P is the applied force that every capacity is compared against; because results are
        /// OR-ed, a flag raised by one sub-check stays set through the later ones.
        /// </summary>
        public CheckState Check(double P)
        {
           
            CheckState iState = CheckState.kOK;

            // The plate thickness condition is checked only for these two joint types.
            if (m_NAJoint == NAJoints.BeamSplice || m_NAJoint == NAJoints.ThroughPlate)
            {
                iState |= VerifyConditions();
            }

            AddReportSection(Prompts.Instance["JCheck_ShearYieldingStrength"]);
            iState |= Check_ShearYieldingStrength(P);
            // The rupture checks need at least one bolt row and one bolt column; with nv or nh at
            // zero only shear yielding is reported.
            if (m_BoltPattern.nv > 0 && m_BoltPattern.nh > 0)
            {
                AddReportSection(Prompts.Instance["JCheck_ShearRuptureStrength"]);
                iState |= Check_ShearRuptureStrength(P);

                // Block shear needs the constructor flag in addition to a non-empty bolt pattern.
                if (m_bCheckBlockShearRuptureStrength)
                {
                    AddReportSection(Prompts.Instance["JCheck_BlockShearRuptureStrength"]);
                    iState |= Check_BlockShearRuptureStrength(P);
                }
            }
            return iState;
        }
        /// <summary>
        /// Uses the gross area, Height times Thickness, with no hole deduction; for example 300 by
        /// 10 gives Ag = 3000.
        /// </summary>
        private CheckState Check_ShearYieldingStrength(double P)
        {
           
            CheckState iState = CheckState.kOK;
            double dfPhi = 1;
            double dfOmega = 1.50;
            double dfAg = m_dfHeight * m_dfThickness;
            AddReportLine(Prompts.Instance["JCheck_GrossAreaFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_GrossAreaFormulaVals"], dfAg,m_dfHeight,m_dfThickness));
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormula1Obj"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaVals1Obj"], P, dfPhi, m_dfYieldingStress,
                   dfAg));
                // LRFD capacity is phi * 0.6 * Fy * Ag; with Fy = 250 and Ag = 3000 that is 1 *
                // 0.6 * 250 * 3000 = 450000.
                iState |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * 0.6 * m_dfYieldingStress * dfAg);

                          }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormula1Obj"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaVals1Obj"], P, m_dfYieldingStress,
                    dfAg, dfOmega));
                // ASD capacity divides by omega 1.5 instead, so the same numbers give 450000 / 1.5
                // = 300000.
                iState |= m_Report.Inequality1_GR("Inequality_Force", P, 0.6 *
                    m_dfYieldingStress * dfAg / dfOmega);
               
            }
            return iState;
        }
        private CheckState Check_ShearRuptureStrength(double P)
        {
           

            CheckState iState = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2;
            // Deducts nv holes, each the hole's vertical length at ConnObjIndex plus the
            // tolerance, from the height; for example 300 - 3 * (22 + 2) = 228, times thickness 10
            // gives 2280.
            double dfAn = (m_dfHeight - m_BoltPattern.nv * (m_BoltPattern.Hole.VertLength[ConnObjIndex] +
                                m_BoltPattern.Hole.SafetyTolerance)) * m_dfThickness;
            AddReportLine(Prompts.Instance["JCheck_NetAreaFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_NetAreaFormulaVals"], dfAn, m_dfHeight, m_BoltPattern.nv,
                    m_BoltPattern.Hole.VertLength[ConnObjIndex], m_BoltPattern.Hole.SafetyTolerance, m_dfThickness));

            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_ShearRuptureStrengthFormula1Obj"]);

                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearRuptureStrengthFormulaVals1Obj"], P, dfPhi, m_dfTensileStrength,
                    dfAn));

                // Shear rupture uses the tensile strength Fu on the net area, with phi 0.75 for
                // LRFD or omega 2 for ASD.
                iState |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * 0.6 * m_dfTensileStrength * dfAn);
                

            }
            else
            {
               
                AddReportLine(Prompts.Instance["JCheck_ASD_ShearRuptureStrengthFormula1Obj"]);

                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_ShearRuptureStrengthFormulaVals1Obj"], P,
                    m_dfTensileStrength, dfAn, dfOmega));
                iState |= m_Report.Inequality1_GR("Inequality_Force", P, 0.6 *
                    m_dfTensileStrength * dfAn / dfOmega);

              
            }
            return iState;

        }
        private CheckState Check_BlockShearRuptureStrength(double P)
        {

           

            CheckState iState = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2;
            double dfAnt;
            // Length from the top edge through the last row, minus nv - 0.5 holes; for example evT
            // 40, offset 0, nv 3, sv 75 and hole 22 + 2 give 40 + 150 - 2.5 * 24 = 130, times
            // thickness.
            dfAnt = (m_BoltPattern.evT + m_dfBoltVerticalTopOffset + (m_BoltPattern.nv - 1) * m_BoltPattern.sv - (m_BoltPattern.nv - 0.5) *
                        (m_BoltPattern.Hole.VertLength[ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfThickness;
            double dfUbs = 1;
            // With more than one bolt column the factor on the second term drops from 1 to 0.5.
            if (m_BoltPattern.nh > 1)
                dfUbs = 0.5;
            double dfAnv;
            // Same construction as dfAnt but horizontal, using ehL, sh, nh, the left offset and
            // the horizontal hole length.
            dfAnv = (m_BoltPattern.ehL + m_dfBoltHorizontalLeftOffset + (m_BoltPattern.nh - 1) * m_BoltPattern.sh -
                (m_BoltPattern.nh - 0.5) *(m_BoltPattern.Hole.HorizLength[ConnObjIndex] + m_BoltPattern.Hole.SafetyTolerance)) * m_dfThickness;
            // Gross counterpart of dfAnt: the same vertical length with no holes deducted.
            double dfAgv = ((m_BoltPattern.nv - 1) * m_BoltPattern.sv + m_BoltPattern.evT + m_dfBoltVerticalTopOffset)* m_dfThickness;

            double dfT1 = 0.6 * m_dfTensileStrength * dfAnt + dfUbs * m_dfTensileStrength * dfAnv;
            double dfT2 = 0.6 * m_dfYieldingStress * dfAgv + dfUbs * m_dfTensileStrength * dfAnv;
            // Both candidates share the Ubs * Fu * Anv term, so the minimum is decided by 0.6 * Fu
            // * Ant against 0.6 * Fy * Agv.
            double dfT = Math.Min(dfT1, dfT2);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormula1Obj"]);
            AddReportLine(GenericString.Format(
                Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormulaVals1Obj"], dfT, m_dfTensileStrength, dfAnt, dfUbs,
                dfAnv, m_dfYieldingStress, dfAgv));


            // Writes the comparison of the two candidates to the report; the value carried forward
            // is dfT from Math.Min.
            m_Report.Inequality2_GO("Inequality_Force", dfT1, dfT2);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormula1Obj"]);
            AddReportLine(GenericString.Format(
                Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"], dfT1, dfT2, dfT));

            
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(
                    Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormulaVals"], P, dfPhi, dfT));

               
                // LRFD compares P with 0.75 * dfT; the ASD branch below uses dfT / 2.
                iState |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * dfT);

            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(
                    Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormulaVals"], P, dfT, dfOmega));
                
                iState |= m_Report.Inequality1_GR("Inequality_Force", P, dfT / dfOmega);

               
            }
            return iState;
        }
        /// <summary>
        /// The bound is half the bolt diameter plus the hole tolerance, for example 20 / 2 + 2 =
        /// 12, and the thinner of the two plates is compared with it.
        /// </summary>
        private CheckState VerifyConditions()
        { 
            CheckState iState = CheckState.kOK;
            AddReportSection(Prompts.Instance["Conditions"]);
            double dfMaximum_hole_diameter = m_BoltPattern.BoltDiameter/2 + m_BoltPattern.Hole.SafetyTolerance;
            AddReportLine(Prompts.Instance["Conditions_Plate_MaxThickness"]);
            iState |= m_Report.Inequality1_GR("Inequality_Distance", Math.Min(m_dfThickness, m_dfConnObjThickness), dfMaximum_hole_diameter);
            return iState;
        }
        public int ConnObjIndex
        {
            get { return m_nConnObjIndex; }
            set { m_nConnObjIndex = value; }
        }

        /// <summary>
        /// Check does not call this method, so a caller that needs block tension rupture must call
        /// it on its own and combine the result.
        /// </summary>
        public CheckState Check_BlockTensionRuptureStrength(double P)
        {
            CheckState iState = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2;
            double dfAnt;
            // Here the hole allowance is a fixed 2 or 1.5875 per design system, the same values
            // BoltHole uses for its default tolerance, rather than the Hole settings.
            if (m_DesignSystem == DesignSystem.English)
            {
                // Each of the nv rows contributes the span to the right edge, (nh - 1) * sh + ehR,
                // minus nh - 0.5 hole widths.
                dfAnt = m_BoltPattern.nv * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR -
                    (m_BoltPattern.nh - 0.5) * (m_BoltPattern.BoltDiameter + 2)) * m_dfThickness;
            }
            else
            {
                dfAnt = m_BoltPattern.nv * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR -
                     (m_BoltPattern.nh - 0.5) * (m_BoltPattern.BoltDiameter + 1.5875)) * m_dfThickness;
            }
            double dfUbs = 1;
            if (m_BoltPattern.nh > 1)
                dfUbs = 0.5;
            double dfAnv;
            if (m_DesignSystem == DesignSystem.English)
            {
                // IntermedDistRows is indexed at nv / 2 with integer division, so nv = 3 reads
                // entry 1 and nv = 4 reads entry 2; the array must be longer than that index.
                dfAnv = (m_dfHeight - m_BoltPattern.nv * (m_BoltPattern.BoltDiameter + 2) - (m_BoltPattern.IntermedDistRows[m_BoltPattern.nv / 2] -
                                    (m_BoltPattern.BoltDiameter + 2))) * m_dfThickness;
            }
            else
            {
                dfAnv = (m_dfHeight - m_BoltPattern.nv * (m_BoltPattern.BoltDiameter + 1.5875) - (m_BoltPattern.IntermedDistRows[m_BoltPattern.nv / 2] -
                   (m_BoltPattern.BoltDiameter + 1.5875))) * m_dfThickness;
            }

            // Gross form of dfAnt: the same nv spans with no holes deducted.
            double dfAgv = m_BoltPattern.nv * ((m_BoltPattern.nh - 1) * m_BoltPattern.sh + m_BoltPattern.ehR) * m_dfThickness;

            double dfT1 = 0.6 * m_dfTensileStrength * dfAnt + dfUbs * m_dfTensileStrength * dfAnv;
            double dfT2 = 0.6 * m_dfYieldingStress * dfAgv + dfUbs * m_dfTensileStrength * dfAnv;
            // The combination of the two candidates and their minimum follows the same path as the
            // block shear check above.
            double dfT = Math.Min(dfT1, dfT2);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormula1Obj"]);
            AddReportLine(GenericString.Format(
                Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthFormulaVals1Obj"], dfT, m_dfTensileStrength, dfAnt, dfUbs,
                dfAnv, m_dfYieldingStress, dfAgv));

            m_Report.Inequality2_GO("Inequality_Force", dfT1, dfT2);
            AddReportLine(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormula"]);
            AddReportLine(GenericString.Format(
                Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"], dfT1, dfT2, dfT));

           
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_BlockTensionRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(
                    Prompts.Instance["JCheck_LRFD_BlockTensionRuptureStrengthFormulaVals"], P, dfPhi, dfT));

              
                iState |= m_Report.Inequality1_GR("Inequality_Force", P, dfPhi * dfT);

            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_BlockTensionRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(
                    Prompts.Instance["JCheck_ASD_BlockTensionRuptureStrengthFormulaVals"], P, dfT, dfOmega));

              
                iState |= m_Report.Inequality1_GR("Inequality_Force", P, dfT / dfOmega);

              
            }
            return iState;
        }
    }

    /// <summary>
    /// Keeps hole sizes and offsets for each connected object in parallel arrays indexed by object
    /// number.
    /// </summary>
    public class BoltHole
    {
        private DesignSystem m_DesignSystem;
        private int m_nNumberOfConnectedObjs;
        private double m_dfSafetyTolerance;
        private double[] m_HorizontalLength;
        private double[] m_VerticalLength;
        private double[] m_HorizontalOffset;
        private double[] m_VerticalOffset;

        public BoltHole(DesignSystem _DesignSystem, double dDiameter, int nNoConnObjs)
        {
            m_DesignSystem = _DesignSystem;
            m_nNumberOfConnectedObjs = nNoConnObjs;

            // Default tolerance is 2 under the English system and 1.5875 under any other; the
            // setter can replace it later.
            if (m_DesignSystem == DesignSystem.English)
            {
                m_dfSafetyTolerance = 2;
            }
            else
            {
                m_dfSafetyTolerance = 1.5875;
            }
            // All four arrays have one slot per connected object; a count of zero leaves them
            // empty, so any indexed read fails.
            m_VerticalLength = new double[m_nNumberOfConnectedObjs];
            m_HorizontalLength = new double[m_nNumberOfConnectedObjs];
            m_VerticalOffset = new double[m_nNumberOfConnectedObjs];
            m_HorizontalOffset = new double[m_nNumberOfConnectedObjs];

            // Every object starts with a round hole of the given diameter in both directions and
            // zero offsets.
            for (int cnt = 0; cnt < m_nNumberOfConnectedObjs; cnt++)
            {
                m_VerticalLength[cnt] = dDiameter;
                m_HorizontalLength[cnt] = dDiameter;
                m_VerticalOffset[cnt] = 0;
                m_HorizontalOffset[cnt] = 0;
            }
        }
        /// <summary>
        /// Setting this only changes the stored count; the arrays keep the length they were created
        /// with.
        /// </summary>
        public int NoConnObjs
        {
            get { return m_nNumberOfConnectedObjs; }
            set { m_nNumberOfConnectedObjs = value; }
        }
        public double[] VertOffset
        {
            get { return m_VerticalOffset; }
            set { m_VerticalOffset = value; }
        }
        public double[] HorizOffset
        {
            get { return m_HorizontalOffset; }
            set { m_HorizontalOffset = value; }
        }
        public double SafetyTolerance
        {
            get { return m_dfSafetyTolerance; }
            set { m_dfSafetyTolerance = value; }
        }
        /// <summary>
        /// Getters return the live arrays, so writing to an element changes what the checks read
        /// later, and a setter swaps in a whole new array.
        /// </summary>
        public double[] HorizLength
        {
            get { return m_HorizontalLength; }
            set { m_HorizontalLength = value; }
        }
        public double[] VertLength
        {
            get { return m_VerticalLength; }
            set { m_VerticalLength = value; }
        }
    }
}
