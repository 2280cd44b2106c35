/*
 * Loads the design settings, loads and materials for a bracing-to-plate joint and writes the
 * opening parts of its design report. setDefaultValues reads the global configuration and then
 * lets the joint's own stored module data override each value. It also fills the shared m_ load
 * arrays and the material fields. setSituationPresizeValues copies bolt and cut-back parameters
 * into a JointFillerData. setInputBeamData and setConnectionCappacity add chapters, sections and
 * paragraphs to a JointDesignReport. setInputBeamData reads m_NAStandard and the column,
 * base-plate and diagonal materials, which setDefaultValues assigns, so setDefaultValues has to
 * run before it.
 */
using System;
using System.Linq;
using AstSTEELAUTOMATIONLib;
using System.Windows.Forms;

namespace CyvaBex
{
    public partial class BracingToPlateDesign
    {
        #region Structure contents the fillers data
        /// <summary>
        /// Value type that carries every filler input of the joint in one place. Because it is a
        /// struct, a method must take it by ref (as setSituationPresizeValues does) for its writes
        /// to reach the caller's copy.
        /// </summary>
        struct JointFillerData
        {

            // Bolts
            public double dBoltDiameter;

            //	Gusset
            public double dGussetThickness;
            public int nStraightCorner;
            public int nCentered;

            // In case of AB or BB
            public int nShapeAtmainBeam;
            public int nShapeAtBeamPlate;
            public int nDistanceLayout;
            public int nAlignedToBasePlate;
            public double dOffsetFromPlate;
            public double dProjection1;
            public double dProjection2;
            public double dUpperWidth;
            public double dHeight;
            public double dLowerWidth;

            // In case of BW
            public double dOffsetFromPlateBeam;
            public double dProjection;
            public double dGap;

            //Cut back
            public int nCutBackLayout;
            public double dCutBack;
            public double dEdgeDistance1;
            public int nNumberOfBoltsAlong;
            public double dIntermediateDistance1;
            public double dEdgeDistanceGusset;

            // In case of BB
            public double dEdgeDistance2;
            public int nNumberOfBoltsOblong;
            public double dIntermediateDistance2;
            //Bolt on gauge line option
            public int nBoltsOnGaugeLine;


            // Weld
            public double dWeldLengthDiagonalGusset;
            public int nWeldLocationDiagonalGusset;
            public double dWeldThicknessDiagonalGusset;
            public double dWeldColumnGusset;
            public double dWeldBasePlateGusset;

            // Stiffeners in case of brace to plate
            public int nStiffener;
            public double dStiffThickness;

            //Connected Member Gusset Detail
            public int nConnectionAtMember1;
            public int nConnectionAtMember2;
            public double dMemberBoltsDiameter;

            //P_WB_M1 structure
            public double dThicknessPWBM1;
            public int nWidthLayoutPWBM1;
            public double dWidthPWBM1;
            public double dWidthOffset1PWBM1;
            public double dWidthOffset2PWBM1;
            public int nHeightLayoutPWBM1;
            public double dHeightPWBM1;
            public double dHeightOffset1PWBM1;
            public double dHeightOffset2PWBM1;

