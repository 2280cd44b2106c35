/*
 * Sizes and checks the welds and sections of a bracing-to-plate joint for one load case at a time,
 * picked by nTorsorsIndex from the shared force arrays: m_dHc/m_dVc/m_dMc at the column,
 * m_dHb/m_dVb/m_dMb at the base plate, and m_dfP along the brace. The two presize methods first
 * estimate a weld throat from those forces. They then raise it step by step over up to ten
 * WeldStrengthCheck runs on a scratch report. The accepted or restored size is written into both
 * the joint parameters and the ref JointFillerData, and the last scratch chapter is copied into
 * the caller's report. The check methods instead run WeldStrengthCheck, BraceStrengthCheck or
 * GussetStrengthCheck once, writing straight into the caller's report. Input object 2 supplies the
 * brace profile, and input object 1 the supporting member for the base-plate weld.
 */
namespace CyvaBex
{
    using System;
    using AstSTEELAUTOMATIONLib;
    using DSCGEOMCOMLib;
    using DSCPROFILESACCESSCOMLib;
    using DSCROOTSCOMLib;
    using ValsaVel;
    using enumResult = CyvaBex.CheckState;

    public partial class BracingToPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
    {
        /// <summary>
        /// Falls die Kraft an der Anschlussstelle noch geringer wird stellen einen minimalen Querschnitt
        /// fuer die Kehlnaht berechnen
        /// </summary>
        AstSTEELAUTOMATIONLib.eJointStatus presizeWeldOnGusset(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, bool bAtColumn, int nTorsorsIndex)
        {
            // Works out the weld length, the connected thickness and the plane count for the
            // gusset weld at the column (bAtColumn) or at the base plate. It derives a first
            // throat from the combined stresses and then tries up to ten throat sizes. The
            // returned status, the size stored in fillerData and the joint parameters, and the one
            // new chapter in Report all depend on whether any try passed. If none passed, the
            // entry throat is restored and checked again for the report.
            AstSTEELAUTOMATIONLib.eJointStatus eEndResult = default(AstSTEELAUTOMATIONLib.eJointStatus);
            double dSectionHeight = 0.0;
            double dSectionalLength = 0.0;
            double dSectionalThickness = 0.0;
            double dSectionalThicknessPrev = 0.0;
            // Stays 1 only in the bolted and cleat branches, because the welded-bracing and
            // fallback branches set it to 2. It divides every stress and the presize throat below.
            int nPlanes = 1;
            if (bAtColumn) //Inside Column - Gusset
            {
                dSectionHeight = fillerData.dThicknessPWBM1;      //t_ColumnFlange
                dSectionalLength = m_dGussetHeight;               //l_Gusset
                dSectionalThickness = fillerData.dWeldColumnGusset;         //e_V
                // For bolted bracing or either cleat type, the length is the extent of the bolt
                // group: both edge distances plus (bolts − 1) spacings, e.g. 30 + 30 + (3 − 1) ×
                // 70 = 200.
                if (fillerData.nConnectionAtMember1 == (int)ConnectionType.BoltedBracing ||
                    fillerData.nConnectionAtMember1 == (int)ConnectionType.CleatBended ||
                    fillerData.nConnectionAtMember1 == (int)ConnectionType.CleatPlane)
                {
                    //Höhe kann aus den BoltedBracingParametern und der Schraubenkoordinaten ausgelesen werden.
                    dSectionalLength = fillerData.dEdgeDistance2C_BB_BW_WB_M1 +
                        fillerData.dEdgeDistance1C_BB_BW_WB_M1 +
                        (fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1) * fillerData.dSpacingC_BB_BW_WB_M1;

                    // The connected thickness is read from the cleat or bracing section named in
                    // fillerData, as its eProf_dIyz geometric value. It replaces the flange
                    // thickness set above.
                    DSCPROFILESACCESSCOMLib.IProfType SteelMemberProfileType = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
                    SteelMemberProfileType.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);
                    dSectionHeight = SteelMemberProfileType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProf_dIyz);
                }
                else if (fillerData.nConnectionAtMember1 == (int)ConnectionType.WeldedBracing)
                {
                    // When the bolt pattern has intermediate rows, the length becomes the sum of
                    // their distances. An empty array keeps m_dGussetHeight.
                    if (BoltPattern.IntermedDistRows.Length > 0)
                    {
                        dSectionalLength = 0.0;
                        for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                        {
                            dSectionalLength += BoltPattern.IntermedDistRows[i];
                        }
                    }
                    nPlanes = 2;
                }
                else
                {
                    // The layout value picks the length: the gusset height, the filler plate
                    // height, or the gusset height widened by both offsets, e.g. 300 + 20 + 20 =
                    // 340.
                    if (fillerData.nHeightLayoutPWBM1 == (int)HeightLayoutPWBMi.Gusset) // 0: Gusset
                    {
                        dSectionalLength = m_dGussetHeight;           //l_Gusset
                    }
                    else if (fillerData.nHeightLayoutPWBM1 == (int)HeightLayoutPWBMi.Plate) // 1: Kontaktfuge
                    {
                        dSectionalLength = fillerData.dHeightPWBM1;  //l_FillerPlate
                    }
                    else // 2: Eigenstaendiges Masz (zwischen Gussetanfang und minimaler Laenge der KF)
                    {
                        dSectionalLength = m_dGussetHeight + fillerData.dHeightOffset1PWBM1 + fillerData.dHeightOffset2PWBM1;
                    }
                    nPlanes = 2;
                }
            }
            else //Base Plate - Gusset
            {
                // The base plate side repeats the column logic, using the member-2 fields and
                // m_dGussetWidth as the default length.
                dSectionHeight = fillerData.dThicknessPWBM2; //e_BasePlate
                dSectionalLength = m_dGussetWidth;           //l_Gusset
                dSectionalThickness = fillerData.dWeldBasePlateGusset;
                if (fillerData.nConnectionAtMember2 == (int)ConnectionType.BoltedBracing ||
                    fillerData.nConnectionAtMember2 == (int)ConnectionType.CleatBended ||
                    fillerData.nConnectionAtMember2 == (int)ConnectionType.CleatPlane)
                {
                    //Höhe kann aus den Cleat/ShearTab-Parametern und der Schraubenkoordinaten ausgelesen werden.
                    dSectionalLength = fillerData.dEdgeDistance2C_BB_BW_WB_M2 +
                                        fillerData.dEdgeDistance1C_BB_BW_WB_M2 +
                                        (fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1) * fillerData.dSpacingC_BB_BW_WB_M2;

                    DSCPROFILESACCESSCOMLib.IProfType SteelMemberProfileType = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
                    SteelMemberProfileType.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M2, fillerData.sSectionSizeC_BB_BW_WB_M2);
                    dSectionHeight = SteelMemberProfileType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProf_dIyz);
                }
                else if (fillerData.nConnectionAtMember2 == (int)ConnectionType.WeldedBracing)
                {
                    if (BoltPattern.IntermedDistRows.Length > 0)
                    {
                        dSectionalLength = 0.0;
                        for (int j = 0; j < BoltPattern.IntermedDistRows.Length; j++)
                        {
                            dSectionalLength += BoltPattern.IntermedDistRows[j];
                        }
                    }
                    nPlanes = 2;
                }
                else
                {
                    if (fillerData.nHeightLayoutPWBM2 == (int)HeightLayoutPWBMi.Gusset) // 0: Gusset
                    {
                        dSectionalLength = m_dGussetWidth;            //l_Gusset
                    }
                    else if (fillerData.nHeightLayoutPWBM2 == (int)HeightLayoutPWBMi.Plate) // 1: Kontaktfuge
                    {
                        dSectionalLength = fillerData.dHeightPWBM2;   //l_FillerPlate
                    }
                    else // 2: Eigenstaendiges Masz (zwischen Gussetanfang und maximaler Laenge der KF)
                    {
                        // Unlike the column side, this layout subtracts both offsets, e.g. 300 −
                        // 20 − 20 = 260.
                        dSectionalLength = m_dGussetWidth - fillerData.dHeightOffset1PWBM2 - fillerData.dHeightOffset2PWBM2;
                    }
                    nPlanes = 2;
                }
            }
            // Keeps the entry throat so it can be written back if no try in the loop passes.
            dSectionalThicknessPrev = dSectionalThickness;
            double[] dThicknesses = new double[2];
            double[] dFus = new double[2];
            dThicknesses[0] = fillerData.dGussetThickness;
            dThicknesses[1] = dSectionHeight;
            dFus[0] = m_PlateMaterial.Fu;
            // The second part uses the angle material's ultimate strength when the connection type
            // on the active side comes after WeldedBracing in ConnectionType. Otherwise it uses
            // the plate material.
            dFus[1] = (bAtColumn ? fillerData.nConnectionAtMember1 : fillerData.nConnectionAtMember2) > (int)ConnectionType.WeldedBracing ? m_AngleMaterial.Fu : m_PlateMaterial.Fu;


            // Identical connector planes
            int nRepeats = 1;
            // Only connection types after WeldedBracing change this count: it is 2 when no angles
            // are given and 1 otherwise. It divides every stress below.
            if (fillerData.nConnectionAtMember1 > (int)ConnectionType.WeldedBracing && bAtColumn == true)
                nRepeats = fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0 ? 2 : 1;
            else if (fillerData.nConnectionAtMember2 > (int)ConnectionType.WeldedBracing && bAtColumn == false)
                nRepeats = fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0 ? 2 : 1;

            // Compute W section geometrical properties:
            double dSectionInertia, dSectionA, dSectionBending;
            // Treats the weld as a line of thickness dSectionalThickness and length
            // dSectionalLength. H and V spread evenly over it, and M gives an extreme-fibre stress
            // of 1000·M·(L/2)/I, which is stored back into dSectionHeight. Example: H 10000, one
            // repeat, 2 planes, L 200, t 5 gives 10000 / (2 × 200 × 5) = 5.
            if (bAtColumn)
            {
                //Here we use the same values because longitudinal weld
                dSectionInertia = dSectionalThickness * Math.Pow(dSectionalLength, 3) / 12.0;
                dSectionA = m_dHc[nTorsorsIndex] / (nRepeats * nPlanes * dSectionalLength * dSectionalThickness);
                dSectionBending = m_dVc[nTorsorsIndex] / (nRepeats * nPlanes * dSectionalLength * dSectionalThickness);
                dSectionHeight = (1000 * m_dMc[nTorsorsIndex] / (nRepeats * nPlanes * dSectionInertia)) * 0.5 * dSectionalLength;
            }
            else
            {
                //Here we use the same values because longitudinal weld
                dSectionInertia = dSectionalThickness * Math.Pow(dSectionalLength, 3) / 12.0;
                dSectionA = m_dHb[nTorsorsIndex] / (nRepeats * nPlanes * dSectionalLength * dSectionalThickness);
                dSectionBending = m_dVb[nTorsorsIndex] / (nRepeats * nPlanes * dSectionalLength * dSectionalThickness);
                dSectionHeight = (1000 * m_dMb[nTorsorsIndex] / (nRepeats * nPlanes * dSectionInertia)) * 0.5 * dSectionalLength;
            }

            // The bending stress adds to the H stress, and the sum combines vectorially with the V
            // stress. For example, (5 + 3) and 4 give √(64 + 16) ≈ 8.94.
            double dResultantLoads = Math.Pow(Math.Pow(dSectionA + dSectionHeight, 2) + Math.Pow(dSectionBending, 2), 0.5);


            double dCalculatedWeldThickness = 0.0;
            // The first throat is the resultant divided by 0.6·FEXX·cos 45°·planes·L, which is
            // further multiplied by 0.75 for LRFD and halved otherwise. Example: resultant 150000,
            // 2 planes, FEXX 480 and L 200 give about 2.46 for LRFD and about 3.68 otherwise.
            if (m_NAStandard == NAStandard.NAUSA_LRFD)
            {
                double matCapacityFactor = 0.75;
                dCalculatedWeldThickness = dResultantLoads / (matCapacityFactor * nPlanes * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dSectionalLength);
            }
            else
            {
                double matCapacityFactor = 2;
                dCalculatedWeldThickness = dResultantLoads / (nPlanes * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dSectionalLength / matCapacityFactor);
            }
            // The computed size can only raise the stored throat, never lower it.
            if (dSectionalThickness < dCalculatedWeldThickness)
            {
                dSectionalThickness = dCalculatedWeldThickness;
            }

            int nTries = 0;
            // Every try writes into this scratch report, so the caller's report receives only one
            // final chapter.
            JointDesignReport nextReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            nextReport.Name = Prompts.Instance["CurrentReport"];
            string chapterName = Prompts.Instance["JCheck_ColumnGuss"];
            if (!bAtColumn)
                chapterName = Prompts.Instance["JCheck_BasePlateGuss"];

            // Each pass checks minimum size, maximum size and elastic strength, then OR-combines
            // the three statuses. If the result is not OK, the throat grows by 1.0 in metric or by
            // 1/16 inch (1.5875) otherwise. The checked sizes therefore run upward from the
            // presize value, ten at most.
            while (eEndResult != eJointStatus.eJntStatusOK && nTries < 10)
            {
                nextReport.AddChapter(chapterName);
                // The reset makes sure the capacity values later merged into Report come from the
                // current try only.
                nextReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck wsc = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), nextReport, m_NAStandard, m_DesignSystem,
                                            dSectionalLength, dSectionalThickness, m_dfFEXX, nPlanes, dThicknesses, dFus, false);

                // The count of identical planes is passed so the check can spread the load the
                // same way as the presize stresses above.
                wsc.NumberOfIdenticalConnObjs = nRepeats;
                eEndResult = wsc.CheckMinWeldSize() == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
                eEndResult |= wsc.CheckMaxWeldSize() == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
                if (bAtColumn)
                    eEndResult |= wsc.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dMc[nTorsorsIndex]) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
                else
                    eEndResult |= wsc.CheckWeldStrength_ElasticMethod_Bracing(m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dMb[nTorsorsIndex]) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
                if (eEndResult != eJointStatus.eJntStatusOK)
                {
                    if (m_DesignSystem == DesignSystem.Metric)
                        dSectionalThickness += 1.0;
                    else
                        dSectionalThickness += 0.0625 * 25.4;
                }
                nTries++;
            }
            // When all ten sizes fail, the entry throat is written back and checked once more. The
            // returned status and report then describe that throat rather than the last enlarged
            // size.
            if (eEndResult != eJointStatus.eJntStatusOK)
            {
                if (bAtColumn)
                {
                    m_joint.SetJointParam(dSectionalThicknessPrev, "ColumnGusset");
                    fillerData.dWeldColumnGusset = dSectionalThicknessPrev;
                }
                else
                {
                    m_joint.SetJointParam(dSectionalThicknessPrev, "PlateBeam_Gusset");
                    fillerData.dWeldBasePlateGusset = dSectionalThicknessPrev;
                }
                // nextReport still holds the chapters from the failed tries, but only the chapter
                // added here is copied out below.
                nextReport.AddChapter(chapterName);
                nextReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck wsc = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), nextReport, m_NAStandard, m_DesignSystem,
                                            dSectionalLength, dSectionalThicknessPrev, m_dfFEXX, nPlanes, dThicknesses, dFus, false);

                wsc.NumberOfIdenticalConnObjs = nRepeats;
                eEndResult = wsc.CheckMinWeldSize() == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
                eEndResult |= wsc.CheckMaxWeldSize() == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
                if (bAtColumn)
                    eEndResult |= wsc.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dMc[nTorsorsIndex]) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
                else
                    eEndResult |= wsc.CheckWeldStrength_ElasticMethod_Bracing(m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dMb[nTorsorsIndex]) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
            }
            else
            {
                // On success, the passing throat goes both into the joint parameter and into the
                // ref fillerData, so later steps in the same run see it.
                if (bAtColumn)
                {
                    m_joint.SetJointParam(dSectionalThickness, "ColumnGusset");
                    fillerData.dWeldColumnGusset = dSectionalThickness;
                }
                else
                {
                    m_joint.SetJointParam(dSectionalThickness, "PlateBeam_Gusset");
                    fillerData.dWeldBasePlateGusset = dSectionalThickness;
                }
            }

            // Capacity values are merged, and the chapter just added to Report is replaced by the
            // scratch report's last chapter.
            Report.ConnectionCapacity.setNecessaryValuesFrom(nextReport.ConnectionCapacity);
            Report.AddChapter(chapterName);
            Report.Chapter[Report.Chapter.Length - 1] = nextReport.Chapter[nextReport.Chapter.Length - 1];

            return eEndResult;
        }

        /// <summary>
        /// Weld Connecting Gusset with Primary Member(Base Plate)
        /// </summary>

        private eJointStatus checkWeldOnBasePlate(JointFillerData fillerData, JointDesignReport Report, int nTorsorsIndex)
        {
            // Checks the existing base plate weld once, writing into Report directly. The length
            // is fixed to m_dGussetWidth, the throat comes from fillerData, and the loads are the
            // H, V and M of the chosen load case.
            AstSTEELAUTOMATIONLib.eJointStatus eEndResult = eJointStatus.eJntStatusOK;
            double dSectionHeight = 0.0;   // 'h_t
            double dSectionalLength = m_dGussetWidth;  // 'l_L
            double dSectionalThickness = fillerData.dWeldBasePlateGusset; // 'e_V
            // The second thickness is the plate thickness when input object 1 is a plate. For a
            // beam it is the eProf_dIyz value, or eProf_dHz when Utils.isMainBeamRotated reports
            // it as rotated relative to input object 2.
            if (m_joint.InputObjects[1].IsKindOf(eClassType.ePlate))
                dSectionHeight = ((IPlate)m_joint.InputObjects[1]).Thickness;
            else
            {
                Boolean bRotated = false;
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[1], (IBeam)m_joint.InputObjects[2], out bRotated, true);
                if (!bRotated)
                    dSectionHeight = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProf_dIyz);
                else
                    dSectionHeight = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProf_dHz);
            }
            int nPlanes = 1;
            // Every connection type except BoltedBracing counts two weld planes.
            if (fillerData.nConnectionAtMember2 != (int)ConnectionType.BoltedBracing)
            {
                nPlanes = 2;
            }

            double[] dThicknesses = new double[2];
            double[] dFus = new double[2];
            dThicknesses[0] = fillerData.dGussetThickness;
            dThicknesses[1] = dSectionHeight;
            dFus[0] = m_PlateMaterial.Fu;
            dFus[1] = m_BasePlateMaterial.Fu;

            WeldStrengthCheck wsc = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                                        dSectionalLength, dSectionalThickness, m_dfFEXX, nPlanes, dThicknesses, dFus, false);

            // Welded gussets count 2 identical objects when centred. Types after WeldedBracing
            // count 2 when no angles are set. All other cases count 1.
            if (fillerData.nConnectionAtMember2 == (int)ConnectionType.WeldedGusset)
                wsc.NumberOfIdenticalConnObjs = fillerData.nCentered == (int)CenteredGusset.Centered ? 2 : 1;
            else
            {
                wsc.NumberOfIdenticalConnObjs = 1;
                if (fillerData.nConnectionAtMember2 > (int)ConnectionType.WeldedBracing)
                    wsc.NumberOfIdenticalConnObjs = fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0 ? 2 : 1;
            }
            // All three checks always run, even after one fails, and their statuses are
            // OR-combined.
            eEndResult = wsc.CheckMinWeldSize() == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
            eEndResult |= wsc.CheckMaxWeldSize() == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
            eEndResult |= wsc.CheckWeldStrength_ElasticMethod_Bracing(m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dMb[nTorsorsIndex]) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;

            return eEndResult;
        }

        /// <summary>
        /// Checks the existing gusset-to-brace weld once against the magnitude of the brace force
        /// for the load case. The throat and length come from fillerData, and the results go into
        /// Report.
        /// </summary>
        private eJointStatus checkWeldAtBrace(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus eEndResult = eJointStatus.eJntStatusOK;
            Boolean bRotated = false;
            // bRotated decides which profile value of input object 2 is used below as the brace
            // thickness.
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[2], (IBeam)m_joint.InputObjects[0], out bRotated, true);

            double dWWeld = fillerData.dWeldThicknessDiagonalGusset; // 'a_M2
            double dLWeld = fillerData.dWeldLengthDiagonalGusset;   // 'l_Weld (Decke bis Oberkante Stiffener)

            // When the bolt pattern has both rows and columns, the weld length becomes the sum of
            // its intermediate row distances instead of the stored weld length.
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                dLWeld = 0.0;
                for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                {
                    dLWeld += BoltPattern.IntermedDistRows[i];
                }
            }
            int nPlanes = 1;
            // Search first weld point with name equal number 
            int nCombined = -1; // -1: Not Combined, else Combined
            for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
            {
                // Only the first created weld whose role is one of these two names is read.
                // Two planes are used when it is a combined weld (IsCombiWelding is not -1).
                if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld#16" || m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Weld#5")//Limits to weld of Gusset Plate
                {
                    nCombined = ((IWeld)m_joint.CreatedObjects[i]).IsCombiWelding();
                    break;
                }
            }
            // If no created weld carries either role name, nCombined stays -1 and a single plane
            // is used.
            if (nCombined != -1)
                nPlanes = 2;


            double[] dThicknesses = new double[2];
            double[] dFus = new double[2];
            dThicknesses[0] = fillerData.dGussetThickness;
            dThicknesses[1] = bRotated ? ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProf_dHz) : ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProf_dIyz); //t_Diagonal
            dFus[0] = m_PlateMaterial.Fu;
            dFus[1] = m_DiagonalMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld"]);
            WeldStrengthCheck wsc = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                                        dLWeld, dWWeld, m_dfFEXX, nPlanes, dThicknesses, dFus, false);

            // A centred gusset counts as two identical welds. The additional identical objects are
            // the input object count minus two, and they share the same throat and length.
            wsc.NumberOfIdenticalConnObjs = fillerData.nCentered == (int)CenteredGusset.Centered ? 2 : 1;
            wsc.NumberOfIdenticalConnObjsAdditional = m_joint.InputObjects.Count - 2;
            wsc.WeldThicknessAdditional = dWWeld;
            wsc.WeldLengthAdditional = dLWeld;
            // The magnitude of the axial force is used, so tension and compression are checked
            // alike.
            eEndResult = wsc.Check(Math.Abs(m_dfP[nTorsorsIndex])) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
            return eEndResult;
        }

        /// <summary>
        /// Falls die Kraft an der Anschlussstelle noch geringer wird stellen einen minimalen Querschnitt
        /// fuer die Kehlnaht berechnen
        /// </summary>
        private eJointStatus presizeWeldAtBrace(ref JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Presizes the gusset-to-brace weld from the magnitude of the brace force and raises
            // it over up to ten tries. The passing or restored throat is stored in fillerData and
            // in the joint parameter "WeldThicknessDiagonalGusset". Report receives one chapter
            // copied from a scratch report.
            AstSTEELAUTOMATIONLib.eJointStatus eEndResult = default(AstSTEELAUTOMATIONLib.eJointStatus);
            Boolean bRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[2], (IBeam)m_joint.InputObjects[0], out bRotated, true);

            double dWWeld = fillerData.dWeldThicknessDiagonalGusset; // 'a_M2
            double dWWeldPrev = dWWeld;
            double dLWeld = fillerData.dWeldLengthDiagonalGusset;   // 'l_Weld
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                dLWeld = 0.0;
                for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                {
                    dLWeld += BoltPattern.IntermedDistRows[i];
                }
            }
            // Presizing assumes one plane throughout, without the combined-weld lookup that
            // checkWeldAtBrace uses.
            int nPlanes = 1;
            double[] dThicknesses = new double[2];
            double[] dFus = new double[2]; // 'f_uGusset, 'f_uWeldMember
            dThicknesses[0] = fillerData.dGussetThickness;
            dThicknesses[1] = bRotated ? ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProf_dHz) : ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProf_dIyz); //t_Diagonal
            dFus[0] = m_PlateMaterial.Fu;
            dFus[1] = m_DiagonalMaterial.Fu;

            // Uses the same capacity formula as the gusset presize, with the brace force in place
            // of the resultant. Example: |P| 100000, one plane, FEXX 480 and L 150 give an LRFD
            // denominator of about 22911, so the throat is about 4.36.
            double dCalculatedWeldThickness = 0;
            if (m_NAStandard == NAStandard.NAUSA_LRFD)
            {
                double matCapacityFactor = 0.75;
                // The magnitude of the axial force is used, so compression presizes the weld
                // like tension.
                dCalculatedWeldThickness = Math.Abs(m_dfP[nTorsorsIndex]) / (matCapacityFactor * nPlanes * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dLWeld);
            }
            else
            {
                double matCapacityFactor = 2;
                dCalculatedWeldThickness = Math.Abs(m_dfP[nTorsorsIndex]) / (nPlanes * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dLWeld / matCapacityFactor);
            }
            // The stored size is only ever raised, never reduced.
            if (dWWeld < dCalculatedWeldThickness)
            {
                dWWeld = dCalculatedWeldThickness;
            }

            int nTries = 0;
            JointDesignReport nextReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            nextReport.Name = Prompts.Instance["CurrentReport"];
            // Uses the same loop scheme as the gusset presize: each failed try adds 1.0 in metric
            // or 1/16 inch otherwise, and at most ten sizes are checked.
            while (eEndResult != eJointStatus.eJntStatusOK && nTries < 10)
            {
                nextReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld"]);
                nextReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck wsc = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), nextReport, m_NAStandard, m_DesignSystem,
                                        dLWeld, dWWeld, m_dfFEXX, nPlanes, dThicknesses, dFus, false);
                wsc.NumberOfIdenticalConnObjs = fillerData.nCentered == (int)CenteredGusset.Centered ? 2 : 1;
                wsc.NumberOfIdenticalConnObjsAdditional = m_joint.InputObjects.Count - 2;
                wsc.WeldThicknessAdditional = dWWeld;
                wsc.WeldLengthAdditional = dLWeld;
                eEndResult = wsc.Check(Math.Abs(m_dfP[nTorsorsIndex])) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
                if (eEndResult != eJointStatus.eJntStatusOK)
                {
                    if (m_DesignSystem == DesignSystem.Metric)
                        dWWeld += 1.0;
                    else
                        dWWeld += 0.0625 * 25.4;
                }
                nTries++;
            }
            // Restores the entry throat. A fresh scratch report is built so that its last chapter
            // is the recheck of that throat alone.
            if (eEndResult != eJointStatus.eJntStatusOK)
            {
                m_joint.SetJointParam(dWWeldPrev, "WeldThicknessDiagonalGusset");
                fillerData.dWeldThicknessDiagonalGusset = dWWeldPrev;
                nextReport = new JointDesignReport(new UnitsManager(m_joint.Units));
                nextReport.Name = Prompts.Instance["CurrentReport"];
                nextReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld"]);
                nextReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck wsc = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), nextReport, m_NAStandard, m_DesignSystem,
                                        dLWeld, fillerData.dWeldThicknessDiagonalGusset, m_dfFEXX, nPlanes, dThicknesses, dFus, false);
                wsc.NumberOfIdenticalConnObjs = fillerData.nCentered == (int)CenteredGusset.Centered ? 2 : 1;
                wsc.NumberOfIdenticalConnObjsAdditional = m_joint.InputObjects.Count - 2;
                wsc.WeldThicknessAdditional = fillerData.dWeldThicknessDiagonalGusset;
                wsc.WeldLengthAdditional = dLWeld;
                eEndResult = wsc.Check(Math.Abs(m_dfP[nTorsorsIndex])) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
            }
            else
            {
                m_joint.SetJointParam(dWWeld, "WeldThicknessDiagonalGusset");
                fillerData.dWeldThicknessDiagonalGusset = dWWeld;
            }
            // Capacity values are merged, and Report's newly added chapter is replaced by the
            // scratch report's final chapter.
            Report.ConnectionCapacity.setNecessaryValuesFrom(nextReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld"]);
            Report.Chapter[Report.Chapter.Length - 1] = nextReport.Chapter[nextReport.Chapter.Length - 1];
            return eEndResult;
        }

        /// <summary>
        /// Checks the tension and section strength of the brace and gusset
        /// </summary>
        private eJointStatus checkBraceAndGusset(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Runs the brace tension check only when the bolt pattern has both rows and columns.
            // The gusset check always runs, and the two statuses are OR-combined.
            AstSTEELAUTOMATIONLib.eJointStatus eEndResult = eJointStatus.eJntStatusOK;
            ProfileData ProfileData = new ProfileData();
            Utils.setProfileData((IBeam)m_joint.InputObjects[2], ref ProfileData);

            double dA = Utils.getSectionalArea(((IBeam)m_joint.InputObjects[2]).getProfType());
            // The number of connector planes is the input object count minus two. It serves as the
            // identical object count for both checks.
            int numConnectorPlanes = m_joint.InputObjects.Count - 2;

            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                Report.AddChapter(Prompts.Instance["JCheck_BraceTensionStrength"]);
                BraceStrengthCheck bsc = new BraceStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, ProfileData, m_DiagonalMaterial);
                bsc.SectionalArea = dA;
                bsc.NumberOfIdenticalConnObjs = numConnectorPlanes;
                // The brace check takes the magnitude of the axial force.
                eEndResult = bsc.Check(Math.Abs(m_dfP[nTorsorsIndex])) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;
            }

            Report.AddChapter(Prompts.Instance["JCheck_GussetTensionStrength"]);
            GussetStrengthCheck gsc = new GussetStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                BoltPattern, ProfileData, m_PlateMaterial, fillerData.dGussetThickness);
            gsc.SectionalArea = dA;
            gsc.NumberOfIdenticalConnObjs = numConnectorPlanes;
            gsc.WeldLength = fillerData.dWeldLengthDiagonalGusset;
            double dL = 0.0;
            // Whitmore width with a 30° spread. With bolts: (nh − 1)·sh·2·tan 30° + (nv − 1)·sv,
            // e.g. nh 2, sh 80, nv 3, sv 70 gives 92.4 + 140 ≈ 232.4. Without bolts: 2·weld
            // length·tan 30° + profile depth, e.g. 2·150·0.577 + 200 ≈ 373.2.
            if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
            {
                dL = (BoltPattern.nh - 1) * BoltPattern.sh * 2.0 * Math.Tan(0.5235987833333333) + (BoltPattern.nv - 1) * BoltPattern.sv;
            }
            else
            {
                //max spread at 30 okroben
                dL = 2.0 * fillerData.dWeldLengthDiagonalGusset * Math.Tan(0.5235987833333333) + ProfileData.H;      // Whitmore-Method
            }

            double dL1, dL2, dL3, dStiffW1, dStiffW2, dE;
            // Derives three lengths, two stiffener widths and the base eccentricity from the
            // Whitmore width and fillerData. These feed the inertia and the gusset check below.
            computeGussetBucklingLengths(fillerData, dL, out dL1, out dL2, out dL3, out dStiffW1, out dStiffW2, out dE);
            // Shifts the eccentricity by the first column distance, plus half the span of the
            // remaining columns, minus half the stiffener thickness. Example: nh 3, distances 40
            // and 60, stiffener 10 gives 40 + 2 × 60 / 2 − 5 = 95. IntermedDistCols[1] is read
            // only when nh > 1.
            dE += (BoltPattern.nh > 0 ? BoltPattern.IntermedDistCols[0] : 0.0) + (BoltPattern.nh > 1 ? (BoltPattern.nh - 1) * BoltPattern.IntermedDistCols[1] / 2.0 : 0.0) - fillerData.dStiffThickness / 2.0;

            // The moment of inertia is built from the Whitmore width, the eccentricity, both
            // stiffener widths, the gusset thickness and the stiffener thickness.
            gsc.Iy_Whitmore = Utils.getInertialMoment4Bracing(dL, dE, dStiffW1, dStiffW2, fillerData.dGussetThickness, fillerData.dStiffThickness);     // Whitmore-Method

            gsc.Stiff1Width = dStiffW1;
            gsc.Stiff2Width = dStiffW2;
            gsc.StiffThickness = fillerData.dStiffThickness;
            gsc.L1 = dL1;
            gsc.L2 = dL2;
            gsc.L3 = dL3;
            // The gusset check receives the signed force, whereas the brace check above uses its
            // magnitude.
            eEndResult |= gsc.Check(m_dfP[nTorsorsIndex]) == enumResult.res_OK ? eJointStatus.eJntStatusOK : eJointStatus.eJntStatusNG;

            return eEndResult;
        }
    }
}
