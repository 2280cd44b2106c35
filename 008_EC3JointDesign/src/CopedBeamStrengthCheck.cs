using System;

namespace EC3JointDesign
{
    /// <summary>
    /// Checks the coped end of the secondary beam: the reduced web in shear (EN 1993-1-1 6.2.6) and the
    /// reduced section at the end of the cope in bending with shear (EN 1993-1-1 6.2.8), the shear acting
    /// with the lever arm from the bolt line to the end of the cope.
    /// Writes each formula, its values and its pass/fail result into the report.
    /// </summary>
    class CopedBeamStrengthCheck
    {
        UnitFormattableString m_UnitFormattableString;
        JointDesignReport m_Report;
        DesignSystem m_DesignSystem;
        EC3Joints m_EC3Joint;
        ProfileData m_BeamProfile;
        Material m_BeamMaterial;

        double m_dTopCopeLength;
        double m_dTopCopeDepth;
        double m_dBottomCopeLength;
        double m_dBottomCopeDepth;
        double m_dCutBack;
        double m_dPlasticSectionModulus;

        public CopedBeamStrengthCheck(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem, ProfileData BeamProfile, Material BeamMaterial,
            double dTopCopeLength, double dTopCopeDepth, double dBottomCopeLength, double dBottomCopeDepth, double dCutBack)
        {
            m_EC3Joint = _EC3Joint;
            m_Report = Report;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_DesignSystem = _DesignSystem;

            m_BeamProfile = BeamProfile;
            m_BeamMaterial = BeamMaterial;

            m_dTopCopeLength = dTopCopeLength;
            m_dTopCopeDepth = dTopCopeDepth;
            m_dBottomCopeLength = dBottomCopeLength;
            m_dBottomCopeDepth = dBottomCopeDepth;
            m_dCutBack = dCutBack;
        }

        /// <summary>
        /// Plastic section modulus of the section left by both copes; the bending check uses it.
        /// </summary>
        public double PlasticSectionModulus
        {
            get { return m_dPlasticSectionModulus; }
            set { m_dPlasticSectionModulus = value; }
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

        public CheckState Check(double dV)
        {
            CheckState retval = CheckState.kOK;

            m_Report.AddChapter(Prompts.Instance["JCheck_CopedBeam"]);

            double dGamma_M0 = 1.0;
            Utils.getPartialSafetyFactors("gammaM0", out dGamma_M0);

            /// SHEAR RESISTANCE OF THE REDUCED WEB
            /// ACCORDING TO (EN 1993-1-1 6.2.6 (2))
            AddReportSection(Prompts.Instance["JCheck_CopedBeamShear"]);

            // The web left between the copes: a cope depth counts only where the cope has a length.
            double dTopDepth = m_dTopCopeLength > 0.0 ? Math.Max(m_dTopCopeDepth, 0.0) : 0.0;
            double dBottomDepth = m_dBottomCopeLength > 0.0 ? Math.Max(m_dBottomCopeDepth, 0.0) : 0.0;
            double dWebHeight = m_BeamProfile.H - dTopDepth - dBottomDepth;
            double dA_v = dWebHeight * m_BeamProfile.tw;
            double dV_pl_Rd = dA_v * m_BeamMaterial.Fy / (Math.Sqrt(3) * dGamma_M0);

            AddReportLine(Prompts.Instance["JCheck_CopedBeamShear_Formula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_CopedBeamShear_Formula_Vals"], dV, dWebHeight, m_BeamProfile.tw, m_BeamMaterial.Fy, dGamma_M0));

            retval |= m_Report.Inequality("Inequality_Force", dV, dV_pl_Rd);

            /// BENDING OF THE REDUCED SECTION AT THE END OF THE COPE, WITH SHEAR
            /// ACCORDING TO (EN 1993-1-1 6.2.8)
            AddReportSection(Prompts.Instance["JCheck_CopedBeamBending"]);

            // The shear acts at the bolt line (the cut back from the support) and the longer cope ends
            // the reduced section.
            // Moments in kN m, as the other checks take them (forces in kN, lengths in mm).
            double dLeverArm = m_dCutBack + Math.Max(m_dTopCopeLength, m_dBottomCopeLength);
            double dM_Ed = dV * dLeverArm / 1000.0;
            // With a high shear the yield strength of the web is reduced by (1 - rho).
            double dRho = 0.0;
            if (dV > 0.5 * dV_pl_Rd && dV_pl_Rd > 0.0)
                dRho = Math.Pow(2.0 * dV / dV_pl_Rd - 1.0, 2.0);
            double dM_c_Rd = (1.0 - Math.Min(dRho, 1.0)) * m_dPlasticSectionModulus * m_BeamMaterial.Fy / dGamma_M0 / 1000.0;

            AddReportLine(Prompts.Instance["JCheck_CopedBeamBending_Formula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_CopedBeamBending_Formula_Vals"], dM_Ed, dV, dLeverArm, dRho, m_dPlasticSectionModulus, m_BeamMaterial.Fy, dGamma_M0));

            retval |= m_Report.Inequality("Inequality_Moment", dM_Ed, dM_c_Rd);

            return retval;
        }
    }
}
