/*
 * Checks fillet welds of steel joints and writes every step, with its formula and values, into a
 * JointDesignReport. The caller builds an instance with the joint type, report, main weld throat
 * and length, and the materials of the connected parts. It then sets properties for extra welds,
 * seam counts, weld position and geometry, and calls Check with moment, axial force and shear. For
 * haunches it fills HaunchWelds and calls CheckHaunchWelds instead. Check picks a path from the
 * joint type, WeldPosition, MomentFlangeCase and WeldCheckingOnMain. Each path runs
 * CheckConditions for the detailing rules and then one strength method, and the strength methods
 * compare demand with fu/(√3·β·γMw). CheckState results are OR-combined, so a flag set by any step
 * stays in the returned value.
 */
using System;

namespace EC3JointDesign
{
    class WeldStrengthCheck
    {
        /// <summary>Values of WeldPosition for gusset joints: 1 gusset to column, 2 gusset to end plate.</summary>
        public enum eWeldPosition { eHorizontalPosition = 1, eInverseHorizontalPosition = 2 };

        /// <summary>
        /// Built from the UnitsManager in the constructor and reached through GenericString. It
        /// formats report lines that mix prompt text with numeric values.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;

        private JointDesignReport m_Report;
        private DesignSystem m_DesignSystem;

        private EC3Joints m_EC3Joint;
        /// <summary>
        /// Materials of the connected parts. The strength methods use the entry with the lowest Fu.
        /// CheckHaunchWelds reads indices 0, 1 and 2 directly, so it needs at least three entries.
        /// </summary>
        private Material[] m_ConnObjMaterial;

        /// <summary>
        /// Main weld throat. Every check uses it together with the effective length, which is the
        /// length minus two throats (one per end).
        /// </summary>
        private double m_dWeldThickness;
        /// <summary>
        /// Up to two extra welds. With MomentFlangeCase set, the first pair is the web weld.
        /// Otherwise both throats near zero means there are no extra welds, and Check merges their
        /// lengths into the main weld.
        /// </summary>
        private double m_dWeldThicknessAdditional;
        private double m_dWeldThicknessAdditional2;
        private double m_dWeldLength;
        private double m_dWeldLengthAdditional;
        private double m_dWeldLengthAdditional2;
        /// <summary>
        /// dHeight minus dFlange gives the flange-weld lever arm in CheckWeldOnEndPlate. dWidth
        /// divides the bracing force between the two seams in CheckWeldOnBracing, so it must be
        /// non-zero there.
        /// </summary>
        public struct ConnectedBeamData
        {
            public double dHeight;
            public double dFlange;
            public double dWidth;
            public double dWeb;
        }
        /// <summary>
        /// Filled by the caller before CheckHaunchWelds. It holds throat, length and seam count for
        /// four weld groups, plus the forces they carry. dBeta is passed to Math.Sin, so it is in
        /// radians, and a zero value makes the web-plate force infinite or NaN.
        /// </summary>
        public struct HaunchData
        {
            public double dWeldThickness_WebSecBeam;
            public double dWeldLength_WebSecBeam;
            public int    nNoSeams_WebSecBeam;

            public double dWeldThickness_WebPlate;
            public double dWeldLength_WebPlate;
            public int    nNoSeams_WebPlate;

            public double dWeldThickness_FlangePlate;
            public double dWeldLength_FlangePlate;
            public int    nNoSeams_FlangePlate;

            public double dWeldThickness_WebFlange;
            public double dWeldLength_WebFlange;
            public int    nNoSeams_WebFlange;

            /// <summary>
            /// The web-to-secondary-beam weld carries dFfBEd_sloped, and the web plate weld carries
            /// dFfHEd_sloped/sin(dBeta). The flange plate weld carries dFfHEd, and the
            /// web-to-flange weld carries dFfHEd_sloped. Only absolute values are checked.
            /// </summary>
            public double dFfHEd_sloped;
            public double dFfHEd;
            public double dFfBEd_sloped;
            public double dBeta;
        };
        public ConnectedBeamData BeamData;
        public HaunchData        HaunchWelds;

        /// <summary>
        /// Multiplies weld capacities in the main, bracing and end-plate paths, and divides
        /// stresses in CheckWeldOnSecondary. The constructor sets it to 1.
        /// </summary>
        private int m_nNumberOfIdenticalConnObjs;
        private int m_nNoSeams;
        private int m_nNoSeamsAdditional;
        private int m_nNoSeamsAdditional2;
        /// <summary>
        /// Only consulted for joint types outside the end-plate, haunch and gusset groups. It
        /// selects CheckWeldOnMain when true and CheckWeldOnSecondary when false.
        /// </summary>
        private bool m_bWeldCheckingOnMain;

        /// <summary>
        /// The enum covers 1 and 2, but Check also reads 0 and 3. Position 0 is the
        /// bracing-to-gusset weld, 1 is gusset to column, and 2 is gusset to end plate. Position 3
        /// sends gussets down the end-plate path.
        /// </summary>
        private int m_nWeldPosition;

        /// <summary>
        /// Leg lengths of the three-sided weld group used in CheckWeldOnSecondary to locate its
        /// centroid. Their sum must be non-zero.
        /// </summary>
        private double m_dWeldLengthTop;
        private double m_dWeldLengthBottom;
        private double m_dWeldLengthRight;
        /// <summary>
        /// Added to the computed eccentricity de before it multiplies the shear in
        /// CheckWeldOnSecondary.
        /// </summary>
        private double m_dEccentricityOffset;
        /// <summary>
        /// Summed as a polar moment in CheckWeldOnSecondary. They are not set in the constructor,
        /// so they stay 0 until assigned, and at 0 the division gives infinity or NaN.
        /// </summary>
        private double m_dIx;
        private double m_dIy;

        /// <summary>
        /// When true, Check treats the main weld as the flange weld and the first extra weld as the
        /// web weld. It then routes both to CheckWeldOnEndPlate.
        /// </summary>
        private bool m_bMomentFlangeCase;

        /// <summary>
        /// One edge distance per bracing seam. CheckWeldOnBracing reads entries 0 and 1, so a
        /// replacement array must hold at least two.
        /// </summary>
        private double[] m_dBracingEdgeDist;

        /// <summary>
        /// Formatted into the chapter title for double and triple gussets.
        /// </summary>
        private int m_nBeamIndex;

