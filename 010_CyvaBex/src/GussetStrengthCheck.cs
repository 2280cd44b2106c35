using System;
using System.Windows.Forms;

namespace CyvaBex
{
    /// <summary>
    /// Runs the strength checks for one gusset plate and writes each formula, its values and the
    /// resulting inequality to the joint design report. Geometry, force and stiffener values are
    /// plain fields that callers fill through the properties below. Any value not set stays at the
    /// CLR default of zero, so callers must set every input a check reads before calling Check.
    /// </summary>
    internal class GussetStrengthCheck
    {
        #region Fields
        // The joint design report
        JointDesignReport           m_Report;

        // Current unit system
        UnitFormattableString       m_UnitFormattableString;

        // Checking standard - LRFD or ASD
        NAStandard                  m_CheckStandard;

        // Bolt configuration
        RectangularBoltPattern      m_BoltPattern;

        // US/IS design system
        DesignSystem                m_DesignSystem;

        // Brace profile
        ProfileData                 m_BraceProfData;

        // Gusset material
        Material                    m_GussetMaterial;

        // N-A Joint
        NAJoints                    m_NAJoint;

        // Number of identical connection objects (bolted gusset
        // flanges) to the left (right) hand side of the gusset. May be
        // used if, for example splice connections fasten the base and
        // chord planes of the gusset at the brace intersection
        int                         m_nNumberOfIdenticalConnObjs;

        // Total sectional area along chord or brace plane of the
        // gusset (set to zero if not needed)
        double                      m_dSectionalArea;

        // Total weld length at chord or brace plane of the gusset
        // (set to zero if not needed)
        double                      m_dWeldLength;

        // Gusset plate thickness - as entered in the N-A joint wizard
        double                      m_dGussetThickness;

        // Gusset steel plate dimensions
        double                      m_dGussetWidth;
        double                      m_dL1, m_dL2, m_dL3;

        // Gusset stiffener dimensions
        double                      m_dIy_Whitmore;
        double                      m_dStiff1Width;
        double                      m_dStiff2Width;
        double                      m_dStiffThickness;

        // Gusset force dimensions
        double                      m_dH1;
        double                      m_dV1;
        double                      m_dH2;
        double                      m_dV2;
        double                      m_dH3;
        double                      m_dV3;
        double                      m_dEcc1;
        double                      m_dEcc2;
        double                      m_dEcc3;
        double                      m_dEmin;
        double                      m_dM;
        double                      m_dLb;
        double                      m_dLf;

        // Gusset force for double and triple gusset
        double                      m_dP1;
        double                      m_dP2;

        int                         m_count;

        // Gusset length
        double                      m_dGussetLength;
         
        #endregion

        #region Constructors and initializers

        /***********************************************************/
        // GussetStrengthCheck 
        // Constructor
        //
        // Input:
        //      _NAJoint - N-A configuration
        //      UM - Unit manager
        //      Report - Report
        //      CheckStandard - ASD / LRFD
        //      _DesignSystem - US/IS
        //      BoltPattern - bolt pattern geometry and dimension on the
        //                    gusset plate.
        //      _BraceProfData - relevant profile data of the brace
        //      _GussetMaterial - material of the gusset
        //      _GussetThickness - gusset thickness
        /***********************************************************/
        public GussetStrengthCheck(NAJoints _NAJoint, UnitsManager UM,
            JointDesignReport Report, NAStandard CheckStandard,
            DesignSystem _DesignSystem, RectangularBoltPattern BoltPattern,
            ProfileData _BraceProfData, Material _GussetMaterial,
            double _GussetThickness)
        {
            m_Report = Report;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_CheckStandard = CheckStandard;
            m_BoltPattern = BoltPattern;
            m_DesignSystem = _DesignSystem;
            m_NAJoint = _NAJoint;
            m_BraceProfData = _BraceProfData;
            m_GussetMaterial = _GussetMaterial;

            // One connection object by default. The block shear areas are multiplied by this
            // count, so a value of zero would make every block shear area, and with it the
            // strength, zero.
            m_nNumberOfIdenticalConnObjs = 1;
            m_dGussetThickness = _GussetThickness;
            // Zero weld and stiffener sizes are the "not present" state. With zero stiffener
            // widths, Check_GussetBuckling uses the bare-plate radius of gyration instead of
            // m_dIy_Whitmore.
            m_dWeldLength = 0.0;
            m_dStiff1Width = 0.0;
            m_dStiff2Width = 0.0;
            m_dStiffThickness = 0.0;
        }

        #endregion

        #region Report generation helpers

        UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

           /***********************************************************/
           // AddReportChapter
           //
           // Input:
           //    Line - Text to report
           /***********************************************************/
        private void AddReportChapter(string Line)
        {
            m_Report.AddChapter(Line);
        }

        /***********************************************************/
        // AddReportSection
        //
        // Input:
        //    Line - Text to report
        /***********************************************************/
        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }

        /***********************************************************/
        // AddReportSubSection
        //
        // Input:
        //    Line - Text to report
        /***********************************************************/
        private void AddReportSubSection(string Line)
        {
            m_Report.AddSubSection(Line);
        }

