/*
 * Sizes and checks three kinds of connection for one force case, chosen by nTorsorsIndex from the
 * member force arrays: the weld from the gusset or end plate to the column, the bolts from the
 * gusset to each diagonal, and the bolts from the plate to the column. The presize methods repeat
 * a WeldStrengthCheck or BoltStrengthCheck and enlarge the weld size or bolt diameter after each
 * failure. An accepted value is written to both the joint parameters and fillerData; if no size
 * passes, the starting value is restored. Each presize method collects its attempts in a private
 * report, runs a last check at the kept size, and copies only that final chapter and its capacity
 * values into the caller's Report. The check methods run once and write straight into Report. The
 * bolt presizers rebuild the pattern from fillerData through getBoltPattern or
 * getBoltPatternOnColumn, so a new diameter must be stored in fillerData before the next pattern
 * is built.
 */
using System;
using Microsoft.Win32;
using System.Windows.Forms;

using AstSTEELAUTOMATIONLib;
using DSCGEOMCOMLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = AstSTEELAUTOMATIONLib.eProfCommonData;
using ValsaVel;
using DotNetRoots;

using AstDocReport;
using CheckResult = CyvaBex.CheckState;

namespace CyvaBex
{
    using System.Runtime.Remoting.Metadata.W3cXsd2001;

    /// <summary>
    /// "Double Gusset Design" joint between two braces and a column
    /// </summary>
    public partial class DoubleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        // presizeWeldOnColumn()
        private eJointStatus presizeWeldOnColumn(ref JointFillerData fillerData, JointDesignReport Report, bool bMemberConnection, int nTorsorsIndex)
        {
            // Starting at kDone rather than kCondAccepted makes the sizing loop below run at least
            // once.
            eJointStatus status = eJointStatus.kDone;


            // The gusset itself supplies the default geometry. The weld size starts from the
            // current beam-gusset weld parameter, and a second copy keeps that starting value so
            // it can be restored if no size passes.
            double dGussetThickness = fillerData.dPlateThickness;
            double dGussetLength = m_dGussetLengthAtColumn;
            double dWeldSize = fillerData.dBeamGussetWeldTh;
            double dBeamGussetWeldSize = fillerData.dBeamGussetWeldTh;


            // When an end plate is requested (flag 1), its thickness replaces the gusset's and the
            // weld length follows its height layout: layout 1 takes the plate's own height, layout
            // 2 adds both offsets to the gusset length, and any other layout keeps the gusset
            // length. Example: gusset length 400 with offsets 20 and 30 under layout 2 gives 450.
            if (fillerData.nCreateEndPlatePg9 == 1)
            {
                dGussetThickness = fillerData.dThicknessPg9;
                if (fillerData.nHeightLayoutPg9 == 1) //Independent
                {
                    dGussetLength = fillerData.dHeightPg9;
                }
                else if (fillerData.nHeightLayoutPg9 == 2) //None
                {
                    dGussetLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
                }
            }




            // ------ Set Data for Checking --------
            bool bIsRotado = false;
            // The thickness of the column (input 0) used as the second welded part depends on
            // whether it is rotated relative to input 1: kAlpha geometric data when not rotated,
            // flange thickness when rotated.
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotado, true);

