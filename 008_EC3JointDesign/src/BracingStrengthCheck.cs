/*
 * Checks a bolted bracing member against an axial force and writes each formula, its values and
 * the result into a joint design report. The constructor stores the profile, material, gross area
 * and bolt pattern. It seeds the gusset thickness and height from the profile's tw and H. Check
 * reloads the two partial safety factors, opens a report section and picks either the tension
 * checks or compression yielding by the sign of dN. Each private check returns the CheckState
 * produced by the report's inequality, and Check merges these with bitwise OR. Callers may set the
 * public properties before calling Check, since every check reads them.
 */
using System;
using System.Linq;

namespace EC3JointDesign
{
    class BracingStrengthCheck
    {
        private UnitFormattableString m_UnitFormattableString;
        private JointDesignReport m_Report;
        private RectangularBoltPattern m_BoltPattern;
        private DesignSystem m_DesignSystem;
        private EC3Joints m_EC3Joint;

        /// <summary>
        /// Fy and Fu of this material feed every resistance below.
        /// </summary>
        private Material m_BracingMaterial;
        private ProfileData m_BracingProfData;
        /// <summary>
        /// Gross area supplied by the caller, not derived from the profile; the yielding checks use
        /// it as is, and net-section fracture may replace it for W sections.
        /// </summary>
        private double m_dBracingSectionalArea;

        private int m_nNumberOfIdenticalConnObjs; //number of identical connections
        private double m_dBracingThicknessAtGusset;
        private double m_dBracingHeightAtGusset;

        /// <summary>
        /// The constructor defaults (1.0 and 1.25) hold only until Check runs, which overwrites
        /// both from Utils.
        /// </summary>
        private double m_dGammaM0, m_dGammaM2;

        //constructor
        public BracingStrengthCheck(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem, RectangularBoltPattern pattern, ProfileData _BracingProfData, Material _BracingMaterial, double _BracingSectionalArea)
        {
            m_EC3Joint = _EC3Joint;
            m_Report = Report;

            m_BoltPattern = pattern;
            // A missing pattern is replaced so the later checks can read nh, nv, hole and distance
            // members without null tests.
            if (m_BoltPattern == null) m_BoltPattern = new RectangularBoltPattern(_DesignSystem, 0, 0, 0.0, 2);

            m_UnitFormattableString = new UnitFormattableString(UM);
            m_DesignSystem = _DesignSystem;
            m_BracingProfData = _BracingProfData;
            m_BracingMaterial = _BracingMaterial;
            m_dBracingSectionalArea = _BracingSectionalArea;

            // Multiplies every resistance, so it defaults to one connection.
            m_nNumberOfIdenticalConnObjs = 1;
            // Used only by the net-section fracture check; block tearing reads the profile's tw
            // directly.
            m_dBracingThicknessAtGusset = m_BracingProfData.tw;
            // Read only by the non-W/T branch of block tearing, to measure the edge strip beside
            // the outer bolt columns.
            m_dBracingHeightAtGusset = m_BracingProfData.H;

            m_dGammaM0 = 1.0;
            m_dGammaM2 = 1.25;
        }

        public CheckState Check(double dN)
        {
            CheckState CS = CheckState.kOK;
            // Fetched on every call, so a change to the stored factors applies without rebuilding
            // this object.
            Utils.getPartialSafetyFactors("gammaM0", out m_dGammaM0);
            Utils.getPartialSafetyFactors("gammaM2", out m_dGammaM2);

            AddReportSection(Prompts.Instance["JCheckBracing"]);

            // Only a force above 1e-06 counts as tension; zero, tiny and negative values fall to
            // the compression check on their magnitude.
            if (dN > 1e-06)
            {
                CS |= TensionYieldingCheck(dN);
                CS |= TensionUltimateCheck(dN);

                // Block tearing needs at least one bolt column and one row; a pattern with none
                // skips it.
                if (m_BoltPattern.nh > 0 && m_BoltPattern.nv > 0)
                    CS |= BlockTearingCheck(dN);
            }
            else
                CS |= CompressionYieldingCheck(Math.Abs(dN));

            // The combined state keeps every flag raised by any check that ran.
            return CS;
        }

