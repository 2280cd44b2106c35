/*
 * Checks a bolted connection element, an angle or a plate, under an axial load and writes the
 * working into a JointDesignReport. Check first runs a prying check that sums the reduced tension
 * capacity of every bolt. It then runs a block-style strength check of the element. Each part can
 * be switched off, and both can be preceded by a chapter heading. Two RectangularBoltPattern
 * instances are kept: one supplies the geometry for prying and the bolt diameter, the other the
 * geometry for element strength. getPryingCoeff turns the prying geometry, the bolt tensile stress
 * from Utils.getBoltTensileStress and the element thickness into a per-row factor q that scales
 * each bolt's capacity. Both parts choose LRFD factors for NAStandard.kAISC and ASD divisors
 * otherwise.
 */
using System;
using System.Linq;

namespace CyvaBex
{
    /// <summary>
    /// All option properties (PryingCheck, ObjectStrengthOnAxialLoad, ObjectIsPlate,
    /// AngularCoefficient, ShowChapterTitle, ConnObjIndex, NumberOfIdenticalConnObjs) are read
    /// during Check and must be set before calling it.
    /// </summary>
    class AxialLoadCheck
    {

        //Interne Variablen
        private JointDesignReport m_Report;
        private UnitFormattableString m_UnitFormattableString;
        private NAStandard m_CheckStandard;
        /// <summary>
        /// Supplies the row and column distances, the hole size and the bolt diameter for the
        /// prying check and for BoltArea.
        /// </summary>
        private RectangularBoltPattern m_BoltPattern4Prying;
        /// <summary>
        /// Supplies the edge distances, spacings, counts and hole sizes for the element-strength
        /// check.
        /// </summary>
        private RectangularBoltPattern m_BoltPattern4ObjectStrength;
        private DesignSystem m_DesignSystem;
        private double m_dfObjectThickness;
        private double m_dfObjectYieldingStress;
        private double m_dfObjectTensileStrength;
        private Int32 m_nConnObjIndex;
        private Int32 m_nNumberOfIdenticalConnObjs;
        /// <summary>
        /// Passed to Utils.getBoltTensileStress to look up the bolt tensile stress used in the
        /// prying check.
        /// </summary>
        private string m_sBoltStandard;
        private bool m_bPryingCheck;
        private bool m_bObjectStrengthOnAxialLoad;
        /// <summary>
        /// Extra length added to the prying lever b in getPryingCoeff when the sum stays positive;
        /// it defaults to 0.
        /// </summary>
        private double m_dfAngularCoefficient;
        private bool m_bObjectIsPlate;
        /// <summary>
        /// Used only when ObjectIsPlate is true, where half of it is deducted from the prying lever
        /// b.
        /// </summary>
        private double m_dfSecBeamWebThickness;
        /// <summary>
        /// When true, each enabled part writes a chapter heading before its section heading with
        /// the same prompt text.
        /// </summary>
        private bool m_bShowChapterTitle;


        public AxialLoadCheck(UnitsManager UM, JointDesignReport Report, NAStandard CheckStandard,
            RectangularBoltPattern BoltPattern4Prying, RectangularBoltPattern BoltPattern4ObjectStrength, DesignSystem _DesignSystem,
            double Thickness, Material objectMaterial, string sBoltStandard, double dfSecBeamWebThickness)
        {
            m_Report = Report;
            m_dfObjectThickness = Thickness;
            // Fu and Fy are copied from the material when the object is built, so later changes to
            // the material object are not seen.
            m_dfObjectTensileStrength = objectMaterial.Fu;
            m_dfObjectYieldingStress = objectMaterial.Fy;

            m_UnitFormattableString = new UnitFormattableString(UM);
            m_CheckStandard = CheckStandard;
            m_BoltPattern4ObjectStrength = BoltPattern4ObjectStrength;
            m_BoltPattern4Prying = BoltPattern4Prying;

            m_DesignSystem = _DesignSystem;
            m_nConnObjIndex = 0;
            m_nNumberOfIdenticalConnObjs = 1;
            m_sBoltStandard = sBoltStandard;
            m_bPryingCheck = true;
            m_bObjectStrengthOnAxialLoad = true;
            m_dfAngularCoefficient = 0;
            m_bObjectIsPlate = false;
            m_dfSecBeamWebThickness = dfSecBeamWebThickness;
            m_bShowChapterTitle = true;
        }