            //PB_M1 structure
            public int nBoltLayoutPBM1;
            public int nBoltsOnGaugeLinePBM1;
            public double dGaugePBM1;
            public double dEdgeDistance1PBM1;
            public double dEdgeDistance2PBM1;
            public double dOffset1PBM1;
            public int nNumberOfBoltsPBM1;
            public double dIntermediateDistancePBM1;
            public double dEdgeDistance3PBM1;
            public double dEdgeDistance4PBM1;
            public double dOffset2PBM1;
            //C_BB_BW_WB_M structures used for check
            public int nNumberOfAnglesC_BB_BW_WB_M1;		//Even if this looks confusing this is a number of ANGLES not clips
            public string sSectionTypeC_BB_BW_WB_M1;
            public string sSectionSizeC_BB_BW_WB_M1;
            public int nLongLegSideC_BB_BW_WB_M1;
            //Clip - Main beam 
            public int nSetOutAtMainC_BB_BW_WB_M1;
            public double dBackMark1C_BB_BW_WB_M1;
            public double dClipClearanceToMainC_BB_BW_WB_M1;
            //Clip - Gusset
            public int nSetOutAtGussetC_BB_BW_WB_M1;
            public double dBackMark2C_BB_BW_WB_M1;
            public double dClipClearanceToGussetC_BB_BW_WB_M1;
            //Bolts
            public int nSetOutC_BB_BW_WB_M1;			//This variable is different from nSetOutAtMainC_BB_BW_WB_M1 or  nSetOutAtGussetC_BB_BW_WB_M1 
            public double dSetOutDistanceC_BB_BW_WB_M1;
            public int nNumberOfBoltsC_BB_BW_WB_M1;
            public double dEdgeDistance1C_BB_BW_WB_M1;
            public double dSpacingC_BB_BW_WB_M1;
            public double dEdgeDistance2C_BB_BW_WB_M1;
            public int nBoltStaggerC_BB_BW_WB_M1;
            public double dClipAngleLengthC_BB_BW_WB_M1;
            //Enhanced clip user inputs 
            public int nSlottedPartsMainC_M1;
            public int nSlotDirectionMainC_M1;
            public double dSlotOffsetMainC_M1;
            public double dSlotLengthMainC_M1;
            public int nSlottedPartsGussetC_M1;
            public int nSlotDirectionGussetC_M1;
            public double dSlotOffsetGussetC_M1;
            public double dSlotLengthGussetC_M1;

            /// <summary>
            /// Plate group for the second member, field for field the same as the PWBM1 group
            /// above, with the M2 suffix.
            /// </summary>
            public double dThicknessPWBM2;
            public int nWidthLayoutPWBM2;
            public double dWidthPWBM2;
            public double dWidthOffset1PWBM2;
            public double dWidthOffset2PWBM2;
            public int nHeightLayoutPWBM2;
            public double dHeightPWBM2;
            public double dHeightOffset1PWBM2;
            public double dHeightOffset2PWBM2;
            // PB_M2 struct
            //Bolt on gauge line option
            public int nBoltLayoutPBM2;
            public int nBoltsOnGaugeLinePBM2;
            public double dGaugePBM2;
            public double dEdgeDistance1PBM2;
            public double dEdgeDistance2PBM2;
            public double dOffset1PBM2;
            public int nNumberOfBoltsPBM2;
            public double dIntermediateDistancePBM2;
            public double dEdgeDistance3PBM2;
            public double dEdgeDistance4PBM2;
            public double dOffset2PBM2;
            // C_BB_BW_WB structures used for check
            public int nNumberOfAnglesC_BB_BW_WB_M2;		//Even if this looks confusing this is a number of ANGLES not clips
            public string sSectionTypeC_BB_BW_WB_M2;
            public string sSectionSizeC_BB_BW_WB_M2;
            public int nLongLegSideC_BB_BW_WB_M2;
            //Clip - Main beam 
            public int nSetOutAtMainC_BB_BW_WB_M2;
            public double dBackMark1C_BB_BW_WB_M2;
            public double dClipClearanceToMainC_BB_BW_WB_M2;
            //Clip - Gusset
            public int nSetOutAtGussetC_BB_BW_WB_M2;
            public double dBackMark2C_BB_BW_WB_M2;
            public double dClipClearanceToGussetC_BB_BW_WB_M2;
            //Bolts
            public int nSetOutC_BB_BW_WB_M2;			//This variable is different from nSetOutAtMainC_BB_BW_WB_M1 or  nSetOutAtGussetC_BB_BW_WB_M2 
            public double dSetOutDistanceC_BB_BW_WB_M2;
            public int nNumberOfBoltsC_BB_BW_WB_M2;
            public double dEdgeDistance1C_BB_BW_WB_M2;
            public double dSpacingC_BB_BW_WB_M2;
            public double dEdgeDistance2C_BB_BW_WB_M2;
            public int nBoltStaggerC_BB_BW_WB_M2;
            public double dClipAngleLengthC_BB_BW_WB_M2;
            //Enhanced clip user inputs
            public int nSlottedPartsMainC_M2;
            public int nSlotDirectionMainC_M2;
            public double dSlotOffsetMainC_M2;
            public double dSlotLengthMainC_M2;
            public int nSlottedPartsGussetC_M2;
            public int nSlotDirectionGussetC_M2;
            public double dSlotOffsetGussetC_M2;
            public double dSlotLengthGussetC_M2;
        }
        #endregion


