using System;

namespace CyvaBex
{
    /// <summary>
    /// The Coped Beam Web Strength Check object class.
    /// </summary>
    internal class CopedBeamWebStrengthCheck
    {
        /// <summary>
        /// Unit Formattable String instance.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;

        /// <summary>
        /// JointDesign Report
        /// </summary>
        private JointDesignReport m_Report;

        /// <summary>
        /// NAStandard.
        /// </summary>
        private NAStandard m_CheckStandard;

        /// <summary>
        /// Length at Top Cope
        /// </summary>
        private double m_dfTopCopeLength;

        /// <summary>
        /// Length at Bottom Cope
        /// </summary>
        private double m_dfBottomCopeLength;

        /// <summary>
        /// Depth at Top Cope
        /// </summary>
        private double m_dfTopCopeDepth;

        /// <summary>
        /// Depth at Bottom Cope
        /// </summary>
        private double m_dfBottomCopeDepth;

        /// <summary>
        /// Beam/Plate Height
        /// </summary>
        private double m_dfBeamHeight;

        /// <summary>
        /// Beam/Plate Web Thickness
        /// </summary>
        private double m_dfBeamWebThick;

        /// <summary>
        /// Cut Back Distance from the Face of Support
        /// </summary>
        private double m_dfCutBack;

        /// <summary>
        /// Fcr
        /// </summary>
        private double m_dfFcr;

        /// <summary>
        /// Material name
        /// </summary>
        private string m_sMaterialName;

        /// <summary>
        /// Material
        /// </summary>
        private Material m_Material;

        /// <summary>
        /// Net Section Modulus
        /// this is a dummy value. default value is 100,000mm^3
        /// </summary>
        private double m_dfSectionModulus;
        
        #region Utils
        /// <summary>
        /// Instance of Unit Formattable String.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get 
            {
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// A function to add report section.
        /// </summary>
        /// <param name="Line"></param>
        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }

        /// <summary>
        /// A function to add report line.
        /// </summary>
        /// <param name="Line"></param>
        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }
        #endregion

        /// <summary>
        /// Eccentricity from pin to Critical section of web.(mm)
        /// </summary>
        private double Eccentricity
        {
            get
            {
                // Only the longer of the two cope lengths is used. Example: cut back 13, top cope
                // 100, bottom cope 0 gives 113.
                return m_dfCutBack + Math.Max(m_dfTopCopeLength, m_dfBottomCopeLength);
            }
        }

        /// <summary>
        /// Fcr
        /// </summary>
        private double Fcr
        {
            get
            {
                return m_dfFcr;
            }
            set
            {
                m_dfFcr = value;
            }
        }

        /// <summary>
        /// Local web flexural yielding.
        /// LRFD J4.3 Flexural strength (FLB)
        /// ASD F10.4 Flexural Strength
        /// </summary>
        /// <param name="P">Reaction(kgf)</param>
        /// <returns>Check Result</returns>
        private CheckState Check_LocalWebFlexuralYielding(double P)
        {
            CheckState m_CheckState = CheckState.kOK;

            const double dfPhib = 0.90;
            const double dfOmegab = 1.67;

            if (m_CheckStandard == NAStandard.kLRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_LocalWebFlexuralYieldingFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_LocalWebFlexuralYieldingFormulaVals"], P, Eccentricity, dfPhib, m_Material.Fy, Snet));

                // Demand is P times e and capacity is phi times Fy times Snet; both are scaled by
                // 0.001 the same way, so the ratio is unaffected, and only the reported values
                // change.
                m_CheckState |= m_Report.Inequality1_GR("Inequality_Moment", P * Eccentricity * 0.001, dfPhib * m_Material.Fy * Snet * 0.001);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_LocalWebFlexuralYieldingFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_LocalWebFlexuralYieldingFormulaVals"], P, Eccentricity, m_Material.Fy, Snet, dfOmegab));

                // ASD divides by Omega where LRFD multiplies by phi; 1/1.67 is about 0.60, against
                // phi = 0.90.
                m_CheckState |= m_Report.Inequality1_GR("Inequality_Moment", P * Eccentricity * 0.001, m_Material.Fy * Snet / dfOmegab * 0.001);
            }

            return m_CheckState;
        }

