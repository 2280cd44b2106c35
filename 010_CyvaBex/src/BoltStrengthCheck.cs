/*
 * Checks bolted steel connections for spacing and edge-distance detailing, bolt shear strength and
 * bearing on each connected part. Every step is written into a JointDesignReport, and each result
 * is folded into a CheckState. The constructor fixes the joint type, bolt pattern and per-object
 * thickness and tensile strength. Optional setters, such as the offsets, SecBeamWidth, bolt
 * standard, Moment and the elastic and additional-object flags, are meant to be set before Check
 * is called. Check may run VerifyConditions, then picks one strength formula for the joint, then
 * calls BoltBearingVerification, which finds the governing bearing strength over all objects and
 * reruns the same kind of strength verification with it. Each check takes the LRFD branch when the
 * standard is AISC 360-10 LRFD and the ASD branch otherwise.
 */
namespace CyvaBex
{
    /// <summary>
    /// Per-object arrays share one index: VerifyEdgeDistances reads index 0 in the sections headed
    /// for the connecting object and index 1 in those headed for the beam, and
    /// BoltBearingVerification picks its headings by the same index.
    /// </summary>
    public class BoltStrengthCheck
    {
        /// <summary>
        /// Multiplies the capacity in every LRFD branch below.
        /// </summary>
        private const double Phi = 0.75;
        /// <summary>
        /// Divides the capacity in the ASD branches of the elastic and combined-force checks; the
        /// other ASD branches divide by the literal 2.0, which has the same value.
        /// </summary>
        private const double Omega = 2.0;

        private UnitFormattableString m_UnitFormattableString;

        private NAStandard m_CheckStandard;

        private JointDesignReport m_Report;
        private RectangularBoltPattern m_BoltPattern;

        private DesignSystem m_DesignSystem;

        private eBoltThreadCondition m_ThreadCondition;

        private NAJoints m_NAJoint;

        /// <summary>
        /// Fu per connected object, read in step with m_ConnObjThickness by the same index, so it
        /// must be at least as long as the thickness array whose length sets m_nNumberOfConnObjs.
        /// </summary>
        private double[] m_ConnObjTensileStrength;
        private double[] m_ConnObjThickness;
        private int m_nNumberOfConnObjs;

        /// <summary>
        /// Per-object shifts added to the pattern's evT, evB and ehL when edge distances and edge
        /// bearing are measured; the constructor sizes and zeroes them, and the setters can swap in
        /// arrays of any length.
        /// </summary>
        private double[] m_BoltVerticalTopOffset;
        private double[] m_BoltVerticalBottomOffset;
        private double[] m_BoltHorizontalLeftOffset;

        /// <summary>
        /// When false, Check still writes the bearing part of the report but drops its effect on
        /// the returned state.
        /// </summary>
        private bool m_bUsedForChecking;
        /// <summary>
        /// Multiplier on the group and eccentric capacities and on the combined-force capacity, and
        /// the divisor count for single clip angles in the combined-force tension stress; 1 by
        /// default.
        /// </summary>
        private int m_nNumberOfIdenticalConnObjs;

        private string m_sBoltStandard;

        private double m_dfSecBeamWidth;

        /// <summary>
        /// Enables the fixed minimum edge distance for the three listed bolt diameters in
        /// VerifyEdgeDistances.
        /// </summary>
        private bool m_bOnlyShearForceExists;

        private bool m_bVerfiyConditions;

        private bool m_bBoltsOnMain;

        /// <summary>
        /// Zero selects the table-coefficient or group method; any other value selects the elastic
        /// vector method unless bolts are on the main member.
        /// </summary>
        private int m_nUseElasticMethod;

        /// <summary>
        /// Passed to the eccentric-load table lookup to choose which table is read.
        /// </summary>
        private double m_dfLoadAngle;

        private bool m_bSkipBoltEdgeDistanceBearing4Beam;

        private bool m_bBoltCheckingOnAdditionalObject;

        private bool m_bBoltsOnBasePlate;

        private bool m_bBoltsOnGusset;

        /// <summary>
        /// Extra moment that getRU divides by the polar sum and adds to both force components of
        /// every bolt for bracing-to-plate and single or double gusset joints.
        /// </summary>
        private double m_dM;

        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }
        /// <summary>
        /// These three wrappers send a prompt to the report as a section, a paragraph or a
        /// subsection, which decides the heading level it gets.
        /// </summary>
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
        /// Writes the detailing checks and returns their OR-ed state: gauge for end-plate joints,
        /// start distance for shear and through plates, edge distances, minimum and maximum
        /// spacing, and end distance for shear plates. Bounds are in millimetres in both design
        /// systems; the non-SI values are inch amounts times 25.4, rounded up on a step of 3.175,
        /// one eighth of an inch.
        /// </summary>
        public CheckState VerifyConditions()
        {
            CheckState ReturnState = CheckState.kOK;

            AddReportSection(Prompts.Instance["Conditions"]);

            double dfHorizDistanceAtStart, dfMinHorizDistanceAtEnd, dfMinSpacing, dfMaxSpacing;

            // For a 20 mm bolt, 2d = 40 and 3d = 60 already sit on the 5.0 step; with a thinnest
            // part of 10 the maximum spacing is min(305, 240) = 240.
            if (m_DesignSystem == DesignSystem.SI)
            {
                dfMinHorizDistanceAtEnd = Utils.roundValueUp(2.0 * m_BoltPattern.BoltDiameter, 5.0);
                dfHorizDistanceAtStart = 90.0;
                dfMinSpacing = Utils.roundValueUp(3.0 * m_BoltPattern.BoltDiameter, 5.0);
                dfMaxSpacing = System.Math.Min(305.0, 24.0 * Utils.MinDoubleValue(m_ConnObjThickness));
            }
            else
            {
                dfMinHorizDistanceAtEnd = Utils.roundValueUp(2.0 * m_BoltPattern.BoltDiameter, 3.175);
                dfHorizDistanceAtStart = 3.5 * 25.4;
                dfMinSpacing = Utils.roundValueUp(3.0 * m_BoltPattern.BoltDiameter, 3.175);
                dfMaxSpacing = System.Math.Min(12.0 * 25.4, 24.0 * Utils.MinDoubleValue(m_ConnObjThickness));
            }
            //=========================================================================================
            if (m_NAJoint == NAJoints.SingleSideEndPlate ||
                m_NAJoint == NAJoints.FrontPlateSplice ||
                m_NAJoint == NAJoints.DoubleSideEndPlate ||
                m_NAJoint == NAJoints.GableWallEndPlate ||
                m_NAJoint == NAJoints.MomentEndPlate)
            {
                if (m_NAJoint == NAJoints.SingleSideEndPlate ||
                    m_NAJoint == NAJoints.FrontPlateSplice ||
                    m_NAJoint == NAJoints.GableWallEndPlate ||
                    m_NAJoint == NAJoints.MomentEndPlate)
                    AddReportLine(Prompts.Instance["Conditions_Bolts_GaugeDistance"]);
                else
                    AddReportLine(Prompts.Instance["Conditions_Bolts_GaugeDistance_Min"]);

                // Gauge is read from the middle column gap, nh / 2, and must be at most
                // SecBeamWidth. SecBeamWidth is 0 unless it has been set.
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", m_BoltPattern.IntermedDistCols[m_BoltPattern.nh / 2], SecBeamWidth);
            }
            //=========================================================================================
            if (m_NAJoint == NAJoints.ShearPlate || m_NAJoint == NAJoints.ThroughPlate)
            {
                AddReportLine(Prompts.Instance["Conditions_Bolts_HorizDistStart1"]);
                // ehL is passed before the 90 mm (3.5 in) start distance, the same
                // value-then-bound order the maximum-spacing call uses.
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", m_BoltPattern.ehL, dfHorizDistanceAtStart);
            }

            // Edge distances are checked here, between the start-distance and spacing lines, so
            // their report text appears in that place.
            ReturnState |= VerifyEdgeDistances();
            //=========================================================================================
            if (m_NAJoint == NAJoints.BracingToPlate ||
                m_NAJoint == NAJoints.SingleGusset ||
                m_NAJoint == NAJoints.DoubleGusset ||
                m_NAJoint == NAJoints.TripleGusset)
                AddReportSubSection(Prompts.Instance["Conditions_Bolts_MinSpacing1"]);
            else
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinSpacing1"]);
            AddReportLine(Prompts.Instance["Conditions_Bolts_MinSpacing2"]);
            // The required minimum is compared with the pattern's smallest spacing; bracing and
            // gusset joints get a subsection heading above, matching the subsection-level headings
            // their edge-distance case writes.
            ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinSpacing, m_BoltPattern.MinSpacing);