        /// <summary>
        /// Retrieves the value of the current joint's default parameters (default parameters are the ones used in every implementation of a calculation module)
        /// </summary>
        /// <returns></returns>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            // These starting values are replaced where they are passed as out arguments to
            // getConfigurationData. nThreadCondition is not passed there, so it gets its value
            // only from the module-data read below.
            int nNAStandard_Initial = 0;
            int nMomentType_Initial = 0;
            int nThreadCondition = 0;
            int nReportFormat = 0;
            string sElectrode_Initial;
            Utils.getConfigurationData(out sElectrode_Initial, out nNAStandard_Initial, out m_nDefaultUniformLoad, out nMomentType_Initial, out nReportFormat, out m_nBoltCheckMethod);
            // Each value read from the joint's module data falls back to the configuration value
            // just loaded, so a joint-level setting wins and a missing one keeps the global
            // setting.
            nNAStandard_Initial = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nNAStandard_Initial);

            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
            nMomentType_Initial = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nMomentType_Initial);
            sElectrode_Initial = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sElectrode_Initial);
            // With no stored value the fallback is 0, which maps to the N thread condition below.
            nThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);

            //Bolt AISC-13 J3 Design Check Paths.
            nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", nReportFormat);
            // The configuration value read above is replaced, and the fallback is that
            // configuration value.
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
            //Custom Report
            int nRF = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

            // Only 0 selects N; any other stored integer selects X.
            if (nThreadCondition == 0)
                m_BoltThreadCondition = eBoltThreadCondition.N;
            else
                m_BoltThreadCondition = eBoltThreadCondition.X;

            // Only 0 selects LRFD; any nonzero value, including unexpected ones, selects ASD.
            if (nNAStandard_Initial == 0)
                m_NAStandard = NAStandard.LRFD;
            else
                m_NAStandard = NAStandard.ASD;

            // 0 gives RTF, every other value gives HTML.
            if (nRF == 0)
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
                m_DetailedReportFormat = eDetailedReportFormat.HTML;

            // Metric is preset because getDesignSystem takes the field by ref and may leave it
            // unchanged.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);
            //Weld
            m_dfFEXX = Utils.getFEXXValue(sElectrode_Initial);

            int nAuto = 1;// 1 -> automatic, 0 -> user ; first I check if the joint uses detailed torsors.if so , I switch to user values

            if (m_joint.UseDetailedTorsors == true)
                nAuto = 0;


            // A stored AutomaticValues entry overrides the choice made from UseDetailedTorsors.
            // That choice is only the fallback.
            nAuto = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nAuto);

            //Lets declare some variables:
            double bLWo, bLWd, dfLoadVert;
            // Input objects 0 and 2 are cast to IStraightBeam here. The plastic, elastic and shear
            // capacities land in member fields, and dfLoadVert feeds the automatic load case
            // below.
            Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[2], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out bLWo, out bLWd, out dfLoadVert); ;

            // Automatic path: all arrays get exactly one entry. V is set to 0 and P to the
            // uniform-load vertical force, while the remaining arrays keep their zero defaults.
            if (1 == nAuto) //forces are computed by U.F.L
            {
                bShowLoadCaseName = false;
                m_dfV = new double[1];
                m_dfP = new double[1];
                m_dVc = new double[1];
                m_dHc = new double[1];
                m_dVb = new double[1];
                m_dHb = new double[1];
                m_dMc = new double[1];
                m_dMb = new double[1];
                m_sCaseName = new string[1];
                m_dfV[0] = 0;
                m_dfP[0] = dfLoadVert;
            }
            else
            {
                // User path: computeTheEfforts fills m_dfP and the case names. The other arrays
                // are sized to the case count and left zero-filled; for example, three cases give
                // arrays of length 3.
                bShowLoadCaseName = true;
                double[] dShear, dBeamDepth;
                Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out dShear, out m_dfP, out dBeamDepth, out m_sCaseName, 2);
                m_dfV = new double[m_sCaseName.Length];
                m_dVc = new double[m_sCaseName.Length];
                m_dHc = new double[m_sCaseName.Length];
                m_dVb = new double[m_sCaseName.Length];
                m_dHb = new double[m_sCaseName.Length];
                m_dMc = new double[m_sCaseName.Length];
                m_dMb = new double[m_sCaseName.Length];

                // check whether only one loading and its named SimpleMax - case , do not show

                if ((m_sCaseName.Length == 1) && (m_sCaseName[0].StartsWith("SimpleMax")))
                    bShowLoadCaseName = false;
            }

            // Materials are taken from input objects 0, 1 and 2 in that order: column, base plate
            // or secondary beam, and diagonal.
            m_ColumnMaterial = new Material((m_joint.InputObjects[0] as IEqualPartObject).Material.ToString());
            m_BasePlateMaterial = new Material((m_joint.InputObjects[1] as IEqualPartObject).Material.ToString());
            m_DiagonalMaterial = new Material((m_joint.InputObjects[2] as IEqualPartObject).Material.ToString());

            // When checking an existing joint, the plate and angle materials come from the parts
            // the joint has already created.
            if (true == bUsedForChecking)
            {
                // Both names start at the C300_Material default, so a joint with no gusset or
                // cleat part keeps the default.
                string sMatName = Utils.getDefaultSTR("C300_Material"); string sSteelMat = Utils.getDefaultSTR("C300_Material");
                for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
                {
                    // Roles named Gusset or Gusset#2 set the plate material; if several match, the
                    // last one in CreatedObjects wins. Any role name starting with Angle_Cleat
                    // sets the angle material the same way.
                    if ((m_joint.CreatedObjects[i].RoleObject as IRole).Name.ToString() == "Gusset" ||
                        (m_joint.CreatedObjects[i].RoleObject as IRole).Name.ToString() == "Gusset#2")
                        sMatName = (m_joint.CreatedObjects[i] as IEqualPartObject).Material.ToString();
                    else if ((m_joint.CreatedObjects[i].RoleObject as IRole).Name.ToString().StartsWith("Angle_Cleat"))
                        sSteelMat = (m_joint.CreatedObjects[i] as IEqualPartObject).Material.ToString();
                }
                m_PlateMaterial = new Material(sMatName);
                m_AngleMaterial = new Material(sSteelMat);
            }
            else
            {
                // For design, both materials come from the default because no parts exist yet to
                // read them from.
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
                m_AngleMaterial = new Material(Utils.getDefaultSTR("C300_Material"));

            }
        }

        /// <summary>
        /// Registers six situation parameters on the joint, then reads three of them into
        /// fillerData. The struct is passed by ref, so these writes reach the caller.
        /// </summary>
        private void setSituationPresizeValues(ref JointFillerData fillerData)
        {
            //Create parameters
            Utils.useSituationParameter(this.m_joint, "DiagonalBoltsStandard");
            Utils.useSituationParameter(this.m_joint, "DiagonalBoltsMaterial");
            Utils.useSituationParameter(this.m_joint, "DiagonalBoltsSet");
            Utils.useSituationParameter(this.m_joint, "DiagonalBoltsDiameter");
            Utils.useSituationParameter(this.m_joint, "CutBackLayout");
            Utils.useSituationParameter(this.m_joint, "CutBack");

            // Falls back to the C401_Diameter default when the joint holds no value.
            fillerData.dBoltDiameter = (double)Utils.getJointParameter(this.m_joint, "DiagonalBoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            //There is no sensible way to check, this external parameter values.
            fillerData.nCutBackLayout = (int)Utils.getJointParameter(this.m_joint, "CutBackLayout", 0);
            // The cut-back fallback is 25.0 or 25.4, chosen by getUnitDependentValue from the
            // joint's units.
            fillerData.dCutBack = (double)Utils.getJointParameter(this.m_joint, "CutBack", Utils.getUnitDependentValue(this.m_joint, 25.0, 25.4));

        }

        /// <summary>
        /// Adds a capacity section to the first chapter. It then appends a paragraph to the last
        /// section of that chapter, which is the one just added, for each capacity that is present.
        /// </summary>
        private void setConnectionCappacity(JointDesignReport Report)
        {
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
            string sParagraph;
            // The capacity must be positive and must also not count as zero under Utils.Equals.
            // Zero, tiny and negative values add no paragraph, so the section can end up empty.
            if (Report.ConnectionCapacity.MaxP > 0.0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0.0))
            {
                // The paragraph gives the maximum value and the name of the chapter where it
                // occurs, and it is marked Verified.
                sParagraph = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"],
                    Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);


                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sParagraph, AstDocReport.ParagraphStatus.Verified);
            }
            // Same rule for shear: only a positive MaxV that is not equal to zero is reported.
            if (Report.ConnectionCapacity.MaxV > 0.0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0.0))
            {
                sParagraph = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"],
                    Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);

                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sParagraph, AstDocReport.ParagraphStatus.Verified);
            }
        }

        /// <summary>
        /// Starts a report chapter titled by the design standard. It then adds one section per
        /// input object, in the order column, base plate or secondary beam, diagonal.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
            // The unit formatter is rebuilt from the joint's current units each time the report
            // starts.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            if (m_NAStandard == NAStandard.LRFD)
            {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }
            string sSection = "";
            string sID = "";

            // Each section names the profile run name, the object ID and the material read in
            // setDefaultValues.
            sID = Utils.GetAstID(m_joint, m_joint.InputObjects[0] as IBeam);
            sSection = (m_joint.InputObjects[0] as IBeam).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Column"], sSection, sID, m_ColumnMaterial.MaterialRunName));

            // Input 1 may be a plate or a beam. A profile object gets its ID through the joint
            // creator and a base-plate section with no profile name. Anything else is read as an
            // IBeam and reported as a secondary beam.
            if (m_joint.InputObjects[1].IsKindOf(eClassType.eProfileObject))
            {
                long lID = m_joint.GetCreator().GetAstID(m_joint.InputObjects[1].Id);
                sID = lID.ToString();
                Report.AddSection(GenericString.Format(Prompts.Instance["BasePlate"], sID, m_BasePlateMaterial.MaterialRunName));

            }

            else
            {
                sID = Utils.GetAstID(m_joint, m_joint.InputObjects[1] as IBeam);
                sSection = (m_joint.InputObjects[1] as IBeam).getProfType().getRunname();
                Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], sSection, sID, m_BasePlateMaterial.MaterialRunName));

            }

            // The diagonal is always input 2 and is reported last.
            sID = Utils.GetAstID(m_joint, m_joint.InputObjects[2] as IBeam);
            sSection = (m_joint.InputObjects[2] as IBeam).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal"], sSection, sID, m_DiagonalMaterial.MaterialRunName));

        }
    }
}