        /// <summary>
        /// Local web flexural rupture.
        /// LRFD J4.3 Flexural strength (FLB)
        /// ASD F10.4 Flexural Strength
        /// </summary>
        /// <param name="P">Reaction(kgf)</param>
        /// <returns>Check Result</returns>
        private CheckState Check_LocalWebFlexuralRupture(double P)
        {
            CheckState m_CheckState = CheckState.kOK;

            const double dfPhib = 0.75;
            const double dfOmegab = 2.0;

            if (m_CheckStandard == NAStandard.kLRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_LocalWebFlexuralRuptureFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_LocalWebFlexuralRuptureFormulaVals"], P, Eccentricity, dfPhib, m_Material.Fu, Snet));

                // Same as the yielding check, but uses Fu with phi 0.75 and Omega 2.0.
                m_CheckState |= m_Report.Inequality1_GR("Inequality_Moment", P * Eccentricity * 0.001, dfPhib * m_Material.Fu * Snet * 0.001);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_LocalWebFlexuralRuptureFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_LocalWebFlexuralRuptureFormulaVals"], P, Eccentricity, m_Material.Fu, Snet, dfOmegab));

                m_CheckState |= m_Report.Inequality1_GR("Inequality_Moment", P * Eccentricity * 0.001, m_Material.Fu * Snet / dfOmegab * 0.001);
            }

            return m_CheckState;
        }

        /// <summary>
        /// Local buckling.
        /// LRFD J5.4 Flexural strength (FLB)
        /// ASD F11.4 Flexural Strength
        /// </summary>
        /// <param name="P">Reaction(kgf)</param>
        /// <returns>Check Result</returns>
        private CheckState Check_LocalBuckling(double P)
        {
            CheckState m_CheckState = CheckState.kOK;

            const double dfPhib = 0.75;
            const double dfOmegab = 2.0;

            if (m_CheckStandard == NAStandard.kLRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_LocalBucklingFormula"]);
                // Fcr is only set by Check_OneCope or Check_TwoCopes, so this check must run after
                // one of them; otherwise Fcr is 0 and the capacity is 0.
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_LocalBucklingFormulaVals"], P, Eccentricity, dfPhib, Fcr, Snet));
                
                m_CheckState |= m_Report.Inequality1_GR("Inequality_Moment", P * Eccentricity * 0.001, dfPhib * Fcr * Snet * 0.001);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_LocalBucklingFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_LocalBucklingFormulaVals"], P, Eccentricity, Fcr, Snet, dfOmegab));
                
                m_CheckState |= m_Report.Inequality1_GR("Inequality_Moment", P * Eccentricity * 0.001, Fcr * Snet / dfOmegab * 0.001);
            }

            return m_CheckState;
        }