            if (m_NAJoint == NAJoints.BracingToPlate ||
                m_NAJoint == NAJoints.SingleGusset ||
                m_NAJoint == NAJoints.DoubleGusset ||
                m_NAJoint == NAJoints.TripleGusset)
                AddReportSubSection(Prompts.Instance["Conditions_Bolts_MaxSpacing1"]);
            else
                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxSpacing1"]);
            AddReportLine(Prompts.Instance["Conditions_Bolts_MaxSpacing2"]);
            // The pattern's largest spacing is bounded by 24 times the thinnest connected part,
            // capped at 305 mm or 12 in.
            ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", m_BoltPattern.MaxSpacing, dfMaxSpacing);

            if( m_NAJoint == NAJoints.ShearPlate)
            {
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinHorizDistEnd"]);
                // Shear plates only: the 2d end distance is compared with ehR, the right
                // horizontal edge distance.
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinHorizDistanceAtEnd, m_BoltPattern.ehR);
            }
            return ReturnState;
        }

        /// <summary>
        /// Computes a preferred minimum edge distance, a fallback minimum of 1.25d, and maximum
        /// edge distances for objects 0 and 1. For each joint family it then measures the smallest
        /// and largest edge distances of the pattern plus that object's offsets and reports them.
        /// Sections headed for the beam read offsets at index 1, so those joint types need at least
        /// two connected objects. Joint types not listed in the switch add nothing and return kOK.
        /// </summary>
        private CheckState VerifyEdgeDistances()
        {
            CheckState ReturnState = CheckState.kOK;
            double dfMinEdgeDist, dfMaxEdgeDist;
            // Stays 0.0 when only one connected object exists, since it is set only from the
            // thickness at index 1.
            double dfMaxEdgeDist2 = 0.0;

            double dfMinEdgeDist2;
            if (m_DesignSystem == DesignSystem.SI)
            {
                // The fixed 30 mm minimum applies only when shear alone acts and the diameter
                // equals 20, 22 or 24 by Utils.Equals; every other case uses 1.75d, e.g. 35 for a
                // 20 mm bolt that also carries tension.
                if (OnlyShearForceExists &&
                    (Utils.Equals(m_BoltPattern.BoltDiameter, 20.0) ||
                        Utils.Equals(m_BoltPattern.BoltDiameter, 22.0) ||
                        Utils.Equals(m_BoltPattern.BoltDiameter, 24.0)
                       ))
                    dfMinEdgeDist = 30.0;
                else
                    dfMinEdgeDist = Utils.roundValueUp(1.75 * m_BoltPattern.BoltDiameter, 5.0);

                dfMinEdgeDist2 = Utils.roundValueUp(1.25 * m_BoltPattern.BoltDiameter, 5.0);
                // Twelve times the thickness of object 0, capped at 150 mm; a 10 mm plate gives
                // 120.
                dfMaxEdgeDist = System.Math.Min(150.0, 12.0 * m_ConnObjThickness[0]);
                if (m_nNumberOfConnObjs > 1)
                    dfMaxEdgeDist2 = System.Math.Min(150.0, 12.0 * m_ConnObjThickness[1]);
            }
            else
            {
                // The same rule in inches: 3/4, 7/8 and 1 in bolts under pure shear get 1.25 in,
                // converted to millimetres.
                if (OnlyShearForceExists &&
                    (Utils.Equals(m_BoltPattern.BoltDiameter, 0.75 * 25.4) ||
                     Utils.Equals(m_BoltPattern.BoltDiameter, 0.875 * 25.4) ||
                     Utils.Equals(m_BoltPattern.BoltDiameter, 25.4)
                    ))
                    dfMinEdgeDist = 1.25 * 25.4;
                else
                    dfMinEdgeDist = Utils.roundValueUp(1.75 * m_BoltPattern.BoltDiameter, 3.175);

                dfMinEdgeDist2 = Utils.roundValueUp(1.25 * m_BoltPattern.BoltDiameter, 3.175);
                dfMaxEdgeDist = System.Math.Min(6.0 * 25.4, 12.0 * m_ConnObjThickness[0]);
                if (m_nNumberOfConnObjs > 1)
                    dfMaxEdgeDist2 = System.Math.Min(6.0 * 25.4, 12.0 * m_ConnObjThickness[1]);
            }

            double dfEdgeDist;
            switch(m_NAJoint)
            {
            case NAJoints.ShearPlate:
            case NAJoints.ThroughPlate:
                //-------------------------------------------------------------------------
                AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnBeam"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                // Edge distance -------------------------
                var distVert0 = m_BoltPattern.ehL + BoltHorizontalLeftOffset[1];
                // When the preferred minimum is met, or equal within Utils.Equals, it is reported
                // as the bound; otherwise the distance goes through Inequality3_OR against the
                // 1.25d fallback. For example, a 30 mm edge with a 20 mm bolt misses 35 and is set
                // against 25.
                if (Utils.Equals(dfMinEdgeDist, distVert0) ||
                    dfMinEdgeDist <= distVert0)
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, distVert0);
                else
                    ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, distVert0);

                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                // The beam-side maximum uses dfMaxEdgeDist2, which comes from the thickness of
                // object 1.
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", m_BoltPattern.ehL + BoltHorizontalLeftOffset[1], dfMaxEdgeDist2);
                //-------------------------------------------------------------------------

                //-------------------------------------------------------------------------
                AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnConnectingObject"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                // Edge distance -------------------------
                dfEdgeDist = System.Math.Min(System.Math.Min(m_BoltPattern.ehL + BoltHorizontalLeftOffset[0], m_BoltPattern.ehR),
                                             System.Math.Min(m_BoltPattern.evT + BoltVerticalTopOffset[0],
                                                             m_BoltPattern.evB + BoltVerticalBottomOffset[0]));
                // dfEdgeDist is the smallest of the connecting object's four edges: left, top and
                // bottom shifted by the index-0 offsets, and right unshifted. The largest of the
                // same four is then bounded by dfMaxEdgeDist.
                if (Utils.Equals(dfMinEdgeDist, dfEdgeDist) ||
                    dfMinEdgeDist <= dfEdgeDist)
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, dfEdgeDist);
                else
                    ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, dfEdgeDist);

                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", System.Math.Max(System.Math.Max(m_BoltPattern.ehL + BoltHorizontalLeftOffset[0], m_BoltPattern.ehR),
                                                                                              System.Math.Max(m_BoltPattern.evT + BoltVerticalTopOffset[0],
                                                                                                              m_BoltPattern.evB + BoltVerticalBottomOffset[0])), dfMaxEdgeDist);
                break;
            case NAJoints.ClipAngle:
            case NAJoints.ClipAngleSkewed:
            case NAJoints.DoubleSideClipAngle:
                // With bolts on the main member the beam-side section is left out, and only the
                // clip angle's own edges are reported.
                if (!m_bBoltsOnMain)
                {
                    //-------------------------------------------------------------------------
                    AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnBeam"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                    // Edge distance -------------------------
                    var distVert1 = m_BoltPattern.ehL + BoltHorizontalLeftOffset[1];
                    if (Utils.Equals(dfMinEdgeDist, distVert1) ||
                        dfMinEdgeDist <= distVert1)
                        ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, distVert1);
                    else
                        ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, distVert1);

                    AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", m_BoltPattern.ehL + BoltHorizontalLeftOffset[1], dfMaxEdgeDist2);
                    //-------------------------------------------------------------------------
                }
                //-------------------------------------------------------------------------
                AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnConnectingObject"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                // Edge distance -------------------------
                dfEdgeDist = System.Math.Min(m_BoltPattern.ehR,
                                             System.Math.Min(m_BoltPattern.evT + BoltVerticalTopOffset[0],
                                                             m_BoltPattern.evB + BoltVerticalBottomOffset[0]));
                // Clip angles take the minimum and maximum over the right, top and bottom edges
                // only; the left edge is not among them.
                if (Utils.Equals(dfMinEdgeDist, dfEdgeDist) ||
                    dfMinEdgeDist <= dfEdgeDist)
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, dfEdgeDist);
                else
                    ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, dfEdgeDist);

                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", System.Math.Max(m_BoltPattern.ehR, System.Math.Max(m_BoltPattern.evT + BoltVerticalTopOffset[0],
                                                                                                              m_BoltPattern.evB + BoltVerticalBottomOffset[0])), dfMaxEdgeDist);
                //-------------------------------------------------------------------------
                break;
            // End-plate joints check only the connecting object, over all four shifted edges, and
            // have no beam section.
            case NAJoints.SingleSideEndPlate:
            case NAJoints.DoubleSideEndPlate:
            case NAJoints.FrontPlateSplice:
            case NAJoints.GableWallEndPlate:
            case NAJoints.MomentEndPlate:
                //-------------------------------------------------------------------------
                AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnConnectingObject"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                // Edge distance -------------------------
                dfEdgeDist = System.Math.Min(System.Math.Min(m_BoltPattern.ehL + BoltHorizontalLeftOffset[0], m_BoltPattern.ehR),
                                             System.Math.Min(m_BoltPattern.evT + BoltVerticalTopOffset[0],
                                                             m_BoltPattern.evB + BoltVerticalBottomOffset[0]));
                if (Utils.Equals(dfMinEdgeDist, dfEdgeDist) ||
                    dfMinEdgeDist <= dfEdgeDist)
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, dfEdgeDist);
                else
                    ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, dfEdgeDist);

                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", System.Math.Max(System.Math.Max(m_BoltPattern.ehL + BoltHorizontalLeftOffset[0], m_BoltPattern.ehR),
                                                                                              System.Math.Max(m_BoltPattern.evT + BoltVerticalTopOffset[0],
                                                                                                              m_BoltPattern.evB + BoltVerticalBottomOffset[0])), dfMaxEdgeDist);
                //-------------------------------------------------------------------------
                break;
            case NAJoints.SpliceJoint:
                // With bolts on the main member, the beam-side distance is the smaller of the
                // shifted left and top edges and its maximum the larger of them; otherwise only
                // the shifted left edge is used, as for shear plates.
                if (m_bBoltsOnMain)
                {
                    //-------------------------------------------------------------------------
                    AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnBeam"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                    // Edge distance -------------------------
                    var distVert1 = System.Math.Min(m_BoltPattern.ehL + BoltHorizontalLeftOffset[1], m_BoltPattern.evT + BoltVerticalTopOffset[1]);
                    if (Utils.Equals(dfMinEdgeDist, distVert1) ||
                        dfMinEdgeDist <= distVert1)
                        ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, distVert1);
                    else
                        ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, distVert1);

                    AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", System.Math.Max(m_BoltPattern.ehL + BoltHorizontalLeftOffset[1],
                                                          m_BoltPattern.evT + BoltVerticalTopOffset[1]), dfMaxEdgeDist2);
                    //-------------------------------------------------------------------------
                }
                else
                {
                    //-------------------------------------------------------------------------
                    AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnBeam"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                    // Edge distance -------------------------
                    var distVert1 = m_BoltPattern.ehL + BoltHorizontalLeftOffset[1];
                    if (Utils.Equals(dfMinEdgeDist, distVert1) ||
                        dfMinEdgeDist <= distVert1)
                        ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, distVert1);
                    else
                        ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, distVert1);

                    AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                    AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", m_BoltPattern.ehL + BoltHorizontalLeftOffset[1], dfMaxEdgeDist2);
                    //-------------------------------------------------------------------------
                }
                //-------------------------------------------------------------------------
                AddReportSubSection(Prompts.Instance["Conditions_Bolts_OnConnectingObject"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                // Edge distance -------------------------
                dfEdgeDist = System.Math.Min(m_BoltPattern.ehR, 
                                             System.Math.Min(m_BoltPattern.evT + BoltVerticalTopOffset[0],
                                                             m_BoltPattern.evB + BoltVerticalBottomOffset[0]));
                // The connecting-object part of a splice uses the right, top and bottom edges, the
                // same set as the clip angles.
                if (Utils.Equals(dfMinEdgeDist, dfEdgeDist) ||
                    dfMinEdgeDist <= dfEdgeDist)
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, dfEdgeDist);
                else
                    ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, dfEdgeDist);

                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", System.Math.Max(m_BoltPattern.ehR, 
                                                                                              System.Math.Max(m_BoltPattern.evT + BoltVerticalTopOffset[0],
                                                                                                              m_BoltPattern.evB + BoltVerticalBottomOffset[0])), dfMaxEdgeDist);
                //-------------------------------------------------------------------------
                break;
            case NAJoints.BracingToPlate:
            case NAJoints.SingleGusset:
            case NAJoints.DoubleGusset:
            case NAJoints.TripleGusset:
                //-------------------------------------------------------------------------
                //-------------------------------------------------------------------------
                AddReportSubSection(Prompts.Instance["Conditions_Bolts_MinEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MinEdgeDist2"]);
                // Edge distance -------------------------
                dfEdgeDist = System.Math.Min(System.Math.Min(m_BoltPattern.ehR, m_BoltPattern.ehL),
                                             System.Math.Min(m_BoltPattern.evT, m_BoltPattern.evB));
                if (Utils.Equals(dfMinEdgeDist, dfEdgeDist) ||
                    dfMinEdgeDist <= dfEdgeDist)
                    ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMinEdgeDist, dfEdgeDist);
                else
                    ReturnState |= m_Report.Inequality3_OR("Inequality_Distance", dfMinEdgeDist2, dfEdgeDist);

                AddReportSubSection(Prompts.Instance["Conditions_Bolts_MaxEdgeDist1"]);
                AddReportLine(Prompts.Instance["Conditions_Bolts_MaxEdgeDist2"]);
                double dfMaxDist = System.Math.Max(System.Math.Max(m_BoltPattern.ehR, m_BoltPattern.ehL),
                                                   System.Math.Max(m_BoltPattern.evT, m_BoltPattern.evB));
                // dfMaxEdgeDist comes from object 0, so only its thickness bounds the largest edge
                // here.
                ReturnState |= m_Report.Inequality1_GR("Inequality_Distance", dfMaxDist, dfMaxEdgeDist);
                break;
            }
            //-------------------------------------------------------------------------
            return ReturnState;
        }

        /// <summary>
        /// Eccentric check with the table coefficient C: capacity is NumberOfIdenticalConnObjs ×
        /// Phi × C × rn in LRFD, and NumberOfIdenticalConnObjs × C × rn / 2.0 in ASD. For example,
        /// C = 3.5, rn = 100 and one object give 0.75 × 3.5 × 100 = 262.5, or 175 in ASD. bNoTitle
        /// suppresses the section heading when the check is rerun after bearing.
        /// </summary>
        private CheckState BoltStrengthVerification(double P, double C, double rn, bool bNoTitle)
        {
            CheckState ReturnState = CheckState.kOK;
            if (!bNoTitle)
                AddReportSection(Prompts.Instance["JCheck_BoltStrengthVerification"]);
            if(m_CheckStandard == NAStandard.kAISC_DESIGN_STANDARD_360_10_LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_BoltStrengthVerificationFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BoltStrengthVerificationFormulaVals"], P, Phi, C, rn, NumberOfIdenticalConnObjs));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs * Phi * C * rn);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_BoltStrengthVerificationFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BoltStrengthVerificationFormulaVals"], P, C, rn, 2.0, NumberOfIdenticalConnObjs));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs * C * rn / 2.0);
            }

            return ReturnState;
        }

        /// <summary>
        /// Compares the largest resultant bolt force ru from getRU with the per-bolt strength rnv,
        /// times Phi for LRFD or divided by Omega for ASD. No bolt count or identical-object factor
        /// is applied, since ru is already a force on one bolt.
        /// </summary>
        private CheckState BoltStrengthVerification_Elastic(double P_proj, double V_proj, double V, double rnv, bool bNoTitle)
        {
            CheckState ReturnState = CheckState.kOK;
            if (!bNoTitle)
                m_Report.AddSection(Prompts.Instance["JCheck_BoltStrengthVerification_Elastic"]);

            double dPhi = Phi;
            double dOmega = Omega;

            double ru;
            // ru is computed before the branch, so the same value is reported and checked under
            // either standard.
            getRU(out ru, V_proj, P_proj, V);

            if (m_CheckStandard == NAStandard.kAISC_DESIGN_STANDARD_360_10_LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_BoltStrengthVerificationFormula_Elastic"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BoltStrengthVerificationFormulaVals_Elastic"], ru, dPhi, rnv));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", ru, dPhi * rnv);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_BoltStrengthVerificationFormula_Elastic"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BoltStrengthVerificationFormulaVals_Elastic"], ru, rnv, dOmega));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", ru, rnv / dOmega);
            }

            return ReturnState;
        }

        /// <summary>
        /// Capacity scales rnv by the full bolt count nv × nh, with no C and no identical-object
        /// factor. For 2 × 3 bolts and rnv = 100, LRFD gives 0.75 × 100 × 6 = 450 and ASD gives
        /// 300.
        /// </summary>
        private CheckState BoltStrengthVerification_Bracing(double dP, double rnv, bool bNoTitle)
        {
            CheckState ReturnState = CheckState.kOK;

            if (!bNoTitle)
                AddReportSection(Prompts.Instance["JCheck_BoltStrengthVerification"]);
            if (m_CheckStandard == NAStandard.kAISC_DESIGN_STANDARD_360_10_LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_BoltStrengthVerificationFormula_Bracing"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BoltStrengthVerificationFormula_Bracing_Vals"], dP, Phi, m_BoltPattern.nv * m_BoltPattern.nh, rnv));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", dP, Phi * rnv * (m_BoltPattern.nv * m_BoltPattern.nh));
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_BoltStrengthVerificationFormula_Bracing"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BoltStrengthVerificationFormula_Bracing_Vals"], dP, m_BoltPattern.nv * m_BoltPattern.nh, rnv, 2.0));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", dP, rnv * (m_BoltPattern.nv * m_BoltPattern.nh) / 2.0);
            }

            return ReturnState;
        }
        /// <summary>
        /// Treats every bolt as equally loaded: capacity is NumberOfIdenticalConnObjs × Phi × nh·nv
        /// × rn, or the same without Phi and divided by 2.0 for ASD. Splice joints with bolts on
        /// the main member get their own formula text, but the computed capacity is the same.
        /// </summary>
        private CheckState BoltGroupStrengthVerification(double P, double rn, bool bNoTitle)
        {
            CheckState ReturnState = CheckState.kOK;
            int nNumberOfBolts = m_BoltPattern.nh * m_BoltPattern.nv;

            if (!bNoTitle)
                AddReportSection(Prompts.Instance["JCheck_BoltStrengthVerification"]);
            if(m_CheckStandard == NAStandard.kAISC_DESIGN_STANDARD_360_10_LRFD)
            {
                if (m_NAJoint == NAJoints.SpliceJoint && m_bBoltsOnMain)
                    AddReportLine(Prompts.Instance["JCheck_LRFD_BoltGroupStrengthVerificationFormula_SpliceJoint"]);
                else
                    AddReportLine(Prompts.Instance["JCheck_LRFD_BoltGroupStrengthVerificationFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BoltGroupStrengthVerificationFormulaVals"], P, Phi, nNumberOfBolts, rn, NumberOfIdenticalConnObjs));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs * Phi * nNumberOfBolts * rn);
            }
            else
            {
                if (m_NAJoint == NAJoints.SpliceJoint && m_bBoltsOnMain)
                    AddReportLine(Prompts.Instance["JCheck_ASD_BoltGroupStrengthVerificationFormula_SpliceJoint"]);
                else
                    AddReportLine(Prompts.Instance["JCheck_ASD_BoltGroupStrengthVerificationFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BoltGroupStrengthVerificationFormulaVals"], P, nNumberOfBolts, rn, 2.0, NumberOfIdenticalConnObjs));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", P, NumberOfIdenticalConnObjs * nNumberOfBolts * rn / 2.0);
            }

            return ReturnState;
        }

        /// <summary>
        /// Read anew on every access. A new DBEccentricallyLoadedBoltsTools picks a table from the
        /// column count, horizontal spacing and load angle. It then reads the coefficient for the
        /// row count, vertical spacing and eccentricity ehL + HorizLength/2. Check,
        /// BoltBearingVerification and the combined-force check each read it, so each repeats the
        /// lookup.
        /// </summary>
        private double EccentricallyLoadedBoltsCoeff
        {
            get
            {
                double dCoeff = 0.0;

                DBEccentricallyLoadedBoltsTools dbTools = new DBEccentricallyLoadedBoltsTools();

                string sRelatedTableName = dbTools.getRelatedTableName(m_BoltPattern.nh, m_BoltPattern.sh, m_dfLoadAngle);

                dCoeff = dbTools.getEccentricLoadCoeff(sRelatedTableName, m_BoltPattern.nv, m_BoltPattern.sv, m_BoltPattern.ehL + m_BoltPattern.HorizLength / 2.0);

                return dCoeff;
            }
        }

        /// <summary>
        /// The nominal shear stress is looked up from m_sBoltStandard and m_ThreadCondition through
        /// Utils.GetNominalShearStressFor.
        /// </summary>
        private double getShearStress(NAStandard CheckStandard)
        {
            double dfShearStress = 0.0;
            Utils.GetNominalShearStressFor(m_sBoltStandard, m_ThreadCondition, out dfShearStress);
            return dfShearStress;
        }

        /// <summary>
        /// Mean bolt coordinate along one direction, measured from the first bolt. Entries 1 to
        /// Length−2 are the gaps between successive bolts, so there are Length−1 bolts, and the
        /// first and last entries are not read. For {e, 75, 75, e} the bolts sit at 0, 75 and 150,
        /// coord sums to 225, and 225/3 = 75. Arrays of length two or less hold at most one bolt,
        /// and 0.0 is returned.
        /// </summary>
        private double getWeightCenterCoordinateOnOneDir( double[] dist)
        {
            double coord = 0.0;
            double dDist = 0.0;
            int n = dist.Length - 1;

            if (n <= 1)
                return 0.0;

            for (int i = 1; i < dist.Length - 1; i++)
            {
                dDist += dist[i];
                coord += dDist;
            }

            return coord / n;
        }

        /// <summary>
        /// Gives the offset of bolt (i, j), both 1-based, from the centroid. Its coordinate is the
        /// sum of the gaps before it, entries 1 to i−1 of IntermedDistCols and 1 to j−1 of
        /// IntermedDistRows, so bolt 1 sits at 0. With the example above, bolt 3 sits at 150 and
        /// its X offset is 150 − 75 = 75.
        /// </summary>
        private void getRadialDist(int i, int j, double XG, double YG, ref double CijX, ref double CijY)
        {
            double dXij = 0.0; double dYij = 0.0;

            for (int ii = 1; ii < i; ii++)
                dXij += m_BoltPattern.IntermedDistCols[ii];

            for (int jj = 1; jj < j; jj++)
                dYij += m_BoltPattern.IntermedDistRows[jj];

            CijX = dXij - XG;
            CijY = dYij - YG;
        }

        /// <summary>
        /// Elastic method for an eccentric bolt group. Each bolt gets an equal direct share of the
        /// two projected forces, plus a share of the twist from V_proj times the eccentricity el =
        /// ehL + HorizLength/2. ru is the largest resultant over all bolts; the V argument is not
        /// read in the computation.
        /// </summary>
        private void getRU(out double ru, double V_proj, double P_proj, double V)
        {
            ru = 0.0;

            double el = m_BoltPattern.ehL + m_BoltPattern.HorizLength / 2.0;

            double XG = getWeightCenterCoordinateOnOneDir(m_BoltPattern.IntermedDistCols);
            double YG = getWeightCenterCoordinateOnOneDir(m_BoltPattern.IntermedDistRows);

            // Column and row counts follow the same Length − 1 rule as the centroid, so rx and ry
            // are per-bolt shares; V_proj = 60 over 2 × 3 bolts gives rx = 10.
            int col = m_BoltPattern.IntermedDistCols.Length - 1;
            int row = m_BoltPattern.IntermedDistRows.Length - 1;
            double rx = V_proj / (col * row);
            double ry = P_proj / (col * row);

            // Indices run from 1 to col and from 1 to row, so these 10 × 10 arrays hold at most 9
            // columns and 9 rows.
            double[,] Cij_x = new double[10, 10];
            double[,] Cij_y = new double[10, 10];

            // JdevR sums the squared radial distances of all bolts; with a single bolt it stays 0,
            // and the divisions below have a zero divisor.
            double JdevR = 0.0;
            for (int i = 1; i <= col; i++)
            {
                for (int j = 1; j <= row; j++)
                {
                    getRadialDist(i, j, XG, YG, ref Cij_x[i, j], ref Cij_y[i, j]);
                    JdevR += Cij_x[i, j] * Cij_x[i, j] + Cij_y[i, j] * Cij_y[i, j];
                }
            }

            for (int i = 1; i <= col; i++)
            {
                for (int j = 1; j <= row; j++)
                {
                    double minr = 0.0;
                    double vinr = 0.0;
                    // minr comes from the vertical offset Cij_y and is added to the P share ry;
                    // vinr comes from the horizontal offset Cij_x and is added to the V share rx.
                    // Both keep the sign of their offset, so bolts on opposite sides of the
                    // centroid get opposite twist shares.
                    minr = V_proj * el * Cij_y[i, j] / JdevR;
                    vinr = V_proj * el * Cij_x[i, j] / JdevR;

                    // For bracing-to-plate and single or double gusset joints, Moment divided by
                    // JdevR is added to both components of every bolt; triple gussets are not in
                    // this list.
                    if(m_NAJoint == NAJoints.BracingToPlate ||
                       m_NAJoint == NAJoints.SingleGusset ||
                       m_NAJoint == NAJoints.DoubleGusset)
                    {
                        minr += m_dM / JdevR;
                        vinr += m_dM / JdevR;
                    }

                    // For example, ry + minr = 12 and rx + vinr = 16 give √(144 + 256) = 20; ru
                    // keeps the largest such value, starting from 0.
                    ru = System.Math.Max(ru, System.Math.Sqrt(System.Math.Pow(ry + minr, 2.0) + System.Math.Pow(rx + vinr, 2.0)));
                }
            }
        }

        /// <summary>
        /// Stores references to the joint, pattern and per-object arrays, sizes the three offset
        /// arrays to Thicknesses.Length and zeroes them, and sets defaults. Conditions are
        /// verified, the tabular rather than the elastic method is used, there is one identical
        /// object, a default bolt standard with thread condition N applies, and there is no
        /// secondary beam width, no moment and no optional flag set.
        /// </summary>
        public BoltStrengthCheck(NAJoints _NAJoint,
                                 UnitsManager UM,
                                 JointDesignReport Report,
                                 NAStandard CheckStandard,
                                 DesignSystem _DesignSystem,
                                 RectangularBoltPattern pattern,
                                 double[] TensileStrengths,
                                 double[] Thicknesses,
                                 bool bBoltsOnMain,
                                 double dfLoadAngle)
        {
            m_NAJoint = _NAJoint;
            m_Report = Report;
            m_BoltPattern = pattern;
            m_ConnObjTensileStrength = TensileStrengths;
            m_ConnObjThickness = Thicknesses;
            //========================================================
            m_UnitFormattableString = new UnitFormattableString(UM);

            m_CheckStandard = CheckStandard;

            // The object count comes from the thickness array alone; TensileStrengths is indexed
            // with the same count, so it must be at least as long.
            m_nNumberOfConnObjs = Thicknesses.Length;

            m_BoltVerticalTopOffset = new double[m_nNumberOfConnObjs];
            m_BoltVerticalBottomOffset = new double[m_nNumberOfConnObjs];
            m_BoltHorizontalLeftOffset = new double[m_nNumberOfConnObjs];

            m_DesignSystem = _DesignSystem;

            m_bUsedForChecking = true;

            m_bVerfiyConditions = true;
            m_nUseElasticMethod = 0;
            m_nNumberOfIdenticalConnObjs = 1;
            for (int i = 0; i < m_nNumberOfConnObjs; i++)
            {
                m_BoltVerticalTopOffset[i] = 0.0;
                m_BoltVerticalBottomOffset[i] = 0.0;
                m_BoltHorizontalLeftOffset[i] = 0.0;
            }

            m_sBoltStandard = "ASTM A325";
            m_ThreadCondition = eBoltThreadCondition.N;

            m_dfSecBeamWidth = 0.0;

            m_bOnlyShearForceExists = false;

            m_bBoltsOnMain = bBoltsOnMain;

            m_dfLoadAngle = dfLoadAngle;

            m_bSkipBoltEdgeDistanceBearing4Beam = false;

            m_bBoltCheckingOnAdditionalObject = false;

            m_bBoltsOnBasePlate = false;

            m_bBoltsOnGusset = false;

            m_dM = 0.0;
        }

        /// <summary>
        /// Setting this does not resize the offset, thickness or strength arrays; loops that run to
        /// this count throw IndexOutOfRangeException if it exceeds their lengths.
        /// </summary>
        public int NumberOfConnObjs
        {
            get { return m_nNumberOfConnObjs; }
            set { m_nNumberOfConnObjs = value; }
        }

        /// <summary>
        /// Per-bolt nominal shear strength: shear stress times the gross bolt area πd²/4, with π
        /// written as 3.1415927. A 20 mm bolt has an area of about 314.16.
        /// </summary>
        public double NominalStrength
        {
            get
            {
                double dfNominalStrength = ShearStress * 3.1415927 * System.Math.Pow(m_BoltPattern.BoltDiameter, 2.0) / 4.0;
                return dfNominalStrength;
            }
        }

        public double ShearStress
        {
            get
            {
                return getShearStress(m_CheckStandard);
            }
        }

        /// <summary>
        /// Bearing between bolts for each object: 1.2 × (smallest row spacing − that object's hole
        /// vertical length) × t × Fu. With 75 spacing, a 22 hole, t = 10 and Fu = 400 this gives
        /// 1.2 × 53 × 10 × 400 = 254 400. A new array is built on every read, and
        /// BoltBearingVerification reads it twice per object.
        /// </summary>
        public double[] BoltSpacingBearingStrength
        {
            get
            {
                double[] rn = new double[m_nNumberOfConnObjs];
                for (int i = 0; i < m_nNumberOfConnObjs; i++)
                {
                    rn[i] = 1.2 * (BoltMinimumRowSpacing - m_BoltPattern.Hole.VertLength[i]) * m_ConnObjThickness[i] * m_ConnObjTensileStrength[i];
                }

                return rn;
            }
        }

        /// <summary>
        /// Bearing at the top edge for each object: 1.2 × (evT + top offset − half the hole) × t ×
        /// Fu. Bracing and gusset joints instead use the last and first row entries as clear
        /// distances for objects 0 and 1, both with object 0's hole length and no 1.2 factor.
        /// Because they write rn[1], they need at least two objects.
        /// </summary>
        public double[] BoltEdgeDistanceBearingStrength
        {
            get
            {
                double[] rn = new double[m_nNumberOfConnObjs];
                if (m_NAJoint == NAJoints.BracingToPlate ||
                    m_NAJoint == NAJoints.SingleGusset ||
                    m_NAJoint == NAJoints.DoubleGusset ||
                    m_NAJoint == NAJoints.TripleGusset)
                {
                    rn[0] = (m_BoltPattern.IntermedDistRows[m_BoltPattern.IntermedDistRows.Length - 1] - m_BoltPattern.Hole.VertLength[0] / 2.0)
                        * m_ConnObjThickness[0] * m_ConnObjTensileStrength[0];

                    rn[1] = (m_BoltPattern.IntermedDistRows[0] - m_BoltPattern.Hole.VertLength[0] / 2.0)
                        * m_ConnObjThickness[1] * m_ConnObjTensileStrength[1];

                    return rn;
                }
                for (int i = 0; i < m_nNumberOfConnObjs; i++)
                {
                    rn[i] = 1.2 * (m_BoltPattern.evT + BoltVerticalTopOffset[i] - m_BoltPattern.Hole.VertLength[i] / 2.0) * m_ConnObjThickness[i] * m_ConnObjTensileStrength[i];
                }

                return rn;
            }
        }

        /// <summary>
        /// Upper limit of 2.4 d t Fu per object, which BoltBearingVerification applies to both
        /// bearing values; d = 20, t = 10 and Fu = 400 give 192 000.
        /// </summary>
        public double[] BoltsBearingUltimateStrengthLimit
        {
            get
            {
                double[] rn = new double[NumberOfConnObjs];
                for (int i = 0; i < NumberOfConnObjs; i++)
                {
                    rn[i] = 2.4 * m_BoltPattern.BoltDiameter * m_ConnObjThickness[i] * m_ConnObjTensileStrength[i];
                }
                return rn;
            }
        }

        /// <summary>
        /// Smallest gap between bolt rows, taken over entries 1 to nv − 1 of IntermedDistRows.
        /// Entry 1 is always read; for nv of 2 or less the loop does not run and entry 1 is
        /// returned as it is.
        /// </summary>
        private double BoltMinimumRowSpacing
        {
            get
            {
                double dfMinRowSpacing = m_BoltPattern.IntermedDistRows[1];
                for (int i = 2; i < m_BoltPattern.nv; i++)
                    dfMinRowSpacing = System.Math.Min(dfMinRowSpacing, m_BoltPattern.IntermedDistRows[i]);
                return dfMinRowSpacing;
            }
        }

        /// <summary>
        /// Index 0 is read for the connecting object and index 1 for the beam side; replacing an
        /// array does not change NumberOfConnObjs.
        /// </summary>
        public double[] BoltVerticalTopOffset
        {
            get { return m_BoltVerticalTopOffset; }
            set { m_BoltVerticalTopOffset = value; }
        }

        public double[] BoltVerticalBottomOffset
        {
            get { return m_BoltVerticalBottomOffset; }
            set { m_BoltVerticalBottomOffset = value; }
        }

        public double[] BoltHorizontalLeftOffset
        {
            get { return m_BoltHorizontalLeftOffset; }
            set { m_BoltHorizontalLeftOffset = value; }
        }

        public bool UsedForChecking
        {
            get { return m_bUsedForChecking; }
            set { m_bUsedForChecking = value; }
        }

        public int NumberOfIdenticalConnObjs
        {
            get { return m_nNumberOfIdenticalConnObjs; }
            set { m_nNumberOfIdenticalConnObjs = value; }
        }

        public double SecBeamWidth
        {
            get { return m_dfSecBeamWidth; }
            set { m_dfSecBeamWidth = value; }
        }

        public string BoltStandard
        {
            get { return m_sBoltStandard; }
            set { m_sBoltStandard = value; }
        }

        public eBoltThreadCondition ThreadCondition
        {
            get { return m_ThreadCondition; }
            set { m_ThreadCondition = value; }
        }

        /// <summary>
        /// Runs the whole bolt check for one load case. C and rn are read first, and the conditions
        /// run only while VerfiyConditions is true. Bracing and gusset joints checked for their own
        /// bolts use the bracing formula. Otherwise, with the elastic method off or bolts on the
        /// main member, end plates, splices and clip angles with bolts on the main member use the
        /// group formula, the rest use C, and the elastic method covers the remaining case. Bearing
        /// follows.
        /// </summary>
        public CheckState Check(double P, double P_proj, double V_proj, double V)
        {
            CheckState ReturnState = CheckState.kOK;
            CheckState OnlyCheck = CheckState.kOK;

            // Eccentric coefficent calc----------------------------------------------------------------

            double C = EccentricallyLoadedBoltsCoeff;
            double rn = NominalStrength;

            //===================================================
            if (m_bVerfiyConditions)
                ReturnState |= VerifyConditions();
            //===================================================
            if ((m_NAJoint == NAJoints.BracingToPlate ||
                m_NAJoint == NAJoints.SingleGusset ||
                m_NAJoint == NAJoints.DoubleGusset ||
                m_NAJoint == NAJoints.TripleGusset) &&
                !m_bBoltCheckingOnAdditionalObject)
            {
                ReturnState |= BoltStrengthVerification_Bracing(P, rn, false);
            }
            else
            {
                if (UseElasticMethod == 0 || m_bBoltsOnMain == true)
                {
                    if (m_NAJoint == NAJoints.SingleSideEndPlate ||
                        m_NAJoint == NAJoints.SpliceJoint ||
                        m_NAJoint == NAJoints.FrontPlateSplice ||
                        m_NAJoint == NAJoints.DoubleSideEndPlate ||
                        m_NAJoint == NAJoints.GableWallEndPlate ||
                        m_NAJoint == NAJoints.MomentEndPlate ||
                        // 이 경우는 압축력-인장력을 사용할 경우 bolt group으로 검토되어야 합니다.
                        (m_bBoltsOnMain &&
                            (m_NAJoint == NAJoints.ClipAngle ||
                             m_NAJoint == NAJoints.ClipAngleSkewed ||
                             m_NAJoint == NAJoints.DoubleSideClipAngle
                                )))
                        // (End of) m_bBoltsOnMain &&
                    {
                        ReturnState |= BoltGroupStrengthVerification(P, rn, false);
                    }
                    else
                    {
                        ReturnState |= BoltStrengthVerification(P, C, rn, false);
                    }
                }
                else
                {
                    double dfShearStress = ShearStress;
                    // This per-bolt strength equals NominalStrength, recomputed here from the same
                    // shear stress.
                    double rnv = dfShearStress * 3.1415927 * System.Math.Pow(m_BoltPattern.BoltDiameter, 2.0) / 4.0;
                    ReturnState |= BoltStrengthVerification_Elastic(P_proj, V_proj, V, rnv, false);
                }
            }
            //===================================================

            if (!UsedForChecking)
                OnlyCheck = ReturnState;

            // Bolt Bearing verification
            ReturnState |= BoltBearingVerification(P, C, P_proj, V_proj, V);

            // When UsedForChecking is false, the state saved before bearing is restored, so
            // bearing still writes its report but cannot change the result. When it is true,
            // failures from both parts are OR-ed together.
            if (!UsedForChecking)
                ReturnState = OnlyCheck;

            return ReturnState;
        }

        /// <summary>
        /// For each connected object, reports bearing between bolts and, unless skipped, at the
        /// edge, each capped by 2.4 d t Fu, and keeps the smallest value in rn. That rn then
        /// replaces the shear strength per bolt in a second strength verification without a section
        /// heading. A C below 1e-6, such as 0 from a caller, is replaced by the table coefficient.
        /// </summary>
        public CheckState BoltBearingVerification(double P, double C, double P_proj, double V_proj, double V)
        {
            CheckState ReturnState = CheckState.kOK;

            if (C < 1.0E-06)
                C = EccentricallyLoadedBoltsCoeff;

            // Starts at double.MaxValue so the first Math.Min takes the first computed value; with
            // zero objects rn stays at that value.
            double rn = double.MaxValue;

            AddReportSection(Prompts.Instance["JCheck_BoltBearingChecking"]);
            //-------------------------------------------------------------------
            AddReportLine(Prompts.Instance["JCheck_BoltBearingChecking_Formula"]);
            AddReportLine("");
            //-------------------------------------------------------------------
            for (int i = 0; i < NumberOfConnObjs; i++)
            {
                //---------------------------------
                if (i == 0 ||
                    (i == 2 && 
                     (m_NAJoint == NAJoints.DoubleSideClipAngle ||
                      m_NAJoint == NAJoints.DoubleSideEndPlate)))
                {
                    // Headings are picked by object index. Index 0, and index 2 on double-sided
                    // clip angles and end plates, is the angle or plate. Index 2 of a splice is
                    // the inner plate. Any other index is the beam, or for bracing and gusset
                    // joints the brace, or the base plate, gusset or beam when an additional
                    // object is checked.
                    if (m_NAJoint == NAJoints.ClipAngle ||
                        m_NAJoint == NAJoints.DoubleSideClipAngle ||
                        m_NAJoint == NAJoints.ClipAngleSkewed)
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_Angle"]));
                    else if (
                        m_NAJoint == NAJoints.BracingToPlate ||
                        m_NAJoint == NAJoints.SingleGusset ||
                        m_NAJoint == NAJoints.DoubleGusset ||
                        m_NAJoint == NAJoints.TripleGusset)
                    {
                        if (!m_bBoltCheckingOnAdditionalObject)
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_GussetPlate"]));
                        else
                        {
                            if (m_NAJoint == NAJoints.BracingToPlate)
                                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_AnglePlate"]));
                            else
                                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_Plate"]));
                        }
                    }
                    else
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_Plate"]));
                }
                else if (i == 2 && m_NAJoint == NAJoints.SpliceJoint)
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_InnerPlate"]));
                else
                {
                    if (
                        m_NAJoint == NAJoints.BracingToPlate ||
                        m_NAJoint == NAJoints.SingleGusset ||
                        m_NAJoint == NAJoints.DoubleGusset ||
                        m_NAJoint == NAJoints.TripleGusset)
                    {
                        if (!m_bBoltCheckingOnAdditionalObject)
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_Brace"]));
                        else
                        {
                            if(m_bBoltsOnBasePlate)
                                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_BasePlate"]));
                            else if(m_bBoltsOnGusset)
                                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_GussetPlate"]));
                            else
                                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_Beam"]));
                        }
                    }
                    else
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltSpacingBearingStrength_Beam"]));
                }
                // The report shows the clear spacing and the cap's inputs; the values compared on
                // the next line come from the properties, which rebuild their arrays on each read.
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearingFormula"], BoltMinimumRowSpacing - m_BoltPattern.Hole.VertLength[i], m_ConnObjThickness[i], m_ConnObjTensileStrength[i], m_BoltPattern.BoltDiameter, m_ConnObjThickness[i], m_ConnObjTensileStrength[i]));
                AddReportLine(GenericString.Format(Prompts.Instance["Inequality_Force"], BoltSpacingBearingStrength[i], BoltsBearingUltimateStrengthLimit[i]));
                //-----------------------------------------------------------
                rn = System.Math.Min(rn, System.Math.Min(BoltSpacingBearingStrength[i], BoltsBearingUltimateStrengthLimit[i]));
                //-------------------------------------------------------------------------
                if (!(i == 1 && m_bSkipBoltEdgeDistanceBearing4Beam && m_NAJoint == NAJoints.GableWallEndPlate))
                {
                    //--------------------------------
                    AddReportLine("");
                    //---------------------------------
                    if (i == 0 ||
                        (i == 2 &&
                         (m_NAJoint == NAJoints.DoubleSideClipAngle || m_NAJoint == NAJoints.DoubleSideEndPlate)) ||
                        ((m_NAJoint == NAJoints.BracingToPlate || m_NAJoint == NAJoints.SingleGusset || m_NAJoint == NAJoints.DoubleGusset || m_NAJoint == NAJoints.TripleGusset) &&
                         m_bBoltCheckingOnAdditionalObject))
                    {
                        // Edge bearing is left out only for object 1 of a gable wall end plate
                        // when SkipBoltEdgeDistanceBearing4Beam is set. Here the heading choice
                        // adds the additional-object case for bracing and gusset joints: index 0
                        // is the angle plate or plate, and other indices are the base plate,
                        // gusset or beam.
                        if (m_NAJoint == NAJoints.ClipAngle ||
                            m_NAJoint == NAJoints.DoubleSideClipAngle ||
                            m_NAJoint == NAJoints.ClipAngleSkewed)
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_Angle"]));
                        else if (
                            m_NAJoint == NAJoints.BracingToPlate ||
                            m_NAJoint == NAJoints.SingleGusset ||
                            m_NAJoint == NAJoints.DoubleGusset ||
                            m_NAJoint == NAJoints.TripleGusset)
                        {
                            if (!m_bBoltCheckingOnAdditionalObject)
                                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_GussetPlate"]));
                            else
                            {
                                if (i == 0)
                                {
                                    if (m_NAJoint == NAJoints.BracingToPlate)
                                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_AnglePlate"]));
                                    else
                                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_Plate"]));
                                }
                                else
                                {
                                    if(m_bBoltsOnBasePlate)
                                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_BasePlate"]));
                                    else if(m_bBoltsOnGusset)
                                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_GussetPlate"]));
                                    else
                                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_Beam"]));
                                }
                            }
                        }
                        else
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_Plate"]));
                    }
                    else if (i == 2 && m_NAJoint == NAJoints.SpliceJoint)
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_InnerPlate"]));
                    else
                    {
                        if (
                            m_NAJoint == NAJoints.BracingToPlate ||
                            m_NAJoint == NAJoints.SingleGusset ||
                            m_NAJoint == NAJoints.DoubleGusset ||
                            m_NAJoint == NAJoints.TripleGusset)
                        {
                            if (!m_bBoltCheckingOnAdditionalObject)
                                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_Brace"]));
                            else
                            {
                                if(m_bBoltsOnBasePlate)
                                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_BasePlate"]));
                                else if(m_bBoltsOnGusset)
                                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_GussetPlate"]));
                                else
                                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_Beam"]));
                            }
                        }
                        else
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltEdgeDistanceBearingStrength_Beam"]));
                    }
                    //------------------------------------------------------
                    if (m_NAJoint != NAJoints.GableWallEndPlate &&
                        m_NAJoint != NAJoints.BracingToPlate &&
                        m_NAJoint != NAJoints.SingleGusset &&
                        m_NAJoint != NAJoints.DoubleGusset &&
                        m_NAJoint != NAJoints.TripleGusset)
                    {
                        // For joints other than gable wall end plates and bracing, the clear
                        // distance shown matches the one BoltEdgeDistanceBearingStrength uses: evT
                        // plus the object's top offset, less half the hole.
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearingFormula"], (m_BoltPattern.evT + BoltVerticalTopOffset[i] - m_BoltPattern.Hole.VertLength[i] / 2.0), m_ConnObjThickness[i], m_ConnObjTensileStrength[i], m_BoltPattern.BoltDiameter, m_ConnObjThickness[i], m_ConnObjTensileStrength[i]));
                    }
                    else if ((m_NAJoint == NAJoints.BracingToPlate ||
                              m_NAJoint == NAJoints.SingleGusset ||
                              m_NAJoint == NAJoints.DoubleGusset ||
                              m_NAJoint == NAJoints.TripleGusset) &&
                             !m_bBoltCheckingOnAdditionalObject)
                    {
                        // Bracing checked for its own bolts shows the last row entry for object 0
                        // and the first for any other object, less half of that object's hole.
                        if (i == 0)
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearingFormula"], (m_BoltPattern.IntermedDistRows[m_BoltPattern.IntermedDistRows.Length - 1] - m_BoltPattern.Hole.VertLength[i] / 2.0), m_ConnObjThickness[i], m_ConnObjTensileStrength[i], m_BoltPattern.BoltDiameter, m_ConnObjThickness[i], m_ConnObjTensileStrength[i]));
                        else
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearingFormula"], (m_BoltPattern.IntermedDistRows[0] - m_BoltPattern.Hole.VertLength[i] / 2.0), m_ConnObjThickness[i], m_ConnObjTensileStrength[i], m_BoltPattern.BoltDiameter, m_ConnObjThickness[i], m_ConnObjTensileStrength[i]));
                    }
                    else
                    {
                        // For the remaining cases, gable wall end plates and bracing on an
                        // additional object, objects other than 0 show the evT-based distance, and
                        // object 0 shows the smaller of the first and last row entries.
                        if (i != 0)
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearingFormula"], (m_BoltPattern.evT + BoltVerticalTopOffset[i] - m_BoltPattern.Hole.VertLength[i] / 2.0), m_ConnObjThickness[i], m_ConnObjTensileStrength[i], m_BoltPattern.BoltDiameter, m_ConnObjThickness[i], m_ConnObjTensileStrength[i]));
                        else
                            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearingFormula"], (System.Math.Min(m_BoltPattern.IntermedDistRows[0], m_BoltPattern.IntermedDistRows[m_BoltPattern.IntermedDistRows.Length - 1]) - m_BoltPattern.Hole.VertLength[i] / 2.0), m_ConnObjThickness[i], m_ConnObjTensileStrength[i], m_BoltPattern.BoltDiameter, m_ConnObjThickness[i], m_ConnObjTensileStrength[i]));
                    }
                    //-------------------------------------------------------------------------
                    AddReportLine(GenericString.Format(Prompts.Instance["Inequality_Force"], BoltEdgeDistanceBearingStrength[i], BoltsBearingUltimateStrengthLimit[i]));
                    //-----------------------------------------------------------
                    rn = System.Math.Min(rn, System.Math.Min(BoltEdgeDistanceBearingStrength[i], BoltsBearingUltimateStrengthLimit[i]));
                }
                //===================================================
                AddReportLine("");
            }
            //---------------------------------------------------------------
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearingRnCalcFormulaVals2"], rn));
            AddReportLine("");
            //===================================================
            //-------------------------------------------------------------------------
            if (m_NAJoint == NAJoints.BracingToPlate ||
                m_NAJoint == NAJoints.SingleGusset ||
                m_NAJoint == NAJoints.DoubleGusset ||
                m_NAJoint == NAJoints.TripleGusset)
            {
                // Bracing checked for its own bolts stops here, after the bracing formula with the
                // bearing rn.
                if (!m_bBoltCheckingOnAdditionalObject)
                {
                    ReturnState |= BoltStrengthVerification_Bracing(P, rn, true);
                    return ReturnState;
                }
            }
            //-------------------------------------------------------------------------
            if (UseElasticMethod == 0 || m_bBoltsOnMain == true)
            {
                // Same selection as in Check, except that bracing and gusset joints with bolts on
                // the main member also take the group formula here.
                if (m_NAJoint == NAJoints.SingleSideEndPlate ||
                    m_NAJoint == NAJoints.SpliceJoint ||
                    m_NAJoint == NAJoints.FrontPlateSplice ||
                    m_NAJoint == NAJoints.DoubleSideEndPlate ||
                    m_NAJoint == NAJoints.GableWallEndPlate ||
                    m_NAJoint == NAJoints.MomentEndPlate ||
                    // 이 경우는 압축력-인장력을 사용할 경우 bolt group으로 검토되어야 합니다.
                    (m_bBoltsOnMain &&
                        (m_NAJoint == NAJoints.ClipAngle ||
                        m_NAJoint == NAJoints.ClipAngleSkewed ||
                        m_NAJoint == NAJoints.DoubleSideClipAngle ||
                        m_NAJoint == NAJoints.BracingToPlate ||
                        m_NAJoint == NAJoints.SingleGusset ||
                        m_NAJoint == NAJoints.DoubleGusset ||
                        m_NAJoint == NAJoints.TripleGusset
                        )))
                    // (End of) m_bBoltsOnMain &&
                {
                    ReturnState |= BoltGroupStrengthVerification(P, rn, true);
                }
                else
                {
                    ReturnState |= BoltStrengthVerification(P, C, rn, true);
                }
            }
            else
            {
                // The elastic branch receives the governing bearing value as its per-bolt
                // strength.
                ReturnState |= BoltStrengthVerification_Elastic(P_proj, V_proj, V, rn, true);
            }
            return ReturnState;
        }

        /// <summary>
        /// Set before Check so VerifyEdgeDistances can apply the fixed minimum edge distance for
        /// the listed diameters.
        /// </summary>
        public bool OnlyShearForceExists
        {
            get { return m_bOnlyShearForceExists; }
            set { m_bOnlyShearForceExists = value; }
        }

        public bool VerfiyConditions
        {
            get { return m_bVerfiyConditions; }
            set { m_bVerfiyConditions = value; }
        }

        /// <summary>
        /// Read by Check and BoltBearingVerification, which test only for 0; bolts on the main
        /// member override any other value.
        /// </summary>
        public int UseElasticMethod
        {
            get { return m_nUseElasticMethod; }
            set { m_nUseElasticMethod = value; }
        }

        public bool SkipBoltEdgeDistanceBearing4Beam
        {
            get { return m_bSkipBoltEdgeDistanceBearing4Beam; }
            set { m_bSkipBoltEdgeDistanceBearing4Beam = value; }
        }

        /// <summary>
        /// True when the bolts of a bracing or gusset joint are checked on an additional object. It
        /// turns off the bracing formula and switches the bearing headings to plate, base plate,
        /// gusset or beam.
        /// </summary>
        public bool BoltCheckingOnAdditionalObject
        {
            get { return m_bBoltCheckingOnAdditionalObject; }
            set { m_bBoltCheckingOnAdditionalObject = value; }
        }

        /// <summary>
        /// Read only by getRU, and only for bracing-to-plate and single or double gusset joints.
        /// </summary>
        public double Moment
        {
            get { return m_dM; }
            set { m_dM = value; }
        }

        /// <summary>
        /// BoltsOnBasePlate is tested before BoltsOnGusset when headings are picked, so it wins if
        /// both are set.
        /// </summary>
        public bool BoltsOnBasePlate
        {
            get { return m_bBoltsOnBasePlate; }
            set { m_bBoltsOnBasePlate = value; }
        }
        public bool BoltsOnGusset
        {
            get { return m_bBoltsOnGusset; }
            set { m_bBoltsOnGusset = value; }
        }

        /// <summary>
        /// Checks bolts under shear with tension. The average tension stress per bolt from Pproj
        /// reduces the nominal shear stress. The reduced per-bolt strength, times the bolt-count
        /// factor and NumberOfIdenticalConnObjs, is then compared with Vproj.
        /// </summary>
        public CheckState BoltStrengthVerificationAtCombinedForces(double Pproj, double Vproj)
        {
            CheckState ReturnState = CheckState.kOK;

            m_Report.AddSection(Prompts.Instance["BoltStrengthVerificationAtCombinedForces"]);

            double dfPhi = Phi;
            double dfOmega = Omega;

            double dfCoeff = EccentricallyLoadedBoltsCoeff;

            // End-plate joints replace the table coefficient with the plain bolt count nv × nh, so
            // every bolt counts fully.
            if (m_NAJoint == NAJoints.SingleSideEndPlate ||
                m_NAJoint == NAJoints.DoubleSideEndPlate ||
                m_NAJoint == NAJoints.FrontPlateSplice ||
                m_NAJoint == NAJoints.GableWallEndPlate ||
                m_NAJoint == NAJoints.MomentEndPlate)
                dfCoeff = m_BoltPattern.nv * m_BoltPattern.nh;

            // nConeff counts the parts that share Pproj in the stress below: 2 for double-sided
            // clip angles, NumberOfIdenticalConnObjs for single and skewed clip angles, and 1 for
            // every other joint.
            var nConeff = 1;
            if (m_NAJoint == NAJoints.DoubleSideClipAngle)
                nConeff = 2;
            if (m_NAJoint == NAJoints.ClipAngle || m_NAJoint == NAJoints.ClipAngleSkewed)
                nConeff = NumberOfIdenticalConnObjs;
            // Average tensile stress on the gross area of all bolts; Pproj = 100 000 over six 20
            // mm bolts with nConeff = 1 gives 100 000 / 1 884.96 ≈ 53.05.
            double dfSigmaApP = Pproj / (nConeff * m_BoltPattern.nh * m_BoltPattern.nv * 3.1415927 * System.Math.Pow(m_BoltPattern.BoltDiameter, 2.0) / 4);

            double dfBoltTensileStrength;

            Utils.getBoltTensileStress(m_sBoltStandard, out dfBoltTensileStrength);

            double dfShearStress = ShearStress;
            // The reduced stress 1.3 Fnv − Fnv f/(Phi Fnt) is used only when positive and never
            // above Fnv. With Fnv = 300, Fnt = 600 and f = 200, 390 − 133.3 = 256.7 is used. With
            // f = 50, 356.7 is capped at 300. A non-positive value leaves Fnv unchanged.
            if (m_CheckStandard == NAStandard.kAISC_DESIGN_STANDARD_360_10_LRFD)
            {
                if ((1.3 * dfShearStress - dfShearStress * dfSigmaApP / (dfPhi * dfBoltTensileStrength)) > 0.0)
                    dfShearStress = System.Math.Min((1.3 * dfShearStress - dfShearStress * dfSigmaApP / (dfPhi * dfBoltTensileStrength)), dfShearStress);
            }
            else
            {
                // The ASD form multiplies the tension term by Omega instead of dividing by Phi,
                // with the same positivity rule and cap.
                if ((1.3 * dfShearStress - dfOmega * dfShearStress * dfSigmaApP / dfBoltTensileStrength) > 0.0)
                    dfShearStress = System.Math.Min((1.3 * dfShearStress - dfOmega * dfShearStress * dfSigmaApP / dfBoltTensileStrength), dfShearStress);
            }

            double dfRn = dfShearStress * 3.1415927 * System.Math.Pow(m_BoltPattern.BoltDiameter, 2.0) / 4.0;
            // For an end plate with 2 × 3 bolts, one identical object and dfRn = 80 000, dfRnp is
            // 6 × 80 000 = 480 000, and the LRFD bound is 0.75 × 480 000 = 360 000.
            double dfRnp = NumberOfIdenticalConnObjs * dfCoeff * dfRn;

            if (m_CheckStandard == NAStandard.kAISC_DESIGN_STANDARD_360_10_LRFD)
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_MomentEndPlateBoltsFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_MomentEndPlateBoltsFormulaVals"], Vproj, dfPhi, dfRnp));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", Vproj, dfPhi * dfRnp);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_MomentEndPlateBoltsFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_MomentEndPlateBoltsFormulaVals"], Vproj, dfRnp, dfOmega));
                ReturnState |= m_Report.Inequality1_GR("Inequality_Force", Vproj, dfRnp / dfOmega);
            }
            return ReturnState;
        }
    }
}