        /***********************************************************/
        // AddReportLine
        //
        // Input:
        //    Line - Text to report
        /***********************************************************/
        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }
        #endregion

        #region Main check entry
        /***********************************************************/
        // Check
        // Do basic checks for the connection between the brace and the
        // gusset assuming the gusset was already checked and found OK.
        //
        // Input:
        //    P - Axial load in the brace - compression is negative
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this class and checks made for
        //    several gussets.
        /***********************************************************/
        public CheckState Check(double P)
        {
            // Each sub-check result is folded in with |=, so the value returned carries the
            // outcome of every check reported in this call.
            CheckState bCheckState = CheckState.kOK;

            // Check block shear rupture strength (for bolted
            // connections only
            if (m_BoltPattern.nv != 0 && m_BoltPattern.nh != 0)
            {
                AddReportSection(Prompts.Instance["JCheck_BlockShearRuptureStrength"]);
                // Strength checks compare magnitudes, so the sign of P, which only marks
                // compression, is dropped here.
                bCheckState |= Check_BlockTensionRuptureStrength(Math.Abs(P));
            }

            // Check whitmore section - effective area
            AddReportSection(Prompts.Instance["JCheck_WhitmoreSection"]);
            double dWhitmoreLength;
            // The Whitmore length is computed before the buckling check because the buckling area
            // and strength are built from it. Keep this order if the steps are rearranged.
            bCheckState |= Check_WhitmoreSection(Math.Abs(P), out dWhitmoreLength);

            // Check gusset buckling
            if (P < 0.0)     // Compression brace
            {
                AddReportSection(Prompts.Instance["JCheck_GussetBuckling"]);
                bCheckState |= Check_GussetBuckling(Math.Abs(P), dWhitmoreLength);
            }

            // Check continuous gusset plates of N-A joints
            if ((m_NAJoint == NAJoints.DoubleGusset && m_count == 2) ||
                (m_NAJoint == NAJoints.TripleGusset && m_count == 3))
            {
                AddReportChapter(Prompts.Instance["JCheck_AdditionalChecksForGusset"]);
                AddReportSection(Prompts.Instance["JCheck_GussetStressesAtVerticalSectionAtEndOfBrace"]);
                AddReportSubSection(Prompts.Instance["JCheck_TensionYieldingStrength"]);
                bCheckState |= Check_TensionYieldingStrengthEndBrace();

                AddReportSubSection(Prompts.Instance["JCheck_ShearYieldingStrength"]);
                bCheckState |= Check_ShearYieldingStrengthEndBrace();

                AddReportSection(Prompts.Instance["JCheck_GussetStressesAtHorizontalMidSection"]);
                AddReportSubSection(Prompts.Instance["JCheck_TensionYieldingStrength"]);
                bCheckState |= Check_TensionYieldingStrengthMid();

                AddReportSubSection(Prompts.Instance["JCheck_ShearYieldingStrength"]);
                bCheckState |= Check_ShearYieldingStrengthMid();

                AddReportSection(Prompts.Instance["JCheck_GussetBucklingBetweenBraces1"]);
                // ForceDiag1 and ForceDiag2 must be set for both double and triple joints. For a
                // triple joint the third buckling check uses the brace force P. Each check takes the
                // magnitude of its force.
                bCheckState |= Check_GussetBucklingBetweenBraces(Math.Abs(m_dP1));
                AddReportSection(Prompts.Instance["JCheck_GussetBucklingBetweenBraces2"]);
                bCheckState |= Check_GussetBucklingBetweenBraces(Math.Abs(m_dP2));

                if (m_NAJoint == NAJoints.TripleGusset)
                {
                    AddReportSection(Prompts.Instance["JCheck_GussetBucklingBetweenBraces3"]);
                    bCheckState |= Check_GussetBucklingBetweenBraces(Math.Abs(P));
                }

                AddReportSection(Prompts.Instance["JCheck_GussetFreeEdgeBuckling"]);
                bCheckState |= GussetFreeEdgeBuckling();
            }

            return bCheckState;
        }

        #endregion

        #region Checks subroutines
        /***********************************************************/
        // Check_GussetBucklingBetweenBraces
        // Check gusset buckling between braces for a double gusset
        //
        // Input:
        //    P - The force along the specified direction
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        /***********************************************************/
        CheckState Check_GussetBucklingBetweenBraces(double P)
        {
            CheckState bCheckState = CheckState.kOK;
            double dResistanceFactorCompression;
            double dSafetyFactorCompression;
            double dEffectiveLengthFactorK;
            double dr;
            double dElasticBucklingStress;

            // These factors are fixed for this check and apply to both plate types: 0.9 for LRFD
            // and 1.67 for ASD.
            dResistanceFactorCompression = 0.9;
            dSafetyFactorCompression = 1.67;

            // For end ideally rigid connections between the
            // chords/column and the gusset, and out of plane translation
            // restrained at both ends of the gusset: K=1.2
            dEffectiveLengthFactorK = 1.2;

            // Gusset plate does not have stiffeners, so its radius of
            // gyration is dGussetThickness/sqrt(12). In case stiffeners
            // exist it contributes to the stiffness. see
            // "Background to uniform force method" by Tekla, page 34.
            dr = m_dGussetThickness / Math.Sqrt(12.0);

            // Elastic buckling stress, see LRFD manual page 6-164,
            // equation E3-4, where k*dLb is the effective length
            dElasticBucklingStress = (
                Math.Pow(Math.PI, 2.0) * m_GussetMaterial.E / Math.Pow(dEffectiveLengthFactorK * m_dLb / dr, 2.0));

            // Buckling stress subject axial compression, see LRFD
            // manual page 6-48, where k*cG (k*StaticLength) is the
            // effective length
            double dFn;
            double dStaticSlendernessRatio;
            // The slenderness ratio that selects the strength branch uses Lb, the same length
            // that enters Fe.
            dStaticSlendernessRatio = dEffectiveLengthFactorK * m_dLb / dr;
            // Three branches. When K*L/r is 25 or less, Fn = Fy. Up to 4.71*sqrt(E/Fy), the
            // inelastic formula 0.658^(Fy/Fe)*Fy applies. Above that, Fn = 0.877*Fe. The 1e-6
            // tolerance puts ratios that are practically equal to a limit into the lower branch.
            if (dStaticSlendernessRatio <= 25 || Math.Abs(dStaticSlendernessRatio - 25) < 1e-6)
            {
                dFn = m_GussetMaterial.Fy;
            }
            else
            {
                // Upper limit of the inelastic range. For E = 200000 and Fy = 250, the limit is
                // 4.71 * sqrt(800) = 4.71 * 28.28 = 133.2.
                double dTemp = 4.71 * Math.Sqrt(m_GussetMaterial.E / m_GussetMaterial.Fy);
                if (dStaticSlendernessRatio < dTemp || Math.Abs(dStaticSlendernessRatio - dTemp) < 1e-6)
                {
                    dFn = (Math.Pow(0.658, m_GussetMaterial.Fy / dElasticBucklingStress) *
                        m_GussetMaterial.Fy);
                }
                else
                {
                    // Long member
                    dFn = 0.877 * dElasticBucklingStress;
                }
            }

            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRDF_GussetBuckling"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRDF_GussetBucklingVals"],
                   P, dResistanceFactorCompression, dFn, m_dGussetLength, m_dGussetThickness));

                // The capacity is phi * Fn * gusset length * thickness. The force is compared with
                // the gusset length times thickness, not with the Whitmore area.
                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", P,
                dResistanceFactorCompression * dFn * m_dGussetLength * m_dGussetThickness);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_GussetBuckling"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_GussetBucklingVals"],
                   P, dFn, m_dGussetLength, m_dGussetThickness, dSafetyFactorCompression));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", P,
                    dFn * m_dGussetLength * m_dGussetThickness / dSafetyFactorCompression);
            }

            return bCheckState;
        }

        /***********************************************************/
        // Check_GussetBuckling
        // Check gusset buckling for triple and single gusset
        //
        // Input:
        //    P - The force along the specified direction
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        /***********************************************************/
        CheckState Check_GussetBuckling(double P, double dWhitmoreLength)
        {
            CheckState bCheckState = CheckState.kOK;
            double dResistanceFactorCompression;
            double dSafetyFactorCompression;
            double dEffectiveLengthFactorK;
            double Le;
            double GussetArea;
            double r;
            double dElasticBucklingStress;

            // The factors here are 0.75 / 2.0, which differ from the 0.9 / 1.67 used in
            // Check_GussetBucklingBetweenBraces.
            dResistanceFactorCompression = 0.75;
            dSafetyFactorCompression = 2.0;

            // Buckling stress subject axial compression, see LRFD
            // manual page 6-48, where Le (Le/r) is the effective length
            double Fn = 0.0;

            // Effective buckling length is L1 + L2 + L3/3. For example, L1 = 100, L2 = 150 and L3
            // = 90 give Le = 100 + 150 + 30 = 280.
            Le = (m_dL1 + m_dL2 + (m_dL3 / 3.0));

            // For DoubleGusset and TripleGusset, valid
            // for end ideally rigid connections between
            // the chords/column and the gusset, and out
            // of plane translation restrained at both
            // ends of the gusset: K = 1.2
            if (m_NAJoint == NAJoints.DoubleGusset ||
                m_NAJoint == NAJoints.TripleGusset)
            {
                dEffectiveLengthFactorK = 1.2;
            }
            else
            {
                // For SingleGusset characterized by two pin ends: K=1.43
                // Decreased to 65% due to gusset corners relief
                dEffectiveLengthFactorK = 0.65;
            }

            // Sum of the cross-sectional areas of the material under
            // consideration
            GussetArea = (dWhitmoreLength * m_dGussetThickness) +
                (m_dStiffThickness *
                (m_dStiff1Width + m_dStiff2Width));


            // Whitmore section is used when stiffeners dimensions are
            // provided. According to: "Background to uniform force
            // method", Tekla.
            if (m_dStiff1Width > 1.0e-6 || m_dStiff2Width > 1.0e-6)
            {
                r = Math.Sqrt(m_dIy_Whitmore / GussetArea);
            }
            else
            {
                // Radius of gyration - where gusset plate does not have
                // stiffeners r is dGussetThickness / sqrt(12)
                r = m_dGussetThickness / Math.Sqrt(12.0);
            }

            // Elastic buckling stress, see LRFD manual page 6-164,
            // equation E3-4, where k*Le is the effective length
            dElasticBucklingStress = (
                Math.Pow(Math.PI, 2.0) * m_GussetMaterial.E / Math.Pow(dEffectiveLengthFactorK * Le / r, 2.0));

            double dStaticSlendernessRatio = (dEffectiveLengthFactorK * Le / r);
            // The strength branches here are the same as in Check_GussetBucklingBetweenBraces: at
            // or below 25, up to 4.71*sqrt(E/Fy), and beyond that. Here they use Le and the radius
            // r chosen above.
            if (dStaticSlendernessRatio < 25 || Math.Abs(dStaticSlendernessRatio - 25) < 1e-6)
            {
                Fn = m_GussetMaterial.Fy;
            }
            else
            {
                double dTemp = 4.71 * Math.Sqrt(m_GussetMaterial.E / m_GussetMaterial.Fy);
                if (dStaticSlendernessRatio < dTemp || Math.Abs(dStaticSlendernessRatio - dTemp) < 1e-6)
                {
                    Fn = (Math.Pow(0.658, m_GussetMaterial.Fy / dElasticBucklingStress) *
                        m_GussetMaterial.Fy);
                }
                else
                {
                    // Long member
                    Fn = 0.877 * dElasticBucklingStress;
                }
            }

            // Buckling Check
            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRDF_GussetBuckling"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRDF_GussetBucklingVals"],
                   P, dResistanceFactorCompression, Fn, dWhitmoreLength, m_dGussetThickness));

                // The capacity uses only the plate's Whitmore area, Fn * Lw * t. The stiffeners
                // affect the result only through r.
                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", P,
                    dResistanceFactorCompression * Fn * dWhitmoreLength *
                    m_dGussetThickness);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_GussetBuckling"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_GussetBucklingVals"],
                   P, Fn, dWhitmoreLength, m_dGussetThickness, dSafetyFactorCompression));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", P,
                    Fn * dWhitmoreLength *
                    m_dGussetThickness / dSafetyFactorCompression);
            }

            return bCheckState;
        }
         /***********************************************************/
        // Check_WhitmoreSection
        // Check whitmore section (effective area on the gusset).
        //
        // Input:
        //    P - The force along the specified direction
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        //    dWhitmoreLength - The effective length of the section
        /***********************************************************/
        CheckState Check_WhitmoreSection(double P,
            out double dWhitmoreLength)
        {
            CheckState bCheckState = CheckState.kOK;

            double dResistTension;
            double dSafetyTension;

            dResistTension = 0.75;
            dSafetyTension = 2.0;
            // The out value is set first so that it is defined on every path. The caller passes it
            // on to the buckling check.
            dWhitmoreLength = 0.0;

            // The same bolted/welded test as in Check, so the report and the length formula always
            // agree with whether block shear was checked.
            if (m_BoltPattern.nv != 0 && m_BoltPattern.nh != 0)
            {
                // Bolted
                AddReportLine(Prompts.Instance["JCheck_WhitmoreSection_LengthBolted"]);
                // The bolted Whitmore length spreads at 30 degrees on both sides over the bolt
                // group length, then adds the width across the bolt lines: Lw = (nh-1)*sh*2*tan30
                // + (nv-1)*sv. For nh = 3, sh = 75, nv = 2 and sv = 100: 150 * 1.1547 + 100 =
                // 273.2.
                dWhitmoreLength = (m_BoltPattern.nh - 1) * m_BoltPattern.sh * 2.0 *
                    Math.Tan(30 * 3.1415927 / 180.0) +
                    (m_BoltPattern.nv - 1) *
                    m_BoltPattern.sv;

                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_WhitmoreSection_LengthBoltedVals"],
                   dWhitmoreLength, m_BoltPattern.nh, m_BoltPattern.sh, Math.Tan(30 * 3.1415927 / 180.0),
                   Math.Tan(30 * 3.1415927 / 180.0), m_BoltPattern.nv, m_BoltPattern.sv));
            }
            else
            {
                // Welded
                AddReportLine(Prompts.Instance["JCheck_WhitmoreSection_LengthWelded"]);
                // The welded Whitmore length spreads at 30 degrees over the weld length on both
                // sides, then adds the brace depth H. For a 200 weld and H = 150: 2 * 200 *
                // 0.57735 + 150 = 230.9 + 150 = 380.9. A zero weld length leaves only H.
                dWhitmoreLength = 2.0 * m_dWeldLength * Math.Tan(30 * 3.1415927 / 180.0) + m_BraceProfData.H;

                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_WhitmoreSection_LengthWeldedVals"],
                    dWhitmoreLength, m_dWeldLength, m_dWeldLength, Math.Tan(30 * 3.1415927 / 180.0), m_BraceProfData.H));
            }

            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_WhitmoreSection"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_WhitmoreSectionVals"],
                        P, dResistTension, dWhitmoreLength, m_dGussetThickness, m_GussetMaterial.Fy));

                // Gross-section yielding on the Whitmore area: phi * Lw * t * Fy with phi = 0.75,
                // or Lw * t * Fy / 2.0 for ASD.
                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", P,
                        dResistTension * dWhitmoreLength * m_dGussetThickness *
                        m_GussetMaterial.Fy);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_WhitmoreSection"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_WhitmoreSectionVals"],
                    P, dWhitmoreLength, m_dGussetThickness, m_GussetMaterial.Fy, dSafetyTension));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", P,
                        dWhitmoreLength * m_dGussetThickness *
                        m_GussetMaterial.Fy / dSafetyTension);
            }

            return bCheckState;
        }

        /***********************************************************/
        // Check_BlockTensionRuptureStrength
        // Check block tension rupture (for bolted connections only).
        //
        // Input:
        //    P - The force along the specified direction
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        /***********************************************************/
        CheckState Check_BlockTensionRuptureStrength(double P)
        {
            CheckState bCheckState = CheckState.kOK;

            double dResistShear;
            double dSafetyTension;
            // This factor is added to each hole dimension as an allowance for bore loss. The
            // imperial design system uses its own value in place of the default.
            double BoreLossFactor = 2.0;

            if (m_DesignSystem == DesignSystem.Imperial)
            {
                BoreLossFactor = 1.5875;
            }

            dResistShear = 0.75;
            dSafetyTension = 2.0;

            // The shear yield length is the last intermediate row distance plus the bolt group
            // length (nh-1)*sh. IntermedDistRows must have at least one entry, or indexing its
            // last element throws. The area uses the brace web thickness tw.
            double BraceYieldArea = m_nNumberOfIdenticalConnObjs *
                ((m_BoltPattern.IntermedDistRows[m_BoltPattern.IntermedDistRows.Length - 1] +
                 (m_BoltPattern.nh - 1) * m_BoltPattern.sh) *
                 m_BraceProfData.tw);
            // The rupture area removes (nh - 0.5) holes from the yield length, each hole being
            // VertLength[0] plus the bore allowance. For a 200 length and 22 mm holes with the 2.0
            // allowance, 2.5 holes are removed, 2.5 * 24 = 60, leaving 140 times tw.
            double BraceRuptureArea = m_nNumberOfIdenticalConnObjs *
                ((m_BoltPattern.IntermedDistRows[m_BoltPattern.IntermedDistRows.Length - 1] +
                 (m_BoltPattern.nh - 1) * m_BoltPattern.sh -
                 ((m_BoltPattern.nh - 0.5) * (m_BoltPattern.Hole.VertLength[0] + BoreLossFactor))) *
                 m_BraceProfData.tw);
            // The tension net area is (nv-1) spacings less (nv-1) hole widths, each with the bore
            // allowance, times tw. With nv = 1, both terms are zero and no tension area is
            // counted.
            double GussetTensionNetArea = m_nNumberOfIdenticalConnObjs * ((m_BoltPattern.nv - 1) *
                    m_BoltPattern.sv - (m_BoltPattern.nv - 1) * (m_BoltPattern.Hole.VertLength[0]
                    + BoreLossFactor)) * m_BraceProfData.tw;
            // With exactly two intermediate column distances, the full tension term is counted.
            // Any other count halves it.
            double AdjustFactor = m_BoltPattern.IntermedDistCols.Length == 2 ? 1.0 : 0.5;

            // Two candidates share the same tension term: shear rupture uses 0.6*Fu*Anv and shear
            // yield uses 0.6*Fy*Agv. The smaller of the two governs.
            double Rn1 = 0.6 * m_GussetMaterial.Fu * BraceRuptureArea + AdjustFactor *
                m_GussetMaterial.Fu * GussetTensionNetArea;
            double Rn2 = 0.6 * m_GussetMaterial.Fy * BraceYieldArea + AdjustFactor *
                m_GussetMaterial.Fu * GussetTensionNetArea;
            double Rn = Math.Min(Rn1, Rn2);

            AddReportLine( Prompts.Instance["JCheck_BraceUltimateBlockShearRuptureStrengthFormula"] );
            AddReportLine( GenericString.Format(Prompts.Instance["JCheck_BraceUltimateBlockShearRuptureStrengthVals"],
                    m_GussetMaterial.Fu, BraceRuptureArea, AdjustFactor, m_GussetMaterial.Fu, GussetTensionNetArea,
                    m_GussetMaterial.Fy, BraceYieldArea, AdjustFactor, m_GussetMaterial.Fu, GussetTensionNetArea));
            // This line only reports how Rn1 and Rn2 compare. Its result is not merged into the
            // check state.
            m_Report.Inequality2_GO("Inequality_Force", Rn1, Rn2);

            AddReportLine( Prompts.Instance["JCheck_RnCalcFormula"] );
            AddReportLine( GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"],
                    Rn1, Rn2, Rn));

            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine( Prompts.Instance["JCheck_LRFD_BlockTensionRuptureStrengthFormulaBrace"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_LRFD_BlockTensionRuptureStrengthFormulaVals"],
                        P, dResistShear, Rn));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", P,
                    dResistShear * Rn);
            }
            else
            {
                AddReportLine( Prompts.Instance["JCheck_ASD_BlockTensionRuptureStrengthFormulaBrace"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_ASD_BlockTensionRuptureStrengthFormulaVals"],
                       P, Rn, dSafetyTension));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", P,
                        Rn / dSafetyTension);
            }

            return bCheckState;
        }

        /***********************************************************/
        // Check_TensionYieldingStrengthEndBrace
        // Check tension yielding stregnth at a vertical cross section
        // through the brace end of the gusset
        //
        // Input:
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        /***********************************************************/
        CheckState Check_TensionYieldingStrengthEndBrace()
        {
            CheckState bCheckState = CheckState.kOK;

            double dResistShear;
            double dSafetyTension;

            dResistShear = 0.9;
            dSafetyTension = 1.67;

            // Check tension yield at a vertical cross section at
            // the end of the brace
            double ShearForce, BendingForce, MidLineDistance;
            // Both this check and the mid-section checks treat any joint that is not a double
            // gusset as a triple gusset, so the third-brace values H3, V3 and ecc3 must be set for
            // it.
            if (m_NAJoint == NAJoints.DoubleGusset)
            {
                ShearForce = m_dV1 + m_dV2;
                MidLineDistance = Math.Abs(m_dH1 - m_dH2);
                // The moment at the brace-end section sums V*ecc terms, with brace 2 and brace 3
                // taken with negative sign, plus |H difference| * Emin. It is divided by 1000, the
                // same scaling applied to the moment terms in the mid-section check.
                BendingForce = (m_dV1 * m_dEcc1 - m_dV2 * m_dEcc2 +
                    MidLineDistance * m_dEmin) / 1000.0;
            }
            else
            {
                ShearForce = m_dV1 + m_dV2 + m_dV3;
                MidLineDistance = Math.Abs(m_dH1 - m_dH2 - m_dH3);
                BendingForce = (m_dV1 * m_dEcc1 - m_dV2 * m_dEcc2 -
                    m_dV3 * m_dEcc3 + MidLineDistance * m_dEmin) / 1000.0;
            }

            double TotalArea = m_dGussetLength * m_dGussetThickness;
            // Combined stress is axial over area plus bending as M*c/I, with c = L/2. For example,
            // 100000 / 6000 + 5000 * 500 / (2 * 5e6) = 16.67 + 0.25 = 16.92. A zero Iy_Whitmore
            // makes the stress infinite.
            double Stress = ShearForce / TotalArea + 
                BendingForce * m_dGussetLength / (2.0 * m_dIy_Whitmore);

            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine( Prompts.Instance["JCheck_LRFD_TensionYieldingStrengthFormulaBraceEnd"] );
                AddReportLine( Prompts.Instance["JCheck_LRFD_TensionYieldingStrengthFormulaExtendedBraceEnd"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_LRFD_TensionYieldingStrengthFormulaBraceEndVals"],
                        ShearForce, TotalArea, BendingForce, m_dGussetLength, m_dIy_Whitmore, dResistShear, m_GussetMaterial.Fy));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Stress", Stress,
                    dResistShear * m_GussetMaterial.Fy);
            }
            else
            {
                AddReportLine( Prompts.Instance["JCheck_ASD_TensionYieldingStrengthFormulaBraceEnd"] );
                AddReportLine( Prompts.Instance["JCheck_ASD_TensionYieldingStrengthFormulaExtendedBraceEnd"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_ASD_TensionYieldingStrengthFormulaBraceEndVals"],
                        ShearForce, TotalArea, BendingForce, m_dGussetLength, m_dIy_Whitmore, m_GussetMaterial.Fy, dSafetyTension));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Stress", Stress,
                        m_GussetMaterial.Fy / dSafetyTension);
            }

            return bCheckState;
        }

        /***********************************************************/
        // Check_ShearYieldingStrengthEndBrace
        // Check shear yielding stregnth at a vertical cross section
        // through the brace end of the gusset
        //
        // Input:
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        /***********************************************************/
        CheckState Check_ShearYieldingStrengthEndBrace()
        {
            CheckState bCheckState = CheckState.kOK;

            double TotalArea = m_dGussetLength * m_dGussetThickness;
            // The shear yield capacity is 0.6 * Fy * Ag with coefficient 1.0 for LRFD, and 0.6 *
            // Fy * Ag / 1.5 for ASD.
            double dYieldingCoefficient = 1.0;
            double dSafetyCoefficient = 1.5;
            double ShearForce;

            // Check shear yield at a vertical cross section at
            // the end of the brace
            if (m_NAJoint == NAJoints.DoubleGusset)
            {
                // The shear across the vertical section is the net horizontal force, taken as a
                // magnitude.
                ShearForce = Math.Abs(m_dH1 - m_dH2);
            }
            else
            {
                ShearForce = Math.Abs(m_dH1 - m_dH2 - m_dH3);
            }

            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine( Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaBraceEnd"] );
                AddReportLine( Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaExtendBraceEnd"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaBraceEndVals"],
                        ShearForce, dYieldingCoefficient, m_GussetMaterial.Fy, TotalArea));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", ShearForce,
                    dYieldingCoefficient * 0.6 * m_GussetMaterial.Fy * TotalArea);
            }
            else
            {
                AddReportLine( Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaBraceEnd"] );
                AddReportLine( Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaExtendedBraceEnd"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaBraceEndVals"],
                        ShearForce, m_GussetMaterial.Fy, TotalArea, dSafetyCoefficient));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", ShearForce,
                        0.6 * m_GussetMaterial.Fy * TotalArea / dSafetyCoefficient);
            }

            return bCheckState;
        }
        
        /***********************************************************/
        // Check_TensionYieldingStrengthMid
        // Check tension yielding stregnth at a horizontal cross section
        // through the middle of the gusset
        //
        // Input:
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        /***********************************************************/
        CheckState Check_TensionYieldingStrengthMid()
        {
            CheckState bCheckState = CheckState.kOK;

            double dResistTension;
            double dSafetyTension;

            dResistTension = 0.9;
            dSafetyTension = 1.67;

            double TotalArea = m_dGussetLength * m_dGussetThickness;
            double ShearForce, BendingForce, MidLineDistance, MinEcc, MomentVal;

            double Stress;
            if (m_NAJoint == NAJoints.DoubleGusset)
            {
                // The smallest brace eccentricity is used for the moment at mid-section.
                MinEcc = Math.Min(m_dEcc1, m_dEcc2);
                // Despite its name, MidLineDistance carries the normal force on the horizontal
                // section, half the sum of H1 and H2 taken as a magnitude. It is divided by the
                // area below.
                MidLineDistance = Math.Abs((m_dH1 + m_dH2) / 2.0);
                ShearForce = Math.Abs((m_dV1 - m_dV2) / 2.0);
                MomentVal = m_dV1 + m_dV2;
                // Mid-section moment: Emin*sum(V) + shear * width/2 - sum(V) * L/8, scaled by
                // 1000, minus half of M, then taken as a magnitude.
                BendingForce = Math.Abs((MinEcc * MomentVal + ShearForce * m_dGussetWidth / 2.0 -
                    MomentVal * m_dGussetLength / 8.0) / 1000.0 - m_dM / 2.0);
                // The bending lever arm here is width/2, not length/2 as in the brace-end section.
                Stress = MidLineDistance / TotalArea + BendingForce *
                    m_dGussetWidth / (2.0 * m_dIy_Whitmore);
            }
            else
            {
                MinEcc = Math.Min(Math.Min(m_dEcc1, m_dEcc2), m_dEcc3);
                MomentVal = m_dV1 + m_dV2 + m_dV3;
                double DeltaH1 = m_dH1 - m_dH2;
                // In the triple branch the normal force is built from H1 - (H1 - H2 - H3)/2 and is
                // not passed through Math.Abs. Its sign enters the stress.
                MidLineDistance = m_dH1 - (DeltaH1 - m_dH3) / 2.0;

                // Shear at mid-section is V1 less half of the summed V values. It is not made a
                // magnitude here, although the shear check takes its absolute value.
                ShearForce = m_dV1 - MomentVal / 2.0;

                BendingForce = Math.Abs((
                    MinEcc * MomentVal + ShearForce * m_dGussetWidth / 2.0 -
                    MomentVal * m_dGussetLength / 8.0)
                    / 1000.0 - m_dM / 2.0);
                Stress = MidLineDistance / TotalArea + BendingForce *
                    m_dGussetWidth / (2.0 * m_dIy_Whitmore);
            }

            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine( Prompts.Instance["JCheck_LRFD_TensionYieldingStrengthFormulaBraceMid"] );
                AddReportLine( Prompts.Instance["JCheck_LRFD_TensionYieldingStrengthFormulaExtendedBraceMid"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_LFRD_TensionYieldingStrengthFormulaBraceMidVals"],
                        MidLineDistance, TotalArea, BendingForce, m_dGussetWidth, m_dIy_Whitmore, dResistTension, m_GussetMaterial.Fy));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Stress", Stress,
                    dResistTension * m_GussetMaterial.Fy);
            }
            else
            {
                AddReportLine( Prompts.Instance["JCheck_ASD_TensionYieldingStrengthFormulaBraceMid"] );
                AddReportLine( Prompts.Instance["JCheck_ASD_TensionYieldingStrengthFormulaExtendedBraceMid"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_ASD_TensionYieldingStrengthFormulaBraceMidVals"],
                        MidLineDistance, TotalArea, BendingForce, m_dGussetWidth, m_dIy_Whitmore, m_GussetMaterial.Fy, dSafetyTension));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Stress", Stress,
                        m_GussetMaterial.Fy / dSafetyTension);
            }

            return bCheckState;
        }

        /***********************************************************/
        // Check_ShearYieldingStrengthMid
        // Check shear yielding stregnth at a horizontal cross section
        // through the middle of the gusset
        //
        // Input:
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        /***********************************************************/
        CheckState Check_ShearYieldingStrengthMid()
        {
            CheckState bCheckState = CheckState.kOK;

            double TotalArea = m_dGussetLength * m_dGussetThickness;
            double dYieldingCoefficient = 1.0;
            double dSafetyCoefficient = 1.5;
            double ShearForce, MomentValue;

            // Check shear yield at a vertical cross section at
            // the middle of the gusset
            if (m_NAJoint == NAJoints.DoubleGusset)
            {
                // The same mid-section shear as in the tension check, taken as a magnitude for
                // both joint types.
                ShearForce = Math.Abs((m_dV1 - m_dV2) / 2.0);
            }
            else
            {
                MomentValue = m_dV1 + m_dV2 + m_dV3;
                ShearForce = Math.Abs(m_dV1 - MomentValue / 2.0);
            }

            if (m_CheckStandard == NAStandard.LRFD)
            {
                AddReportLine( Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaBraceMid"] );
                AddReportLine( Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaExtendedBraceMid"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_LRFD_ShearYieldingStrengthFormulaBraceMidVals"],
                        ShearForce, dYieldingCoefficient, TotalArea, m_GussetMaterial.Fy));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", ShearForce,
                    0.6 * dYieldingCoefficient * TotalArea * m_GussetMaterial.Fy);
            }
            else
            {
                AddReportLine( Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaBraceMid"] );
                AddReportLine( Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaExtendedBraceMid"] );
                AddReportLine( GenericString.Format(Prompts.Instance["JCheck_ASD_ShearYieldingStrengthFormulaBraceMidVals"],
                       ShearForce, TotalArea, m_GussetMaterial.Fy, dSafetyCoefficient));

                bCheckState |= m_Report.Inequality1_GR("Inequality_Force", ShearForce,
                    0.6 * TotalArea * m_GussetMaterial.Fy / dSafetyCoefficient);
            }

            return bCheckState;
        }

        /***********************************************************/
        // GussetFreeEdgeBuckling
        // Check the free edge out-of-plane buckling
        // Equation 4.4.3 of "Connections between circular tubes and gusset
        // plates using the uniform force method", November 2007
        //
        // Output:
        //    CheckState (kOK/kNotOK) - Reflect checks made in this
        //    function only! The final result for the entire check for
        //    the work point should be filled by the caller, taking into
        //    account checks made in this function and checks made for
        //    several gussets.
        /***********************************************************/
        CheckState GussetFreeEdgeBuckling()
        {
            CheckState bCheckState = CheckState.kOK;

            AddReportLine( Prompts.Instance["JCheck_GussetFreeEdgeBucklingFormula"] );
            AddReportLine( GenericString.Format(Prompts.Instance["JCheck_JCheck_GussetFreeEdgeBucklingFormulaVals"],
                    m_dLf, m_GussetMaterial.E, m_GussetMaterial.Fy, m_dGussetThickness));

            // The free-edge limit compares Lf / (0.75 * sqrt(E/Fy)) with the plate thickness. For
            // E = 200000, Fy = 250 and Lf = 200, this gives 200 / 21.21 = 9.43 against t.
            bCheckState |= m_Report.Inequality1_GR("Inequality_Distance", m_dLf / (0.75 *
                Math.Sqrt(m_GussetMaterial.E / m_GussetMaterial.Fy)),
                m_dGussetThickness);

            return bCheckState;
        }

        #endregion

        #region Properties
         /***********************************************************/
        public int NumberOfIdenticalConnObjs
        {
            set
            {
                m_nNumberOfIdenticalConnObjs = value;
            }
            get
            {
                return m_nNumberOfIdenticalConnObjs;
            }
        }

        // Total sectional area along chord or brace plane of the
        // gusset (set to zero if not needed)
        public double SectionalArea 
        {
            set
            {
                m_dSectionalArea = value;
            }
            get
            {
                return m_dSectionalArea;
            }
        }

        // Total weld length at chord or brace plane of the gusset
        // (set to zero if not needed)
        public double WeldLength
        {
            set
            {
                m_dWeldLength = value;
            }
            get
            {
                return m_dWeldLength;
            }
        }

        /***********************************************************/
        public double L1 // First gusset offset from brace point
        {
            set
            {
                m_dL1 = value;
            }

            get
            {
                return m_dL1;
            }  
              
        }

        /***********************************************************/
        public double L2 // Second gusset offset from brace point
        {
            set
            {
                m_dL2 = value;
            }

            get
            {
                return m_dL2;
            }
        }

        /***********************************************************/
        public double L3 // Gusset offset from brace point
        {
            set
            {
                m_dL3 = value;
            }

            get
            {
                return m_dL3;
            }
        }

        /***********************************************************/
        public double Iy_Whitmore 
        {
            set
            {
                m_dIy_Whitmore = value;
            }

            get
            {
                return m_dIy_Whitmore;
            }
        }

        /***********************************************************/
        public double Stiff1Width 
        {
            set
            {
                m_dStiff1Width = value;
            }

            get
            {
                return m_dStiff1Width;
            }
        }

        /***********************************************************/
        public double Stiff2Width 
        {
            set
            {
                m_dStiff2Width = value;
            }

            get
            {
                return m_dStiff2Width;
            }  
           
        }

        /***********************************************************/
        public double StiffThickness
        {
            set
            {
                m_dStiffThickness = value;
            }

            get
            {
                return m_dStiffThickness;
            }
        }
        /***********************************************************/
        public double H1
        {
            set
            {
                m_dH1 = value;
            }

            get
            {
                return m_dH1;
            }
        }
        /***********************************************************/
        public double H2
        {
            set
            {
                m_dH2 = value;
            }

            get
            {
                return m_dH2;
            }
        }
        /***********************************************************/
        public double H3
        {
            set
            {
                m_dH3 = value;
            }

            get
            {
                return m_dH3;
            }
        }
        /***********************************************************/
        public double V1
        {
            set
            {
                m_dV1 = value;
            }

            get
            {
                return m_dV1;
            }
        }
        /***********************************************************/
        public double V2
        {
            set
            {
                m_dV2 = value;
            }

            get
            {
                return m_dV2;
            }
        }
        /***********************************************************/
        public double V3
        {
            set
            {
                m_dV3 = value;
            }

            get
            {
                return m_dV3;
            }
        }
        /***********************************************************/
        public double ecc1
        {
            set
            {
                m_dEcc1 = value;
            }

            get
            {
                return m_dEcc1;
            }
        }
        /***********************************************************/
        public double ecc2
        {
            set
            {
                m_dEcc2 = value;
            }

            get
            {
                return m_dEcc2;
            }
        }
        /***********************************************************/
        public double ecc3
        {
            set
            {
                m_dEcc3 = value;
            }

            get
            {
                return m_dEcc3;
            }
        }
        /***********************************************************/
        public double Emin
        {
            set
            {
                m_dEmin = value;
            }

            get
            {
                return m_dEmin;
            }
        }
        /***********************************************************/
        public double Width
        {
            set
            {
                m_dGussetWidth = value;
            }

            get
            {
                return m_dGussetWidth;
            }
        }
        /***********************************************************/
        public double M
        {
            set
            {
                m_dM = value;
            }

            get
            {
                return m_dM;
            }
        }
        /***********************************************************/
        public double Lb
        {
            set
            {
                m_dLb = value;
            }

            get
            {
                return m_dLb;
            }
        }
        /***********************************************************/
        public double Lf
        {
            set
            {
                m_dLf = value;
            }

            get
            {
                return m_dLf;
            }
        }
        /***********************************************************/
        public int count
        {
            set
            {
                m_count = value;
            }

            get
            {
                return m_count;
            }
        }
        /***********************************************************/
        public double GussetLength
        {
            set
            {
                m_dGussetLength = value;
            }

            get
            {
                return m_dGussetLength;
            }
        }
        /***********************************************************/
        public double ForceDiag1
        {
            set
            {
                m_dP1 = value;
            }

            get
            {
                return m_dP1;
            }
        }
        /***********************************************************/
        public double ForceDiag2
        {
            set
            {
                m_dP2 = value;
            }

            get
            {
                return m_dP2;
            }
        }
        #endregion
    }
}