        /// <summary>
        /// One-cope welded/bolted connections
        /// LRFD J5.4(b) Flexural strength (LB)
        /// ASD F11.4(b)(1) Flexural Strength
        /// </summary>
        /// <param name="P">Reaction(kgf)</param>
        /// <returns>Check Result</returns>
        private CheckState Check_OneCope(double P)
        {
            CheckState m_CheckState = CheckState.kOK;

            double dfCopeLength = Math.Max(m_dfTopCopeLength, m_dfBottomCopeLength);
            double dfCopeDepth = Math.Max(m_dfTopCopeDepth, m_dfBottomCopeDepth);

            double dfKb, dfKa;
            // The branch depends on c/d. Example: c = 100, d = 400 gives c/d = 0.25, so f = 2 ×
            // 0.25 = 0.5.
            if (dfCopeLength / m_dfBeamHeight <= 1.0)
            {
                dfKb = 2.0 * dfCopeLength / m_dfBeamHeight;
            }
            else
            {
                dfKb = (1.0 + dfCopeLength / m_dfBeamHeight);
            }

            if (dfCopeLength / m_dfBeamHeight <= 1.0)
            {
                // Uses the remaining web depth h0 = d - dc. Example: d 400, dc 50, c 100 gives k =
                // 2.2 × 3.5^1.65.
                dfKa = 2.2 * Math.Pow((m_dfBeamHeight - dfCopeDepth) / dfCopeLength, 1.65);
            }
            else
            {
                dfKa = 2.2 * (m_dfBeamHeight - dfCopeDepth) / dfCopeLength;
            }

            // The plate buckling stress uses Poisson's ratio 0.3 and the reduced depth (d - dc). A
            // zero cope length gives division by zero in k above, so the result depends on the
            // caller never passing two zero lengths.
            Fcr = Math.Pow(3.1415927, 2) * m_Material.E * Math.Pow(m_dfBeamWebThick, 2) * dfKb * dfKa / (12 * (1.0 - Math.Pow(0.3, 2)) * Math.Pow(m_dfBeamHeight - dfCopeDepth, 2));

            // Outside the range c <= 2d and dc <= d/2 the result is marked not OK, but Fcr is
            // still computed and used.
            if (dfCopeLength <= 2.0 * m_dfBeamHeight && dfCopeDepth <= m_dfBeamHeight / 2.0)
            {
                /// 何もしない
            }
            else
            {
                // This not-OK state is returned without any report line or ratio being recorded.
                m_CheckState = CheckState.kNotOK;
            }

            return m_CheckState;
        }

        /// <summary>
        /// Two-cope welded/bolted connections
        /// LRFD J5.4(c) Flexural strength (LB)
        /// ASD F11.4(b)(2) Flexural Strength
        /// </summary>
        /// <param name="P">Reaction(kgf)</param>
        /// <returns>Check Result</returns>
        private CheckState Check_TwoCopes(double P)
        {
            CheckState m_CheckState = CheckState.kOK;

            // The closed-form Fcr applies only when each cope depth is at most 0.2 of d; otherwise
            // the Qs reduction below is used.
            if (m_dfTopCopeDepth <= 0.20 * m_dfBeamHeight && m_dfBottomCopeDepth <= 0.20 * m_dfBeamHeight)
            {
                // Only the top cope depth enters gamma. Example: dct/d = 0.1 gives 3.5 - 0.75 =
                // 2.75.
                double dfGamma = 3.5 - 7.5 * m_dfTopCopeDepth / m_dfBeamHeight;
                Fcr = 1.9477874739999999 * m_Material.E * m_dfBeamWebThick * m_dfBeamWebThick * dfGamma / (Math.Max(m_dfTopCopeLength, m_dfBottomCopeLength) * (m_dfBeamHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth));
            }
            else
            {
                double dfTemp = m_dfBeamHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth;
                // The slenderness lambda uses the net web depth h0 and the longer cope length.
                // Example: with 475 + 280 × (h0/c)², a larger h0/c lowers lambda for the same h0.
                double dfTemp2 = dfTemp * Math.Sqrt(m_Material.Fy) / (10.0 * m_dfBeamWebThick * Math.Sqrt(475.0 + 280.0 * Math.Pow(dfTemp / Math.Max(m_dfTopCopeLength, m_dfBottomCopeLength), 2)));

                double dfQs;
                // Qs is piecewise in lambda: 1.0 up to 0.70, linear up to 1.41, then 1.30/lambda².
                // At lambda = 1.41 the linear branch gives about 0.655 and the last gives about
                // 0.654, so the pieces nearly meet.
                if (dfTemp2 <= 0.70)
                {
                    dfQs = 1.0;
                }
                else if (dfTemp2 <= 1.41)
                {
                    dfQs = 1.34 - 0.486 * dfTemp2;
                }
                else
                {
                    dfQs = 1.30 / Math.Pow(dfTemp2, 2);
                }

                Fcr = m_Material.Fy * dfQs;
            }

            // These limits differ from the one-cope limits: here the top length is compared with
            // 2d and the bottom length with d/2.
            if (m_dfTopCopeLength <= 2.0 * m_dfBeamHeight && m_dfBottomCopeLength <= m_dfBeamHeight / 2.0)
            {
                /// 何もしない
            }
            else
            {
                m_CheckState = CheckState.kNotOK;
            }

            return m_CheckState;
        }