            double dFlangeThickness;
            if (bIsRotado == false)
                dFlangeThickness = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kAlpha);
            else
                dFlangeThickness = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kFlangeThickness);

            // Each plate has two welded sides, and there are two plates when nGussetPlCentered is
            // 2; both counts divide the forces below. Example: two plates give 2*2 = 4 weld lines
            // sharing H, V and M.
            int m_nPartsNumber = 2; //Left & Right = 2
            int m_nElements = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            // In both arrays index 0 is the plate side and index 1 the column side, and
            // WeldStrengthCheck receives them in that order.
            double[] dPartsThickness = new double[2];
            double[] dPartsFu = new double[2];

            dPartsThickness[0] = dGussetThickness;
            dPartsThickness[1] = dFlangeThickness;
            dPartsFu[0] = m_PlateMaterial.Fu;   //Lado de la plancha (Gusset)
            dPartsFu[1] = m_ColumnMaterial.Fu;  //Lado de la Columna 

            // The weld line of size w and length L is treated elastically: I = w·L³/12, the shear
            // and direct stresses are force over total weld area, and bending is M scaled by 1000,
            // over the summed I, times L/2. These stresses use the starting weld size, not any
            // enlarged one.
            double I = (dWeldSize * Math.Pow(dGussetLength, 3)) / 12;
            double stress_by_shear = m_dfH[nTorsorsIndex] / (m_nElements * m_nPartsNumber * dGussetLength * dWeldSize);
            double stress_by_direct = m_dfV[nTorsorsIndex] / (m_nElements * m_nPartsNumber * dGussetLength * dWeldSize);
            double stress_by_bending = (1000 * m_dfM[nTorsorsIndex] / (m_nElements * m_nPartsNumber * I)) * .5 * dGussetLength;

            // Shear and bending are added because they act along the same direction, then combined
            // with the direct stress as a vector: sqrt((fh+fb)² + fv²). Example: fh 30, fb 10, fv
            // 30 gives sqrt(1600+900) = 50.
            double dResultant = Math.Pow(Math.Pow(stress_by_shear + stress_by_bending, 2) + Math.Pow(stress_by_direct, 2), 0.5);
            double mintheory = 0;
            double phi;
            // The theoretical minimum size divides the resultant by a capacity factor times FEXX
            // and L. LRFD uses phi 0.75, so the factor is 0.75·2·0.6·cos45° ≈ 0.636. The other
            // branch divides by OMEGA 2, giving 2·0.6·cos45°/2 ≈ 0.424.
            if(m_NAStandard == NAStandard.LRFD)
            {
                phi = 0.75;
                mintheory = dResultant / (phi * m_nPartsNumber * .6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dGussetLength); //"1.0 * 2" = 1.0 of the deduction of partial safety factor for weld * 2 for number of plane
            }
            else
            {
                double OMEGA = 2;
                mintheory = dResultant / ( m_nPartsNumber * .6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dGussetLength / OMEGA); //"1.0 * 2" = 1.0 of the deduction of partial safety factor for weld * 2 for number of plane
            }

            // The weld size only ever grows here; an existing size above the theoretical minimum
            // stays as the loop's starting point.
            if (dWeldSize < mintheory)
            {
                dWeldSize = mintheory;
                    
            }

            // The counter caps sizing at ten attempts. Each attempt appends a chapter to
            // ReportWeld, but only the last one is copied out at the end.
            int ncount = 0;
            JointDesignReport ReportWeld = new JointDesignReport(new UnitsManager(m_joint.Units));
            string sReportHeader = Prompts.Instance["JCheck_WeldOnColumnGusset"];
            ReportWeld.Name = Prompts.Instance["CurrentReport"];

            // Member connections use a different report header; the checks are the same.
            if (bMemberConnection == true)
                sReportHeader = Prompts.Instance["JCheck_ColumnEp2"];

            while (status != eJointStatus.kCondAccepted && ncount < 10)
            {
                ReportWeld.AddChapter(sReportHeader);
                ReportWeld.ConnectionCapacity.resetValues();

                // The check is rebuilt on each pass so it sees the current dWeldSize.
                // NumberOfIdenticalConnObjs tells it how many identical plates share the load.
                WeldStrengthCheck weld = new WeldStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), ReportWeld, m_NAStandard,
                m_DesignSystem, dGussetLength, dWeldSize, m_dfFEXX, m_nPartsNumber, dPartsThickness, dPartsFu, false);
                weld.NumberOfIdenticalConnObjs = m_nElements;

                // The minimum-size, maximum-size and strength results are OR-combined into status.
                // The loop ends once the combined value equals kCondAccepted or after the tenth
                // attempt.
                status = weld.CheckMinWeldSize() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
                status |= weld.CheckMaxWeldSize() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
                status |= weld.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;

                // Each failed size steps up by 1 in metric, or by 1.5875 otherwise. Example: a
                // metric weld starting at 6 that fails every attempt reaches 16 after ten steps
                // and is then discarded.
                if (status != eJointStatus.kCondAccepted)
                {
                    if (m_DesignSystem == DesignSystem.Metric)
                        dWeldSize = dWeldSize + 1;
                    else dWeldSize = dWeldSize + 1.5875; // 1/16 pulgada
                }
                ncount = ncount + 1;

            }

            // If no size passed, the original weld size is restored to the "BeamGussetWeldTh"
            // parameter and to fillerData. The checks then run once more at that size, so the
            // returned status and the report describe the size actually kept.
            if (status != eJointStatus.kCondAccepted)
            {
                m_joint.SetJointParam(dBeamGussetWeldSize, "BeamGussetWeldTh");

                fillerData.dBeamGussetWeldTh = dBeamGussetWeldSize;

                ReportWeld.AddChapter(sReportHeader);
                ReportWeld.ConnectionCapacity.resetValues();

                WeldStrengthCheck weld = new WeldStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), ReportWeld, m_NAStandard, m_DesignSystem, dGussetLength, dBeamGussetWeldSize, m_dfFEXX, m_nPartsNumber, dPartsThickness, dPartsFu, false);
                weld.NumberOfIdenticalConnObjs = m_nElements;

                status = weld.CheckMinWeldSize() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
                status |= weld.CheckMaxWeldSize() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
                status |= weld.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;

            }
            else
            {
                // On success, the enlarged size becomes the new beam-gusset weld thickness in both
                // places.
                m_joint.SetJointParam(dWeldSize, "BeamGussetWeldTh");
                fillerData.dBeamGussetWeldTh = dWeldSize;
            }

            // The capacity values are copied first. A fresh chapter is then appended and
            // overwritten with ReportWeld's last chapter, so the caller's report holds only the
            // final attempt.
            Report.ConnectionCapacity.setNecessaryValuesFrom(ReportWeld.ConnectionCapacity);
            Report.AddChapter(sReportHeader);
            Report.Chapter[Report.Chapter.Length - 1] = ReportWeld.Chapter[ReportWeld.Chapter.Length - 1];


            return status;
        }

        #region Presize_Bolts
        // checkBolts()-> Check BOLT and also TEST and RUPTURE
        private eJointStatus checkBolts(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex, int m_nIndex)
        {  
            // Checks the bolts between the gusset and one diagonal without changing any size.
            // m_nIndex 1 selects diagonal 1's forces P1/V1 and material; any other value selects
            // diagonal 2. Results go directly into Report, and its capacity values are not reset
            // first.
            eJointStatus status;

            // ---------- Data needed -------------
            double[] dPartsFu = new double[2];
            double[] dPartsThickness = new double[2];

            // The second part's thickness is the kSectW geometric data of the input object at
            // m_nIndex.
            dPartsThickness[0] = fillerData.dPlateThickness;
            dPartsThickness[1] = ((IBeam)m_joint.InputObjects[m_nIndex]).getProfType().getGeometricalData(eProfCommonData.kSectW);

            dPartsFu[0] = m_PlateMaterial.Fu;

            if (m_nIndex == 1)
                dPartsFu[1] = m_Diagonal1Material.Fu;
            else
                dPartsFu[1] = m_Diagonal2Material.Fu; 


            // This counts two identical connection objects when the plates are centered (value 2),
            // and one otherwise.
            int m_nElements = fillerData.nGussetPlCentered == 2 ? 2 : 1;


            if (m_nIndex == 1)
                Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal1"]);
            else
                Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal2"]);

            // -------- Bolt Checking ---------------
            BoltStrengthCheck boltCheck = new BoltStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dPartsFu, dPartsThickness, false, 0);
            boltCheck.ThreadCondition = m_BoltThreadCondition;
            boltCheck.BoltStandard = fillerData.sGDBoltsStandard;
            boltCheck.NumberOfIdenticalConnObjs = m_nElements;
            boltCheck.UseElasticMethod = m_nBoltCheckMethod;

            //Check if it's compression
            if (m_nIndex == 1 && (m_dfP1[nTorsorsIndex] < 0 || Utils.Equals(m_dfP1[nTorsorsIndex], 0)))
                boltCheck.OnlyShearForceExists = true;
            else if (m_nIndex != 1 && (m_dfP2[nTorsorsIndex] < 0 || Utils.Equals(m_dfP2[nTorsorsIndex], 0)))
                boltCheck.OnlyShearForceExists = true;


            // Check receives the absolute axial force twice and the shear twice, so the sign of P
            // only matters through the shear-only flag above.
            if (m_nIndex == 1)
                status = boltCheck.Check(Math.Abs(m_dfP1[nTorsorsIndex]), Math.Abs(m_dfP1[nTorsorsIndex]), m_dfV1[nTorsorsIndex], m_dfV1[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
            else
                status = boltCheck.Check(Math.Abs(m_dfP2[nTorsorsIndex]), Math.Abs(m_dfP2[nTorsorsIndex]), m_dfV2[nTorsorsIndex], m_dfV2[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;

            return status;
        }

        // presizeBolts -> Check and Presize BOLTS
        private eJointStatus presizeBolts(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex, int nBeamIndex)
        {
            // Starting at kRejected makes the sizing loop run at least once.
            eJointStatus eStatus = eJointStatus.kRejected;

            // ---------- Data needed -------------
            double[] dPartsFu = new double[2];
            double[] dPartsThickness = new double[2];

            dPartsThickness[0] = fillerData.dPlateThickness;
            dPartsThickness[1] = ((IBeam)m_joint.InputObjects[nBeamIndex]).getProfType().getGeometricalData(eProfCommonData.kSectW);

            dPartsFu[0] = m_PlateMaterial.Fu;

            if (nBeamIndex == 1)
                dPartsFu[1] = m_Diagonal1Material.Fu;
            else
                dPartsFu[1] = m_Diagonal2Material.Fu;

            //Retains the diameter in case it is necessary
            double dPreviousBoltDiameter = fillerData.dGDDiameter;
            // bFound stays true until getNextAvailableBoltDiameter reports no further diameter,
            // which ends the loop even if the bolts still fail. The standard, set and material
            // choose the catalogue that the next diameter comes from.
            bool bFound = true;
            string sBoltStandard = fillerData.sGDBoltsStandard;
            string sBoltSet = fillerData.sGDBoltsSet;
            string sBoltMaterial = fillerData.sGDBoltsMaterial;
            // This report collects every trial, but only its last chapter reaches Report.
            JointDesignReport rTestingReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            rTestingReport.Name = Prompts.Instance["CurrentReport"];

            while (eStatus != eJointStatus.kCondAccepted && bFound != false)
            {
                // --------- Get the bolt pattern ---------
                getBoltPattern(fillerData, out BoltPattern, nBeamIndex);

                // The pattern is rebuilt from fillerData at the top of each pass, so the diameter
                // stored there after the previous failure is the one checked.
                if (nBeamIndex == 1)
                    rTestingReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal1"]);
                else
                    rTestingReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal2"]);

                rTestingReport.ConnectionCapacity.resetValues();

                // -------- Bolt Checking ---------------
                BoltStrengthCheck boltCheck = new BoltStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), rTestingReport, m_NAStandard, m_DesignSystem, BoltPattern, dPartsFu, dPartsThickness, false, 0);
                // UsedForChecking false marks these passes as sizing trials; the final check below
                // sets it to true.
                boltCheck.UsedForChecking = false;
                boltCheck.ThreadCondition = m_BoltThreadCondition;
                boltCheck.BoltStandard = sBoltStandard;
                boltCheck.NumberOfIdenticalConnObjs = (fillerData.nGussetPlCentered == 2) ? 2 : 1;
                boltCheck.UseElasticMethod = m_nBoltCheckMethod;

                //Check if it's compression
                if (nBeamIndex == 1 && (m_dfP1[nTorsorsIndex] < 0 || Utils.Equals(m_dfP1[nTorsorsIndex], 0)))
                    boltCheck.OnlyShearForceExists = true;
                else if (nBeamIndex != 1 && (m_dfP2[nTorsorsIndex] < 0 || Utils.Equals(m_dfP2[nTorsorsIndex], 0)))
                    boltCheck.OnlyShearForceExists = true;

                if (nBeamIndex == 1)
                    eStatus = boltCheck.Check(Math.Abs(m_dfP1[nTorsorsIndex]), Math.Abs(m_dfP1[nTorsorsIndex]), m_dfV1[nTorsorsIndex], m_dfV1[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
                else
                    eStatus = boltCheck.Check(Math.Abs(m_dfP2[nTorsorsIndex]), Math.Abs(m_dfP2[nTorsorsIndex]), m_dfV2[nTorsorsIndex], m_dfV2[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;

                // After a failure, the next diameter above the current fillerData diameter is
                // looked up and stored on the pattern, in the "GDDiameter" parameter and in
                // fillerData, so the next pass builds its pattern with it.
                if (eStatus != eJointStatus.kCondAccepted)
                {
                    // --------- GET A NEW BOLT DIAMETER -------
                    double dMaxBoltDiameter = fillerData.dGDDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, dMaxBoltDiameter, out bFound);
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "GDDiameter");
                    fillerData.dGDDiameter = BoltPattern.BoltDiameter;
                }
            }

            // If no diameter passed, the saved starting diameter is restored everywhere. If one
            // passed, the accepted diameter is confirmed in fillerData and the joint parameter.
            if (eStatus != eJointStatus.kCondAccepted)
            {
                m_joint.SetJointParam(dPreviousBoltDiameter, "GDDiameter");
                fillerData.dGDDiameter = dPreviousBoltDiameter;
            }
            else
            {
                fillerData.dGDDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(fillerData.dGDDiameter, "GDDiameter");
            }

            // The pattern is rebuilt once more at the kept diameter. Because BoltPattern is passed
            // by ref, the caller receives this rebuilt pattern.
            getBoltPattern(fillerData, out BoltPattern, nBeamIndex);
            if (nBeamIndex == 1)
                rTestingReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal1"]);
            else
                rTestingReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal2"]);


            rTestingReport.ConnectionCapacity.resetValues();
            // The final check at the kept diameter sets the returned status and produces the
            // chapter copied into Report.
            BoltStrengthCheck finalCheck = new BoltStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), rTestingReport, m_NAStandard, m_DesignSystem, BoltPattern, dPartsFu, dPartsThickness, false, 0);
            finalCheck.UsedForChecking = true;
            finalCheck.ThreadCondition = m_BoltThreadCondition;
            finalCheck.BoltStandard = sBoltStandard;
            finalCheck.NumberOfIdenticalConnObjs = (fillerData.nGussetPlCentered == 2) ? 2 : 1;
            finalCheck.UseElasticMethod = m_nBoltCheckMethod;

            if (nBeamIndex == 1 && (m_dfP1[nTorsorsIndex] < 0 || Utils.Equals(m_dfP1[nTorsorsIndex], 0)))
                finalCheck.OnlyShearForceExists = true;
            else if (nBeamIndex != 1 && (m_dfP2[nTorsorsIndex] < 0 || Utils.Equals(m_dfP2[nTorsorsIndex], 0)))
                finalCheck.OnlyShearForceExists = true;


            if (nBeamIndex == 1)
                eStatus = finalCheck.Check(Math.Abs(m_dfP1[nTorsorsIndex]), Math.Abs(m_dfP1[nTorsorsIndex]), m_dfV1[nTorsorsIndex], m_dfV1[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
            else
                eStatus = finalCheck.Check(Math.Abs(m_dfP2[nTorsorsIndex]), Math.Abs(m_dfP2[nTorsorsIndex]), m_dfV2[nTorsorsIndex], m_dfV2[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;

            // As in the weld presizer, only rTestingReport's last chapter and its capacity values
            // are transferred to the caller's report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(rTestingReport.ConnectionCapacity);
            if (nBeamIndex == 1)
                Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal1"]);
            else
                Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal2"]);

            Report.Chapter[Report.Chapter.Length - 1] = rTestingReport.Chapter[rTestingReport.Chapter.Length - 1];

            return eStatus;
        }

        #endregion

        #region BoltsOnColumn
        // checkBoltsExtendedOnColumn -> Checks the bolts on the column
        private eJointStatus checkBoltsExtendedOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Runs one check of the bolts joining the plate to the column and writes into Report.
            // The column thickness follows the same rotation rule as presizeWeldOnColumn.
            eJointStatus status = eJointStatus.kCondAccepted;




            double[] dPartsFu = new double[2];
            double[] dPartsThickness = new double[2];

            dPartsFu[0] = m_PlateMaterial.Fu;
            dPartsFu[1] = m_ColumnMaterial.Fu;
            dPartsThickness[0] = fillerData.dPlateThickness;

            bool bIsRotado = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotado, true);

            if (bIsRotado == false)
                dPartsThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kAlpha);
            else
                dPartsThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kFlangeThickness);

            int m_nElements = fillerData.nGussetPlCentered == 2 ? 2 : 1;

            // This adds one column chapter to Report, and the check below writes its results into
            // it.
            Report.AddChapter(Prompts.Instance["JCheck_ColumnGuss3"]);


            // --------- BOLT CHECKING -------
            // Column-Beam
            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dPartsFu, dPartsThickness, true, 0);

            // These bolts are flagged as bolts on an additional object, with all vertical-top and
            // horizontal-left offsets set to zero for both parts.
            BoltCheck.BoltCheckingOnAdditionalObject = true;
            BoltCheck.NumberOfIdenticalConnObjs = m_nElements;

            BoltCheck.BoltVerticalTopOffset[0] = 0.0;
            BoltCheck.BoltVerticalTopOffset[1] = 0.0;
            BoltCheck.BoltHorizontalLeftOffset[0] = 0.0;
            BoltCheck.BoltHorizontalLeftOffset[1] = 0.0;


            BoltCheck.ThreadCondition = m_BoltThreadCondition;
            // The bolt standard comes from the BG settings, not from the GD settings used for the
            // diagonals.
            BoltCheck.BoltStandard = fillerData.sBGBoltsStandard;
            BoltCheck.BoltCheckingOnAdditionalObject = true;

            // The conditions check and the bearing check are OR-combined into status. Bearing
            // receives V, 0, H, V, V from the selected force case.
            status |= BoltCheck.VerifyConditions() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
            status |= BoltCheck.BoltBearingVerification(m_dfV[nTorsorsIndex], 0.0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;

            return status;
        }

        // Retrieves the list of codes and the diameter. Presizing of bolts.

        private eJointStatus presizeBoltsExtendedOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPatternOnColumn, int nTorsorsIndex)
        {

            // Uses the same enlarge-until-accepted scheme as presizeBolts, but for the column BG
            // diameter, and judges it by VerifyConditions plus bearing instead of a full bolt
            // check.
            eJointStatus status = eJointStatus.kDone;


            double[] dPartsFu = new double[2];
            double[] dPartsThickness = new double[2];
            dPartsFu[0] = m_PlateMaterial.Fu;
            dPartsFu[1] = m_ColumnMaterial.Fu;
            dPartsThickness[0] = fillerData.dPlateThickness;

            bool bIsRotado = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsRotado, true);

            if (bIsRotado == false)
                dPartsThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kAlpha);
            else
                dPartsThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.kFlangeThickness);

            int m_nElements = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            // The starting BG diameter is kept so it can be restored if no diameter passes.
            double dBoltDiameter = fillerData.dBGDiameter;

            string sBoltMaterial = fillerData.sBGBoltsMaterial;
            string sBoltStandard = fillerData.sBGBoltsStandard;
            string sBoltSet = fillerData.sBGBoltsSet;
            bool bFound = true;

            JointDesignReport rTestingReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            rTestingReport.Name = Prompts.Instance["CurrentReport"];
            while (status != eJointStatus.kCondAccepted && bFound != false)
            {

                // The pattern is rebuilt from fillerData on each pass, so a diameter stored after
                // a failure takes effect here.
                getBoltPatternOnColumn(fillerData, out BoltPatternOnColumn);
                rTestingReport.AddChapter(Prompts.Instance["JCheck_ColumnGuss3"]);

                rTestingReport.ConnectionCapacity.resetValues();

                BoltStrengthCheck boltCheck = new BoltStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), rTestingReport, m_NAStandard, m_DesignSystem, BoltPatternOnColumn, dPartsFu, dPartsThickness, true, 0);

                boltCheck.BoltCheckingOnAdditionalObject = true;
                boltCheck.NumberOfIdenticalConnObjs = m_nElements;

                boltCheck.BoltVerticalTopOffset[0] = 0.0;
                boltCheck.BoltVerticalTopOffset[1] = 0.0;
                boltCheck.BoltHorizontalLeftOffset[0] = 0.0;
                boltCheck.BoltHorizontalLeftOffset[1] = 0.0;


                boltCheck.ThreadCondition = m_BoltThreadCondition;
                boltCheck.BoltStandard = fillerData.sBGBoltsStandard;
                boltCheck.BoltCheckingOnAdditionalObject = true;

                // Plain assignment resets status, so each pass is judged only by its own two
                // checks.
                status = boltCheck.VerifyConditions() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
                status |= boltCheck.BoltBearingVerification(m_dfV[nTorsorsIndex], 0.0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;

                if (status != eJointStatus.kCondAccepted)
                {

                    double dMaxBoltDiameter = fillerData.dBGDiameter;
                    // The next catalogue diameter above the current one is written to the pattern,
                    // the "BGDiameter" parameter and fillerData. A false bFound ends the loop.
                    BoltPatternOnColumn.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, dMaxBoltDiameter, out bFound);
                    m_joint.SetJointParam(BoltPatternOnColumn.BoltDiameter, "BGDiameter");
                    fillerData.dBGDiameter = BoltPatternOnColumn.BoltDiameter;
                }
            }

            // A failed search restores the starting BG diameter; success confirms the accepted
            // one.
            if (status != eJointStatus.kCondAccepted)
            {
                m_joint.SetJointParam(dBoltDiameter, "BGDiameter");
                fillerData.dBGDiameter = dBoltDiameter;
            }
            else
            {
                fillerData.dBGDiameter = BoltPatternOnColumn.BoltDiameter;
                m_joint.SetJointParam(fillerData.dBGDiameter, "BGDiameter");
            }

            // Final Report
            getBoltPatternOnColumn(fillerData, out BoltPatternOnColumn);
            // BoltPatternOnColumn is a value parameter, so the rebuilt patterns stay local. The
            // kept diameter persists only through "BGDiameter" and fillerData.
            rTestingReport.AddChapter(Prompts.Instance["JCheck_ColumnGuss3"]);

            rTestingReport.ConnectionCapacity.resetValues();

            BoltStrengthCheck final = new BoltStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), rTestingReport, m_NAStandard, m_DesignSystem, BoltPatternOnColumn, dPartsFu, dPartsThickness, true, 0);
            final.BoltCheckingOnAdditionalObject = true;
            final.NumberOfIdenticalConnObjs = m_nElements;

            final.BoltVerticalTopOffset[0] = 0.0;
            final.BoltVerticalTopOffset[1] = 0.0;
            final.BoltHorizontalLeftOffset[0] = 0.0;
            final.BoltHorizontalLeftOffset[1] = 0.0;


            final.ThreadCondition = m_BoltThreadCondition;
            final.BoltStandard = fillerData.sBGBoltsStandard;
            final.BoltCheckingOnAdditionalObject = true;

            // The final results are OR-combined into the status carried over from the loop.
            status |= final.VerifyConditions() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
            status |= final.BoltBearingVerification(m_dfV[nTorsorsIndex], 0.0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
            // The capacity values and the last chapter of rTestingReport are copied into Report
            // under a fresh column chapter.
            Report.ConnectionCapacity.setNecessaryValuesFrom(rTestingReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_ColumnGuss3"]);
            Report.Chapter[Report.Chapter.Length - 1] = rTestingReport.Chapter[rTestingReport.Chapter.Length - 1];

            return status;
        }
        #endregion


        // checkWeldOnGusset -> Check EndPlate
        private eJointStatus checkWeldOnGusset(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Runs one check of the weld between the gusset and its end plate at the current
            // beam-gusset weld size, writing directly into Report. Nothing is resized.
            eJointStatus status = eJointStatus.kCondAccepted;

            double dPlateThickness = 0.0;
            double dGussetLength = 0.0;
            double dWeldSize = 0.0;
            int m_nPartsNumber = 1;


            // The second part's thickness is the end plate's.
            dPlateThickness = fillerData.dThicknessPg9;

            dGussetLength = m_dGussetLengthAtColumn;

            dWeldSize = fillerData.dBeamGussetWeldTh;

            // With end plate flag 2, the weld length is the sum of the pattern's intermediate row
            // distances when there are any; for example, rows [80, 80] give 160. With no rows, the
            // gusset length at the column is kept.
            if (fillerData.nCreateEndPlatePg9 == 2)
            {
                if (BoltPattern.IntermedDistRows.Length > 0)
                {
                    dGussetLength = 0;
                    for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    {
                        dGussetLength = dGussetLength + BoltPattern.IntermedDistRows[i];
                    }
                }

                m_nPartsNumber = 2;
            }
            else
            {
                
                // Any other flag uses the height layout: 0 uses the gusset length, 1 uses the
                // independent height, and any other value adds both offsets to the gusset length.
                if(fillerData.nHeightLayoutPg9 == 0) //Same as Gusset
                {
                    dGussetLength = m_dGussetLengthAtColumn;
                }
                else if (fillerData.nHeightLayoutPg9 == 1) //Independent
                {
                    dGussetLength = fillerData.dHeightPg9;
                }
                else //None
                {
                    dGussetLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
                }

                m_nPartsNumber = 2;
            }

            double[] dPartsFu = new double[2];
            double[] dPartsThickness = new double[2];
            // Both parts are plates and both take the plate material's Fu: the gusset at index 0
            // and the end plate at index 1.
            dPartsThickness[0] = fillerData.dPlateThickness;
            dPartsThickness[1] = dPlateThickness;
            dPartsFu[0] = m_PlateMaterial.Fu;
            dPartsFu[1] = m_PlateMaterial.Fu;

            // Weld Checking
            WeldStrengthCheck weld = new WeldStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dGussetLength, dWeldSize, m_dfFEXX,
                m_nPartsNumber, dPartsThickness, dPartsFu, false);
            // This counts one identical connection object, whereas the column weld counts two when
            // the plates are centered.
            weld.NumberOfIdenticalConnObjs = 1;

            // The minimum-size, maximum-size and strength results are OR-combined into the
            // returned status, using the H, V and M of the selected force case.
            status = weld.CheckMinWeldSize() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
            status |= weld.CheckMaxWeldSize() == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;
            status |= weld.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == CheckResult.kAccepted ? eJointStatus.kCondAccepted : eJointStatus.kRejected;

            return status;
        }
    }
}