        /// <summary>
        /// Defaults give the main-weld path, no moment-flange case, position 0, one seam and one
        /// identical object. Extra throats and the group lengths start at 0.
        /// m_dWeldLengthAdditional, its second counterpart, Ix and Iy keep the default 0 until set.
        /// </summary>
        public WeldStrengthCheck(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report,
                                 DesignSystem _DesignSystem, double dWeldThickness, double dWeldLength,
                                 Material[] ConnObjMaterial)
        {
            m_EC3Joint = _EC3Joint;

            m_Report = Report;

            m_UnitFormattableString = new UnitFormattableString(UM);

            m_DesignSystem = _DesignSystem;

            m_bWeldCheckingOnMain = true;

            m_bMomentFlangeCase = false;
            m_nWeldPosition = 0;

            m_dWeldThickness = dWeldThickness;
            m_dWeldThicknessAdditional = 0;
            m_dWeldThicknessAdditional2 = 0;

            m_dWeldLength = dWeldLength;
            m_nNumberOfIdenticalConnObjs = 1;
            m_nNoSeams = 1;
            m_nNoSeamsAdditional = 1;
            m_nNoSeamsAdditional2 = 1;

            m_dEccentricityOffset = 0;

            m_ConnObjMaterial = ConnObjMaterial;

            m_dWeldLengthTop = 0;
            m_dWeldLengthBottom = 0;
            m_dWeldLengthRight = 0;

            BeamData = new ConnectedBeamData();

            m_dBracingEdgeDist = new double[2];

            m_nBeamIndex = 0;
        }

        /// <summary>
        /// Selects the path and returns the OR of every detailing and strength result on it. The
        /// moment is only used by the end-plate and gusset-to-column or gusset-to-end-plate checks.
        /// </summary>
        public CheckState Check(double dM, double dN, double dV)
        {
            CheckState IsChecked = CheckState.kOK;

            // Because && binds tighter than ||, gusset joints enter this branch only when
            // WeldPosition is 3. End-plate and haunch joints enter whatever the position.
            if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                m_EC3Joint == EC3Joints.SingleSideEndPlate ||
                m_EC3Joint == EC3Joints.FlangeHaunch ||
                (m_EC3Joint == EC3Joints.SingleGusset ||
                 m_EC3Joint == EC3Joints.DoubleGusset ||
                 m_EC3Joint == EC3Joints.TripleGusset) &&
                m_nWeldPosition == 3)
            {
                // Only the end-plate and haunch types open a chapter here. Gussets at position 3
                // add their headings under a chapter opened elsewhere.
                if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                    m_EC3Joint == EC3Joints.SingleSideEndPlate ||
                    m_EC3Joint == EC3Joints.FlangeHaunch)
                {
                    m_Report.AddChapter(Prompts.Instance["JCheck_WeldVer"]);
                }

                if (m_bMomentFlangeCase)
                {
                    // A flange weld length of 1e-6 or less counts as absent, so its detailing and
                    // strength checks are skipped. The web weld below is always checked.
                    if (m_dWeldLength > 0.000001)
                    {
                        if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                            m_EC3Joint == EC3Joints.SingleSideEndPlate ||
                            m_EC3Joint == EC3Joints.FlangeHaunch)
                        {
                            AddReportSection(Prompts.Instance["JCheck_WeldVer_Flange"]);
                        }
                        else
                        {
                            AddReportSection(Prompts.Instance["JCheck_WeldTopAndBottom"]);
                        }

                        IsChecked |= CheckConditions(m_dWeldLength, m_dWeldThickness, false);
                        IsChecked |= CheckWeldOnEndPlate(m_dWeldLength, dM, dN, dV, false);
                    }

                    if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                        m_EC3Joint == EC3Joints.SingleSideEndPlate ||
                        m_EC3Joint == EC3Joints.FlangeHaunch)
                    {
                        AddReportSection(Prompts.Instance["JCheck_WeldVer_Web"]);
                    }
                    else
                    {
                        AddReportSection(Prompts.Instance["JCheck_WeldSides"]);
                    }