        private UnitFormattableString GenericString
        {
            get { return m_UnitFormattableString; }
        }

        private void AddReportChapter(string Line) { m_Report.AddChapter(Line); }
        private void AddReportSection(string Line) { m_Report.AddSection(Line); }
        private void AddReportLine(string Line) { m_Report.AddParagraph(Line); }

        /// <summary>
        /// Prying runs before element strength, and the two CheckState results are ORed together
        /// starting from kOK. If both options are off, no lines are written and kOK is returned.
        /// </summary>
        public CheckState Check(double AxialLoad)
        {
            CheckState state = CheckState.kOK;
            if (PryingCheck)
            {
                if (m_bShowChapterTitle)
                    AddReportChapter(Prompts.Instance["JCheck_PryingCheck"]);
                AddReportSection(Prompts.Instance["JCheck_PryingCheck"]);
                state |= Check_Prying(AxialLoad);
            }
            if (ObjectStrengthOnAxialLoad)
            {
                // ObjectIsPlate changes only the heading text here; the same calculation runs for
                // plate and angle.
                if (m_bObjectIsPlate)
                {
                    if (m_bShowChapterTitle)
                        AddReportChapter(Prompts.Instance["JCheck_PlateStrengthOnAxialLoad"]);
                    AddReportSection(Prompts.Instance["JCheck_PlateStrengthOnAxialLoad"]);
                }
                else
                {
                    if (m_bShowChapterTitle)
                        AddReportChapter(Prompts.Instance["JCheck_AngleStrengthOnAxialLoad"]);
                    AddReportSection(Prompts.Instance["JCheck_AngleStrengthOnAxialLoad"]);
                }

                state |= Check_ObjectStrengthOnAxialLoad(AxialLoad);

            }

            return state;

        }


        //Checking For Bolted ultimate shear/tensile strength of an angle in axial load condition.
        //J4.3 Bolted Connections
        //Manual of Steel Construction, Thirteenth Edition
        //Part 9 Angles, 1.Tension Member, Fig.9-9a
        private CheckState Check_ObjectStrengthOnAxialLoad(double P)
        {
            // Example: ehR 1.5, sh 3, nh 2, hole plus tolerance 0.875 and thickness 0.375 give Agt
            // = 4.5 * 0.375 = 1.6875 and Ant = (4.5 - 1.5 * 0.875) * 0.375 = 1.1953125.
            CheckState state = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2.0;

            //net area subject to tension
            double dfAnt = (m_BoltPattern4ObjectStrength.ehR + m_BoltPattern4ObjectStrength.sh * (m_BoltPattern4ObjectStrength.nh - 1) - (m_BoltPattern4ObjectStrength.nh - 0.5) * (m_BoltPattern4ObjectStrength.Hole.HorizLength[ConnObjIndex] + m_BoltPattern4ObjectStrength.Hole.SafetyTolerance)) * m_dfObjectThickness;

            //Factor to allow for non-uniform tension stress distribution
            double Ubs = 1.0;
            // The switch depends on the number of rows nv, and Ubs here scales the Anv term, not a
            // tension term.
            if (m_BoltPattern4ObjectStrength.nv > 1)
                Ubs = 0.5;

            //Net area subject to shear
            double dfAnv = (m_BoltPattern4ObjectStrength.nv - 1) * (m_BoltPattern4ObjectStrength.sv - (m_BoltPattern4ObjectStrength.Hole.VertLength[ConnObjIndex] + m_BoltPattern4ObjectStrength.Hole.SafetyTolerance)) * m_dfObjectThickness;

            //gross area subject to tension
            double dfAgt = (m_BoltPattern4ObjectStrength.ehR + m_BoltPattern4ObjectStrength.sh * (m_BoltPattern4ObjectStrength.nh - 1)) * m_dfObjectThickness;

            // Fracture and yield share Ubs * Fu * Anv and differ only in 0.6 * Fu * Ant against
            // 0.6 * Fy * Agt; both scale by NumberOfIdenticalConnObjs.
            double dfFacture = NumberOfIdenticalConnObjs * (0.6 * m_dfObjectTensileStrength * dfAnt + Ubs * m_dfObjectTensileStrength * dfAnv);
            double dfYield = NumberOfIdenticalConnObjs * (0.6 * m_dfObjectYieldingStress * dfAgt + Ubs * m_dfObjectTensileStrength * dfAnv);

            // The smaller variant is the nominal strength that the standard's factor then reduces.
            double Rn = Math.Min(dfFacture, dfYield);

            //P_Block_shear_failure_strength
            AddReportLine(Prompts.Instance["JCheck_AngleStrengthOnAxialLoadFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_AngleStrengthOnAxialLoadFormulaVals"],
                                                            Rn,
                                                            m_dfObjectTensileStrength, dfAnt, Ubs, dfAnv,
                                                            m_dfObjectYieldingStress, dfAgt, NumberOfIdenticalConnObjs));
            // Result is not combined into state; only the axial-force check below changes the
            // returned value.
            m_Report.Inequality2_GO("Inequality_Force", dfFacture, dfYield);
            AddReportLine(Prompts.Instance["JCheck_AngleStrengthOnAxialLoadRnCalcFormula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheck_UltimateBlockShearRuptureStrengthRnCalcFormulaVals"],
                                                            dfFacture, dfYield, Rn));

