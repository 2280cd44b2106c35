/*
 * Sizes the welds and bolts of a triple gusset joint. Each routine computes or takes a starting
 * size, runs strength checks, and steps the size up until a check passes or the options run out.
 * Chosen sizes are written both to the JointFillerData passed by ref and to the joint parameters
 * through m_joint.SetJointParam, so the two stay in step. Each attempt writes into a local report,
 * and only its capacity values and last chapter are copied into the caller's Report. If no size
 * passes, the original value is restored and checked again, so the reported result describes that
 * size.
 */
using System;
using System.Windows.Forms;

using AstSTEELAUTOMATIONLib;


namespace CyvaBex
{
    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        #region Implementation of Weld Size for Brace
        /// <summary>
        /// Sizes the fillet weld between the gusset and brace nDiagIndex under load case
        /// nTorsorsIndex. It starts from the stored thickness and raises it to a closed-form
        /// requirement. It then adds a fixed step until WeldStrengthCheck.Check passes, for at most
        /// 10 attempts. It returns OK with the passing thickness stored, or the status of a
        /// re-check at the restored original thickness.
        /// </summary>
        private eJointStatus presizeWeldAtBrace(ref JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex, int nDiagIndex)
        {
            eJointStatus RETVAL = eJointStatus.eJointStatus_NotOK;

            // Compares the brace with input object 0; the result decides whether the brace's
            // bottom or top flange thickness becomes the second plate thickness below.
            bool bRotated = false;
            Utils.isMainBeamRotated(((IAstObjectsArr)m_joint.InputObjects)[nDiagIndex] as IBeam, ((IAstObjectsArr)m_joint.InputObjects)[0] as IBeam, out bRotated, true);

            // presize
            double dWeldTh = 0.0;

            // Diagonal indexes 1 and 2 are matched explicitly; any other value falls through to
            // the third diagonal's data, here and in every similar branch below.
            if (1 == nDiagIndex)
                dWeldTh = fillerData.dDiagGussetWeldTh1;
            else if (2 == nDiagIndex)
                dWeldTh = fillerData.dDiagGussetWeldTh2;
            else
                dWeldTh = fillerData.dDiagGussetWeldTh3;
            // Kept so the stored thickness can be put back if no size passes within the iteration
            // limit.
            double dOrigWeldTh = dWeldTh;

            double dWeldLength = 0.0;
            if (1 == nDiagIndex)
                dWeldLength = fillerData.dWeldLength1;
            else if (2 == nDiagIndex)
                dWeldLength = fillerData.dWeldLength2;
            else
                dWeldLength = fillerData.dWeldLength3;

            // A single weld line is assumed both in the presize formula and in the strength check.
            int nEffectiveWelds = 1;
            // Index 0 describes the gusset plate and index 1 the brace; the thickness and Fu
            // arrays must keep this same order.
            double[] InputPlateThicksTemp = new double[2];
            double[] InputPlateFusTemp = new double[2];

            InputPlateThicksTemp[0] = fillerData.dPlateThickness;
            InputPlateThicksTemp[1] = bRotated ? (((IAstObjectsArr)m_joint.InputObjects)[nDiagIndex] as IBeam).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_BOTTOM) : (((IAstObjectsArr)m_joint.InputObjects)[nDiagIndex] as IBeam).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_TOP);

            InputPlateFusTemp[0] = m_PlateMaterial.Fu;
            if (1 == nDiagIndex)
                InputPlateFusTemp[1] = m_Diagonal1Material.Fu;
            else if (2 == nDiagIndex)
                InputPlateFusTemp[1] = m_Diagonal2Material.Fu;
            else
                InputPlateFusTemp[1] = m_Diagonal3Material.Fu;

            // The magnitude is used, so a negative axial value sizes the weld the same as a
            // positive one.
            double dPu = 0.0;
            if (1 == nDiagIndex)
                dPu = Math.Abs(m_dfP1[nTorsorsIndex]);
            else if (2 == nDiagIndex)
                dPu = Math.Abs(m_dfP2[nTorsorsIndex]);
            else
                dPu = Math.Abs(m_dfP3[nTorsorsIndex]);

            double dReqWeldThickness = 0.0;

            // Both branches use FEXX times 0.6 times cos 45°. The AISC branch applies phi 0.75,
            // and the other halves the effective length with omega 2.0. For example, with Pu
            // 100000, FEXX 480 and length 200, AISC gives 100000 / (0.75·0.6·480·0.7071·200) ≈
            // 3.27, and the other branch gives 100000 / (0.6·480·0.7071·100) ≈ 4.91.
            if (NAStandard.AISC == m_NAStandard)
            {
                double dPhi = 0.75;
                dReqWeldThickness = dPu / (dPhi * nEffectiveWelds * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * dWeldLength);
            }
            else
            {
                double dOmega = 2.0;
                dReqWeldThickness = dPu / (nEffectiveWelds * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * (dWeldLength / dOmega));
            }

            // Presizing only ever raises the thickness; a stored value already above the
            // requirement is kept as the starting point.
            if (dWeldTh < dReqWeldThickness)
                dWeldTh = dReqWeldThickness;

            int nIteration = 0;

            // Collects one chapter per attempt; only the last one is later copied into Report.
            JointDesignReport LocalReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            LocalReport.Name = Prompts.Instance["CurrentReport"];

            // The post-increment lets nIteration values 0 to 9 pass the test, so the body runs at
            // most 10 times even if the check never passes.
            while (RETVAL != eJointStatus.eJointStatus_OK && (nIteration++) < 10)
            {
                if (1 == nDiagIndex)
                    LocalReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld1"]);
                else if (2 == nDiagIndex)
                    LocalReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld2"]);
                else
                    LocalReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld3"]);
                // Cleared so the capacity values left in the report come only from the current
                // attempt.
                LocalReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dWeldLength, dWeldTh, m_dfFEXX, nEffectiveWelds, InputPlateThicksTemp, InputPlateFusTemp, false);

                // A nGussetPlCentered value of 2 counts two identical gusset plates; any other
                // value counts one.
                WeldCheck.NumberOfIdenticalConnObjs = (2 == fillerData.nGussetPlCentered) ? 2 : 1;
                // The additional count is the number of input objects minus one, and it is checked
                // with the same thickness and length as the main weld.
                WeldCheck.NumberOfIdenticalConnObjsAdditional = ((IAstObjectsArr)m_joint.InputObjects).Count - 1;
                WeldCheck.WeldThicknessAdditional = dWeldTh;
                WeldCheck.WeldLengthAdditional = dWeldLength;

                // Check returns 0 on pass; any other return is treated as failure.
                RETVAL = 0 == WeldCheck.Check(Math.Abs(dPu)) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;

                if (RETVAL != eJointStatus.eJointStatus_OK)
                {
                    // The step depends on the design system: 1.0 under ASD and 1.5875 otherwise.
                    // For example, under the second system, 3.27 becomes 4.8575, then 6.445.
                    if (DesignSystem.ASD == m_DesignSystem)
                        dWeldTh += 1.0;
                    else
                        dWeldTh += 1.5875;
                }
            } // while

            // No attempt passed. The original thickness is restored in both the joint parameter
            // and fillerData, then checked again in a fresh report. The returned status is that of
            // this re-check.
            if (RETVAL != eJointStatus.eJointStatus_OK)
            {
                dWeldTh = dOrigWeldTh;
                if (1 == nDiagIndex)
                {
                    m_joint.SetJointParam(dOrigWeldTh, "Diag1GussetWeldTh");
                    fillerData.dDiagGussetWeldTh1 = dOrigWeldTh;
                }
                else if (2 == nDiagIndex)
                {
                    m_joint.SetJointParam(dOrigWeldTh, "Diag2GussetWeldTh");
                    fillerData.dDiagGussetWeldTh2 = dOrigWeldTh;
                }
                else
                {
                    m_joint.SetJointParam(dOrigWeldTh, "Diag3GussetWeldTh");
                    fillerData.dDiagGussetWeldTh3 = dOrigWeldTh;
                }

                // A new report drops the chapters of the failed attempts before the re-check.
                LocalReport = new JointDesignReport(new UnitsManager(m_joint.Units));
                LocalReport.Name = Prompts.Instance["CurrentReport"];
                if (1 == nDiagIndex)
                    LocalReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld1"]);
                else if (2 == nDiagIndex)
                    LocalReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld2"]);
                else
                    LocalReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld3"]);
                LocalReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dWeldLength, dWeldTh, m_dfFEXX, nEffectiveWelds, InputPlateThicksTemp, InputPlateFusTemp, false);
                WeldCheck.NumberOfIdenticalConnObjs = (2 == fillerData.nGussetPlCentered) ? 2 : 1;
                WeldCheck.NumberOfIdenticalConnObjsAdditional = ((IAstObjectsArr)m_joint.InputObjects).Count - 1;
                WeldCheck.WeldThicknessAdditional = dWeldTh;
                WeldCheck.WeldLengthAdditional = dWeldLength;

                RETVAL = 0 == WeldCheck.Check(Math.Abs(dPu)) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
            }
            else if (1 == nDiagIndex)
            {
                // A passing thickness is written back to both the joint parameter and fillerData.
                m_joint.SetJointParam(dWeldTh, "Diag1GussetWeldTh");
                fillerData.dDiagGussetWeldTh1 = dWeldTh;
            }
            else if (2 == nDiagIndex)
            {
                m_joint.SetJointParam(dWeldTh, "Diag2GussetWeldTh");
                fillerData.dDiagGussetWeldTh2 = dWeldTh;
            }
            else
            {
                m_joint.SetJointParam(dWeldTh, "Diag3GussetWeldTh");
                fillerData.dDiagGussetWeldTh3 = dWeldTh;
            }

            // Capacity values come from the local report. A chapter with the matching title is
            // then appended and overwritten with the local report's last chapter.
            Report.ConnectionCapacity.setNecessaryValuesFrom(LocalReport.ConnectionCapacity);   
            if (1 == nDiagIndex)
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld1"]);
            else if (2 == nDiagIndex)
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld2"]);
            else
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld3"]);
            // This relies on AddChapter appending at the end of Chapter, so the chapter just added
            // is the one replaced.
            Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];

            return RETVAL;
        }
        #endregion

        #region Implementation of Weld Size on Column
        /// <summary>
        /// Sizes the weld that joins the gusset, or the optional end plate, to input object 0. It
        /// uses the horizontal, vertical and moment values of load case nTorsorsIndex. It follows
        /// the same presize, step up and restore pattern as the brace weld. Each attempt must pass
        /// the minimum size, maximum size and elastic strength checks together.
        /// </summary>
        private eJointStatus presizeWeldOnColumn(ref JointFillerData fillerData, JointDesignReport Report, bool bMemberConnection, int nTorsorsIndex)
        {
            eJointStatus RETVAL = eJointStatus.eJointStatus_NotOK;

            double dPlateThickness = fillerData.dPlateThickness;
            double dWeldLength = m_dGussetLengthAtColumn;
            double dWeldTh = fillerData.dBeamGussetWeldTh;
            double dOrigWeldTh = fillerData.dBeamGussetWeldTh;

            // When nCreateEndPlatePg9 is 1, the end plate's thickness replaces the gusset
            // thickness. Its height layout sets the weld length: layout 1 uses dHeightPg9, and
            // layout 2 adds both offsets to the gusset length. For example, 300 + 25 + 25 gives
            // 350. Any other layout keeps the gusset length at the column.
            if (1 == fillerData.nCreateEndPlatePg9)
            {
                dPlateThickness = fillerData.dThicknessPg9;
                if (1 == fillerData.nHeightLayoutPg9)
                    dWeldLength = fillerData.dHeightPg9;
                else if (2 == fillerData.nHeightLayoutPg9)
                    dWeldLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
            }

            // Here object 0 is compared with object 1; a rotated result takes the bottom flange
            // thickness of object 0, and otherwise the top.
            bool bRotated = false;
            Utils.isMainBeamRotated(((IAstObjectsArr)m_joint.InputObjects)[0] as IBeam, ((IAstObjectsArr)m_joint.InputObjects)[1] as IBeam, out bRotated, true);

            double dFlangeThickness;
            if (bRotated)
                dFlangeThickness = (((IAstObjectsArr)m_joint.InputObjects)[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_BOTTOM);
            else
                dFlangeThickness = (((IAstObjectsArr)m_joint.InputObjects)[0] as IBeam).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_TOP);

            // Two weld lines per gusset; nGussetCoefficient doubles the weld count when two gusset
            // plates are used.
            int nEffectiveWelds = 2;
            int nGussetCoefficient = (2 == fillerData.nGussetPlCentered) ? 2 : 1;

            double[] InputPlateThicksTemp = new double[2];
            double[] InputPlateFusTemp = new double[2];
            InputPlateThicksTemp[0] = dPlateThickness;
            InputPlateThicksTemp[1] = dFlangeThickness;
            InputPlateFusTemp[0] = m_PlateMaterial.Fu;
            InputPlateFusTemp[1] = m_ColumnMaterial.Fu;

            // Presizing
            double Ix = dWeldTh * (Math.Pow(dWeldLength, 3.0)) / 12.0;
            // Sx and Sy spread H and V over the total weld area of all lines and plates, using the
            // stored thickness. For example, H 10000 with one plate, two lines, length 200 and
            // thickness 5 gives 10000 / (2·200·5) = 5. My is the bending value at the weld end,
            // 1000·M·(L/2) divided by the summed second moment t·L³/12.
            double Sx = m_dfH[nTorsorsIndex] / (nGussetCoefficient * nEffectiveWelds * dWeldLength * dWeldTh);
            double Sy = m_dfV[nTorsorsIndex] / (nGussetCoefficient * nEffectiveWelds * dWeldLength * dWeldTh);
            double My = 1000.0 * m_dfM[nTorsorsIndex] / (nGussetCoefficient * nEffectiveWelds * Ix) * 0.5 * dWeldLength;

            // The moment term adds to the horizontal term before both are combined with the
            // vertical term as a vector resultant.
            double dFinalSize = Math.Pow(Math.Pow(Sx + My, 2.0) + Math.Pow(Sy, 2.0), 0.5);

            double dReqWeldThickness = 0.0;
            // Uses the same factors as the brace weld, but with two weld lines in the divisor.
            if (NAStandard.AISC == m_NAStandard)
            {
                double dPhi = 0.75;
                dReqWeldThickness = dFinalSize / (dPhi * nEffectiveWelds * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * dWeldLength);
            }
            else
            {
                double dOmega = 2.0;

                dReqWeldThickness = dFinalSize / (nEffectiveWelds * 0.6 * m_dfFEXX * Math.Cos(45.0 * Math.PI / 180.0) * (dWeldLength / dOmega));
            }

            // As with the brace weld, presizing never lowers a stored thickness above the
            // requirement.
            if (dWeldTh < dReqWeldThickness)
                dWeldTh = dReqWeldThickness;

            int nIteration = 0;

            JointDesignReport LocalReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            LocalReport.Name = Prompts.Instance["CurrentReport"];
            // The chapter title depends on bMemberConnection and is reused for every attempt and
            // for the final copy.
            string sCheckStr = Prompts.Instance["JCheck_WeldOnColumnGusset"];
            if (bMemberConnection)
                sCheckStr = Prompts.Instance["JCheck_ColumnEp2"];

            // Limited to 10 attempts, like the brace weld loop.
            while (RETVAL != eJointStatus.eJointStatus_OK && (nIteration++) < 10)
            {
                LocalReport.AddChapter(sCheckStr);
                LocalReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dWeldLength, dWeldTh, m_dfFEXX, nEffectiveWelds, InputPlateThicksTemp, InputPlateFusTemp, false);

                WeldCheck.NumberOfIdenticalConnObjs = nGussetCoefficient;
                // The three results are OR-combined into one status, and the loop keeps stepping
                // up while the combined value differs from OK.
                RETVAL = 0 == WeldCheck.CheckMinWeldSize() ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
                RETVAL |= 0 == WeldCheck.CheckMaxWeldSize() ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
                // The strength check receives the raw H, V and M of the load case, not the presize
                // values computed above.
                RETVAL |= 0 == WeldCheck.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;

                if (RETVAL != eJointStatus.eJointStatus_OK)
                {
                    if (DesignSystem.ASD == m_DesignSystem)
                        dWeldTh += 1.0;
                    else
                        dWeldTh += 1.5875;
                }
            } // while

            // No attempt passed, so the original thickness is restored and checked again. The
            // local report is not recreated here, but only its last chapter, from this re-check,
            // is copied out.
            if (RETVAL != eJointStatus.eJointStatus_OK)
            {
                m_joint.SetJointParam(dOrigWeldTh, "BeamGussetWeldTh");
                fillerData.dBeamGussetWeldTh = dOrigWeldTh;
                dWeldTh = dOrigWeldTh;

                LocalReport.AddChapter(sCheckStr);
                LocalReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck FinalWeldCheck = new WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, dWeldLength, dWeldTh, m_dfFEXX, nEffectiveWelds, InputPlateThicksTemp, InputPlateFusTemp, false);
                FinalWeldCheck.NumberOfIdenticalConnObjs = nGussetCoefficient;
                RETVAL = 0 == FinalWeldCheck.CheckMinWeldSize() ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
                RETVAL |= 0 == FinalWeldCheck.CheckMaxWeldSize() ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
                RETVAL |= 0 == FinalWeldCheck.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
            }
            else
            {
                // A passing thickness is written back to both the joint parameter and fillerData.
                m_joint.SetJointParam(dWeldTh, "BeamGussetWeldTh");
                fillerData.dBeamGussetWeldTh = dWeldTh;
            }
            // The same copy step as the brace weld: capacity values first, then the last local
            // chapter placed under a newly appended chapter.
            Report.ConnectionCapacity.setNecessaryValuesFrom(LocalReport.ConnectionCapacity);   
            Report.AddChapter(sCheckStr);
            Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];

            return RETVAL;
        }
        #endregion

        #region Implementation of Bolt Size for Brace
        /// <summary>
        /// Chooses the bolt diameter for diagonal nDiagIndex under load case nTorsorsIndex. It
        /// rebuilds the pattern from fillerData on each pass. After each failed check it moves to
        /// the next available diameter in the stored standard, set and material. A final check then
        /// produces the reported chapter and the returned status. BoltPattern is handed back
        /// through ref as the pattern built for that final check.
        /// </summary>
        private eJointStatus presizeBolts(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex, int nDiagIndex)
        {
            eJointStatus RETVAL = eJointStatus.eJointStatus_NotOK;
            
            double[] InputPlateFusTemp = new double[2];
            double[] InputPlateThicksTemp = new double[2];
            // The second thickness always uses the brace's bottom flange; unlike the weld routine,
            // no rotation test is made here.
            InputPlateThicksTemp[0] = fillerData.dPlateThickness;
            InputPlateThicksTemp[1] = (((IAstObjectsArr)m_joint.InputObjects)[nDiagIndex] as IBeam).getProfType().getGeometricalData(eProfCommonData.eProfCommonData_BOTTOM);
            InputPlateFusTemp[0] = m_PlateMaterial.Fu;
            if (1 == nDiagIndex)
                InputPlateFusTemp[1] = m_Diagonal1Material.Fu;
            else if (2 == nDiagIndex)
                InputPlateFusTemp[1] = m_Diagonal2Material.Fu;
            else
                InputPlateFusTemp[1] = m_Diagonal3Material.Fu;

            // Backup the user's input
            double dBackupDiameter = fillerData.dGDDiameter;

            bool bHasNextDiameter = true; // this helps us track when we've run out of bolt sizes
            // Standard, set and material are captured at entry, so the diameter lookup and the
            // checks use the same values throughout.
            string sBBSstandardBackup = fillerData.sGDBoltsStandard;
            string sBBSsetBackup = fillerData.sGDBoltsSet;
            string sBBSmaterialBackup = fillerData.sGDBoltsMaterial;
            JointDesignReport LocalReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            LocalReport.Name = Prompts.Instance["CurrentReport"];

            // The loop ends on a pass or when the lookup reports no further diameter; it has no
            // attempt count, so it stops only through these two conditions.
            while ((RETVAL != eJointStatus.eJointStatus_OK) && (true == bHasNextDiameter))
            {
                // Rebuilding from fillerData makes the pattern pick up the diameter written at the
                // end of the previous pass.
                getBoltPattern(fillerData, out BoltPattern, nDiagIndex);

                if (1 == nDiagIndex)
                    LocalReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal1"]);
                else if (2 == nDiagIndex)
                    LocalReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal2"]);
                else
                    LocalReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal3"]);
                LocalReport.ConnectionCapacity.resetValues();

                BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, BoltPattern, InputPlateFusTemp, InputPlateThicksTemp, false, 0.0);

                // Sizing passes run with UsedForChecking false; the final check below sets it
                // true.
                BoltCheck.UsedForChecking = false;
                BoltCheck.ThreadCondition = m_BoltThreadCondition;
                BoltCheck.BoltStandard = sBBSstandardBackup;
                BoltCheck.NumberOfIdenticalConnObjs = (2 == fillerData.nGussetPlCentered) ? 2 : 1;
                BoltCheck.UseElasticMethod = m_nBoltCheckMethod;
                // An axial value that is negative, or equal to zero by Utils.Equals, sets
                // OnlyShearForceExists.
                if (1 == nDiagIndex)
                {
                    if (m_dfP1[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP1[nTorsorsIndex], 0.0))
                        BoltCheck.OnlyShearForceExists = true;
                }
                else if (2 == nDiagIndex)
                {
                    if (m_dfP2[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP2[nTorsorsIndex], 0.0))
                        BoltCheck.OnlyShearForceExists = true;
                }
                else
                {
                    if (m_dfP3[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP3[nTorsorsIndex], 0.0))
                        BoltCheck.OnlyShearForceExists = true;
                }
                // Check receives the axial magnitude twice and the shear twice; a return of 0
                // counts as a pass.
                if (1 == nDiagIndex)
                    RETVAL = 0 == BoltCheck.Check(Math.Abs(m_dfP1[nTorsorsIndex]), Math.Abs(m_dfP1[nTorsorsIndex]), m_dfV1[nTorsorsIndex], m_dfV1[nTorsorsIndex]) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
                else if (2 == nDiagIndex)
                    RETVAL = 0 == BoltCheck.Check(Math.Abs(m_dfP2[nTorsorsIndex]), Math.Abs(m_dfP2[nTorsorsIndex]), m_dfV2[nTorsorsIndex], m_dfV2[nTorsorsIndex]) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
                else
                    RETVAL = 0 == BoltCheck.Check(Math.Abs(m_dfP3[nTorsorsIndex]), Math.Abs(m_dfP3[nTorsorsIndex]), m_dfV3[nTorsorsIndex], m_dfV3[nTorsorsIndex]) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;

                // Presize failed?
                if (RETVAL != eJointStatus.eJointStatus_OK)
                {
                    // Presize
                    double dOrigDiam = fillerData.dGDDiameter;
                    // Moves on from the current diameter. If the lookup reports no next diameter,
                    // the loop exits before this value is ever checked.
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBBSstandardBackup, sBBSsetBackup, sBBSmaterialBackup, dOrigDiam, out bHasNextDiameter);

                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "GDDiameter");
                    fillerData.dGDDiameter = BoltPattern.BoltDiameter;
                }
            }

            // If not pass, restore Diameter
            if (RETVAL != eJointStatus.eJointStatus_OK)
            {
                // No diameter passed, so the diameter entered before sizing is restored in the
                // joint parameter and in fillerData.
                m_joint.SetJointParam(dBackupDiameter, "GDDiameter");
                fillerData.dGDDiameter = dBackupDiameter;
            }
            else
            {
                // The passing diameter is written to fillerData and then to the joint parameter.
                fillerData.dGDDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(fillerData.dGDDiameter, "GDDiameter");
            }

            // Final check.
            getBoltPattern(fillerData, out BoltPattern, nDiagIndex);

            // The final pattern is built from the settled diameter. After a restore, the chapter
            // and returned status therefore describe the user's diameter.
            if (1 == nDiagIndex)
                LocalReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal1"]);
            else if (2 == nDiagIndex)
                LocalReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal2"]);
            else
                LocalReport.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal3"]);
            LocalReport.ConnectionCapacity.resetValues();

            BoltStrengthCheck FinalBoltCheck = new BoltStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), LocalReport, m_NAStandard, m_DesignSystem, BoltPattern, InputPlateFusTemp, InputPlateThicksTemp, false, 0.0);

            // Marks this run as the checking pass, as opposed to the sizing passes in the loop.
            FinalBoltCheck.UsedForChecking = true;
            FinalBoltCheck.ThreadCondition = m_BoltThreadCondition;
            FinalBoltCheck.BoltStandard = sBBSstandardBackup;
            FinalBoltCheck.NumberOfIdenticalConnObjs = (2 == fillerData.nGussetPlCentered) ? 2 : 1;
            FinalBoltCheck.UseElasticMethod = m_nBoltCheckMethod;
            if (1 == nDiagIndex)
            {
                if (m_dfP1[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP1[nTorsorsIndex], 0.0))
                    FinalBoltCheck.OnlyShearForceExists = true;
            }
            else if (2 == nDiagIndex)
            {
                if (m_dfP2[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP2[nTorsorsIndex], 0.0))
                    FinalBoltCheck.OnlyShearForceExists = true;
            }
            else
            {
                if (m_dfP3[nTorsorsIndex] < 0.0 || Utils.Equals(m_dfP3[nTorsorsIndex], 0.0))
                    FinalBoltCheck.OnlyShearForceExists = true;
            }
            if (1 == nDiagIndex)
                RETVAL = 0 == FinalBoltCheck.Check(Math.Abs(m_dfP1[nTorsorsIndex]), Math.Abs(m_dfP1[nTorsorsIndex]), m_dfV1[nTorsorsIndex], m_dfV1[nTorsorsIndex]) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
            else if (2 == nDiagIndex)
                RETVAL = 0 == FinalBoltCheck.Check(Math.Abs(m_dfP2[nTorsorsIndex]), Math.Abs(m_dfP2[nTorsorsIndex]), m_dfV2[nTorsorsIndex], m_dfV2[nTorsorsIndex]) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
            else
                RETVAL = 0 == FinalBoltCheck.Check(Math.Abs(m_dfP3[nTorsorsIndex]), Math.Abs(m_dfP3[nTorsorsIndex]), m_dfV3[nTorsorsIndex], m_dfV3[nTorsorsIndex]) ? eJointStatus.eJointStatus_OK : eJointStatus.eJointStatus_NotOK;
            // Capacity values come from the local report; the appended chapter is overwritten with
            // the local report's last chapter, which belongs to this final check.
            Report.ConnectionCapacity.setNecessaryValuesFrom(LocalReport.ConnectionCapacity);   
            if (1 == nDiagIndex)
                Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal1"]);
            else if (2 == nDiagIndex)
                Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal2"]);
            else
                Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnDiagonal3"]);
            Report.Chapter[Report.Chapter.Length - 1] = LocalReport.Chapter[LocalReport.Chapter.Length - 1];

            return RETVAL;
        }
        #endregion
    }
}
