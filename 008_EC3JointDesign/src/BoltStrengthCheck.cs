/*
 * Runs the bolt checks of a connection for the EC3 joint types and writes every formula, value and
 * inequality into a JointDesignReport, combining the outcomes as CheckState flags. The constructor
 * takes the joint type, bolt pattern and per-part thicknesses and strengths. Callers then set
 * offsets, slotted holes, gusset position and similar data through the properties before calling
 * Check. Check looks up fub, sets the bearing thicknesses, checks edge distances and spacings,
 * finds the design shear on the most loaded bolt, and passes that force to two bearing checks.
 * BoltShearAndTensionVerification reads m_dFub, so Check must run first, or fub stays 0.0.
 */
using System;

namespace EC3JointDesign
{
	internal class BoltStrengthCheck
	{
        /// <summary>Indices of BoltHorizontalLeftOffset: the first and the second connected part.</summary>
        public enum eBoltHorizontalOffset { eFirstRow = 0, eSecondRow = 1 };

        #region m_ Variable definition and BoltStrengthCheck constructor

        /// <summary>
        /// Built from the UnitsManager passed to the constructor and reached through GenericString
        /// whenever a report line needs numeric values formatted.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        private JointDesignReport m_Report;
        private RectangularBoltPattern m_BoltPattern;
        private DesignSystem m_DesignSystem;
        private eBoltThreadCondition m_ThreadCondition;
        private EC3Joints m_EC3Joint;
        /// <summary>
        /// One thickness per connected part. Index 0 is the plate or angle side and index 1 the
        /// beam or other side. Check reads index 1 whenever it sets the thickness sums, so at least
        /// two entries are needed then.
        /// </summary>
        private double[] m_ConnObjThickness;
        /// <summary>
        /// Ultimate tensile strength per part, indexed like m_ConnObjThickness. The first bearing
        /// check uses index 0, the second uses index 1, and punching uses whichever of the first
        /// two parts is thinner.
        /// </summary>
        private double[] m_ConnObjTensileStrength;
        /// <summary>
        /// The four offset arrays hold one entry more than there are parts. getEdgeDistances reads
        /// index 1 as the beam-side offset, and GetHrData reads index 2 of the bottom offsets, so
        /// that call needs at least two parts.
        /// </summary>
        private double[] m_BoltVerticalTopOffset;
        private double[] m_BoltVerticalBottomOffset;
        private double[] m_BoltHorizontalLeftOffset;
        private double[] m_BoltHorizontalRightOffset;
        /// <summary>
        /// Two counts. getEdgeDistances skips the row gap at position [0] from the start and the
        /// gap [1] positions before the end. GetHrData shrinks its lever-arm array by [1]. Both
        /// default to 0.
        /// </summary>
        private int[] m_NumberOfOuterBolts;
        /// <summary>
        /// Multiplies the first part's thickness into TiSum_OnPlate and divides the per-bolt forces
        /// in the uniform checks. The constructor sets it to 1.
        /// </summary>
        private int m_nNumberOfIdenticalConnObjs;
        /// <summary>
        /// Read only by BoltVerificationOnMain as the multiplier of the shear resistance.
        /// BoltShearAndTensionVerification uses its own fixed value of 1.
        /// </summary>
        private int m_nNumberOfShearPlanes;
        private string m_sBoltStandard;
        private string m_sBoltMaterial;
        private double m_dfSecBeamWidth;
        /// <summary>
        /// Half of this value enters the lever arm ex in the eccentric branch of
        /// BoltVerificationOnMain. The default is 10.0 until it is set.
        /// </summary>
        private double m_dBeamWebThickness;
        /// <summary>
        /// Half of this value is added to the bottom offset in GetHrData to place the reference
        /// line from which the tension lever arms are measured.
        /// </summary>
        private double m_dSecBeamFlange;
        private int m_nNumberOfConnObjs;
        /// <summary>
        /// Acts as a two-bit mask. 0 means round holes everywhere. In the bearing checks, 2 or 3
        /// applies the slot factor to part 0 and 1 or 3 to part 1. Any nonzero value switches
        /// getEdgeDistances to slot geometry.
        /// </summary>
        private int m_nSlottedHoles;
        /// <summary>
        /// Compared with eSlotDirection.sVertical. A vertical slot swaps e1 and e2 when the
        /// distances are computed for the conditions check.
        /// </summary>
        private int m_nSlotDirection;
        /// <summary>
        /// Ultimate strength of the bolt. Check fills it from the standard and material, and every
        /// resistance formula in this class reads it.
        /// </summary>
        private double m_dFub;
        /// <summary>
        /// Chooses BoltVerificationOnMain instead of BoltVerification. It also changes the report
        /// headings and the alpha and k terms of the second bearing check.
        /// </summary>
        private bool m_bBoltCheckingOnMain;
        /// <summary>
        /// Together with m_bBoltCheckingOnMain, it makes the second bearing check use only the
        /// spacing term p1 for k.
        /// </summary>
        private bool m_bColumnSituation;
        /// <summary>
        /// Summed thicknesses used as t in the two bearing resistances. Check overwrites both
        /// fields unless the joint is a gusset with bolt position 0, where the values set through
        /// the properties are kept.
        /// </summary>
        private double m_dTiSum_OnPlate;
        private double m_dTiSum_OnBeam;
        /// <summary>
        /// 0 marks the bracing side of a gusset joint. That side takes the axial force as shear,
        /// ignores e2 on the plate side and keeps the caller's thickness sums. 1 and higher values
        /// select other headings and bearing rules.
        /// </summary>
        private int m_nBoltPositionForGussetJoints;
        private bool m_bBoltsOnBothSidesOfTheColumn;
        /// <summary>
        /// Used only as the number shown in the chapter title for double and triple gusset joints.
        /// </summary>
        private int m_nBeamIndex;

        /// <summary>
        /// The length of Thicknesses sets the number of parts. The two arrays are stored as given,
        /// not copied, so later changes by the caller are seen here. All other settings get the
        /// defaults below and can be changed through the properties before Check.
        /// </summary>
        public BoltStrengthCheck(
            EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem,
            RectangularBoltPattern pattern,  double[] Thicknesses, double[] TensileStrengths)
        {
            m_EC3Joint = _EC3Joint;
            m_Report = Report;
            m_BoltPattern = pattern;
            m_ConnObjThickness = Thicknesses;
            m_ConnObjTensileStrength = TensileStrengths;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_nNumberOfConnObjs = Thicknesses.Length;
            m_BoltVerticalTopOffset = new double[m_nNumberOfConnObjs + 1];
            m_BoltVerticalBottomOffset = new double[m_nNumberOfConnObjs + 1];
            m_BoltHorizontalLeftOffset = new double[m_nNumberOfConnObjs + 1];
            m_BoltHorizontalRightOffset = new double[m_nNumberOfConnObjs + 1];
            m_NumberOfOuterBolts = new int[2];
            m_DesignSystem = _DesignSystem;
            m_nNumberOfIdenticalConnObjs = 1;       // Always 1 for the members
            m_nNumberOfShearPlanes = 1;             // Always 1 for the members

            // Default data
            for (int i = 0; i < m_nNumberOfConnObjs + 1; i++)
            {
                m_BoltVerticalTopOffset[i] = 0.0;
                m_BoltVerticalBottomOffset[i] = 0.0;
                m_BoltHorizontalLeftOffset[i] = 0.0;
            }

            m_sBoltStandard = "6914";       // Always 6914
            m_sBoltMaterial = "10.9";       // Always 10.9
            m_ThreadCondition = eBoltThreadCondition.Threaded;  // Always threaded
            m_dfSecBeamWidth = 0.0;
            m_nSlottedHoles = 0;
            m_nSlotDirection = 0;
            m_dFub = 0.0;
            m_bBoltCheckingOnMain = false;
            m_bColumnSituation = false;
            // Default web and flange thicknesses. They feed the lever arm ex and the GetHrData
            // offset until the caller sets them.
            m_dBeamWebThickness = 10.0;
            m_dSecBeamFlange = 10.0;
            m_dTiSum_OnPlate = 0.0;
            m_dTiSum_OnBeam = 0.0;
            m_nBoltPositionForGussetJoints = 0;
            m_bBoltsOnBothSidesOfTheColumn = true;
            m_nBeamIndex = 0;						

        }
        #endregion

        #region Public methods

