/*
 * Checks a beam web against a design shear force and writes every step into a joint design report.
 * The caller builds it with the web height, thickness, material and an optional bolt pattern, may
 * set the top and left offsets, then calls Check. Check opens a report chapter and runs a shear
 * yield check and an ultimate shear check, plus a tear check that runs only when a bolt pattern is
 * given. Each check prints its formula and values and merges its inequality result into one
 * CheckState.
 */
using System;

namespace EC3JointDesign
{
    class BeamStrengthCheck
    {
        UnitFormattableString m_UnitFormattableString;
        JointDesignReport m_Report;
        DesignSystem m_DesignSystem;
        EC3Joints m_EC3Joint;
        Material m_BeamMaterial;
        RectangularBoltPattern m_BoltPattern;  // m_BoltPattern == null means that the connection is welded

        double m_dBeamHeight;
        double m_dBeamThickness;
        /// <summary>
        /// Extra distances added to the bolt edge distances in the tear check; both stay zero until
        /// the properties are set.
        /// </summary>
        double m_dTopOff;
        double m_dLeftOff;

        public BeamStrengthCheck(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem, RectangularBoltPattern pattern, double dBeamHeight, double dBeamThickness, Material BeamMaterial)
        {
            m_EC3Joint = _EC3Joint;
            m_Report = Report;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_DesignSystem = _DesignSystem;

            m_dBeamHeight = dBeamHeight;
            m_dBeamThickness = dBeamThickness;
            m_BeamMaterial = BeamMaterial;

            m_BoltPattern = pattern;
            
            m_dTopOff = 0;
            m_dLeftOff = 0;

        }

        public CheckState Check(double dV)
        {
            CheckState retval = CheckState.kOK;

            m_Report.AddChapter(Prompts.Instance["JCheck_BeamShearChecking"]);

            retval |= CheckBeam(dV);

            return retval;

        }

        UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }

        void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }


        CheckState CheckBeam(double dV)
        {
            CheckState retval = CheckState.kOK;

            double dGamma_M0 = 1.0;
            double dGamma_M2 = 1.25;

            Utils.getPartialSafetyFactors("gammaM0", out dGamma_M0);
            Utils.getPartialSafetyFactors("gammaM2", out dGamma_M2);

            /// CHECK SHEAR RESISTANCE OF THE BEAM
            /// ACCORDING TO (EN 1993-1-1 6.2.6 (2))
            AddReportSection(Prompts.Instance["JCheck_ShearYield"]);

            // Plastic shear resistance on the gross web area, e.g. Fy 235, height 300, thickness 8
            // and gammaM0 1.0 give 235·2400/(1.0·√3) ≈ 325,600 in the same force units.
            double dV_Rd = 1.0 * m_BeamMaterial.Fy * (m_dBeamHeight * m_dBeamThickness) / (dGamma_M0 * Math.Sqrt(3));

            AddReportLine(Prompts.Instance["JCheckShearYield_Formula"]);
            AddReportLine(Prompts.Instance["JCheckShearYield_Formula_Extended"]);
            // The literal 1 fills the factor slot of the printed formula, matching the 1.0 used
            // above.
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearYield_Formula_Extended_Vals"], dV, 1, m_BeamMaterial.Fy, m_dBeamHeight * m_dBeamThickness, dGamma_M0, Math.Sqrt(3)));

            // The report compares the force with the resistance and its resulting state is OR-ed
            // into the running result.
            retval |= m_Report.Inequality("Inequality_Force", dV, dV_Rd);
            /// CHECK SHEAR RESISTANCE OF THE BEAM
            /// ACCORDING TO (EN 1993-1-1 6.2.6 (3))
            AddReportSection(Prompts.Instance["JCheck_ShearUltimate"]);
            
            // Bolted webs lose one hole height per bolt row, e.g. height 300, three rows and 22
            // high holes give (300 − 66)·8 = 1872.
            double dA = 0;
            
            // Substitute it, if bolts present, by the section reduced from bolt holes
            if (m_BoltPattern != null)
                dA = (m_dBeamHeight - m_BoltPattern.nv * m_BoltPattern.Hole.VertLength[1]) * m_dBeamThickness;
            else
                dA = m_dBeamHeight * m_dBeamThickness;


            // Ultimate resistance uses 0.9·Fu on the area chosen above, divided by gammaM2·√3.
            double dF_Rd = 0.9 * m_BeamMaterial.Fu * dA / (dGamma_M2 * Math.Sqrt(3));

            AddReportLine(Prompts.Instance["JCheckShearUltimate_Formula"]);
            AddReportLine(Prompts.Instance["JCheckShearUltimate_Formula_Extended"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearUltimate_Formula_Extended_Vals"], dV, 1, m_BeamMaterial.Fu, dA, dGamma_M2, Math.Sqrt(3)));

            retval |= m_Report.Inequality("Inequality_Force", dV, dF_Rd);

            // A null pattern marks a welded connection, so the tear check is left out.
            if (m_BoltPattern != null)
            {
                /// CHECK SHEAR RESISTANCE OF THE BEAM
                /// ACCORDING TO (EN 1993-1-1 6.2.6(4))
                AddReportSection(Prompts.Instance["JCheck_ShearTear"]);

                // Net horizontal area: left edge distance plus offset plus (nh − 1) spacings,
                // minus (nh − 0.5) hole widths, e.g. 40 + 0 + 60 − 1.5·22 = 67, times thickness 8
                // gives 536.
                double dA_nt = (m_BoltPattern.ehL + LeftOffset + (m_BoltPattern.nh - 1) * m_BoltPattern.sh - (m_BoltPattern.nh - 0.5) * m_BoltPattern.Hole.HorizLength[1]) * m_dBeamThickness;
                // Same rule vertically, using the top edge distance, top offset, row spacing and
                // hole height.
                double dA_nv = (m_BoltPattern.evT + TopOffset + (m_BoltPattern.nv - 1) * m_BoltPattern.sv - (m_BoltPattern.nv - 0.5) * m_BoltPattern.Hole.VertLength[1]) * m_dBeamThickness;

                // Half of Fu acts on the horizontal net area plus the yield shear stress on the
                // vertical net area.
                double dVeff_1_2_Rd = 0.5 * m_BeamMaterial.Fu * dA_nt / dGamma_M2 + m_BeamMaterial.Fy * dA_nv / (dGamma_M0 * Math.Sqrt(3));

                AddReportLine(Prompts.Instance["JCheckShearTear_Formula"]);
                AddReportLine(Prompts.Instance["JCheckShearTear_Formula_Extended"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearTear_Formula_Extended_Vals"], dV, 1, m_BeamMaterial.Fu, dA_nt, dGamma_M2, m_BeamMaterial.Fy, dA_nv, dGamma_M0, Math.Sqrt(3)));

                retval |= m_Report.Inequality("Inequality_Force", dV, dVeff_1_2_Rd);
            }

            return retval;
        }

        public double TopOffset
        {
            get
            {
                return m_dTopOff;
            }
            set
            {
                m_dTopOff = value;
            }
        }
        public double LeftOffset
        {
            get
            {
                return m_dLeftOff;
            }
            set
            {
                m_dLeftOff = value;
            }
        }


    }
}