        #region Constructor
        /// <summary>
        /// Initialize a new instance of the Coped Beam Web Strength Check object class.
        /// </summary>
        /// <param name="UM">Instance of Unit</param>
        /// <param name="Report">Instance of JointDesignReport</param>
        /// <param name="CheckStandard">Check Standard</param>
        /// <param name="MaterialName">Material Name of Web</param>
        /// <param name="CutBack">Cut Back</param>
        /// <param name="TopCopeLength">Top Cope Length</param>
        /// <param name="BottomCopeLength">Bottom Cope Length</param>
        /// <param name="TopCopeDepth">Top Cope Depth</param>
        /// <param name="BottomCopeDepth">Bottom Cope Depth</param>
        /// <param name="BeamHeight">Web Height</param>
        /// <param name="BeamWebThick">Web Thick</param>
        public CopedBeamWebStrengthCheck(UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard, string MaterialName, double CutBack, double TopCopeLength, double BottomCopeLength, double TopCopeDepth, double BottomCopeDepth, double BeamHeight, double BeamWebThick)
        {
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_Report = Report;
            m_CheckStandard = CheckStandard;

            m_dfCutBack = CutBack;

            m_sMaterialName = MaterialName;
            m_Material = new Material(m_sMaterialName);

            m_dfTopCopeLength = TopCopeLength;
            m_dfBottomCopeLength = BottomCopeLength;
            m_dfTopCopeDepth = TopCopeDepth;
            m_dfBottomCopeDepth = BottomCopeDepth;
            m_dfBeamHeight = BeamHeight;
            m_dfBeamWebThick = BeamWebThick;

            // Snet starts at 100,000 mm^3 and is not derived from the geometry; callers must set
            // Snet before Check, or every capacity uses this value.
            m_dfSectionModulus = 100000.0;
        }
        #endregion

        #region Public Functions
        /// <summary>
        /// Check
        /// </summary>
        /// <param name="P">Reaction(kgf)</param>
        /// <returns>Check Result</returns>
        public CheckState Check(double P)
        {
            CheckState m_CheckState = CheckState.kOK;

            // The order matters: the cope checks set Fcr, so they must run before local buckling.
            AddReportSection(Prompts.Instance["JCheck_LocalWebFlexuralYielding"]);
            m_CheckState |= Check_LocalWebFlexuralYielding(P);

            AddReportSection(Prompts.Instance["JCheck_LocalWebFlexuralRupture"]);
            m_CheckState |= Check_LocalWebFlexuralRupture(P);

            // The two-cope path needs all four cope dimensions to be strictly positive; if any one
            // is zero or negative, the one-cope path is used.
            if (!Utils.Equals(m_dfBottomCopeLength, 0.0) && m_dfBottomCopeLength > 0.0 && !Utils.Equals(m_dfBottomCopeDepth, 0.0) && m_dfBottomCopeDepth > 0.0 && !Utils.Equals(m_dfTopCopeLength, 0.0) && m_dfTopCopeLength > 0.0 && !Utils.Equals(m_dfTopCopeDepth, 0.0) && m_dfTopCopeDepth > 0.0)
            {
                m_CheckState |= Check_TwoCopes(P);
            }
            else
            {
                m_CheckState |= Check_OneCope(P);
            }

            AddReportSection(Prompts.Instance["JCheck_LocalBuckling"]);
            m_CheckState |= Check_LocalBuckling(P);
            
            return m_CheckState;
        }

        /// <summary>
        /// Net Section Modulus
        /// Default value is 100,000mm^3
        /// </summary>
        public double Snet
        {
            get
            {
                return m_dfSectionModulus;
            }

            set
            {
                m_dfSectionModulus = value;
            }
        }
        #endregion
    }
}