        /// <summary>
        /// Signs of the actions are dropped with Math.Abs before each sub-check, so only magnitudes
        /// matter. The result is the bitwise OR of every CheckState returned, so a failure flag
        /// raised anywhere survives into the return value.
        /// </summary>
        public CheckState Check(double dM, double dN, double dV)
        {
            CheckState iResult = CheckState.kOK;
            double dFvEd;

            // Initial data obtention 
            Utils.getBoltNominalUltimateTensileStrength(m_sBoltStandard, m_sBoltMaterial, out m_dFub);

            // The three nested tests exclude only gusset joints whose bolt position is 0; that
            // case keeps the thickness sums set through the properties. Every other joint gets the
            // plate sum as identical parts times the first thickness. For example, two identical 8
            // mm cleats give TiSum_OnPlate = 16, and the beam sum is the second part's thickness.
            if ((m_EC3Joint != EC3Joints.SingleGusset) ||
                ((m_EC3Joint == EC3Joints.SingleGusset) && (m_nBoltPositionForGussetJoints != 0)))
            {
                if ((m_EC3Joint != EC3Joints.DoubleGusset) ||
                    ((m_EC3Joint == EC3Joints.DoubleGusset) && (m_nBoltPositionForGussetJoints != 0)))
                {
                    if ((m_EC3Joint != EC3Joints.TripleGusset) ||
                        ((m_EC3Joint == EC3Joints.TripleGusset) && (m_nBoltPositionForGussetJoints != 0)))
                    {
                        m_dTiSum_OnPlate = NumberOfIdenticalConnObjs * m_ConnObjThickness[0];
                        m_dTiSum_OnBeam = m_ConnObjThickness[1];
                    }
                }
            }
            

            // Conditions verification
            if ((m_EC3Joint == EC3Joints.ClipAngle) || (m_EC3Joint == EC3Joints.ClipAngleSkewed))
            {
                if (m_bBoltCheckingOnMain)
                {
                    m_Report.AddChapter(Prompts.Instance["JCheck_BoltVerificationMain"]);
                }
                else
                {
                    m_Report.AddChapter(Prompts.Instance["JCheck_BoltVerificationSecondary"]);
                }
            }
            else if ((m_EC3Joint == EC3Joints.SingleGusset) || (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
            {
                // Gusset joints with a nonzero bolt position add no chapter here. Only the bracing
                // side, position 0, opens one, numbered by m_nBeamIndex for double and triple
                // gussets.
                if ((m_EC3Joint == EC3Joints.SingleGusset) && (m_nBoltPositionForGussetJoints == 0))
                {
                    m_Report.AddChapter(Prompts.Instance["JCheck_BracingGussetConnection"]);
                }
                else if (((m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset)) && (m_nBoltPositionForGussetJoints == 0))
                {
                    m_Report.AddChapter(GenericString.Format(Prompts.Instance["JCheck_BracingGussetConnection_n"],m_nBeamIndex));
                }
            }
            else
            {
                m_Report.AddChapter(Prompts.Instance["JCheck_BoltVerification"]);
            }

            // The distance conditions are reported before the strength checks. Their result is
            // ORed in, and the checks below still run when they fail.
            iResult |= VerifyConditions();

            // Bolt group verification
            if (!m_bBoltCheckingOnMain)
            {
                // Only the secondary-side check receives the moment. The main-side check uses V
                // times its own lever arm or a uniform share. Either way, dFvEd leaves here as the
                // governing bolt force.
                iResult |= BoltVerification(Math.Abs(dM), Math.Abs(dN), Math.Abs(dV), out dFvEd);
                
            }
            else
            {
                iResult |= BoltVerificationOnMain(Math.Abs(dN), Math.Abs(dV), out dFvEd);
                
            }

            // Bearing is checked with the same dFvEd found above, so this call has to come after
            // the shear check that produces it.
            iResult |= BoltBearingVerification(Math.Abs(dN), Math.Abs(dV), dFvEd);

             
            return iResult;

        }

        #endregion

        #region Internal auxiliar methods

        // A null UnitFormattableString can't be used, so provide a non-null instance when used for non-UI purposes.
        private UnitFormattableString GenericString { get { return m_UnitFormattableString; } }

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
        /// Checks the end and edge distances against a minimum and the spacings against a range. It
        /// uses the plate-side distances in conditions mode. d0 is the bolt diameter plus the
        /// default hole tolerance. For example, d = 20 and a tolerance of 2 give d0 = 22, and the
        /// round-hole minimum starts from 1.2 × 22 = 26.4 before rounding.
        /// </summary>
        private CheckState VerifyConditions()
        {
            CheckState iLocalResult = CheckState.kOK;

            double dHoleTolerance = (double) Utils.getDefaultDBL("C401_HoleTolerance");

            AddReportSection(Prompts.Instance["JCheckBolts_Conditions"]);

            double dAGross = m_BoltPattern.BoltDiameter + dHoleTolerance;
            double dC1Local = 0.0;
            double dC2Local = 0.0;
            double dC1Intermed = 0.0;
            double dC2Intermed = 0.0;
            // Plate side (true) in conditions mode (true). In this mode the left horizontal offset
            // is forced to 0 for the end-plate, haunch and gusset types, and vertical slots swap
            // e1 and e2.
            getEdgeDistances(true, true, out dC1Local, out dC2Local, out dC1Intermed, out dC2Intermed);
            

            double dC1_Min = 0.0;
            double dC1_Max = 0.0;
            double dC2_Min = 0.0;
            double dC2_Max = 0.0;

            // Metric design rounds the limits with a step of 5.0 and other systems with 3.175.
            // Slotted holes raise the minimum factor from 1.2 to 1.5 of d0.
            if (m_DesignSystem == DesignSystem.Metric)
            {
                if (m_nSlottedHoles == 0)
                {
                    dC1_Min = Utils.roundValueUp(1.2 * dAGross, 5.0);
                }
                else
                {
                    dC1_Min = Utils.roundValueUp(1.5 * dAGross, 5.0);
                }

                dC1_Max = Utils.roundValueUp(2.2 * dAGross, 5.0);
                dC2_Max = Utils.roundValueUp(2.4 * dAGross, 5.0);
 
            }
            else
            {
                if (m_nSlottedHoles == 0)
                {
                    dC1_Min = Utils.roundValueUp(1.2 * dAGross, 3.175);
                }
                else
                {
                    dC1_Min = Utils.roundValueUp(1.5 * dAGross, 3.175);
	            }

                dC1_Max = Utils.roundValueUp(2.2 * dAGross, 3.175);
                dC2_Max = Utils.roundValueUp(2.4 * dAGross, 3.175);
            }

            if (m_nSlottedHoles == 0)
            {
                AddReportSubSection(Prompts.Instance["JCheckBolts_Conditions1"]);
                AddReportLine(Prompts.Instance["JCheckBolts_Conditions1_Formula"]);
                iLocalResult |= m_Report.Inequality("Inequality_Distance", dC1_Min, dC1Local);
            }
            else
            {
                AddReportSubSection(Prompts.Instance["JCheckBolts_Conditions1_Slotted"]);
                AddReportLine(Prompts.Instance["JCheckBolts_Conditions1_Slot_Formula"]);
                iLocalResult |= m_Report.Inequality("Inequality_Distance", dC1_Min , dC1Local);
            }
            
            if ( m_nSlottedHoles == 0)
            {
                AddReportSubSection(Prompts.Instance["JCheckBolts_Conditions2"]);
                AddReportLine(Prompts.Instance["JCheckBolts_Conditions2_Formula"]);
                // e2 is compared with the same minimum as e1, dC1_Min, in both the round and the
                // slotted case.
                iLocalResult |= m_Report.Inequality("Inequality_Distance", dC1_Min, dC2Local );
            }
            else
            {
                AddReportSubSection(Prompts.Instance["JCheckBolts_Conditions2_Slotted"]);
                AddReportLine(Prompts.Instance["JCheckBolts_Conditions2_Slot_Formula"]);
                iLocalResult |= m_Report.Inequality("Inequality_Distance", dC1_Min, dC2Local );
            }


            // The thinnest of all parts sets the spacing cap min(14 × t, 200), for example 112 for
            // t = 8.
            double dtminusedPlates = Utils.MinDoubleValue( m_ConnObjThickness);
           

            // The spacing check runs only with more than one bolt in that direction, and only when
            // getEdgeDistances found a real spacing. A spacing left at Double.MaxValue, because
            // every gap was skipped, fails the distance test against Double.MaxValue.
            if ((m_BoltPattern.nv > 1) && ((Math.Abs(dC1Intermed - Double.MaxValue) > 10 )))
            {
                      
                 AddReportSubSection(Prompts.Instance["JCheckBolts_Conditions3"]);
                 AddReportLine(Prompts.Instance["JCheckBolts_Conditions3_Formula"]);
                 iLocalResult |= m_Report.Inequality("Inequality_Distance2", dC1_Max, dC1Intermed,
                                                      Math.Min(14 * dtminusedPlates, 200));
            }

            if ((m_BoltPattern.nh > 1) && ((Math.Abs(dC2Intermed - Double.MaxValue) > 10)))
            {
                  
                    AddReportSubSection(Prompts.Instance["JCheckBolts_Conditions4"]);
                    AddReportLine(Prompts.Instance["JCheckBolts_Conditions4_Formula"]);
                    iLocalResult |= m_Report.Inequality("Inequality_Distance2", dC2_Max,  dC2Intermed,
                                                        Math.Min(14 * dtminusedPlates, 200));
            }

            return iLocalResult;
        }

        /// <summary>
        /// Distributes the axial force and shear evenly over the nv × nh bolts. It then adds the
        /// share of an in-plane moment, in proportion to each bolt's offset from the group
        /// centroid. The largest resultant becomes dFvEd and is compared with the bolt shear
        /// resistance.
        /// </summary>
        private CheckState BoltVerification(double dM, double dN, double dV, out double dFvEd)
        {
            CheckState iLocalResult = CheckState.kOK;

            AddReportSection(Prompts.Instance["JCheck_BoltShearChecking"]);

            // Each spacing array holds one entry more than the bolts in that direction. Entries 1
            // to Length − 2 are the gaps between neighbouring bolts.
            int nv = m_BoltPattern.IntermedDistCols.Length - 1;
            int nh = m_BoltPattern.IntermedDistRows.Length - 1;
            double dNBoltTension = dN / ( nv * nh);
            double dQ = dV / ( nv * nh);

            // Lever arm of the shear: the left edge distance plus half the pattern width.
            double dex = m_BoltPattern.ehL + (m_BoltPattern.HorizLength / 2);
            
            double dXG = getWeightCenterCoordinateOnOneDir(m_BoltPattern.IntermedDistCols);
            double dYG = getWeightCenterCoordinateOnOneDir(m_BoltPattern.IntermedDistRows);

            // Arrays for each i and j component of the radial distance

            double[,] dCijX = new double[nv + 1, nh + 1];
            double[,] dCijY = new double[nv + 1, nh + 1];

            double dSum = 0.0;
            int i, j, k, l;
        
            // Radial components
            for(i = 1; i <= nv; i++)
            {
                for (j = 1; j <= nh; j++)
                {
                    getRadialDist(i, j, dXG, dYG, ref dCijX[i, j], ref dCijY[i, j]);
                    // dSum adds the square of (CijX + CijY) for every bolt and is the common
                    // denominator of the moment shares below.
                    dSum += Math.Pow((dCijX[i, j] + dCijY[i, j]), 2.0);
                }
            }
        
            double[]dFijX = new double[nv * nh];
            double[]dFijY = new double[nv * nh];
        
            dFvEd = 0.0;

            // Bolt with the higher acting force
            k = 0;
            l = 0;
            for(i = 1; i <= nv; i++)
            {
                for (j = 1; j <= nh; j++)
                {
                    // Gusset joints spread the applied moment itself. The other joints spread the
                    // moment V × ex. Worked case: 2 × 1 bolts 80 apart, V = 100, ex = 60. The
                    // centroid is at 40 and dSum = 3200. Bolt 2 gets 100 × 60 × 40 / 3200 = 75 on
                    // top of Q = 50, so its resultant is 125 and it governs.
                    if ((m_EC3Joint == EC3Joints.SingleGusset) || (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
                    {
                        dFijX[l] = (dM * dCijY[i, j]) / dSum;       // I have changed Rotation Sign
                        dFijY[l] = (dM * dCijX[i, j]) / dSum;       // due to convenctions that I 
                                                                    // used in the Eclipses
                    }
                    else
                    {
                        dFijX[l] = (dV * dex * dCijY[i, j]) / dSum;
                        dFijY[l] = (dV * dex * dCijX[i, j]) / dSum;
                    }

                    // The resultant adds the uniform share and the moment share per axis. A
                    // negative Cij lowers that component, so the bolts on the far side of the
                    // centroid from the load end up smaller.
                    double dFRd = Math.Sqrt(Math.Pow((dNBoltTension + dFijX[l]), 2.0) + Math.Pow((dQ + dFijY[l]), 2.0));

                    // Keeps the largest resultant so far and its flat index k, so the report can
                    // print the components of that same bolt. With a strict > test, the first bolt
                    // wins a tie.
                    if (dFRd > dFvEd)
                    {
                        k = l;
                        dFvEd = dFRd;
                    }
                    l++;
                }
            }

            
            // αv is 0.6 for unthreaded bolts or grades 4.6, 5.6 and 8.8, and 0.5 otherwise, which
            // includes the default 10.9.
            double dAlphaV = getAlphaV();

            double dAv = 0.0;

            // Threaded
            if (m_ThreadCondition == eBoltThreadCondition.Threaded)
            {
                Utils.getBoltTensileStressArea(m_sBoltStandard, m_BoltPattern.BoltDiameter, out dAv);
            }
            // Unthreaded
            else
            {
                dAv = (Math.PI * Math.Pow(m_BoltPattern.BoltDiameter, 2.0))/ 4.0;
            }

            double dgammaMb = 1.25;
            // An out argument is always assigned by the callee, so the factor used below is the
            // one Utils returns, not the 1.25 written first.
            Utils.getPartialSafetyFactors("gammaMb", out dgammaMb);

            int nj = NumberOfIdenticalConnObjs;

            // Example in the units supplied: nj = 1, αv = 0.5, fub = 1000, As = 245 and γ = 1.25
            // give 0.5 × 1000 × 245 / 1.25 = 98000.
            double dFvRd = (nj * dAlphaV * m_dFub * dAv) / dgammaMb;

            AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula"]);

            if (m_ThreadCondition == eBoltThreadCondition.Threaded)
            {
                AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Th"]);
            }
            else
            {
                AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_UnTh"]);
            }

            // The argument order must match the placeholders of the prompt string. It passes the
            // uniform and moment components of the governing bolt k together with every term of
            // the resistance.
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Vals"],
                                     dNBoltTension, dFijX[k], dQ, dFijY[k], nj, dAlphaV, m_dFub, dAv, dgammaMb));

            
            iLocalResult |= m_Report.Inequality("Inequality_Force", dFvEd, dFvRd);


            return iLocalResult;
        }

        /// <summary>
        /// Shear check when the bolts sit on the main member. For two identical parts, the
        /// end-plate and haunch joints and the gusset joints, the load is shared evenly. All other
        /// joints use an eccentric distribution with their own lever arm. The shear resistance here
        /// is multiplied by m_nNumberOfShearPlanes.
        /// </summary>
        private CheckState BoltVerificationOnMain(double dN, double dV, out double dFvEd)
        {
            CheckState iLocalResult = CheckState.kOK;

            AddReportSection(Prompts.Instance["JCheck_BoltShearChecking"]);

            int nv = m_BoltPattern.IntermedDistCols.Length - 1;
            int nh = m_BoltPattern.IntermedDistRows.Length - 1;

            double dAlphaV = getAlphaV();

            double dAv = 0.0;

            // Threaded
            if (m_ThreadCondition == eBoltThreadCondition.Threaded)
            {
                Utils.getBoltTensileStressArea(m_sBoltStandard, m_BoltPattern.BoltDiameter, out dAv);
            }
            // Unthreaded
            else
            {
                dAv = (Math.PI * Math.Pow(m_BoltPattern.BoltDiameter, 2.0)) / 4.0;
            }

            double dgammaMb = 1.25;
            Utils.getPartialSafetyFactors("gammaMb", out dgammaMb);

            int nj = m_nNumberOfShearPlanes;

            double dFvRd = (nj * dAlphaV * m_dFub * dAv) / dgammaMb;
            
            AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula"]);

            // Critical Bolt
            // Connection between beam and column with bolts on beam below height
            if ((NumberOfIdenticalConnObjs == 2) || (m_EC3Joint == EC3Joints.MomentEndPlate) ||
                (m_EC3Joint == EC3Joints.SingleSideEndPlate) || (m_EC3Joint == EC3Joints.FlangeHaunch) ||
                (m_EC3Joint == EC3Joints.SingleGusset) || (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
            {
                if ((m_EC3Joint != EC3Joints.SingleGusset) || ((m_EC3Joint == EC3Joints.SingleGusset) && (m_nBoltPositionForGussetJoints != 0)))
                {
                    if ((m_EC3Joint != EC3Joints.DoubleGusset) || ((m_EC3Joint == EC3Joints.DoubleGusset) && (m_nBoltPositionForGussetJoints != 0)))
                    {
                        if ((m_EC3Joint != EC3Joints.TripleGusset) || ((m_EC3Joint == EC3Joints.TripleGusset) && (m_nBoltPositionForGussetJoints != 0)))
                        {
                            dFvEd = dV / (nv * nh * NumberOfIdenticalConnObjs);

                            if (m_ThreadCondition == eBoltThreadCondition.Threaded)
                            {
                                AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Th2"]);
                            }
                            else
                            {
                                AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_UnTh2"]);
                            }

                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Vals2"],
                                                                dV, NumberOfIdenticalConnObjs, nv * nh, nj, dAlphaV, m_dFub,
                                                                dAv, dgammaMb));
                        }
                        else
                        {
                            // Only TripleGusset at position 0 reaches this arm. DoubleGusset at
                            // position 0 lands in the arm below and SingleGusset in the outer
                            // else, all with the same formula.
                            dFvEd = dN / (nv * nh * NumberOfIdenticalConnObjs);

                            if (m_ThreadCondition == eBoltThreadCondition.Threaded)
                            {
                                AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Th3"]);
                            }
                            else
                            {
                                AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_UnTh3"]);
                            }

                            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Vals2"],
                                                                dN, NumberOfIdenticalConnObjs, nv * nh, nj, dAlphaV, m_dFub,
                                                                dAv, dgammaMb));
                        }

                    }
                    else
                    {
                        dFvEd = dN / (nv * nh * NumberOfIdenticalConnObjs);

                        if (m_ThreadCondition == eBoltThreadCondition.Threaded)
                        {
                            AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Th3"]);
                        }
                        else
                        {
                            AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_UnTh3"]);
                        }

                        AddReportLine(GenericString.Format(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Vals2"],
                                                            dN, NumberOfIdenticalConnObjs, nv * nh, nj, dAlphaV, m_dFub,
                                                            dAv, dgammaMb));
                    }

                }
                else
                {
                    dFvEd = dN / (nv * nh * NumberOfIdenticalConnObjs);

                    if (m_ThreadCondition == eBoltThreadCondition.Threaded)
                    {
                        AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Th3"]);
                    }
                    else
                    {
                        AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_UnTh3"]);
                    }

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Vals2"],
                                                        dN, NumberOfIdenticalConnObjs, nv * nh, nj, dAlphaV, m_dFub,
                                                        dAv, dgammaMb));				
                }