            if (m_CheckStandard == NAStandard.kAISC)//LRFD
            {

                AddReportLine(Prompts.Instance["JCheck_LRFD_AxialBlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_BlockShearRuptureStrengthFormulaVals"],
                                            P, dfPhi, Rn));

                // Compared as axial force; P first, phi * Rn second.
                state |= m_Report.Inequality1_GR("Inequality_AxialForce", P, dfPhi * Rn);

            }
            else//ASD
            {

                AddReportLine(Prompts.Instance["JCheck_ASD_AxialBlockShearRuptureStrengthFormula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_BlockShearRuptureStrengthFormulaVals"],
                                            P, Rn, dfOmega));

                state |= m_Report.Inequality1_GR("Inequality_AxialForce", P, Rn / dfOmega);

            }



            return state;

        }

        //Checking for tension in bolts : Prying action
        //J3.6 Large Bolts
        //AISC 360
        private CheckState Check_Prying(double P)
        {
            // Each bolt contributes its factored tensile capacity times its row's prying factor q,
            // and the sum over all bolts is compared with the axial load P.
            CheckState state = CheckState.kOK;
            double dfPhi = 0.75;
            double dfOmega = 2.0;

            double dfBoltTensileStress, dfBoltFactoredTensileStress, dfTotalFactoredTensileStress;

            dfBoltTensileStress = 0.0;
            // The bolt tensile stress is an out parameter filled from the bolt standard; the 0.0
            // set just above only holds if the call leaves it unchanged.
            Utils.getBoltTensileStress(m_sBoltStandard, out dfBoltTensileStress);
            // In the ASD branch this stays equal to the plain bolt tensile stress, and Omega is
            // applied later; the LRFD branch overwrites it with phi times the stress.
            double dfBoltFactoredWorkingStress = dfBoltTensileStress;
            dfBoltFactoredTensileStress = 0;
            dfTotalFactoredTensileStress = 0;
            if (m_CheckStandard == NAStandard.kAISC)//LRFD
            {

                AddReportLine(Prompts.Instance["JCheck_LRFD_PryingTensileStrengthFormula"]);

            }
            else//ASD
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_PryingTensileStrengthFormula"]);
            }


            // One-based bolt number shown in each report line; it runs on across rows, so with nv
            // 3, nh 2 and two identical objects it counts from 1 to 12.
            int index = 1;//Added 4th Ed
            // q is computed once per row, because getPryingCoeff depends only on the row index and
            // not on the column.
            for (int i = 0; i < m_BoltPattern4Prying.nv; i++)
            {
                //Added 4th Ed
                double q = getPryingCoeff(dfBoltTensileStress, i);

                // Columns of all identical objects are enumerated in one loop, so
                // NumberOfIdenticalConnObjs multiplies the bolt count rather than a final
                // capacity.
                for (int j = 0; j < m_BoltPattern4Prying.nh * m_nNumberOfIdenticalConnObjs; j++)
                {

                    if (m_CheckStandard == NAStandard.kAISC)//LRFD
                    {
                        dfBoltFactoredWorkingStress = dfPhi * dfBoltTensileStress;
                        // Example: bolt tensile stress 90 and a 0.75 diameter bolt (area about
                        // 0.4418) give 0.75 * 90 * 0.4418 ≈ 29.82 per bolt before q.
                        dfBoltFactoredTensileStress = dfBoltFactoredWorkingStress * BoltArea * q;//Added 4th Ed

                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_LRFD_PryingTensileStrengthFormulaVals"],
                                                        index, dfBoltTensileStress, BoltArea, q, dfBoltFactoredTensileStress, dfPhi));

                    }
                    else//ASD
                    {
                        //Added 4th Ed
                        q = getPryingCoeff(dfBoltTensileStress, i);
                        // ASD divides by Omega 2.0 instead of multiplying by phi, giving 90 *
                        // 0.4418 / 2 ≈ 19.88 per bolt before q for the same bolt.
                        dfBoltFactoredTensileStress = dfBoltFactoredWorkingStress * BoltArea * q / dfOmega;

                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_ASD_PryingTensileStrengthFormulaVals"],
                                                        index, dfBoltTensileStress, BoltArea, q, dfBoltFactoredTensileStress, dfOmega));

                    }
                    index++;
                    dfTotalFactoredTensileStress += dfBoltFactoredTensileStress;

                }
            }



            if (m_CheckStandard == NAStandard.kAISC)//LRFD
            {
                AddReportLine(Prompts.Instance["JCheck_LRFD_PryingFormula"]);
            }
            else//ASD
            {
                AddReportLine(Prompts.Instance["JCheck_ASD_PryingFormula"]);
            }

            // The load P is checked against the summed bolt capacities, not against the element
            // strength.
            state |= m_Report.Inequality1_GR("Inequality_AxialForce", P, dfTotalFactoredTensileStress);

            return state;
        }

        //4th Ed: Compute Prying coefficient for specific bolt
        // column batu
        //
        // X \      /
        //    \    /   ^       ^
        //     \  / e  | evT   |
        //      --      v  |
        //           ---      s
        //        ---         |
        //     ---            v
        //  ---
        //Beam flance


        private double getPryingCoeff(double boltTensileStress, int nIndex)
        {
            // Returns the prying factor q for bolt row nIndex. It derives the lever b, the
            // distance L and the tributary width a from the prying pattern, then a critical
            // thickness tc and the ratio of the actual thickness to it, and picks one of three
            // branches by beta. Only the first entry of Hole.HorizLength is used here, not
            // ConnObjIndex.
            double dfQ = 1.0;
            double PhiR = 0.75;
            double OmegaR = 2.0;

            double dfB;                     //Flange width less two times net setback
            // For a plate the lever is half of the middle column gap (IntermedDistCols at nh / 2)
            // less half a hole and half the beam web; for an angle it is ehL less half a hole and
            // half the element thickness.
            if (m_bObjectIsPlate)
                dfB = m_BoltPattern4Prying.IntermedDistCols[m_BoltPattern4Prying.nh / 2] / 2.0 - m_BoltPattern4Prying.Hole.HorizLength[0] / 2.0 - m_dfSecBeamWebThickness / 2.0;
            else
                dfB = m_BoltPattern4Prying.ehL - m_BoltPattern4Prying.Hole.HorizLength[0] / 2.0 - m_dfObjectThickness / 2.0;

            double dfL = m_BoltPattern4Prying.ehR + m_BoltPattern4Prying.Hole.HorizLength[0] / 2.0;	//Distance from the vertical centerline of the grip to the center of the end bolt
            double dfA;   //Half of the distance between adjacent bolt traverses perpendicular to the line of action
            // IntermedDistRows must hold an entry after nIndex. The first row takes its full first
            // entry, the last row (index Length - 2) its full following entry, and shared gaps are
            // split in half. Example: entries 1.25, 3, 3, 1.25 with three rows give a = 2.75, 3
            // and 2.75, which add to 8.5.
            if (nIndex == 0 && nIndex == m_BoltPattern4Prying.IntermedDistRows.Length - 2)
                dfA = m_BoltPattern4Prying.IntermedDistRows[nIndex] + m_BoltPattern4Prying.IntermedDistRows[nIndex + 1];
            else if (nIndex == 0)
                dfA = m_BoltPattern4Prying.IntermedDistRows[nIndex] + m_BoltPattern4Prying.IntermedDistRows[nIndex + 1] / 2.0;			//Distance from the center of the end bolt to the vertical centerline of the grip
            else if (nIndex == m_BoltPattern4Prying.IntermedDistRows.Length - 2)
                dfA = m_BoltPattern4Prying.IntermedDistRows[nIndex] / 2.0 + m_BoltPattern4Prying.IntermedDistRows[nIndex + 1];			//Distance from the center of the end bolt to the vertical centerline of the grip
            else
                dfA = (m_BoltPattern4Prying.IntermedDistRows[nIndex] + m_BoltPattern4Prying.IntermedDistRows[nIndex + 1]) / 2.0;

            // The angular coefficient is only applied if the lever remains positive; otherwise b
            // keeps its uncorrected value.
            if (dfB + m_dfAngularCoefficient > 0)
                dfB += m_dfAngularCoefficient;

            double dfTc;		//Critical minimum required thickness of flange
            if (m_CheckStandard == NAStandard.kAISC)//LRFD
            {
                // tc grows with the bolt tensile capacity and the lever b, and shrinks with a
                // larger tributary width a or element tensile strength.
                dfTc = Math.Pow((4.44 * boltTensileStress * BoltArea * PhiR * dfB) / (dfA * m_dfObjectTensileStrength), 0.5);
            }
            else//ASD
            {
                dfTc = Math.Pow((6.66 * boltTensileStress * BoltArea * dfB) / (OmegaR * dfA * m_dfObjectTensileStrength), 0.5);
            }

            double dfT = m_dfObjectThickness;	//Actual flange thickness
            double dfBe;	    //Prying lever arm, modified to allow for bolt and bolt hole, measured from the centerline of the angle leg to a point assumed to exist between the bolt and the web of the beam
            // Ratio of net to gross tributary width, using the first hole's horizontal length; it
            // requires a to be nonzero.
            double dfP = 1 - m_BoltPattern4Prying.Hole.HorizLength[0] / dfA;          //Recomended effective length fraction using 25% of tributary width as equation 9.3

            double dfAlpha;
            dfBe = dfB;

            double dfDelta = (dfBe / dfL);
            // beta is negative when the actual thickness t exceeds tc and zero when t equals tc.
            double dfBetha = 1 / (dfP * (1 + dfDelta)) * (Math.Pow((dfTc / dfT), 2.0) - 1);//AISC 13th e equation 9.2
            // The branches meet: beta = 0 gives (t/tc)^2 * 1 = 1 when t = tc, and beta = 1 gives
            // the same (t/tc)^2 * (1 + p) in both lower branches. A thickness above tc yields q =
            // 1, meaning no reduction.
            if (dfBetha < 0)
                dfAlpha = 1.0;
            else if (dfBetha <= 1)
                dfAlpha = Math.Pow((dfT / dfTc), 2.0) * (1 + dfP * dfBetha);
            else
                dfAlpha = Math.Pow((dfT / dfTc), 2.0) * (1 + dfP);

            dfQ = dfAlpha;
            return dfQ;


        }

        /// <summary>
        /// Read only by the element-strength check; the prying coefficient always uses hole entry
        /// 0.
        /// </summary>
        public Int32 ConnObjIndex
        {
            get { return m_nConnObjIndex; }
            set { m_nConnObjIndex = value; }
        }

        /// <summary>
        /// Also multiplies the number of bolts in each prying row.
        /// </summary>
        public Int32 NumberOfIdenticalConnObjs
        {
            get { return m_nNumberOfIdenticalConnObjs; }
            set { m_nNumberOfIdenticalConnObjs = value; }
        }

        public bool PryingCheck
        {
            get { return m_bPryingCheck; }
            set { m_bPryingCheck = value; }
        }

        public bool ObjectStrengthOnAxialLoad
        {
            get { return m_bObjectStrengthOnAxialLoad; }
            set { m_bObjectStrengthOnAxialLoad = value; }
        }

        public bool ObjectIsPlate
        {
            get { return m_bObjectIsPlate; }
            set { m_bObjectIsPlate = value; }
        }

        /// <summary>
        /// Can shift the prying lever b in either direction, but is ignored when the shifted lever
        /// would not be positive.
        /// </summary>
        public double AngularCoefficient
        {
            get { return m_dfAngularCoefficient; }
            set { m_dfAngularCoefficient = value; }
        }

        public bool ShowChapterTitle
        {
            get { return m_bShowChapterTitle; }
            set { m_bShowChapterTitle = value; }
        }

        private double BoltArea
        {
            // Circular area from the prying pattern's bolt diameter, used for both tc and each
            // bolt's capacity. Example: diameter 0.75 gives about 0.4418.
            get { return (3.1415927 * m_BoltPattern4Prying.BoltDiameter * m_BoltPattern4Prying.BoltDiameter / 4.0); }
        }
    }
}