        /// <summary>
        /// Formatter built in the constructor from the units manager.
        /// </summary>
        private UnitFormattableString GenericString { get { return m_UnitFormattableString; } }
        private void AddReportSection(string Line) { m_Report.AddSection(Line); }
        private void AddReportLine(string Line) { m_Report.AddParagraph(Line); }
        private void AddReportSubSection(string Line) { m_Report.AddSubSection(Line); }

        private CheckState CompressionYieldingCheck(double dN)
        {
            CheckState CS = CheckState.kOK;

            // Check bracing element for yielding
            AddReportSubSection(Prompts.Instance["JCheckBracing_ComprYield"]);
            // Formulae
            AddReportLine(Prompts.Instance["JCheckBracing_ComprYield_Formula"]);
            AddReportLine(Prompts.Instance["JCheckBracing_ComprYield_Formula_Extended"]);
            // Values
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_ComprYield_Formula_Vals"], dN, m_nNumberOfIdenticalConnObjs, m_dBracingSectionalArea, m_BracingMaterial.Fy, m_dGammaM0));
            // Check
            CS = m_Report.Inequality("Inequality_Force", dN, (m_nNumberOfIdenticalConnObjs * m_dBracingSectionalArea * m_BracingMaterial.Fy / m_dGammaM0));
            return CS;
        }

        private CheckState BlockTearingCheck(double dN)
        {
            CheckState CS = CheckState.kOK;

            // Check bracings for shear and tear off
            AddReportSubSection(Prompts.Instance["JCheck_ShearTear"]);

            // Effective hole diameter d is the bolt diameter plus the hole tolerance, used in both
            // area formulas below.
            double dHoleDiam = m_BoltPattern.BoltDiameter + m_BoltPattern.Hole.SafetyTolerance;
            // W and T sections take only half of the net tension area term; every other section
            // takes the full term and measures it differently.
            if (m_BracingProfData.SectionType == "W" || m_BracingProfData.SectionType == "T")
            {
                // Formulae
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_BlockTear_Formula"], 2));
                AddReportLine(Prompts.Instance["JCheckBracing_BlockTear_Formula1_Extended"]);

                // Values
                // NRd = 0.5*Anet*Fu/gammaM2 + Av*Fy/(gammaM0*sqrt(3));
                // Anet = (p1 + (nh-1)*p2 - (nh-0.5)*d) * t
                // Av =  (e1 + (nv-1)*p1 - (nv-0.5)*d) * t

                double dAnet = 0;
                // Reads IntermedDistCols at index nh, so the array must hold at least nh+1
                // entries. Example: nh=2, cols[2]=40, cols[1]=60, d=22 gives (40+60−1.5·22)=67
                // times tw.
                if (m_BoltPattern.nh > 1) dAnet = (m_BoltPattern.IntermedDistCols[m_BoltPattern.nh] + (m_BoltPattern.nh - 1) * m_BoltPattern.IntermedDistCols[1] - (m_BoltPattern.nh - 0.50) * dHoleDiam) * m_BracingProfData.tw;
                else dAnet = (m_BoltPattern.IntermedDistCols[m_BoltPattern.nh] - (m_BoltPattern.nh - 0.50) * dHoleDiam) * m_BracingProfData.tw;

                double dAv = 0;
                // Shear area along the bolt rows. Example: nv=3, rows[0]=40, rows[1]=70, d=22
                // gives 40+140−55=125 times tw.
                if (m_BoltPattern.nv > 1) dAv = (m_BoltPattern.IntermedDistRows[0] + (m_BoltPattern.nv - 1) * m_BoltPattern.IntermedDistRows[1] - (m_BoltPattern.nv - 0.5) * dHoleDiam) * m_BracingProfData.tw;
                else dAv = (m_BoltPattern.IntermedDistRows[0] - (m_BoltPattern.nv - 0.50) * dHoleDiam) * m_BracingProfData.tw;

                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_BlockTear_Formula1_Vals"], dN, m_nNumberOfIdenticalConnObjs, m_BracingMaterial.Fu, 
                    dAnet, m_dGammaM2, m_BracingMaterial.Fy, dAv, m_dGammaM0, Math.Sqrt(3.0)));