                    IsChecked |= CheckConditions(m_dWeldLengthAdditional, m_dWeldThicknessAdditional, false);
                    // The web weld uses the first extra length, and CheckWeldOnEndPlate pairs it
                    // with the extra throat and seam count.
                    IsChecked |= CheckWeldOnEndPlate(m_dWeldLengthAdditional, dM, dN, dV, true);
                }
                else
                {
                    // No extra throats means the extra lengths belong to one continuous weld.
                    // Their lengths are added to the main length before checking.
                    if (m_dWeldThicknessAdditional + m_dWeldThicknessAdditional2 < 0.000001)
                    {
                        // This writes into the field, so the summed length stays for later calls
                        // on the same instance.
                        m_dWeldLength += m_dWeldLengthAdditional + m_dWeldLengthAdditional2;
                        IsChecked |= CheckConditions(m_dWeldLength, m_dWeldThickness, false);
                        IsChecked |= CheckWeldOnMain(dN, dV, true);
                    }
                    else
                    {
                        // bOnWeb true gives the main weld the web heading in CheckConditions. The
                        // extra welds below get the flange heading.
                        IsChecked |= CheckConditions(m_dWeldLength, m_dWeldThickness, true);

                        // When two additional welds exist, only the one with the thinner throat is
                        // given the detailing check, and the shorter one is used when the throats
                        // are equal. The thinner throat is the one that governs the minimum-size
                        // rule.
                        if (m_dWeldLengthAdditional > 0.000001 && m_dWeldLengthAdditional2 > 0.000001)
                        {
                            if (m_dWeldThicknessAdditional < m_dWeldThicknessAdditional2)
                            {
                                IsChecked |= CheckConditions(m_dWeldLengthAdditional, m_dWeldThicknessAdditional, false);
                            }
                            else if (m_dWeldThicknessAdditional > m_dWeldThicknessAdditional2)
                            {
                                IsChecked |= CheckConditions(m_dWeldLengthAdditional2, m_dWeldThicknessAdditional2, false);
                            }
                            else
                            {
                                IsChecked |= CheckConditions(Math.Min(m_dWeldLengthAdditional, m_dWeldLengthAdditional2), m_dWeldThicknessAdditional, false);
                            }
                        }
                        else if (m_dWeldLengthAdditional > 0.000001)
                        {
                            IsChecked |= CheckConditions(m_dWeldLengthAdditional, m_dWeldThicknessAdditional, false);
                        }
                        else if (m_dWeldLengthAdditional2 > 0.000001)
                        {
                            IsChecked |= CheckConditions(m_dWeldLengthAdditional2, m_dWeldThicknessAdditional2, false);
                        }

                        // False selects the non-continuous form, which sums throat times effective
                        // length over the main and both extra welds.
                        IsChecked |= CheckWeldOnMain(dN, dV, false);
                    }
                }
            }
            else if (m_EC3Joint == EC3Joints.SingleGusset ||
                     m_EC3Joint == EC3Joints.DoubleGusset ||
                     m_EC3Joint == EC3Joints.TripleGusset)
            {
                // Position 0 is the bracing-to-gusset weld, checked for axial force only.
                if (m_nWeldPosition == 0)
                {
                    if (m_EC3Joint == EC3Joints.SingleGusset)
                    {
                        m_Report.AddChapter(Prompts.Instance["JCheck_BracingGussetConnection"]);
                    }
                    else
                    {
                        m_Report.AddChapter(m_UnitFormattableString.Format(Prompts.Instance["JCheck_BracingGussetConnection_n"], m_nBeamIndex));
                    }
                    // With an extra weld present, the shorter of the two lengths goes through the
                    // detailing rules, always with the main throat. Example: lengths 150 and 120
                    // check 120.
                    IsChecked |= CheckConditions(m_dWeldLengthAdditional > 0.000001 ? Math.Min(m_dWeldLength, m_dWeldLengthAdditional) : m_dWeldLength,
                                                 m_dWeldThickness, false);
                    IsChecked |= CheckWeldOnBracing(dN);
                }
                else if (m_nWeldPosition == 1)
                {
                    m_Report.AddChapter(Prompts.Instance["JCheck_GussetColumnConnection"]);
                    IsChecked |= CheckConditions(m_dWeldLength, m_dWeldThickness, false);
                    // Positions 1 and 2 run the same stress check and differ only in the chapter
                    // title.
                    IsChecked |= CheckWeldOnGusset(dM, dN, dV);
                }
                else if (m_nWeldPosition == 2)
                {
                    m_Report.AddChapter(Prompts.Instance["JCheck_GussetEndPlateConnection"]);
                    IsChecked |= CheckConditions(m_dWeldLength, m_dWeldThickness, false);
                    IsChecked |= CheckWeldOnGusset(dM, dN, dV);
                }
            }
            else
            {
                // Every other joint type checks either the main-member weld, which is continuous,
                // or the secondary-member weld group.
                if (m_bWeldCheckingOnMain)
                {
                    m_Report.AddChapter(Prompts.Instance["JCheck_WeldMain"]);
                    IsChecked |= CheckConditions(m_dWeldLength, m_dWeldThickness, false);
                    IsChecked |= CheckWeldOnMain(dN, dV,true);
                }
                else
                {
                    m_Report.AddChapter(Prompts.Instance["JCheck_WeldSec"]);
                    IsChecked |= CheckConditions(m_dWeldLength, m_dWeldThickness, false);
                    IsChecked |= CheckWeldOnSecondary(dN, dV);
                }
            }

            return IsChecked;
        }

        /// <summary>
        /// Checks the four weld groups of one haunch from HaunchWelds; bTopHaunch only picks the
        /// section titles. Each group gets detailing rules and then demand versus
        /// seams·fvw·a·(l−2a).
        /// </summary>
        public CheckState CheckHaunchWelds(double dM, double dN, double dV, bool bTopHaunch)
        {
            CheckState IsChecked = CheckState.kOK;

            double dGammaMW = 1.25;
            double dBeta    = 0;
            double dWELD    = 0.0;
            double dWELD_I1 = 0.0;
            int    nIndex = 0;
            int    nIndex2 = 1;

            // The value is passed as out, so the call always assigns it and the 1.25 start value
            // is never what is used.
            Utils.getPartialSafetyFactors("gammaMw", out dGammaMW);

            //G1,G2-welds
            if (bTopHaunch)
                AddReportSection(Prompts.Instance["JCheck_HaunchWeld_WebSecBeam_Top"]);
            else
                AddReportSection(Prompts.Instance["JCheck_HaunchWeld_WebSecBeam_Bottom"]);
            // Plain assignment is enough because IsChecked still holds kOK here; every later step
            // ORs in.
            IsChecked = CheckConditions(HaunchWelds.dWeldLength_WebSecBeam, HaunchWelds.dWeldThickness_WebSecBeam, false);
            AddReportSubSection(Prompts.Instance["JCheck_WeldVer"]);
            AddReportLine(Prompts.Instance["JCheckWeldVer_Formula"]);
            AddReportLine(Prompts.Instance["JCheck_HaunchWeld_Formula"]);
            // β comes from whichever of materials 0 and 2 has the lower Fu, and that same Fu
            // enters the strength below.
            if (m_ConnObjMaterial[2].Fu < m_ConnObjMaterial[0].Fu)
                nIndex = 2;
            Utils.getFilletWeldCorrelationFactorBeta(m_ConnObjMaterial[nIndex].MaterialName, out dBeta);
            // Example: Fu 360, β 0.8 and γMw 1.25 give 360/(1.732·0.8·1.25) ≈ 207.8.
            dWELD = Math.Min(m_ConnObjMaterial[0].Fu, m_ConnObjMaterial[2].Fu) / (Math.Sqrt(3) * dBeta * dGammaMW);
            dWELD_I1 = HaunchWelds.dWeldLength_WebSecBeam - 2 * HaunchWelds.dWeldThickness_WebSecBeam;
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals"],
                                               Math.Abs(HaunchWelds.dFfBEd_sloped), 1, HaunchWelds.nNoSeams_WebSecBeam, dWELD,
                                               HaunchWelds.dWeldThickness_WebSecBeam, dWELD_I1));
            // The report line shows 1 for identical objects because the capacity here is per
            // haunch. The demand goes first and the resistance second, as in every Inequality call
            // in this class.
            IsChecked |= m_Report.Inequality("Inequality_Force", Math.Abs(HaunchWelds.dFfBEd_sloped), HaunchWelds.nNoSeams_WebSecBeam * dWELD * HaunchWelds.dWeldThickness_WebSecBeam * dWELD_I1);

            //W1,W2-welds
            if (bTopHaunch)
                AddReportSection(Prompts.Instance["JCheck_HaunchWeld_WebPlate_Top"]);
            else
                AddReportSection(Prompts.Instance["JCheck_HaunchWeld_WebPlate_Bottom"]);
            IsChecked |= CheckConditions(HaunchWelds.dWeldLength_WebPlate, HaunchWelds.dWeldThickness_WebPlate, false);
            AddReportSubSection(Prompts.Instance["JCheck_WeldVer"]);
            AddReportLine(Prompts.Instance["JCheckWeldVer_Formula"]);
            AddReportLine(Prompts.Instance["JCheck_HaunchWeld_Formula"]);
            if (m_ConnObjMaterial[2].Fu < m_ConnObjMaterial[1].Fu)
                nIndex2 = 2;
            Utils.getFilletWeldCorrelationFactorBeta(m_ConnObjMaterial[nIndex2].MaterialName, out dBeta);

            dWELD = Math.Min(m_ConnObjMaterial[1].Fu, m_ConnObjMaterial[2].Fu) / (Math.Sqrt(3) * dBeta * dGammaMW);
            dWELD_I1 = HaunchWelds.dWeldLength_WebPlate - 2 * HaunchWelds.dWeldThickness_WebPlate;
            // The sloped force is divided by sin(dBeta) to get the force along this weld. Example:
            // 100 at 30° (0.5236 rad) becomes 200.
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals"],
                                               Math.Abs(HaunchWelds.dFfHEd_sloped / Math.Sin(HaunchWelds.dBeta)), 1, HaunchWelds.nNoSeams_WebPlate, dWELD,
                                               HaunchWelds.dWeldThickness_WebPlate, dWELD_I1));
            IsChecked |= m_Report.Inequality("Inequality_Force", Math.Abs(HaunchWelds.dFfHEd_sloped / Math.Sin(HaunchWelds.dBeta)), HaunchWelds.nNoSeams_WebPlate * dWELD * HaunchWelds.dWeldThickness_WebPlate * dWELD_I1);

            //F1,F2-welds
            if (bTopHaunch)
                AddReportSection(Prompts.Instance["JCheck_HaunchWeld_FlangePlate_Top"]);
            else
                AddReportSection(Prompts.Instance["JCheck_HaunchWeld_FlangePlate_Bottom"]);
            IsChecked |= CheckConditions(HaunchWelds.dWeldLength_FlangePlate, HaunchWelds.dWeldThickness_FlangePlate, false);
            AddReportSubSection(Prompts.Instance["JCheck_WeldVer"]);
            AddReportLine(Prompts.Instance["JCheckWeldVer_Formula"]);
            AddReportLine(Prompts.Instance["JCheck_HaunchWeld_Formula"]);
            // No new β lookup is made, so the value from materials 1 and 2 in the web-plate step
            // is reused.
            dWELD = Math.Min(m_ConnObjMaterial[1].Fu, m_ConnObjMaterial[2].Fu) / (Math.Sqrt(3) * dBeta * dGammaMW);
            dWELD_I1 = HaunchWelds.dWeldLength_FlangePlate - 2 * HaunchWelds.dWeldThickness_FlangePlate;
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals"],
                                               Math.Abs(HaunchWelds.dFfHEd), 1, HaunchWelds.nNoSeams_FlangePlate, dWELD,
                                               HaunchWelds.dWeldThickness_FlangePlate, dWELD_I1));
            IsChecked |= m_Report.Inequality("Inequality_Force", Math.Abs(HaunchWelds.dFfHEd), HaunchWelds.nNoSeams_FlangePlate * dWELD * HaunchWelds.dWeldThickness_FlangePlate * dWELD_I1);

            //F3,F4-welds
            if (HaunchWelds.dWeldLength_WebFlange > 0.000001)
            {
                // This group is checked only when its length exceeds 1e-6.
                if (bTopHaunch)
                    AddReportSection(Prompts.Instance["JCheck_HaunchWeld_WebFlange_Top"]);
                else
                    AddReportSection(Prompts.Instance["JCheck_HaunchWeld_WebFlange_Bottom"]);
                IsChecked |= CheckConditions(HaunchWelds.dWeldLength_WebFlange, HaunchWelds.dWeldThickness_WebFlange, false);
                AddReportSubSection(Prompts.Instance["JCheck_WeldVer"]);
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula"]);
                AddReportLine(Prompts.Instance["JCheck_HaunchWeld_Formula"]);
                // Only material 2 is involved, so both β and Fu come from it alone.
                Utils.getFilletWeldCorrelationFactorBeta(m_ConnObjMaterial[2].MaterialName, out dBeta);
                dWELD = m_ConnObjMaterial[2].Fu / (Math.Sqrt(3) * dBeta * dGammaMW);
                dWELD_I1 = HaunchWelds.dWeldLength_WebFlange - 2 * HaunchWelds.dWeldThickness_WebFlange;
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals"],
                                                   Math.Abs(HaunchWelds.dFfHEd_sloped), 1, HaunchWelds.nNoSeams_WebFlange, dWELD,
                                                   HaunchWelds.dWeldThickness_WebFlange, dWELD_I1));
                IsChecked |= m_Report.Inequality("Inequality_Force", Math.Abs(HaunchWelds.dFfHEd_sloped), HaunchWelds.nNoSeams_WebFlange * dWELD * HaunchWelds.dWeldThickness_WebFlange * dWELD_I1);
            }

            return IsChecked;
        }

        /// <summary>
        /// The setter replaces the two-entry array created in the constructor rather than copying
        /// into it.
        /// </summary>
        public double[] BracingEdgeDist
        {
            get => m_dBracingEdgeDist;
            set => m_dBracingEdgeDist = value;
        }

        public bool WeldCheckingOnMain
        {
            get => m_bWeldCheckingOnMain;
            set => m_bWeldCheckingOnMain = value;
        }
        public bool MomentFlangeCase
        {
            get => m_bMomentFlangeCase;
            set => m_bMomentFlangeCase = value;
        }

        public int NumberOfIdenticalConnObjs
        {
            get => m_nNumberOfIdenticalConnObjs;
            set => m_nNumberOfIdenticalConnObjs = value;
        }

        public int NumberOfWeldSeams
        {
            get => m_nNoSeams;
            set => m_nNoSeams = value;
        }

        public int NumberOfWeldSeamsAdditional
        {
            get => m_nNoSeamsAdditional;
            set => m_nNoSeamsAdditional = value;
        }

        public int NumberOfWeldSeamsAdditional2
        {
            get => m_nNoSeamsAdditional2;
            set => m_nNoSeamsAdditional2 = value;
        }

        public double WeldLengthTop
        {
            get => m_dWeldLengthTop;
            set => m_dWeldLengthTop = value;
        }

        public double WeldLengthBottom
        {
            get => m_dWeldLengthBottom;
            set => m_dWeldLengthBottom = value;
        }

        public double WeldLengthRight
        {
            get => m_dWeldLengthRight;
            set => m_dWeldLengthRight = value;
        }

        public double Ix
        {
            get => m_dIx;
            set => m_dIx = value;
        }

        public double Iy
        {
            get => m_dIy;
            set => m_dIy = value;
        }

        public double EccentricityOffset
        {
            get => m_dEccentricityOffset;
            set => m_dEccentricityOffset = value;
        }

        public double WeldThicknessAdditional
        {
            get => m_dWeldThicknessAdditional;
            set => m_dWeldThicknessAdditional = value;
        }

        public double WeldThicknessAdditional2
        {
            get => m_dWeldThicknessAdditional2;
            set => m_dWeldThicknessAdditional2 = value;
        }

        public double WeldLengthAdditional
        {
            get => m_dWeldLengthAdditional;
            set => m_dWeldLengthAdditional = value;
        }

        public double WeldLengthAdditional2
        {
            get => m_dWeldLengthAdditional2;
            set => m_dWeldLengthAdditional2 = value;
        }

        /// <summary>
        /// Values 0 to 3 are read by Check and CheckConditions.
        /// </summary>
        public int WeldPosition
        {
            get => m_nWeldPosition;
            set => m_nWeldPosition = value;
        }

        public int BeamIndex
        {
            get => m_nBeamIndex;
            set => m_nBeamIndex = value;
        }

        private UnitFormattableString GenericString
        {
            get => m_UnitFormattableString;
        }

        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }

        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }

        private void AddReportSubSection(string Line)
        {
            m_Report.AddSubSection(Line);
        }

        /// <summary>
        /// Applies the two detailing rules: throat at least 3, and effective length l−2a at least
        /// max(30, 6a). bOnWeb only changes the heading.
        /// </summary>
        private CheckState CheckConditions(double dWeldLength, double dWeldThickness, bool bOnWeb)
        {
            CheckState IsChecked = CheckState.kOK;
            double dWeldLengthMin;

            // For end-plate types the heading level depends on the case. Moment flange adds a
            // subsection under the section Check already opened. With no extra welds it is a plain
            // section, and otherwise the section is labelled web or flange.
            if (m_EC3Joint == EC3Joints.MomentEndPlate ||
                m_EC3Joint == EC3Joints.SingleSideEndPlate ||
                m_EC3Joint == EC3Joints.FlangeHaunch)
            {
                if (m_bMomentFlangeCase)
                {
                    AddReportSubSection(Prompts.Instance["JCheckWeld_Conditions"]);
                }
                else
                {
                    if (m_dWeldThicknessAdditional + m_dWeldThicknessAdditional2 < 0.000001)
                    {
                        AddReportSection(Prompts.Instance["JCheckWeld_Conditions"]);
                    }
                    else if (bOnWeb)
                    {
                        AddReportSection(Prompts.Instance["JCheckWeld_ConditionsWeb"]);
                    }
                    else
                    {
                        AddReportSection(Prompts.Instance["JCheckWeld_ConditionsFlange"]);
                    }
                }
            }
            else
            {
                // Gussets at position 3 already have a section from Check, so they get a
                // subsection; every other case opens a section.
                if ((m_EC3Joint == EC3Joints.SingleGusset ||
                     m_EC3Joint == EC3Joints.DoubleGusset ||
                     m_EC3Joint == EC3Joints.TripleGusset) &&
                    m_nWeldPosition == 3)
                {
                    AddReportSubSection(Prompts.Instance["JCheckWeld_Conditions"]);
                }
                else
                {
                    AddReportSection(Prompts.Instance["JCheckWeld_Conditions"]);
                }
            }

            AddReportSubSection(Prompts.Instance["JCheckWeld_MinWeldThick"]);
            AddReportLine(Prompts.Instance["JCheckWeld_MinWeldThick_Formula"]);
            IsChecked |= m_Report.Inequality("Inequality_Distance", 3, dWeldThickness);

            // Example: throat 4 gives max(30, 24) = 30, and throat 8 gives 48. A 100 long weld
            // with throat 8 then offers 100−16 = 84 against 48.
            dWeldLengthMin = Math.Max(30, 6 * dWeldThickness);
            AddReportSubSection(Prompts.Instance["JCheckWeld_MinWeldLength"]);
            AddReportLine(Prompts.Instance["JCheckWeld_MinWeldLength_Formula"]);
            IsChecked |= m_Report.Inequality("Inequality_Distance", dWeldLengthMin, dWeldLength - 2 * dWeldThickness);

            return IsChecked;
        }

        /// <summary>
        /// Checks the resultant of N and V as a single force against the weld shear capacity.
        /// bContinuousWeld true uses only the main weld, and false adds both extra welds.
        /// </summary>
        private CheckState CheckWeldOnMain(double dN, double dV, bool bContinuousWeld)
        {
            CheckState IsChecked = CheckState.kOK;

            double dGammaMW, dWELD;

            double dWeldForceResultant, dWeldForceCapacity;
            double dWeldBetaFactor;

            double dWeldEffectiveArea, dWeldEffectiveAreaAdd, dWeldEffectiveAreaAdd2;

            int nIndexMax;
            int nIndex;

            dGammaMW = 1.25;
            Utils.getPartialSafetyFactors("gammaMw", out dGammaMW);

            AddReportSection(Prompts.Instance["JCheck_WeldVer"]);

            // Example: N 30 and V 40 give 50.
            dWeldForceResultant = Math.Sqrt(dN * dN + dV * dV);

            nIndexMax = 0;
            // The scan starts at Double.MaxValue and keeps the lowest Fu and its index; on a tie
            // the first entry wins. With an empty array, the lookup at index 0 below throws.
            Double dFuMax = Double.MaxValue;
            for (nIndex = 0; nIndex < m_ConnObjMaterial.Length; nIndex++)
            {
                if (m_ConnObjMaterial[nIndex].Fu < dFuMax)
                {
                    nIndexMax = nIndex;
                    dFuMax = m_ConnObjMaterial[nIndex].Fu;
                }
            }
            Utils.getFilletWeldCorrelationFactorBeta(m_ConnObjMaterial[nIndexMax].MaterialName, out dWeldBetaFactor);
            dWELD = dFuMax / (Math.Sqrt(3) * dWeldBetaFactor * dGammaMW);

            dWeldForceCapacity = 0;

            AddReportLine(Prompts.Instance["JCheckWeldVer_Formula"]);
            if (bContinuousWeld)
            {
                // Capacity = identical objects · seams · fvw · a · (l − 2a). Example:
                // 1·2·207.8·5·(200−10) ≈ 394,820.
                dWeldForceCapacity = NumberOfIdenticalConnObjs * NumberOfWeldSeams * dWELD * m_dWeldThickness * (m_dWeldLength - 2 * m_dWeldThickness);
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula_Extended"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals"],
                                                    dWeldForceResultant, NumberOfIdenticalConnObjs, NumberOfWeldSeams, dWELD,
                                                    m_dWeldThickness, m_dWeldLength - 2 * m_dWeldThickness));
            }
            else
            {
                // Each effective length is clamped at 0, so a weld shorter than two throats adds
                // no capacity.
                dWeldEffectiveArea = Math.Max(m_dWeldLength - 2 * m_dWeldThickness, 0);
                dWeldEffectiveAreaAdd = Math.Max(m_dWeldLengthAdditional - 2 * m_dWeldThicknessAdditional, 0);
                dWeldEffectiveAreaAdd2 = Math.Max(m_dWeldLengthAdditional2 - 2 * m_dWeldThicknessAdditional2, 0);
                // The single NumberOfWeldSeams multiplier applies to all three welds.
                dWeldForceCapacity = NumberOfIdenticalConnObjs * NumberOfWeldSeams * dWELD *
                                     (m_dWeldThickness * dWeldEffectiveArea +
                                      m_dWeldThicknessAdditional * dWeldEffectiveAreaAdd +
                                      m_dWeldThicknessAdditional2 * dWeldEffectiveAreaAdd2);
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula_Extended_Part1"] + Prompts.Instance["JCheckWeldVer_Formula_Extended_Part2"]);
                // The report template is picked by which extra welds have positive effective
                // length; the capacity above is the same in every case.
                if (dWeldEffectiveAreaAdd > 0.000001 && dWeldEffectiveAreaAdd2 > 0.000001)
                {
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals2"],
                                                       dWeldForceResultant, NumberOfIdenticalConnObjs, NumberOfWeldSeams, dWELD,
                                                       m_dWeldThickness, dWeldEffectiveArea,
                                                       m_dWeldThicknessAdditional, dWeldEffectiveAreaAdd,
                                                       m_dWeldThicknessAdditional2, dWeldEffectiveAreaAdd2));
                }
                else if (dWeldEffectiveAreaAdd > 0.000001)
                {
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals3"],
                                                       dWeldForceResultant, NumberOfIdenticalConnObjs, NumberOfWeldSeams, dWELD,
                                                       m_dWeldThickness, dWeldEffectiveArea,
                                                       m_dWeldThicknessAdditional, dWeldEffectiveAreaAdd));
                }
                else if (dWeldEffectiveAreaAdd2 > 0.000001)
                {
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals3"],
                                                       dWeldForceResultant, NumberOfIdenticalConnObjs, NumberOfWeldSeams, dWELD,
                                                       m_dWeldThickness, dWeldEffectiveArea,
                                                       m_dWeldThicknessAdditional2, dWeldEffectiveAreaAdd2));
                }
                else
                {
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals"],
                                                       dWeldForceResultant, NumberOfIdenticalConnObjs, NumberOfWeldSeams, dWELD,
                                                       m_dWeldThickness, dWeldEffectiveArea));
                }
            }
            IsChecked |= m_Report.Inequality("Inequality_Force", dWeldForceResultant, dWeldForceCapacity);

            return IsChecked;
        }

        /// <summary>
        /// Checks a gusset weld with the directional method. Normal stress from M and N is split
        /// equally into perpendicular normal and shear components on the throat. It is combined
        /// with the parallel shear from V and compared with fu/(β·γMw).
        /// </summary>
        private CheckState CheckWeldOnGusset(double dM, double dN, double dV)
        {
            CheckState IsChecked = CheckState.kOK;

            double dGammaMW;

            double dA1, dTensN, dAmax, dAav, dut;

            double dWeldBetaFactor;

            double dFuMax;

            int nIndex, nIndexMax;

            AddReportSection(Prompts.Instance["JCheck_WeldVer"]);
            AddReportLine(Prompts.Instance["JCheckGussetWeld_Formula"]);
            AddReportLine(Prompts.Instance["JCheckGussetWeld_FormulaExtended"]);

            dGammaMW = 1.25;
            Utils.getPartialSafetyFactors("gammaMw", out dGammaMW);

            dFuMax = Double.MaxValue;
            nIndexMax = 0;
            for (nIndex = 0; nIndex < m_ConnObjMaterial.Length; nIndex++)
            {
                if (m_ConnObjMaterial[nIndex].Fu < dFuMax)
                {
                    nIndexMax = nIndex;
                    dFuMax = m_ConnObjMaterial[nIndex].Fu;
                }
            }
            Utils.getFilletWeldCorrelationFactorBeta(m_ConnObjMaterial[nIndexMax].MaterialName, out dWeldBetaFactor);

            // Distance from the centre of the effective length to its end, which is where bending
            // stress peaks.
            dA1 = (m_dWeldLength - 2 * m_dWeldThickness) / 2;

            // Second moment of area of a weld strip of throat a and effective length l−2a.
            double dIyw = (m_dWeldThickness * Math.Pow(m_dWeldLength - 2 * m_dWeldThickness, 3)) / 12;

            double dAw = (m_dWeldLength - 2 * m_dWeldThickness) * m_dWeldThickness;

            // Seam count is an int but multiplies doubles, so zero seams gives infinity rather
            // than an exception.
            dTensN = dM * dA1 / (m_nNoSeams * dIyw) + dN / (m_nNoSeams * dAw);

            double dTauIII = dV / (m_nNoSeams * dAw);

            // The normal stress is resolved onto the 45° throat, so both components are set to
            // dTensN·√2/2.
            dAmax = dTensN * Math.Sqrt(2) / 2;

            dAav = dTensN * Math.Sqrt(2) / 2;

            dut = dFuMax;

            AddReportLine(GenericString.Format(Prompts.Instance["JCheckGussetWeld_FormulaVals"],
                                               dAmax, dAav, dTauIII, dut, dWeldBetaFactor, dGammaMW));

            // Example: dTensN 100 gives components 70.7. With no shear, √(5000 + 3·5000) ≈ 141.4
            // is checked against fu/(β·γMw).
            IsChecked |= m_Report.Inequality("Inequality_Stress", Math.Sqrt(dAmax * dAmax + 3 * (dAav * dAav + dTauIII * dTauIII)),
                                              dut / (dWeldBetaFactor * dGammaMW));

            return IsChecked;
        }

        /// <summary>
        /// Checks the bracing-to-gusset welds for axial force only, as one weld or as two seams
        /// that share N.
        /// </summary>
        private CheckState CheckWeldOnBracing(double dN)
        {
            CheckState IsChecked = CheckState.kOK;

            double dGammaMW, dWELD;

            double dWeldBetaFactor;

            double dFuMax;

            int nIndex, nIndexMax;

            dGammaMW = 1.25;
            Utils.getPartialSafetyFactors("gammaMw", out dGammaMW);

            dFuMax = Double.MaxValue;
            nIndexMax = 0;
            for (nIndex = 0; nIndex < m_ConnObjMaterial.Length; nIndex++)
            {
                if (m_ConnObjMaterial[nIndex].Fu < dFuMax)
                {
                    nIndexMax = nIndex;
                    dFuMax = m_ConnObjMaterial[nIndex].Fu;
                }
            }
            Utils.getFilletWeldCorrelationFactorBeta(m_ConnObjMaterial[nIndexMax].MaterialName, out dWeldBetaFactor);
            dWELD = dFuMax / (Math.Sqrt(3) * dWeldBetaFactor * dGammaMW);

            AddReportSection(Prompts.Instance["JCheck_WeldVer"]);

            // An extra length of 1e-6 or less means a single weld takes all of N.
            if (m_dWeldLengthAdditional < 0.000001)
            {
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula2"]);
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula2_Extended"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals"],
                                                    dN, NumberOfIdenticalConnObjs, NumberOfWeldSeams, dWELD,
                                                    m_dWeldThickness, m_dWeldLength - 2 * m_dWeldThickness));
                IsChecked |= m_Report.Inequality("Inequality_Force", dN,
                                                  NumberOfIdenticalConnObjs * NumberOfWeldSeams * dWELD * m_dWeldThickness * (m_dWeldLength - 2 * m_dWeldThickness));
            }
            else
            {
                // Seam 1 uses the main throat and length, and seam 2 uses the extra ones. Each
                // takes N·BracingEdgeDist[i−1]/BeamData.dWidth.
                for (int i = 1; i < 3; i++)
                {
                    AddReportSubSection(GenericString.Format(Prompts.Instance["JCheck_WeldSeam"], i));
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula3"], i, i));
                    // The formula text for each seam is given the other seam's number as well as
                    // its own.
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula3_Extended"], (i == 1 ? 2 : 1), i));
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula3_Extended_Vals"], dN,  m_dBracingEdgeDist[i - 1],
                                                        BeamData.dWidth, NumberOfIdenticalConnObjs, NumberOfWeldSeams, dWELD,
                                                        i == 1 ? m_dWeldThickness : m_dWeldThicknessAdditional, i == 1 ? m_dWeldLength - 2 * m_dWeldThickness : m_dWeldLengthAdditional - 2 * m_dWeldThicknessAdditional));
                    // Example: N 100, width 200 and distances 120 and 80 give demands of 60 and
                    // 40.
                    IsChecked |= m_Report.Inequality("Inequality_Force", dN * m_dBracingEdgeDist[i - 1] / BeamData.dWidth,
                                                      NumberOfIdenticalConnObjs * NumberOfWeldSeams * dWELD * (i == 1 ? m_dWeldThickness * (m_dWeldLength - 2 * m_dWeldThickness) : m_dWeldThicknessAdditional * (m_dWeldLengthAdditional - 2 * m_dWeldThicknessAdditional)));
                }
            }
            return IsChecked;
        }

        /// <summary>
        /// Checks the weld group on the secondary member. Uniform shear stresses from N and V are
        /// combined with stresses from V acting at an eccentricity about the group centroid, and
        /// the resultant is compared with fu/(√3·β·γMw).
        /// </summary>
        private CheckState CheckWeldOnSecondary(double dN, double dV)
        {
            CheckState IsChecked = CheckState.kOK;

            double dGammaMW, dWELDPerpN;

            double dWeldPerpForce, dWeldTorsionStressV;
            double dWeldTangStressN, dWeldTangStressV;

            double de;

            int nIndex2;

            double dWeldBetaFactor;
            int nIndexMax;

            double dFuMax;

            dGammaMW = 1.25;
            Utils.getPartialSafetyFactors("gammaMw", out dGammaMW);

            // Both uniform stresses use the main throat and effective length, divided across
            // identical objects.
            dWeldTangStressN = dN / (NumberOfIdenticalConnObjs * m_dWeldThickness * (m_dWeldLength - 2 * m_dWeldThickness));
            dWeldTangStressV = dV / (NumberOfIdenticalConnObjs * m_dWeldThickness * (m_dWeldLength - 2 * m_dWeldThickness));

            double dA1=0;
            double dA2=0;
            double dA3= 0;
            double dk1 = 0.0;

            dA1 = m_dWeldLengthTop;
            dA2 = m_dWeldLengthBottom;
            dA3 = m_dWeldLengthRight;

            double dLtotal = dA1 + dA2 + dA3;

            // Example: top 100, bottom 100, right 200 and throat 5 give Ltotal 400. dk1 is then
            // (10000+10000−1000)/800 = 23.75.
            dk1 = dA1 * dA1 + dA2 * dA2 - dA3 * m_dWeldThickness;
            dk1 = dk1 / (2 * dLtotal);

            // With the same numbers the bracket is 20250 − 250 + 20000 = 40000, so 40000/400 = 100
            // and dk2 = 200 − 100 = 100.
            double dk2 = dA1 * (dA3 + m_dWeldThickness / 2) - dA2 * m_dWeldThickness / 2 + dA3 * dA3 / 2;

            dk2 = dk2 / dLtotal;
            dk2 = dA3 - dk2;

            // With the example, de = 23.75 − 100 = −76.25. The offset is then added to give the
            // lever arm dew used with V.
            de = dk1 - m_dWeldLengthTop;
            double dew = de + m_dEccentricityOffset;
            // Both eccentric stresses divide V·dew by the polar moment Ix+Iy. They are scaled by
            // the distances dk2 and de, and are added to the N and V stresses respectively.
            dWeldPerpForce = dV * (dew) * (dk2) / (NumberOfIdenticalConnObjs * (m_dIx + m_dIy));

            dWeldTorsionStressV = (dV * dew * de) / (NumberOfIdenticalConnObjs * (m_dIx + m_dIy));

            // Resultant of the two summed stress components, as a vector magnitude.
            double dRes = Math.Sqrt(Math.Pow(dWeldTangStressN + dWeldPerpForce, 2) + Math.Pow(dWeldTangStressV + dWeldTorsionStressV, 2));

            dFuMax = Double.MaxValue;
            nIndexMax = 0;
            for (nIndex2 = 0; nIndex2 < m_ConnObjMaterial.Length; nIndex2++)
            {
                if (m_ConnObjMaterial[nIndex2].Fu < dFuMax)
                {
                    nIndexMax = nIndex2;
                    dFuMax = m_ConnObjMaterial[nIndex2].Fu;
                }
            }

            Utils.getFilletWeldCorrelationFactorBeta(m_ConnObjMaterial[nIndexMax].MaterialName, out dWeldBetaFactor);
            dWELDPerpN = dFuMax / (Math.Sqrt(3) * dWeldBetaFactor * dGammaMW);

            AddReportSection(Prompts.Instance["JCheck_WeldVer"]);
            AddReportLine(Prompts.Instance["JCheckWeldVer2_Formula"]);
            AddReportLine(Prompts.Instance["JCheckWeldVer2_Formula_Extended"]);

            AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer2_Formula_Extended_Vals"],
                                               dWeldTangStressN, dWeldPerpForce, dWeldTangStressV, dWeldTorsionStressV,
                                               dFuMax, Math.Sqrt(3), dWeldBetaFactor, dGammaMW));

            IsChecked |= m_Report.Inequality("Inequality_Stress", dRes, dWELDPerpN);

            return IsChecked;
        }

        /// <summary>
        /// Checks one end-plate weld. For the flange (bOnWeb false) the demand is the moment force
        /// over a lever arm plus half of N, against the main throat. For the web, V is compared
        /// with the capacity from the extra throat and extra seam count.
        /// </summary>
        private CheckState CheckWeldOnEndPlate(double dWeldLength, double dM, double dN, double dV, bool bOnWeb)
        {
            CheckState IsChecked = CheckState.kOK;

            double dGammaMW, dWELD, dWELD_I;

            double dWeldPerpForce, dShearStress;

            double d_i;
            double dL_Web;

            int nIndex2;

            double dWeldBetaFactor;
            int nIndexMax;

            double dFuMax;

            dGammaMW = 1.25;
            Utils.getPartialSafetyFactors("gammaMw", out dGammaMW);

            dFuMax = Double.MaxValue;
            nIndexMax = 0;
            for (nIndex2 = 0; nIndex2 < m_ConnObjMaterial.Length; nIndex2++)
            {
                if (m_ConnObjMaterial[nIndex2].Fu < dFuMax)
                {
                    nIndexMax = nIndex2;
                    dFuMax = m_ConnObjMaterial[nIndex2].Fu;
                }
            }
            Utils.getFilletWeldCorrelationFactorBeta(m_ConnObjMaterial[nIndexMax].MaterialName, out dWeldBetaFactor);
            dWELD = dFuMax / (Math.Sqrt(3) * dWeldBetaFactor * dGammaMW);

            if (!bOnWeb)
            {
                AddReportSubSection(Prompts.Instance["JCheck_WeldVer2"]);
                // The lever arm is beam height minus flange thickness. Gusset joints use the first
                // extra weld length instead.
                d_i = BeamData.dHeight - BeamData.dFlange;
                if (m_EC3Joint == EC3Joints.SingleGusset ||
                    m_EC3Joint == EC3Joints.DoubleGusset ||
                    m_EC3Joint == EC3Joints.TripleGusset)
                {
                    d_i = m_dWeldLengthAdditional;
                }
                // Capacity uses the length passed in but always the main throat.
                dWELD_I = NumberOfWeldSeams * dWELD * m_dWeldThickness * (dWeldLength - 2 * m_dWeldThickness);
                // dM is scaled by 1000 before division by d_i, and half of N is added because each
                // flange weld takes one half.
                dWeldPerpForce = (dM * 1000) / d_i + dN / 2;
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula"]);
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula_Extended_OnFlange"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals_OnFlange"],
                                                   dM, d_i, dN, 1, NumberOfWeldSeams, dWELD,
                                                   m_dWeldThickness, dWeldLength - 2 * m_dWeldThickness));
                IsChecked |= m_Report.Inequality("Inequality_Force", dWeldPerpForce, dWELD_I);
            }
            else
            {
                AddReportSubSection(Prompts.Instance["JCheck_WeldVer2"]);
                // The length passed in is paired with the extra throat and extra seam count. Check
                // passes m_dWeldLengthAdditional here.
                dL_Web = NumberOfWeldSeamsAdditional * dWELD * m_dWeldThicknessAdditional * (dWeldLength - 2 * m_dWeldThicknessAdditional);
                dShearStress = dV;
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula"]);
                AddReportLine(Prompts.Instance["JCheckWeldVer_Formula_Extended_OnWeb"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckWeldVer_Formula_Extended_Vals"], dShearStress,
                                                   NumberOfIdenticalConnObjs, NumberOfWeldSeamsAdditional, dWELD,
                                                   m_dWeldThicknessAdditional, dWeldLength - 2 * m_dWeldThicknessAdditional));
                IsChecked |= m_Report.Inequality("Inequality_Force", dShearStress, dL_Web);
            }
            return IsChecked;
        }
    }
}