                iLocalResult |= m_Report.Inequality("Inequality_Force", dFvEd, dFvRd);
            }
            // Connection between beam and column with bolts on beam above, below height or both
            // not coinciding inside and outside the column
            else
            {
                // Eccentric case for main-side bolts. The shares are as in BoltVerification, but
                // the moment is always V × ex, with ex built from the column spacings and the web.
                double dNBoltTension = dN / (nv * nh);
                double dQ = dV / (nv * nh);
              
                // Calculation of ex value
                double dex = 0.0;

                // ex is half of the column entries 1 to Length − 3, plus half the web thickness,
                // plus the last column entry. For columns {a, 60, 90, 50} and a web of 10, the
                // loop adds only 60, giving 30 + 5 + 50 = 85.
                for(int ii=1; ii<m_BoltPattern.IntermedDistCols.Length - 2; ii++)
                {
                    dex += m_BoltPattern.IntermedDistCols[ii];
                }

                dex = dex/2.0 + m_dBeamWebThickness/2.0 + 
                      m_BoltPattern.IntermedDistCols[m_BoltPattern.IntermedDistCols.Length -1];

                // Center of gravity and subsequet calculations
                double dXG = getWeightCenterCoordinateOnOneDir(m_BoltPattern.IntermedDistCols);
                double dYG = getWeightCenterCoordinateOnOneDir(m_BoltPattern.IntermedDistRows);

                // Arrays for each i and j component of the radial distance

                double[,] dCijX = new double[nv + 1, nh + 1];
                double[,] dCijY = new double[nv + 1, nh + 1];

                double dSum = 0.0;
                int i, j, k, l;

                // Radial components
                for(i = 1; i <= nv; i++)
                {
                    for (j = 1; j <= nh; j++)
                    {
                        getRadialDist(i, j, dXG, dYG, ref dCijX[i, j], ref dCijY[i, j]);
                        dSum += Math.Pow((dCijX[i, j] + dCijY[i, j]), 2.0);
                    }
                }
                
                double[]dFijX = new double[nv*nh];
                double[]dFijY = new double[nv*nh];
                
                dFvEd = 0.0;
                
                k = 0;
                l = 0;
                for(i = 1; i <= nv; i++)
                {
                    for (j = 1; j <= nh; j++)
                    {
                        
                            dFijX[l] = (dV * dex * dCijY[i, j]) / dSum;
                            dFijY[l] = (dV * dex * dCijX[i, j]) / dSum;
                       
                        double dFRd = Math.Sqrt(Math.Pow((dNBoltTension + dFijX[l]), 2.0) + Math.Pow((dQ + dFijY[l]), 2.0));

                        if (dFRd > dFvEd)
                        {
                            k = l;
                            dFvEd = dFRd;
                        }
                        l++;
                    }
                }

                if (m_ThreadCondition == eBoltThreadCondition.Threaded)
                {
                    AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Th"]);
                }
                else
                {
                    AddReportLine(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_UnTh"]);
                }

                // nj shown here is the shear-plane count used in dFvRd above, not the number of
                // identical parts.
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBoltsStrength_Formula_Extended_Vals"],
                                                    dNBoltTension, dFijX[k], dQ, dFijY[k], nj, dAlphaV, m_dFub, dAv, dgammaMb));
                