                // Resistance n·(0.5·Fu·Anet/γM2 + Fy·Av/(γM0·√3)).
                CS = m_Report.Inequality("Inequality_Force", dN, m_nNumberOfIdenticalConnObjs * (0.5 * m_BracingMaterial.Fu * dAnet / m_dGammaM2 + m_BracingMaterial.Fy * dAv / (m_dGammaM0 * Math.Sqrt(3.0))));
            }
            else
            {
                // Formulae
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_BlockTear_Formula"], 1));
                AddReportLine(Prompts.Instance["JCheckBracing_BlockTear_Formula2_Extended"]);

                // Values

                double dAnet1, dAnet2;
                double dAnet = 0;
                if (m_BoltPattern.nh > 1)
                {
                    // dAnet1 spans the outer distances plus the inner pitches less nh−1 holes;
                    // dAnet2 is what remains of the gusset height outside the outer distances; the
                    // smaller governs.
                    dAnet1 = (m_BoltPattern.IntermedDistCols[m_BoltPattern.nh] + m_BoltPattern.IntermedDistCols[0] + (m_BoltPattern.nh - 2) * m_BoltPattern.IntermedDistCols[1] - (m_BoltPattern.nh - 1.0) * dHoleDiam) * m_BracingProfData.tw;
                    dAnet2 = (m_dBracingHeightAtGusset - m_BoltPattern.IntermedDistCols[m_BoltPattern.nh] - m_BoltPattern.IntermedDistCols[0] - (m_BoltPattern.nh - 1.0) * dHoleDiam) * m_BracingProfData.tw;
                    dAnet = Math.Min(dAnet1, dAnet2);
                }
                else
                {
                    // With one column no hole is deducted, so both net areas are plain strips
                    // times tw.
                    dAnet1 = (m_BoltPattern.IntermedDistCols[m_BoltPattern.nh] + m_BoltPattern.IntermedDistCols[0]) * m_BracingProfData.tw;
                    dAnet2 = (m_dBracingHeightAtGusset - m_BoltPattern.IntermedDistCols[m_BoltPattern.nh] - m_BoltPattern.IntermedDistCols[0]) * m_BracingProfData.tw;
                    dAnet = Math.Min(dAnet1, dAnet2);
                }

                double dAv = 0;
                if (m_BoltPattern.nv > 1) dAv = (m_BoltPattern.IntermedDistRows[0] + (m_BoltPattern.nv - 1) * m_BoltPattern.IntermedDistRows[1] - (m_BoltPattern.nv - 0.5) * dHoleDiam) * m_BracingProfData.tw;
                else dAv = (m_BoltPattern.IntermedDistRows[0] - (m_BoltPattern.nv - 0.5) * dHoleDiam) * m_BracingProfData.tw;
                // With more than one column the shear area is doubled, as two shear lines are
                // taken.
                if (m_BoltPattern.nh > 1) dAv = 2 * dAv;

                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_BlockTear_Formula2_Vals"], dN, m_nNumberOfIdenticalConnObjs, m_BracingMaterial.Fu, 
                    dAnet, m_dGammaM2, m_BracingMaterial.Fy, dAv, m_dGammaM0, Math.Sqrt(3.0)));

                // Same form as the W/T case but with the full net tension term.
                CS = m_Report.Inequality("Inequality_Force", dN, m_nNumberOfIdenticalConnObjs * (m_BracingMaterial.Fu * dAnet / m_dGammaM2 + m_BracingMaterial.Fy * dAv / (m_dGammaM0 * Math.Sqrt(3.0))));
            }
            return CS;
        }

        private CheckState TensionYieldingCheck(double dN)
        {
            CheckState CS = CheckState.kOK;
            // Check bracing element for yielding
            AddReportSubSection(Prompts.Instance["JCheckBracing_TensonYield"]);
            // Formulae
            AddReportLine(Prompts.Instance["JCheckBracing_TensonYield_Formula"]);
            AddReportLine(Prompts.Instance["JCheckBracing_TensonYield_Formula_Extended"]);
            // Values
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonYield_Formula_Vals"], dN, m_nNumberOfIdenticalConnObjs, m_dBracingSectionalArea, m_BracingMaterial.Fy, m_dGammaM0));
            // Check
            CS = m_Report.Inequality("Inequality_Force", dN, (m_nNumberOfIdenticalConnObjs * m_dBracingSectionalArea * m_BracingMaterial.Fy / m_dGammaM0));
            return CS;
        }

        private CheckState TensionUltimateCheck(double dN)
        {
            CheckState CS = CheckState.kOK;

            // Check bracings for fracture at net section
            AddReportSubSection(Prompts.Instance["JCheckBracing_TensonUltim"]);
            AddReportLine(Prompts.Instance["JCheckBracing_TensonUltim_Formula"]);

            double dHoleDiam = m_BoltPattern.BoltDiameter + m_BoltPattern.Hole.SafetyTolerance;
            // An empty pattern in either direction means no holes, so the net area below equals
            // the gross area.
            if (m_BoltPattern.nh == 0 || m_BoltPattern.nv == 0) dHoleDiam = 0;

            double dBracingAreaAtGusset = m_dBracingSectionalArea;
            // For W sections with unequal H and W the gross area is replaced by h·(tw+tf)+tf·tw
            // with h the smaller dimension. Example: H=100, W=80, tw=8, tf=10 gives 80·18+80=1520.
            if (m_BracingProfData.SectionType == "W" && m_BracingProfData.H != m_BracingProfData.W)
            {
                double H = Math.Min(m_BracingProfData.H, m_BracingProfData.W); //h
                double A0_prime = H * (m_BracingProfData.tw + m_BracingProfData.tf) + m_BracingProfData.tf * m_BracingProfData.tw;
                dBracingAreaAtGusset = A0_prime;
            }

            // The else branch is reached only for W sections with exactly one bolt column and at
            // least one row; all other cases use the 0.9 factor formula.
            if (!(m_BracingProfData.SectionType == "W" && m_BoltPattern.nh < 2 && m_BoltPattern.nh != 0 && m_BoltPattern.nv != 0))
            {
                // Formula
                //1
                AddReportLine(Prompts.Instance["JCheckBracing_TensonUltim_Formula1_Extended"]);
                // Deducts nh holes across the thickness at the gusset.
                double dAnet = dBracingAreaAtGusset - m_BoltPattern.nh * dHoleDiam * m_dBracingThicknessAtGusset;

                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonUltim_Formula1_Vals"], dN, m_nNumberOfIdenticalConnObjs, dAnet, 
                    m_BracingMaterial.Fu, m_dGammaM2));
                // Resistance 0.9·n·Anet·Fu/γM2.
                CS = m_Report.Inequality("Inequality_Force", dN, (0.9 * m_nNumberOfIdenticalConnObjs * dAnet * m_BracingMaterial.Fu / m_dGammaM2));
            }

            // section W with only one line of bolts in the direction of force
            else
            { // 2
                // Here nh is 1, so the count equals nv.
                int nBoltsCount = m_BoltPattern.nh * m_BoltPattern.nv;
                if (nBoltsCount == 1)
                {
                    // Formula
                    AddReportLine(Prompts.Instance["JCheckBracing_TensonUltim_Formula2_Extended"]);
                    // The last row distance serves as the edge distance; the resistance is
                    // 2·(e−0.5d)·t·Fu/γM2.
                    double dAnet = m_BoltPattern.IntermedDistRows[m_BoltPattern.IntermedDistRows.Length - 1];

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonUltim_Formula2_Vals"], dN, m_nNumberOfIdenticalConnObjs, 
                        dAnet, dHoleDiam, m_dBracingThicknessAtGusset, m_BracingMaterial.Fu, m_dGammaM2));
                    CS = m_Report.Inequality("Inequality_Force", dN, (m_nNumberOfIdenticalConnObjs * 2.0 * (dAnet - 0.5 * dHoleDiam) *
                         m_dBracingThicknessAtGusset * m_BracingMaterial.Fu / m_dGammaM2));
                }
                //3 
                else if (nBoltsCount == 2)
                {
                    // beta3
                    double dP2 = m_BoltPattern.IntermedDistRows[1];
                    double dbeta3 = 0;
                    // β3 runs from 0.4 at p2≤2.5d to 0.7 at p2≥5d, linear in between. Example:
                    // d=22, p2=82.5 gives 0.3·27.5/55+0.4=0.55.
                    if (dP2 <= 2.50 * dHoleDiam)
                        dbeta3 = 0.40;
                    else if (dP2 >= 5.00 * dHoleDiam)
                        dbeta3 = 0.70;
                    else
                        dbeta3 = 0.30 * (dP2 - 2.5 * dHoleDiam) / (2.5 * dHoleDiam) + 0.40;

                    // Formula
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonUltim_Formula3_Extended"], 2));
                    // Net area as in the general case, without the 0.9 factor; β3 scales it
                    // instead.
                    double dAnet = dBracingAreaAtGusset - m_BoltPattern.nh * dHoleDiam * m_dBracingThicknessAtGusset;

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonUltim_Formula3_Vals"], dN, m_nNumberOfIdenticalConnObjs, dbeta3, 
                        dAnet, m_BracingMaterial.Fu, m_dGammaM2));
                    CS = m_Report.Inequality("Inequality_Force", dN, (m_nNumberOfIdenticalConnObjs * dbeta3 * dAnet * m_BracingMaterial.Fu / m_dGammaM2));
                }
                //4 
                else
                {
                    // beta3
                    double dP2 = m_BoltPattern.IntermedDistRows[1];
                    double dbeta3 = 0;
                    // For three or more bolts β3 runs from 0.5 to 0.7. Example: d=22, p2=82.5
                    // gives 0.2·0.5+0.5=0.6.
                    if (dP2 <= 2.50 * dHoleDiam)
                        dbeta3 = 0.50;
                    else if (dP2 >= 5.00 * dHoleDiam)
                        dbeta3 = 0.70;
                    else
                        dbeta3 = 0.20 * (dP2 - 2.5 * dHoleDiam) / (2.5 * dHoleDiam) + 0.50;

                    // Formula
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonUltim_Formula3_Extended"], 3));
                    double dAnet = dBracingAreaAtGusset - m_BoltPattern.nh * dHoleDiam * m_dBracingThicknessAtGusset;

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckBracing_TensonUltim_Formula3_Vals"], dN, m_nNumberOfIdenticalConnObjs, dbeta3, 
                        dAnet, m_BracingMaterial.Fu, m_dGammaM2));
                    CS = m_Report.Inequality("Inequality_Force", dN, (m_nNumberOfIdenticalConnObjs * dbeta3 * dAnet * m_BracingMaterial.Fu / m_dGammaM2));
                }
            }
            return CS;
        }

        /// <summary>
        /// Set these before calling Check; each check reads them when it runs.
        /// </summary>
        public int NumberOfIdenticalConnObjs { get { return m_nNumberOfIdenticalConnObjs; } set { m_nNumberOfIdenticalConnObjs = value; } }
        public double BracingThicknessAtGusset { get { return m_dBracingThicknessAtGusset; } set { m_dBracingThicknessAtGusset = value; } }
        public double BracingHeightAtGusset { get { return m_dBracingHeightAtGusset; } set { m_dBracingHeightAtGusset = value; } }
    }
}