                iLocalResult |= m_Report.Inequality("Inequality_Force", dFvEd, dFvRd);
                
            }

            return iLocalResult;

        }

        /// <summary>
        /// Two bearing checks with the same bolt force dFvEd. The first is on the plate side and
        /// uses part 0's strength and TiSum_OnPlate. The second is on the beam side and uses part 1
        /// and TiSum_OnBeam. Each resistance is αb × kb × fu × d × t / γ, scaled by a hole
        /// reduction factor.
        /// </summary>
        private CheckState BoltBearingVerification(double dN, double dV, double dFvEd)
        {
            CheckState iLocalResult = CheckState.kOK;

            AddReportSection(Prompts.Instance["JCheck_BoltBearing"]);

            double dHoleTolerance = (double) Utils.getDefaultDBL("C401_HoleTolerance");

            // Gamma for Steels
            double dgammaMb = 1.25;
            Utils.getPartialSafetyFactors("gammaMb", out dgammaMb);
  
            
            double dOversizedHoleDiameter = 0.0;
            // The oversized diameter for this bolt is later compared with d0 to choose the 0.8
            // factor.
            Utils.getOversizedHoleDiameter(m_BoltPattern.BoltDiameter, out dOversizedHoleDiameter);

            

            double dHoleDiameter = m_BoltPattern.BoltDiameter + dHoleTolerance;

            // Sum of the connected elements thickness
            // Included outside for buckling

	        double dC1Local = 0.0;
	        double dC2Local = 0.0;
	        double dC1Intermed = 0.0;
	        double dC2Intermed = 0.0;
            // Plate side (true) in bearing mode (false). No beam offsets are added, and the left
            // offset is not forced.
            getEdgeDistances(true, false, out dC1Local, out dC2Local, out dC1Intermed, out dC2Intermed);
	

            // With a single bolt in a direction, the spacing term becomes Double.MaxValue, so the
            // minimum below ignores it.
            if (m_BoltPattern.nh == 1)
            {
                dC2Intermed = Double.MaxValue;
            }

            if (m_BoltPattern.nv == 1)
            {
                dC1Intermed = Double.MaxValue;
            }
            

            // On the bracing side of any gusset joint, the plate's e2 is set to Double.MaxValue,
            // so αb comes only from the spacing or the 2.5 cap.
            if ((m_EC3Joint == EC3Joints.SingleGusset && m_nBoltPositionForGussetJoints == 0) ||
                (m_EC3Joint == EC3Joints.DoubleGusset && m_nBoltPositionForGussetJoints == 0) ||
                (m_EC3Joint == EC3Joints.TripleGusset && m_nBoltPositionForGussetJoints == 0))
            {
                dC2Local = Double.MaxValue;
            }

            // αb = min(2.8 e2/d0 − 1.7, 1.4 p2/d0 − 1.7, 2.5). With d0 = 22, e2 = 40 gives 3.39
            // and p2 = 70 gives 2.75, so the cap 2.5 governs.
            double dalphaB = Math.Min(Math.Min((2.8 * (dC2Local / dHoleDiameter) - 1.7), 
                                      1.4 * dC2Intermed / dHoleDiameter - 1.7),
                                      2.5);

            // A negative term is replaced by Double.MaxValue so that only the positive terms
            // compete. If both are negative, αb falls back to 2.5. For example, e2 = 10 with d0 =
            // 22 gives −0.43 and is dropped.
            if (dalphaB < 0)
            {
                

                double dAux1 = 2.8 * (dC2Local / dHoleDiameter) - 1.7;
                double dAux2 = 1.4 * dC2Intermed / dHoleDiameter - 1.7;
                
                if (dAux1 < 0)
                {
                    dAux1 = Double.MaxValue;
                }

                if (dAux2 < 0)
                {
                    dAux2 = Double.MaxValue;
                }
                
                dalphaB = Math.Min(Math.Min(dAux1, dAux2), 2.5);

            }

            // kb term: min(e1/(3 d0), p1/(3 d0) − 0.25). With d0 = 22, e1 = 35 gives 0.53 and p1 =
            // 70 gives 0.81, so 0.53 is used.
            double dAux = Math.Min(dC1Local / (3.0 * dHoleDiameter), dC1Intermed / (3.0 * dHoleDiameter) - 0.25);
		

            // The edge term can only be negative when e1 itself is negative, since d0 is positive.
            // In that case the spacing term is used; otherwise the edge term replaces the negative
            // spacing term.
            if (dAux < 0)
            {
			    if (dC1Local / (3.0 * dHoleDiameter)<0)
			    {
		            dAux = dC1Intermed / (3.0 * dHoleDiameter) - 0.25;
			    }
			    else
			    {
	                dAux = dC1Local / (3.0 * dHoleDiameter);
			    }
            }

            // Also capped by fub/fu of part 0 and by 1.0. For example, fub = 1000 and fu = 360
            // give 2.78, which does not govern.
            double dkBigB = Math.Min(Math.Min(dAux, m_dFub / m_ConnObjTensileStrength[0]), 1.0);

            double dFBRd = (dalphaB * dkBigB * m_ConnObjTensileStrength[0] * m_BoltPattern.BoltDiameter * m_dTiSum_OnPlate) / dgammaMb;

            double dReduction = 1.0;

            // For slot mask 2 or 3, a hole on part 0 that is taller than it is wide multiplies the
            // factor by 0.6.
            if (m_nSlottedHoles == 2 || m_nSlottedHoles == 3)
            {
                if (m_BoltPattern.Hole.VertLength[0] >m_BoltPattern.Hole.HorizLength[0])
                {
                    dReduction *= 0.6;
                }
            }

            // If d0 reaches the oversized diameter (greater, or equal by Utils.Equals), the factor
            // is multiplied by 0.8, so it can end at 0.6 × 0.8 = 0.48. The other two branches
            // assign 1.0 or 0.6, which replaces any slot factor set above.
            if ((m_BoltPattern.BoltDiameter + dHoleTolerance > dOversizedHoleDiameter) ||
                (Utils.Equals(m_BoltPattern.BoltDiameter + dHoleTolerance, dOversizedHoleDiameter)))
            {
                dReduction *= 0.8;
            }
            else if (m_EC3Joint == EC3Joints.FlangeHaunch)
            {
                dReduction = 1.0;
            }
            else
            {
                dReduction = 0.6;
            }

            dFBRd *= dReduction;

            // Heading for the first bearing check. Plate-type joints and gussets with a position
            // above 1 read as on plate. Clip angles read as on angle. Gussets at positions 0 and 1
            // read as on the gusset plate.
            if ((m_EC3Joint == EC3Joints.ShearPlate) || 
                (m_EC3Joint == EC3Joints.MomentEndPlate) || (m_EC3Joint == EC3Joints.SingleSideEndPlate) || 
                (m_EC3Joint == EC3Joints.FlangeHaunch) ||
                ((m_EC3Joint == EC3Joints.SingleGusset) && (m_nBoltPositionForGussetJoints > 1)) ||
                ((m_EC3Joint == EC3Joints.DoubleGusset) && (m_nBoltPositionForGussetJoints > 1)) ||
                ((m_EC3Joint == EC3Joints.TripleGusset) && (m_nBoltPositionForGussetJoints > 1)))
            {
                AddReportSubSection(Prompts.Instance["JCheck_BoltBearing_OnPlate"]);
            }
            else if ((m_EC3Joint == EC3Joints.ClipAngle) || (m_EC3Joint == EC3Joints.ClipAngleSkewed))
            {
                AddReportSubSection(Prompts.Instance["JCheck_BoltBearing_OnAngle"]);
            }
            else if ((m_EC3Joint == EC3Joints.SingleGusset) || (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
            {
                if ((m_nBoltPositionForGussetJoints == 0) || (m_nBoltPositionForGussetJoints == 1))
                {
                        AddReportSubSection(Prompts.Instance["JCheck_BoltBearing_OnGussetPlate"]);
                }
            }

            AddReportLine(Prompts.Instance["JCheck_BoltBearing_Formula"]);
            
            
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearing_Formula_ExtendedEps"],
                                     dReduction));

            // Prints the same dFvEd used for both bearing checks next to the reduction, αb, kb,
            // fu, d and t of this part.
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearing_Formula_ExtendedEps_Vals"],
                                     dFvEd, dReduction, dalphaB, dkBigB, m_ConnObjTensileStrength[0],
                                     m_BoltPattern.BoltDiameter, m_dTiSum_OnPlate, dgammaMb));

            
            

            iLocalResult |= m_Report.Inequality("Inequality_Force", dFvEd, dFBRd);

            // Second bearing, no buckling
            getEdgeDistances(false, false, out dC1Local, out dC2Local, out dC1Intermed, out dC2Intermed);
	

            if (m_BoltPattern.nh == 1)
            {
                dC2Intermed = Double.MaxValue;
            }

            if (m_BoltPattern.nv == 1)
            {
                dC1Intermed = Double.MaxValue;
            }

            dalphaB = Math.Min(Math.Min((2.8 * (dC2Local / dHoleDiameter) - 1.7), 
                                1.4 * dC2Intermed / dHoleDiameter - 1.7),
                                2.5);

            // Bolts on the main member outside the column situation use only the spacing term for
            // αb whenever a real p2 exists. A negative spacing term becomes Double.MaxValue, so
            // the value is then the cap 2.5.
            if (m_bBoltCheckingOnMain && !m_bColumnSituation && 
                Math.Abs(dC2Intermed - Double.MaxValue) > 0.000001)
            {
                dalphaB = Math.Min(((1.4 * dC2Intermed /dHoleDiameter) - 1.7 > 0? (1.4 * dC2Intermed /dHoleDiameter) - 1.7: Double.MaxValue) ,2.5);
            }
            else if(dalphaB < 0)
            {
                double dAux1 = 2.8 * (dC2Local / dHoleDiameter) - 1.7;
                double dAux2 = 1.4 * dC2Intermed / dHoleDiameter - 1.7;

                if (dAux1 < 0)
                {
                    dAux1 = Double.MaxValue;
                }

                if (dAux2 < 0)
                {
                    dAux2 = Double.MaxValue;
                }

                dalphaB = Math.Min(Math.Min(dAux1, dAux2), 2.5);

            }

            dAux = Math.Min(dC1Local / (3.0 * dHoleDiameter), dC1Intermed / (3.0 * dHoleDiameter) - 0.25);
		

            // Due to odd and even situations
            if ((m_bBoltCheckingOnMain == true) && m_bColumnSituation)
            {
                dAux = dC1Intermed / (3.0 * dHoleDiameter) - 0.25;
            }
            else if (dAux < 0)
            {
			    if (dC1Local / (3.0 * dHoleDiameter)<0)
			    {
		            dAux = dC1Intermed / (3.0 * dHoleDiameter) - 0.25;
			    }
			    else
			    {
	                dAux = dC1Local / (3.0 * dHoleDiameter);
			    }
            }

            // From here on, the beam side uses part 1's strength and TiSum_OnBeam in place of part
            // 0 and the plate sum.
            dkBigB = Math.Min(Math.Min(dAux, m_dFub / m_ConnObjTensileStrength[1]), 1.0);

            dFBRd = (dalphaB * dkBigB * m_ConnObjTensileStrength[1] * m_BoltPattern.BoltDiameter * m_dTiSum_OnBeam) / dgammaMb;

            dReduction = 1.0;

            // For slot mask 1 or 3, part 1's hole dimensions decide the 0.6 factor. The 0.8 or 1.0
            // or 0.6 rule then follows as in the first check.
            if (m_nSlottedHoles == 1 || m_nSlottedHoles == 3)
            {
                if (m_BoltPattern.Hole.VertLength[1] >m_BoltPattern.Hole.HorizLength[1])
                {
                    dReduction *= 0.6;
                }
            }

            if ((m_BoltPattern.BoltDiameter + dHoleTolerance > dOversizedHoleDiameter) ||
                (Utils.Equals(m_BoltPattern.BoltDiameter + dHoleTolerance, dOversizedHoleDiameter)))
            {
                dReduction *= 0.8;
            }
            else if (m_EC3Joint == EC3Joints.FlangeHaunch)
            {
                dReduction = 1.0;
            }
            else
            {
                dReduction = 0.6;
            }

            dFBRd *= dReduction;

            // Heading for the second bearing check: bracing or column for gusset joints by
            // position, otherwise the secondary or main beam.
            if ((m_EC3Joint == EC3Joints.SingleGusset) || (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
            {
                if (m_nBoltPositionForGussetJoints == 0)
                {
                   AddReportSubSection(Prompts.Instance["JCheck_BoltBearing_OnBracing"]);
                }
                else
                {
                    AddReportSubSection(Prompts.Instance["JCheck_BoltBearing_OnColumn"]);
                }
            }
            else if (!m_bBoltCheckingOnMain)
            {
                AddReportSubSection(Prompts.Instance["JCheck_BoltBearing_OnSecBeam"]);
            }
            else
            {
                AddReportSubSection(Prompts.Instance["JCheck_BoltBearing_OnMainBeam"]);
            }

            AddReportLine(Prompts.Instance["JCheck_BoltBearing_Formula"]);
            
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearing_Formula_ExtendedEps"],
                                     dReduction));

            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_BoltBearing_Formula_ExtendedEps_Vals"],
                                     dFvEd, dReduction, dalphaB, dkBigB, m_ConnObjTensileStrength[1], 
                                     m_BoltPattern.BoltDiameter, m_dTiSum_OnBeam, dgammaMb));

            iLocalResult |= m_Report.Inequality("Inequality_Force", dFvEd, dFBRd);

            return iLocalResult;

        }

        /// <summary>
        /// Public entry for tension, punching and combined shear and tension. It uses m_dFub, so it
        /// should be called after Check. Tension per bolt is N / (identical parts × bolts), plus a
        /// moment share from GetHrData when M is not near zero. The interaction is reported as
        /// Fv/FvRd + Ft/(1.4 FtRd) against 1.0.
        /// </summary>
        public CheckState BoltShearAndTensionVerification(double dN, double dV, double dM)
        {
            CheckState iLocalResult = CheckState.kOK;

            double dgammaMb = 1.25;
            Utils.getPartialSafetyFactors("gammaMb", out dgammaMb);

            int nv = m_BoltPattern.IntermedDistCols.Length - 1;
            int nh = m_BoltPattern.IntermedDistRows.Length - 1;

            // Tension
            
            AddReportSection(Prompts.Instance["JCheckBolts_TensionVerification"]);

            // Tensile
            double dBoltTension = dN / (NumberOfIdenticalConnObjs * nv * nh);

            double dAs = 0.0;
            double dK2 = 0.9;						// k2 parameter

            Utils.getBoltTensileStressArea(m_sBoltStandard, m_BoltPattern.BoltDiameter, out dAs);

            // FtRd = k2 × fub × As / γ. For example, 0.9 × 1000 × 245 / 1.25 = 176400.
            double dFtRd = dK2 * m_dFub * dAs/dgammaMb;
        
            AddReportLine(Prompts.Instance["JCheckBolts_TensionVerification_Formula"]);

            // A moment below 1e-6 in magnitude counts as zero, so the report shows the
            // pure-tension form.
            if (Math.Abs(dM) < 0.000001)
            {
                AddReportLine(Prompts.Instance["JCheckBolts_TensionVerification_Formula_Extended"]);

                AddReportLine(GenericString.Format(Prompts.Instance["JCheckBolts_TensionVerification_Formula_Extended_Vals"],
                                         dN, NumberOfIdenticalConnObjs, nv * nh, dK2, m_dFub, dAs, dgammaMb));
            }
            else
            {
                double dH1 = 0.0, dHr_Sum = 0.0;

                GetHrData(out dH1, out dHr_Sum);   
                // The moment term is skipped when no row lies beyond the reference line. dM keeps
                // its sign here, unlike in Check.
                if (dHr_Sum > 0.000001)
                {
                    // Divides by m_BoltPattern.nv, not by the local nv. For example, M = 50e6, h1
                    // = 200, nv = 2 and Σh² = 50000 add 50e6 × 200 / (2 × 50000) = 100000.
                    dBoltTension += (dM * dH1) / (m_BoltPattern.nv * dHr_Sum);
                }

                AddReportLine(Prompts.Instance["JCheckBolts_TensionVerification_Formula_Extended2"]);

                AddReportLine(GenericString.Format(
                                        Prompts.Instance["JCheckBolts_TensionVerification_Formula_Extended_Vals2"],
                                         dM, dH1, m_BoltPattern.nv, dHr_Sum, dN, NumberOfIdenticalConnObjs, 
                                         nv * nh, dK2, m_dFub, dAs, dgammaMb));
            }   
        
            
            iLocalResult |= m_Report.Inequality("Inequality_Force", dBoltTension, dFtRd);

            // Punching
            AddReportSection(Prompts.Instance["JCheckBolts_PunchingVerification"]);

            double dAp = Utils.getNutHeadWidth(m_sBoltStandard, m_sBoltMaterial, m_BoltPattern.BoltDiameter);
            double dAp1 = Utils.getBoltHeadWidth(m_sBoltStandard, m_sBoltMaterial, m_BoltPattern.BoltDiameter);
            // The smaller of the nut and head widths is taken as the punching diameter.
            double dMinAPAP1 = Math.Min(dAp, dAp1);

            double dtmin = m_ConnObjThickness[0]; 

            int iWeakestIndex = 0;

            // Picks the thinner of the first two parts, with the matching strength index. A tie
            // keeps index 0, and a single part leaves index 0.
            if (m_ConnObjThickness.Length > 1)
            {
                if (dtmin > m_ConnObjThickness[1])
                {
                    iWeakestIndex = 1;
                    dtmin = m_ConnObjThickness[1];
                }

            }

            // Punching resistance 0.6 π × width × t × fu / γ, using the thinnest part found above.
            double dFiRd = Math.PI * 0.6 * dMinAPAP1 * dtmin * m_ConnObjTensileStrength[iWeakestIndex]/dgammaMb;
		
            AddReportLine(Prompts.Instance["JCheckBolts_PunchingVerification_Formula"]);
            AddReportLine(Prompts.Instance["JCheckBolts_PunchingVerification_Formula_Extended"]);

            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBolts_PunchingVerification_Formula_Extended_Vals"],
                                     dBoltTension, Math.PI, dMinAPAP1, dtmin, 
                                     m_ConnObjTensileStrength[iWeakestIndex], dgammaMb));

            iLocalResult |= m_Report.Inequality("Inequality_Force", dBoltTension, dFiRd);


            // Shear and Tension
            AddReportSection(Prompts.Instance["JCheckBolts_ShearTensionVerification"]);

            // Shear per bolt here is a plain even share, with no eccentricity.
            double dFvEd = dV / (nv * nh * NumberOfIdenticalConnObjs);

            double dAlphaV = getAlphaV();

            double dAv = 0.0;

            // Threaded
            if (m_ThreadCondition == eBoltThreadCondition.Threaded)
            {
                Utils.getBoltTensileStressArea(m_sBoltStandard, m_BoltPattern.BoltDiameter, out dAv);
            }
            // Unthreaded
            else
            {
                dAv = (Math.PI * Math.Pow(m_BoltPattern.BoltDiameter, 2.0)) / 4.0;
            }
            

            // Always one shear plane in this check, whatever NumberOfShearPlanes holds.
            int nShearPlanes = 1;
            double dFvRd = nShearPlanes * dAlphaV * m_dFub * dAv /dgammaMb;
		
            AddReportLine(Prompts.Instance["JCheckBolts_ShearTensionVerification_Formula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckBolts_ShearTensionVerification_Formula_Vals"],
                                     dFvEd, dFvRd, dBoltTension, dFtRd));
            // The interaction sum must stay at or below 1.0. For example, Fv/FvRd = 0.5 and Ft =
            // 0.7 × FtRd give 0.5 + 0.5 = 1.0.
            iLocalResult |= m_Report.Inequality("Inequality", (dFvEd / dFvRd + dBoltTension / (1.4 * dFtRd)), 1.0);


            return iLocalResult;

        }

        /// <summary>
        /// Centroid coordinate of the bolt line, measured from the first bolt. The gaps are entries
        /// 1 to Length − 2, and the bolt positions are their running sums after 0. For {_, 80, 80,
        /// _}, the positions 0, 80 and 160 add to 240, and 240 / 3 = 80.
        /// </summary>
        private double getWeightCenterCoordinateOnOneDir(double[] dist)
        {
            double dSumaxi = 0.0;
            double dS = 0.0;
        
            int ni = dist.Length - 1;

            // With one bolt or none, the centroid sits on the first bolt, so 0.0 is returned
            // without looping.
            if (ni <= 1)
            {
                return 0.0;
            }

            for (int i = 1; i < dist.Length - 1; i++)
            {
                dS = dS + dist[i];
                dSumaxi = dSumaxi + dS;
            }

            return dSumaxi / ni;


        }

        // XG and YG Coordinate of the Weight center 
        // CijX and CijY the return radial component of this point
        private void getRadialDist(int i, int j, double XG, double YG, 
                                    ref double CijX, ref double CijY)
        {
            // Bolt (i, j) lies at the sum of the gaps before it: column gaps 1 to i − 1 and row
            // gaps 1 to j − 1. Both indices are 1-based, so bolt (1, 1) is at the origin.
            double Xij = 0.0;
            double Yij = 0.0;
        
            for (int k = 1; k < i; k++)
            {
                Xij = Xij + m_BoltPattern.IntermedDistCols[k];
            }
        
            for (int l = 1; l < j; l++)
            {
                Yij = Yij + m_BoltPattern.IntermedDistRows[l];
            }
        
            CijX = Xij - XG;
            CijY = Yij - YG;
        }

        /// <summary>
        /// Chosen from the thread condition and the bolt grade string. Only the exact strings 4.6,
        /// 5.6 and 8.8 give 0.6 when threaded.
        /// </summary>
        private double getAlphaV()
        {
            if (m_ThreadCondition == eBoltThreadCondition.Unthreaded)
            {
                return 0.6;
            }

            if (m_sBoltMaterial == "4.6" || m_sBoltMaterial == "5.6" || m_sBoltMaterial == "8.8")
            {
                return 0.6;
            }

            return 0.5;
        }

        /// <summary>
        /// Returns e1 (smaller vertical edge distance), e2 (horizontal edge distance by joint
        /// type), p1 (smallest row gap) and p2 (smallest column gap). bOnPlate false adds the beam
        /// offsets at index 1. Conditions mode changes the left offset and allows the slot swap.
        /// Slotted holes reduce every distance by the slot geometry.
        /// </summary>
        private void getEdgeDistances(bool bOnPlate, bool bUsedForConditionsChecking, out double e1,
                                        out double e2, out double p1, out double p2)
        {
            // Output values, set to 0.0
            e1 = 0.0;
            e2 = 0.0;
            p1 = 0.0;
            p2 = 0.0;

             // Despite its name, this holds the bolt diameter plus the tolerance, that is d0, and
             // that is how the slot formulas below use it.
             double dHoleTolerance = m_BoltPattern.BoltDiameter + Utils.getDefaultDBL("C401_HoleTolerance");
             double dBoltVerticalTopOffset = 0.0;     // Required values for the beam
             double dBoltVerticalBottomOffset = 0.0;  // Required values for the beam
             double dBoltHorizontalLeftOffset = 0.0;  // Required values for the beam
             double dBoltHorizontalRightOffset = 0.0; // Required values for the beam   
                                         
             if (!bOnPlate)
             {
                dBoltVerticalTopOffset = BoltVerticalTopOffset[1];
                dBoltVerticalBottomOffset = BoltVerticalBottomOffset[1];
                dBoltHorizontalLeftOffset = BoltHorizontalLeftOffset[1];    
                dBoltHorizontalRightOffset = BoltHorizontalRightOffset[1];
             }
   
            // Conditions mode zeroes the left offset for the end-plate, haunch and gusset types.
            // For all other types it takes the beam offset at index 1, even on the plate side.
            if(bUsedForConditionsChecking)                          
            {
                if ((m_EC3Joint == EC3Joints.MomentEndPlate) || (m_EC3Joint == EC3Joints.SingleSideEndPlate) ||
                    (m_EC3Joint == EC3Joints.FlangeHaunch) || (m_EC3Joint == EC3Joints.SingleGusset) ||
                    (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
                {
                     dBoltHorizontalLeftOffset = 0.0;               
                }
                else
                {
                     dBoltHorizontalLeftOffset = BoltHorizontalLeftOffset[1];  
                }
            }
            


            if(m_nSlottedHoles == 0)
            {
               // For gussets the evT is the height of the beam 
		      // (necessary to compute the distances as intermed and the rest.
               e1 = Math.Min(m_BoltPattern.evT + dBoltVerticalTopOffset,
                             m_BoltPattern.evB + dBoltVerticalBottomOffset);
            
               // e2 by joint type: clip angles use only the left edge, end-plate and gusset types
               // the smaller side with both offsets, and shear plates the smaller side without a
               // right offset. Any other type leaves e2 at 0.0.
               if (m_EC3Joint == EC3Joints.ClipAngle || m_EC3Joint == EC3Joints.ClipAngleSkewed)
               {
                  e2 = m_BoltPattern.ehL + dBoltHorizontalLeftOffset;
               }
               else if ((m_EC3Joint == EC3Joints.MomentEndPlate) || (m_EC3Joint == EC3Joints.SingleSideEndPlate) ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch) || (m_EC3Joint == EC3Joints.SingleGusset) ||
                        (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
               {
                   e2 = Math.Min(m_BoltPattern.ehL + dBoltHorizontalLeftOffset, 
                                 m_BoltPattern.ehR + dBoltHorizontalRightOffset);
               }
               else if (m_EC3Joint == EC3Joints.ShearPlate)
               {
                   e2 = Math.Min(m_BoltPattern.ehL + dBoltHorizontalLeftOffset, 
                                 m_BoltPattern.ehR);
               }
			
		        if ((m_EC3Joint == EC3Joints.MomentEndPlate) || (m_EC3Joint == EC3Joints.SingleSideEndPlate) ||
                    (m_EC3Joint == EC3Joints.FlangeHaunch) || (m_EC3Joint == EC3Joints.SingleGusset) ||
                    (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
                {
                    // For these types, the gap right after the first NumberOfOuterBolts[0] rows
                    // and the gap NumberOfOuterBolts[1] before the end are skipped. For 5 rows
                    // with outer {1, 1}, gaps 1 and 4 are skipped. If the count test fails, p1 and
                    // p2 stay 0.0.
                    if (m_BoltPattern.IntermedDistRows.Length - 2 >= NumberOfOuterBolts[0])
                    {
                
                        p1 = Double.MaxValue;
                    
                        for (int i = 1; i < m_BoltPattern.IntermedDistRows.Length - 1; i++)
                        {
                          if (i != NumberOfOuterBolts[0] &&
                              i != m_BoltPattern.IntermedDistRows.Length - 1 - NumberOfOuterBolts[1])
                          {
                              p1 = Math.Min(p1, m_BoltPattern.IntermedDistRows[i]);
                          }
                        }

                        p2 = Double.MaxValue;
                        // The middle column gap is skipped. With two columns, iMiddle is 1 and
                        // that is the only gap, so p2 stays Double.MaxValue, which the callers
                        // read as no spacing.
                        int iMiddle = (m_BoltPattern.IntermedDistCols.Length - 1) / 2;
					
                        for (int i = 1; i < m_BoltPattern.IntermedDistCols.Length - 1; i++)
                        {
                            if (i != iMiddle)
                            {
                                p2 = Math.Min(p2, m_BoltPattern.IntermedDistCols[i]);
                            }
                            
                        }
                    }

                }
                else
                {
                    // Plain minimum over all gaps. With a single bolt, index 1 is the closing
                    // entry rather than a gap, and the callers replace or skip that value through
                    // their nv and nh tests.
                    p1 = m_BoltPattern.IntermedDistRows[1];
                
                    for (int i = 2; i < m_BoltPattern.IntermedDistRows.Length - 1; i++)
                    {
                        p1 = Math.Min(p1, m_BoltPattern.IntermedDistRows[i]);
                    }
                
                    p2 = m_BoltPattern.IntermedDistCols[1];
                    for (int i = 2; i < m_BoltPattern.IntermedDistCols.Length - 1; i++)
                    {
                        p2 = Math.Min(p2, m_BoltPattern.IntermedDistCols[i]);
                    }
                }
			
            }
            else
            {
                // Selects which part's hole dimensions apply: index 1 for the beam side, or for
                // slot mask 1 in conditions mode; otherwise index 0.
                int i_Aux = 0;

                if (m_nSlottedHoles == 1 && bUsedForConditionsChecking)
                {
                    i_Aux = 1;
                }
                else if(bOnPlate == false)
                {
                    i_Aux = 1;
                }
                
    		
                // The horizontal slot length beyond d0. Half of it is taken off each horizontal
                // edge distance.
                double dlocalhorizontherslotted = m_BoltPattern.Hole.HorizLength[i_Aux] - dHoleTolerance;
                // Edge distance measured from the slot end, shifted by the hole's vertical offset
                // with opposite signs at top and bottom. For example, evT = 40, a slot height of
                // 30, d0 = 22 and no offset give 40 − 15 + 11 = 36.
                e1 = Math.Min(m_BoltPattern.evT - m_BoltPattern.Hole.VertLength[i_Aux] / 2.0 + dHoleTolerance / 2.0 - m_BoltPattern.Hole.VertOffset[i_Aux] + dBoltVerticalTopOffset,
                              m_BoltPattern.evB - m_BoltPattern.Hole.VertLength[i_Aux] / 2.0 + dHoleTolerance / 2.0 + m_BoltPattern.Hole.VertOffset[i_Aux] + dBoltVerticalBottomOffset);
            
                if (m_EC3Joint == EC3Joints.ClipAngle || m_EC3Joint == EC3Joints.ClipAngleSkewed)
                {
                    e2 = m_BoltPattern.ehL - dlocalhorizontherslotted / 2.0 + dBoltHorizontalLeftOffset + m_BoltPattern.Hole.HorizOffset[i_Aux];
                }
                else if ((m_EC3Joint == EC3Joints.MomentEndPlate) || (m_EC3Joint == EC3Joints.SingleSideEndPlate) ||
                        (m_EC3Joint == EC3Joints.FlangeHaunch) || (m_EC3Joint == EC3Joints.SingleGusset) ||
                        (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
                {
                    e2 = Math.Min(m_BoltPattern.ehL - dlocalhorizontherslotted / 2.0 + dBoltHorizontalLeftOffset + m_BoltPattern.Hole.HorizOffset[i_Aux],
                                 m_BoltPattern.ehR + dBoltHorizontalRightOffset - dlocalhorizontherslotted / 2.0 - m_BoltPattern.Hole.HorizOffset[i_Aux]);
                }
                else if (m_EC3Joint == EC3Joints.ShearPlate)
                {
                    e2 = Math.Min(m_BoltPattern.ehL - dlocalhorizontherslotted / 2.0 + dBoltHorizontalLeftOffset + m_BoltPattern.Hole.HorizOffset[i_Aux],
                                  m_BoltPattern.ehR - dlocalhorizontherslotted / 2.0 - m_BoltPattern.Hole.HorizOffset[i_Aux]);
                }   

                if ((m_EC3Joint == EC3Joints.MomentEndPlate) || (m_EC3Joint == EC3Joints.SingleSideEndPlate) ||
                    (m_EC3Joint == EC3Joints.FlangeHaunch) || (m_EC3Joint == EC3Joints.SingleGusset) ||
                    (m_EC3Joint == EC3Joints.DoubleGusset) || (m_EC3Joint == EC3Joints.TripleGusset))
                {
                    if (m_BoltPattern.IntermedDistRows.Length - 2 >= NumberOfOuterBolts[0])
                    {
                
                        p1 = Double.MaxValue;
                    
                        for (int i = 1; i < m_BoltPattern.IntermedDistRows.Length - 1; i++)
                        {
                          if (i != NumberOfOuterBolts[0] &&
                              i != m_BoltPattern.IntermedDistRows.Length - 1 - NumberOfOuterBolts[1])
                          {
                              // Each gap is reduced by the slot length minus d0. Two 30 mm tall
                              // slots on a 70 mm gap with d0 = 22 leave 70 − 30 + 22 = 62.
                              p1 = Math.Min(p1, m_BoltPattern.IntermedDistRows[i] -
                                                m_BoltPattern.Hole.VertLength[i_Aux] + dHoleTolerance);
                          }
                        }

                        p2 = Double.MaxValue;
                        int iMiddle = (m_BoltPattern.IntermedDistCols.Length - 1) / 2;
					
                        for (int i = 1; i < m_BoltPattern.IntermedDistCols.Length - 1; i++)
                        {
                            if (i != iMiddle)
                            {
                                p2 = Math.Min(p2, m_BoltPattern.IntermedDistCols[i] -
                                    m_BoltPattern.Hole.HorizLength[i_Aux] + dHoleTolerance);
                            }
                            
                        }
                    }

                }
                else
                {
                    p1 = m_BoltPattern.IntermedDistRows[1] - m_BoltPattern.Hole.VertLength[i_Aux] + dHoleTolerance;
                
                    for (int i = 2; i < m_BoltPattern.IntermedDistRows.Length - 1; i++)
                    {
                        p1 = Math.Min(p1, m_BoltPattern.IntermedDistRows[i] - m_BoltPattern.Hole.VertLength[i_Aux]
                                            + dHoleTolerance);
                    }
                
                    p2 = m_BoltPattern.IntermedDistCols[1] - m_BoltPattern.Hole.HorizLength[i_Aux] + dHoleTolerance;
                    for (int i = 2; i < m_BoltPattern.IntermedDistCols.Length - 1; i++)
                    {
                        p2 = Math.Min(p2, m_BoltPattern.IntermedDistCols[i] - m_BoltPattern.Hole.HorizLength[i_Aux]
                                          + dHoleTolerance);
                    }
                }
			
             	
                // Only in conditions mode, vertical slots swap e1 and e2. The bearing calls keep
                // the unswapped values.
                if (m_nSlotDirection == (int) eSlotDirection.sVertical)
		        {
			        if (bUsedForConditionsChecking == true)
			        {
				        // Interchange of distances for conditions checking control
				        double dAux = e1;
				        e1 = e2;
				        e2 = dAux;
			        }
                }
            }
        }

        /// <summary>
        /// Lever arms for the tension share of the moment. The reference line is
        /// BoltVerticalBottomOffset[2] plus half the flange. Row distances are summed from the last
        /// entry downwards, and every cumulative distance at or past the reference gets h = d −
        /// offset. dH1 is the arm stored at index 1.
        /// </summary>
        private void GetHrData(out double dH1, out double dHr_sum)
        {
            // Entries are written at indices up to IntermedDistRows.Length − 1, so nv −
            // NumberOfOuterBolts[1] + 1 must be larger than that index.
            double[] dHi = new double[m_BoltPattern.nv - NumberOfOuterBolts[1] + 1];
            dHr_sum = 0.0;
            dH1 = 0.0;
            double dOffset = BoltVerticalBottomOffset[2] + m_dSecBeamFlange/2.0;
            double d = 0.0;

            
            // Entry 0 is never added. For rows {_, 80, 80, 40} and an offset of 30, the arms are
            // 10, 90 and 170, giving Σh² = 37100 and dH1 = 170.
            for (int i = m_BoltPattern.IntermedDistRows.Length - 1; i > 0; i--)
            {
                d = d + m_BoltPattern.IntermedDistRows[i];
                if (d >= dOffset)
                {
                    dHi[i] = d - dOffset; 
                    dHr_sum = dHr_sum + dHi[i] * dHi[i];
                }
            }

            // It is not the highest
            // One which goes through the intermed offset
            dH1 = dHi[1];

        }
        #endregion
        #region Public properties
        /// <summary>
        /// Check overwrites both thickness sums, except for a gusset with bolt position 0. Only in
        /// that case does a value set here reach the bearing checks.
        /// </summary>
        public double TiSum_OnPlate
        {
            get { return m_dTiSum_OnPlate; }
            set { m_dTiSum_OnPlate = value; }
        }

        public double TiSum_OnBeam
        {
            get { return m_dTiSum_OnBeam; }
            set { m_dTiSum_OnBeam = value; }
        }

        /// <summary>
        /// Mask of slotted parts. 0 means none, 2 means part 0, 1 means part 1 and 3 means both, as
        /// read by the bearing checks.
        /// </summary>
        public int SlottedHoles
        {
            get { return m_nSlottedHoles; }
            set { m_nSlottedHoles = value; }
        }

        public int SlottedDirection
        {
            get { return m_nSlotDirection; }
            set { m_nSlotDirection = value; }
        }

        /// <summary>
        /// Also used as a divisor in the per-bolt forces, so it must not be set to 0.
        /// </summary>
        public int NumberOfIdenticalConnObjs
        {
            get { return m_nNumberOfIdenticalConnObjs; }
            set { m_nNumberOfIdenticalConnObjs = value; }
        }
        public int NumberOfShearPlanes
        {
            get { return m_nNumberOfShearPlanes; }
            set { m_nNumberOfShearPlanes = value; }
        }

        public double SecBeamWidth
        {
            set { m_dfSecBeamWidth = value; }
            get { return m_dfSecBeamWidth; }
        }

        /// <summary>
        /// The standard and material keys drive the fub lookup, stress area, head and nut widths,
        /// and αv.
        /// </summary>
        public string BoltStandard
        {
            set { m_sBoltStandard = value; }
            get { return m_sBoltStandard; }
        }

        public string BoltMaterial
        {
            set { m_sBoltMaterial = value; }
            get { return m_sBoltMaterial; }
        }

        /// <summary>
        /// Setting these arrays replaces the ones built in the constructor. The code reads index 1
        /// of every offset array and index 2 of the bottom array.
        /// </summary>
        public double[] BoltVerticalTopOffset
        {
            set { m_BoltVerticalTopOffset = value; }
            get { return m_BoltVerticalTopOffset; }
        }

        public double[] BoltVerticalBottomOffset
        {
            set { m_BoltVerticalBottomOffset = value; }
            get { return m_BoltVerticalBottomOffset; }
        }

        public bool BoltCheckingOnMain
        {
            set { m_bBoltCheckingOnMain = value; }
            get { return m_bBoltCheckingOnMain; }
        }

        public bool ColumnSituation
        {
            set { m_bColumnSituation = value; }
            get { return m_bColumnSituation; }
        }

        public double[] BoltHorizontalLeftOffset
        {
            set { m_BoltHorizontalLeftOffset = value; }
            get { return m_BoltHorizontalLeftOffset; }
        }

        public double[] BoltHorizontalRightOffset
        {
            set { m_BoltHorizontalRightOffset = value; }
            get { return m_BoltHorizontalRightOffset; }
        }

        public double BeamWebThickness
        {
            set { m_dBeamWebThickness = value; }
            get { return m_dBeamWebThickness; }
        }
        public double SecBeamFlange
        {
            set { m_dSecBeamFlange = value; }
            get { return m_dSecBeamFlange; }
        }

        /// <summary>
        /// Needs two entries: the first counts rows from the start of the row list and the second
        /// from its end.
        /// </summary>
        public int[] NumberOfOuterBolts
        {
            set { m_NumberOfOuterBolts = value; }
            get { return m_NumberOfOuterBolts; }
        }
        
        /// <summary>
        /// Unthreaded bolts switch to the gross area and αv = 0.6 in every shear check.
        /// </summary>
        public eBoltThreadCondition ThreadCondition
        {
            set { m_ThreadCondition = value; }
            get { return m_ThreadCondition; }
        }

        /// <summary>
        /// 0 is the bracing side, 1 the gusset plate heading, and values above 1 use the plate
        /// heading in bearing.
        /// </summary>
        public int BoltPositionForGussetJoints
        {
            set { m_nBoltPositionForGussetJoints = value; }
            get { return m_nBoltPositionForGussetJoints; }
        }

        public bool BoltsOnBothSidesOfTheColumn
        {
            set { m_bBoltsOnBothSidesOfTheColumn = value; }
            get { return m_bBoltsOnBothSidesOfTheColumn; }
        }

        /// <summary>
        /// Shown only in the chapter title of double and triple gusset joints.
        /// </summary>
        public int BeamIndex
        {
            set { m_nBeamIndex = value; }
            get { return m_nBeamIndex; }
        }
        #endregion
    }
}
