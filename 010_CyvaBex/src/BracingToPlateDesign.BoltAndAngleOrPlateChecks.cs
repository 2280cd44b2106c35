/*
 * Runs the strength checks for a bracing-to-plate joint: the angle or end plate on the column side
 * (member 1) and on the base-plate side (member 2), the diagonal-to-gusset bolts, the bolts
 * between angles and gusset, the bolts on the base plate and column, and a presizing loop for the
 * diagonal bolt diameter. Each method puts thicknesses and ultimate strengths into two-entry
 * arrays, where each index pairs a part's thickness with that part's Fu. It then builds a check
 * object from the joint's units, the report, m_NAStandard and m_DesignSystem, and turns any
 * nonzero result into JointStatus_Fail. All methods read the shared force arrays at nTorsorsIndex:
 * m_dVc, m_dHc and m_dMc on the column side, m_dVb, m_dHb and m_dMb on the base side, and m_dfP
 * and m_dfV for the diagonal. Only presizeBolts changes its inputs: it rewrites fillerData,
 * BoltPattern and the joint's DiagonalBoltsDiameter parameter.
 */
using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = AstSTEELAUTOMATIONLib.eProfCommonData;
namespace CyvaBex
{
    /// <summary>                                                                          
    /// BracingToPlateDesign joint for Steel Automation
    /// </summary>
    public partial class BracingToPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
    {
        /// <summary>
        /// Checks the member-1 angle or end plate against the column-side shear. It works out a
        /// thickness and an effective length from fillerData, takes Fu and Fy from the plate
        /// material or the angle material, and hands them to AngleStrengthCheck.
        /// </summary>
        eJointStatus checkAngleOrPlateOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bWeldedAtMain, bool bEndPlate, int nTorsorsIndex)
        {
            // Starts at 0 and is always overwritten by the Ok/Fail branch before the return.
            eJointStatus status = 0;
            double ThicknessX = 0;
            double LengthX = 0;
            if (bEndPlate)
            {
                // For an end plate, the thickness comes straight from fillerData and no profile is
                // looked up.
                ThicknessX = fillerData.dThicknessPWBM1; //endplate or angle
            }
            else
            {
                // For angles, the thickness is the t1 value of the section type and size chosen
                // for member 1.
                ProfType XProfile = new ProfTypeClass();
                XProfile.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);

                ThicknessX = XProfile.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.know_t1); //endplate or angle
            }

            int i;
            // For connection types 3, 4 and 5, the length spans both edge distances plus the gaps
            // between bolts. Example: edges 40 and 40 with 3 bolts at 70 spacing gives 40 + 40 + 2
            // * 70 = 220.
            if ((fillerData.nConnectionAtMember1 == 5) || (fillerData.nConnectionAtMember1 == 4) || (fillerData.nConnectionAtMember1 == 3)) //EndPlate_BaseFoot or EndPlate_WeldedAtMember or EndPlate_BoltedAtMember
                LengthX = fillerData.dEdgeDistance2C_BB_BW_WB_M1 + fillerData.dEdgeDistance1C_BB_BW_WB_M1 + ((fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1) * fillerData.dSpacingC_BB_BW_WB_M1);
            else if (fillerData.nConnectionAtMember1 == 2) //Angle_BaseFoot
            {
                // For type 2, the length is the sum of the intermediate row distances. Rows {60,
                // 60} give 120, and an empty array leaves LengthX at 0.
                if (BoltPattern.IntermedDistRows.Length > 0)
                {
                    for (i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    {
                        LengthX = LengthX + BoltPattern.IntermedDistRows[i];
                    }
                }
            }
            else
            {
                // For any other connection type, the layout flag chooses the length: 0 uses the
                // gusset height, 1 uses the explicit height from fillerData, and any other value
                // adds both height offsets to the gusset height.
                if (fillerData.nHeightLayoutPWBM1 == 0)
                    LengthX = m_dGussetHeight;
                else if (fillerData.nHeightLayoutPWBM1 == 1)
                    LengthX = fillerData.dHeightPWBM1;
                else
                    LengthX = m_dGussetHeight + fillerData.dHeightOffset1PWBM1 + fillerData.dHeightOffset2PWBM1;
            }

            double dFu4Angle = 0;
            double dFy4Angle = 0;
            // Fu and Fy follow the same choice as the thickness, so the check always uses one
            // material for both.
            dFu4Angle = bEndPlate ? m_PlateMaterial.Fu : m_AngleMaterial.Fu;
            dFy4Angle = bEndPlate ? m_PlateMaterial.Fy : m_AngleMaterial.Fy;

            // HeightT is the flange width b1 of input object 0. The cast to IBeam throws
            // InvalidCastException if that object is not a beam.
            double HeightT = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.know_b1);

            // The plate counts as being on the additional object unless it is welded to the main
            // member.
            bool bEndPlateOnAdditonalObject = true;
            if (bWeldedAtMain)
                bEndPlateOnAdditonalObject = false;


            // Opens a new report section, so everything AngleStrengthCheck writes is grouped under
            // the angle/end plate heading.
            Report.AddSection(Prompts.Instance["JCheck_AngleOrEndPlate"]);

            AngleStrengthCheck AngleCheck = new AngleStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, ThicknessX, HeightT, bEndPlateOnAdditonalObject, LengthX, dFu4Angle, dFy4Angle, true);

            // An end plate counts as one object. For angles, a zero angle count in fillerData
            // means 2 identical objects and any other value means 1.
            if (bEndPlate)
                AngleCheck.NumberOfIdenticalConnObjs = 1;
            else
                AngleCheck.NumberOfIdenticalConnObjs = fillerData.nNumberOfAnglesC_BB_BW_WB_M1 ==0 ?  2:1; //internal member

            AngleCheck.UseSubSections = true;

            // Only the column-side shear m_dVc at this torsor index is passed to the check. Any
            // nonzero result, cast to int, is a failure.
            if ((int)AngleCheck.Check(m_dVc[nTorsorsIndex]) != 0)
                status = eJointStatus.JointStatus_Fail;
            else
                status = eJointStatus.JointStatus_Ok;

            return status;
        }

        /// <summary>
        /// Base-plate counterpart of checkAngleOrPlateOnColumn. It reads the member-2 fields and
        /// checks against the base-side shear m_dVb.
        /// </summary>
        eJointStatus checkAngleOrPlateOnBasePlate(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bWeldedAtMain, bool bEndPlate, int nTorsorsIndex)
        {
            eJointStatus status = 0;
            double ThicknessX = 0;
            double LengthX = 0;
            if (bEndPlate)
                ThicknessX = fillerData.dThicknessPWBM2;
            else
            {
                ProfType XProfile = new ProfTypeClass();
                XProfile.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M2, fillerData.sSectionSizeC_BB_BW_WB_M2);

                ThicknessX = XProfile.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.know_t1);
            }


            int i;
            // Uses the same edge-plus-spacing formula as the column side, with member-2 edge
            // distances, bolt count and spacing.
            if ((fillerData.nConnectionAtMember2 == 5) || (fillerData.nConnectionAtMember2 == 4) || (fillerData.nConnectionAtMember2 == 3)) //EndPlate_BaseFoot or EndPlate_WeldedAtMember or EndPlate_BoltedAtMember
                LengthX = fillerData.dEdgeDistance2C_BB_BW_WB_M2 + fillerData.dEdgeDistance1C_BB_BW_WB_M2 + ((fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1) * fillerData.dSpacingC_BB_BW_WB_M2);
            else if (fillerData.nConnectionAtMember2 == 2) //Angle_BaseFoot
            {
                // For type 2, the length is again the sum of the intermediate row distances, or 0
                // if there are none.
                if (BoltPattern.IntermedDistRows.Length > 0)
                {
                    for (i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                    {
                        LengthX = LengthX + BoltPattern.IntermedDistRows[i];
                    }
                }
            }
            else
            {
                // Unlike the column side, these layouts start from the gusset width, and layout 2
                // subtracts both offsets. Example: width 400 with offsets 20 and 30 gives 350.
                if (fillerData.nHeightLayoutPWBM2 == 0)
                    LengthX = m_dGussetWidth;
                else if (fillerData.nHeightLayoutPWBM2 == 1)
                    LengthX = fillerData.dHeightPWBM2;
                else
                    LengthX = m_dGussetWidth - fillerData.dHeightOffset1PWBM2 - fillerData.dHeightOffset2PWBM2;
            }

            double dFu4Angle = 0;
            double dFy4Angle = 0;
            dFu4Angle = bEndPlate ? m_PlateMaterial.Fu : m_AngleMaterial.Fu;
            dFy4Angle = bEndPlate ? m_PlateMaterial.Fy : m_AngleMaterial.Fy;

            // HeightT is still the flange width of input object 0 (the column), the same value the
            // column-side check uses.
            double HeightT = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.know_b1);

            bool bEndPlateOnAdditonalObject = true;
            if (bWeldedAtMain)
                bEndPlateOnAdditonalObject = false;


            Report.AddSection(Prompts.Instance["JCheck_AngleOrEndPlate"]);

            AngleStrengthCheck AngleCheck = new AngleStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, ThicknessX, HeightT, bEndPlateOnAdditonalObject, LengthX, dFu4Angle, dFy4Angle, true);

            // Same object count rule as the column side, applied to the member-2 angle count.
            if (bEndPlate)
                AngleCheck.NumberOfIdenticalConnObjs = 1;
            else
                AngleCheck.NumberOfIdenticalConnObjs = fillerData.nNumberOfAnglesC_BB_BW_WB_M2 ==0 ? 2 : 1;

            AngleCheck.UseSubSections = true;

            // Checks against the base-side shear m_dVb at the same torsor index.
            if ((int)AngleCheck.Check(m_dVb[nTorsorsIndex]) != 0)
                status = eJointStatus.JointStatus_Fail;
            else
                status = eJointStatus.JointStatus_Ok;

            return status;
        }

        /// <summary>
        /// Checks the bolts joining the diagonal to the gusset under the diagonal's axial force
        /// m_dfP and shear m_dfV.
        /// </summary>
        eJointStatus checkBolts(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus status;
            double[] dFu = new double[2];
            double[] dPlateThickness = new double[2];

            // Index 0 is the gusset (its thickness with the plate Fu). Index 1 is the diagonal
            // (input object 2's t1 with the diagonal Fu).
            dPlateThickness[0] = fillerData.dGussetThickness;
            dPlateThickness[1] = ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.know_t1); //Diagonal thickness

            dFu[0] = m_PlateMaterial.Fu;
            dFu[1] = m_DiagonalMaterial.Fu;

            int nNumberOfIdenticalObjects = 1;
            // Only nCentered == 2 doubles the object count. Every other value keeps it at 1.
            if (fillerData.nCentered == 2)
                nNumberOfIdenticalObjects = 2; //Diagonal member is double if CENTERED = double 

            //Bolt check
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);

            // The false flag here matches checkBoltsOnGusset and presizeBolts. Only the base plate
            // and column checks pass true.
            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dFu, dPlateThickness, false, 0);
            BoltCheck.ThreadCondition = m_BoltThreadCondition; //use only shear area or shear+tension area based on design code
            // The bolt standard is read from the DiagonalBoltsStandard joint parameter, falling
            // back to the default string when it is not set.
            BoltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "DiagonalBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            BoltCheck.NumberOfIdenticalConnObjs = nNumberOfIdenticalObjects;
            BoltCheck.UseElasticMethod = m_nBoltCheckMethod;

            // A negative or zero axial force (compression or none) marks the bolts as shear only.
            // The magnitude is still passed, so P = -50 sets the flag and gives 50 to the check.
            if ((m_dfP[nTorsorsIndex] < 0) || (Utils.Equals(m_dfP[nTorsorsIndex], 0)))
                BoltCheck.OnlyShearForceExists = true;

            // The absolute axial force fills the first two arguments and the shear fills the last
            // two.
            if ((int)BoltCheck.Check(System.Math.Abs(m_dfP[nTorsorsIndex]), System.Math.Abs(m_dfP[nTorsorsIndex]), m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) != 0)
                status = eJointStatus.JointStatus_Fail;
            else
                status = eJointStatus.JointStatus_Ok;


            return status;
        }

        /// <summary>
        /// Checks the bolts between the angles and the gusset. bFromColumnConnection chooses both
        /// the member-1 or member-2 section and the column-side or base-side forces.
        /// </summary>
        eJointStatus checkBoltsOnGusset(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern,bool bFromColumnConnection, int nTorsorsIndex)
        {
            // Starts as Ok and can only change to Fail, so a check that passes returns Ok without
            // any further assignment.
            eJointStatus status = eJointStatus.JointStatus_Ok;

            double[] dPlateThickness = new double[2];
            double[] dFu = new double[2];

            ProfType XProfile = new ProfTypeClass();
            if (bFromColumnConnection)
                XProfile.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);
            else
                XProfile.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M2, fillerData.sSectionSizeC_BB_BW_WB_M2);

            // Index 0 is the angle (angle Fu with the section's t1). Index 1 is the gusset.
            dFu[0] = m_AngleMaterial.Fu;
            dFu[1] = m_PlateMaterial.Fu;

            dPlateThickness[0] = XProfile.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.know_t1);
            dPlateThickness[1] = fillerData.dGussetThickness;

            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dFu, dPlateThickness, false, 0);
            BoltCheck.BoltCheckingOnAdditionalObject = true; //*for angles
            // A zero angle count for the chosen member means 2 identical objects, otherwise 1.
            if (bFromColumnConnection)
                BoltCheck.NumberOfIdenticalConnObjs = fillerData.nNumberOfAnglesC_BB_BW_WB_M1 ==0 ? 2 : 1;
            else
                BoltCheck.NumberOfIdenticalConnObjs = fillerData.nNumberOfAnglesC_BB_BW_WB_M2 ==0 ? 2 : 1;

            // Clears the top and left offsets for both parts before the check runs.
            BoltCheck.BoltVerticalTopOffset[0] = 0;
            BoltCheck.BoltVerticalTopOffset[1] = 0;
            BoltCheck.BoltHorizontalLeftOffset[0] = 0;
            BoltCheck.BoltHorizontalLeftOffset[1] = 0;

            BoltCheck.ThreadCondition = m_BoltThreadCondition; //use only shear area or shear+tension area based on design code
            // Member-side bolts read MemberBoltsStandard, not the diagonal standard.
            BoltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));

            BoltCheck.UseElasticMethod = m_nBoltCheckMethod;
            BoltCheck.BoltsOnGusset = true;

            if (bFromColumnConnection)
            {
                // Compression or zero horizontal force means shear only, as in checkBolts.
                if ((m_dHc[nTorsorsIndex] < 0) || Utils.Equals(m_dHc[nTorsorsIndex], 0))
                    BoltCheck.OnlyShearForceExists = true;   //Compression or no force

                BoltCheck.Moment = m_dMc[nTorsorsIndex];

                // The first argument is the resultant of shear and horizontal force, so V = 30 and
                // H = 40 give 50. The signed H and the shear V follow as separate arguments, and
                // the side's moment is set beforehand.
                if ((int)BoltCheck.Check(System.Math.Sqrt((m_dVc[nTorsorsIndex] * m_dVc[nTorsorsIndex]) + (m_dHc[nTorsorsIndex] * m_dHc[nTorsorsIndex])),
                     m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) != 0)
                    status = eJointStatus.JointStatus_Fail;
            }
            else
            {
                // Same steps as the column branch, using the base-side force arrays.
                if ((m_dHb[nTorsorsIndex] < 0) || Utils.Equals(m_dHb[nTorsorsIndex], 0))
                    BoltCheck.OnlyShearForceExists = true;   //Compression or no force

                BoltCheck.Moment = m_dMb[nTorsorsIndex];

                if ((int)BoltCheck.Check(System.Math.Sqrt((m_dVb[nTorsorsIndex] * m_dVb[nTorsorsIndex]) + (m_dHb[nTorsorsIndex] * m_dHb[nTorsorsIndex])),
                    m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dVb[nTorsorsIndex]) != 0)
                    status = eJointStatus.JointStatus_Fail;
            }

            return status;

        }

        /// <summary>
        /// Checks the bolts that fix the member-2 end plate or angle to the base plate. It runs a
        /// spacing check, a moment (T-stub) check and a bearing check, and fails if any of them
        /// fails.
        /// </summary>
        eJointStatus checkBoltsOnBasePlate(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern,
                                                 double dLeftOffset, double dRightOffset, double dAngleThickness, bool bEndPlate, int nTorsorsIndex)
        {
            eJointStatus status = eJointStatus.JointStatus_Ok;

            double[] dPlateThickness = new double[2];
            double[] dFu = new double[2];

            // Index 0 is the end plate or angle. Index 1 is the base plate, whose thickness
            // depends on its kind and rotation below.
            dFu[0] = bEndPlate ? m_PlateMaterial.Fu : m_AngleMaterial.Fu;
            dFu[1] = m_BasePlateMaterial.Fu;

            // dAngleThickness from the caller is used only when bEndPlate is false.
            dPlateThickness[0] = bEndPlate ? fillerData.dThicknessPWBM2 : dAngleThickness;

            //base plate normally is a channel
            //but plate also possible
            //rotation of 90ｰ type: HEA,HEB,HEM with column rotation 0 and 180 ｰ!

            bool bRotated;  //is column or base plate rotated? Only base plate could be rotated
            // bRotated compares input object 0 with the diagonal (object 2). It is used only as
            // the last constructor argument of the moment check, in negated form.
            Utils.isMainBeamRotated(((IBeam)m_joint.InputObjects[0]), ((IBeam)m_joint.InputObjects[2]), out bRotated, true);
            // *new state: if column is a profile, original flange width is th ebase plate thickness regardless of orientation! 

            bool bPlateRotated;
            // If object 1 is a plate, its own thickness is used. Otherwise its orientation
            // relative to the diagonal decides between t2 (not rotated) and t1 (rotated).
            if(m_joint.InputObjects[1].IsKindOf(eClassType.StressPlate))
                dPlateThickness[1] = ((IPlate)m_joint.InputObjects[1]).Thickness;
            else
            {
                Utils.isMainBeamRotated(((IBeam)m_joint.InputObjects[1]), ((IBeam)m_joint.InputObjects[2]), out bPlateRotated, true);//over the web or over the flange
                if (!bPlateRotated)
                    dPlateThickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.know_t2);
                else
                    dPlateThickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.know_t1);
            }

            //moment is calculated based on on column flange as BoltStrengthCheckMomentEndPlate is for internal members
            double dAlfaT;
            int nNumberOfIdenticalObjects, nEndPlateIsFlange2;
            // The three outputs (alfa factor, identical object count, flange flag) feed only the
            // moment check constructor.
            computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dAlfaT, out nNumberOfIdenticalObjects, out nEndPlateIsFlange2);

            // The moment check gets the thickness array but not dFu.
            BoltStrengthCheck_MomentEndPlate BoltCheck_Moment = new BoltStrengthCheck_MomentEndPlate(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dPlateThickness,
              dAlfaT, nNumberOfIdenticalObjects, nEndPlateIsFlange2, 0, !bRotated);


            // The true flag here is shared only with checkBoltsOnColumn. The other bolt checks in
            // this class pass false.
            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dFu, dPlateThickness, true, 0);

            BoltCheck_Moment.BoltStandard = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            BoltCheck_Moment.SecBeamWidth = ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.know_b2);
            // Left and right offsets from the caller are set on index 1 of the moment check only.
            // The plain BoltCheck has its offsets cleared below.
            BoltCheck_Moment.BoltHorizontalRightOffset[1] = dRightOffset;
            BoltCheck_Moment.BoltHorizontalLeftOffset[1] = dLeftOffset;


            BoltCheck.BoltCheckingOnAdditionalObject = true; //*for angles
            // An end plate counts as one object. With angles, a zero member-2 angle count means 2.
            if (bEndPlate)
                BoltCheck.NumberOfIdenticalConnObjs = 1;
            else
                BoltCheck.NumberOfIdenticalConnObjs = fillerData.nNumberOfAnglesC_BB_BW_WB_M2 ==0 ? 2 : 1;

            BoltCheck.BoltVerticalTopOffset[0] = 0;
            BoltCheck.BoltVerticalTopOffset[1] = 0;
            BoltCheck.BoltHorizontalLeftOffset[0] = 0;
            BoltCheck.BoltHorizontalLeftOffset[1] = 0;

            BoltCheck.ThreadCondition = m_BoltThreadCondition; //use only shear area or shear+tension area based on design code
            BoltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            BoltCheck.BoltsOnBasePlate = true;



            // The three checks run in sequence and status is ORed, so a failure is kept and the
            // later checks still run.
            if (BoltCheck.VerifyConditions() != 0) //spacing
                status = eJointStatus.JointStatus_Fail;
            // The moment check receives the base-side moment, horizontal force and shear at this
            // torsor index.
            if ((int)BoltCheck_Moment.Check(m_dMb[nTorsorsIndex], m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex]) != 0) //For the "T" effect, use vertical shears only
                status |= eJointStatus.JointStatus_Fail;
            // Bearing receives the base-side shear with a zero second argument, the horizontal
            // force, and the shear twice more.
            if (BoltCheck.BoltBearingVerification(m_dVb[nTorsorsIndex], 0, m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dVb[nTorsorsIndex]) != 0)
                status |= eJointStatus.JointStatus_Fail;

            return status;
        }

        /// <summary>
        /// Column counterpart of checkBoltsOnBasePlate. It uses member-1 thickness and angle count,
        /// the column material and the column-side forces.
        /// </summary>
        eJointStatus checkBoltsOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, 
                    double dLeftOffset, double dRightOffset, double dAngleThickness,bool bEndPlate, int nTorsorsIndex)
        {
            eJointStatus status = eJointStatus.JointStatus_Ok;
            double[] dPlateThickness = new double[2];
            double[] dFu = new double[2];

            // Index 1 takes the column material's Fu.
            dFu[0] = bEndPlate ? m_PlateMaterial.Fu : m_AngleMaterial.Fu;
            dFu[1] = m_ColumnMaterial.Fu;

            dPlateThickness[0] = bEndPlate ? fillerData.dThicknessPWBM1 : dAngleThickness;

            //column normally is a profile
            //but could be plate for a main beam as secondary
            //rotation of 90ｰ type: HEA,HEB,HEM with column rotation 0 and 180 ｰ!

            bool bRotatedColumn;  //is column or base plate rotated? Only base plate could be rotated
            // bRotatedColumn decides between the column's t2 and t1 flange values for index 1.
            Utils.isMainBeamRotated(((IBeam)m_joint.InputObjects[0]), ((IBeam)m_joint.InputObjects[2]), out bRotatedColumn, true);

            bool bRotatedPlate;
            // Called with the same objects as the line above, so bRotatedPlate gets the same
            // value. It is used only, negated, in the moment check constructor.
            Utils.isMainBeamRotated(((IBeam)m_joint.InputObjects[0]), ((IBeam)m_joint.InputObjects[2]), out bRotatedPlate, true);

            // An unrotated column gives t2 and a rotated one gives t1, the same rule as a profiled
            // base plate.
            if (!bRotatedColumn)
                dPlateThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.know_t2);
            else
                dPlateThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.know_t1);
            //for beams same rotation as column


            double dAlfaT;
            int nNumberOfIdenticalObjects, nEndPlateIsFlange2;
            // Fills the alfa factor, object count and flange flag that the moment check
            // constructor needs, as in the base-plate check.
            computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dAlfaT, out nNumberOfIdenticalObjects, out nEndPlateIsFlange2);

            BoltStrengthCheck_MomentEndPlate BoltCheck_Moment = new BoltStrengthCheck_MomentEndPlate(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dPlateThickness,
                                                                                                     dAlfaT, nNumberOfIdenticalObjects, nEndPlateIsFlange2, 0, !bRotatedPlate);

            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dFu, dPlateThickness, true, 0);

            BoltCheck_Moment.BoltStandard = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            BoltCheck_Moment.SecBeamWidth = ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.know_b2);
            // The caller's offsets go to index 1 of the moment check only.
            BoltCheck_Moment.BoltHorizontalRightOffset[1] = dRightOffset;
            BoltCheck_Moment.BoltHorizontalLeftOffset[1] = dLeftOffset;

            BoltCheck.BoltCheckingOnAdditionalObject = true; //*for angles
            // The same angle-count rule, applied to member 1.
            if (bEndPlate)
                BoltCheck.NumberOfIdenticalConnObjs = 1;
            else
                BoltCheck.NumberOfIdenticalConnObjs = fillerData.nNumberOfAnglesC_BB_BW_WB_M1 ==0 ? 2 : 1;

            BoltCheck.BoltVerticalTopOffset[0] = 0;
            BoltCheck.BoltVerticalTopOffset[1] = 0;
            BoltCheck.BoltHorizontalLeftOffset[0] = 0;
            BoltCheck.BoltHorizontalLeftOffset[1] = 0;

            BoltCheck.ThreadCondition = m_BoltThreadCondition; //use only shear area or shear+tension area based on design code
            BoltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));


            // Spacing, moment and bearing checks run in the same order as the base-plate check,
            // and the results are ORed into status.
            if (BoltCheck.VerifyConditions() != 0) //spacing
                status = eJointStatus.JointStatus_Fail;
            // Uses the column-side moment, horizontal force and shear.
            if ((int)BoltCheck_Moment.Check(m_dMc[nTorsorsIndex], m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex]) != 0)
                status |= eJointStatus.JointStatus_Fail;
            // Bearing receives the column-side shear with a zero second argument, the horizontal
            // force, and the shear twice more.
            if (BoltCheck.BoltBearingVerification(m_dVc[nTorsorsIndex], 0, m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) != 0)
                status |= eJointStatus.JointStatus_Fail;



            return status;
        }

        /// <summary>
        /// 
        ///  Function calculates the preliminary bolt diameter for shear, Shear+ Bearing.edge disatnce etc
        /// </summary>
        /// <returns>eJointStatus</returns>
        eJointStatus presizeBolts(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Starts as Fail so the loop runs at least once.
            eJointStatus status = eJointStatus.JointStatus_Fail;

            double[] dFu = new double[2];
            double[] dPlateThickness = new double[2];
            dPlateThickness[0] = fillerData.dGussetThickness;
            dPlateThickness[1] = ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.know_t1); //Diagonal thickness

            dFu[0] = m_PlateMaterial.Fu;
            dFu[1] = m_DiagonalMaterial.Fu;
            // Keeps the incoming diameter so it can be restored if no size passes.
            double dOldBoltDiameter = fillerData.dBoltDiameter;

            bool bResult = true;
            // Standard, set and material together decide which next diameter is available.
            string sDiagonalBoltStandard = (string)Utils.getJointParameter(m_joint, "DiagonalBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            string sDiagonalBoltSet = (string)Utils.getJointParameter(m_joint, "DiagonalBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            string sDiagonalBoltMaterial = (string)Utils.getJointParameter(m_joint, "DiagonalBoltsMaterial", Utils.getDefaultSTR("C401_Material"));

            // Trial checks write into this separate report, so failed iterations never reach the
            // caller's Report.
            JointDesignReport r = new JointDesignReport(new UnitsManager(m_joint.Units));
            r.Name = Prompts.Instance["CurrentReport"];

            //Bolt pre-check
            while ((status != eJointStatus.JointStatus_Ok) && (bResult != false))
            {
                // The pattern is rebuilt from fillerData on every pass, so it picks up the
                // diameter written at the end of the previous pass.
                getBoltPattern(ref fillerData, out BoltPattern, false);
                r.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                // Capacity values are reset on each pass so that one trial's values do not carry
                // into the next.
                r.ConnectionCapacity.resetValues();

                BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), r, m_NAStandard, m_DesignSystem, BoltPattern, dFu, dPlateThickness, false, 0);
                BoltCheck.UsedForChecking = false; //check for maximum initial capacity
                BoltCheck.ThreadCondition = m_BoltThreadCondition;//use only shear area or shear+tension area based on design code
                BoltCheck.BoltStandard = sDiagonalBoltStandard;
                // Same object count rule as checkBolts.
                BoltCheck.NumberOfIdenticalConnObjs = fillerData.nCentered == 2 ? 2 : 1; //Diagonal member is double if CENTERED = double 
                BoltCheck.UseElasticMethod = m_nBoltCheckMethod;

                // A compressive or zero axial force means shear only. The check still gets the
                // magnitude.
                if ((m_dfP[nTorsorsIndex] < 0) || Utils.Equals(m_dfP[nTorsorsIndex], 0))
                    BoltCheck.OnlyShearForceExists = true;
                if ((int)BoltCheck.Check(System.Math.Abs(m_dfP[nTorsorsIndex]), System.Math.Abs(m_dfP[nTorsorsIndex]), m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) != 0)
                    status = eJointStatus.JointStatus_Fail;
                else
                    status = eJointStatus.JointStatus_Ok;

                // On failure, the next available size after the current fillerData diameter is
                // stored in the pattern, the joint parameter and fillerData. When bResult comes
                // back false there is no larger size and the loop ends.
                if (status != eJointStatus.JointStatus_Ok)
                {
                    double nActBoltDiameter = fillerData.dBoltDiameter;

                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sDiagonalBoltStandard, sDiagonalBoltSet, sDiagonalBoltMaterial, nActBoltDiameter, out bResult);

                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "DiagonalBoltsDiameter");
                    fillerData.dBoltDiameter = BoltPattern.BoltDiameter;
                }
            }

            // If no size passed, the old diameter is written back to both the joint parameter and
            // fillerData. Otherwise the passing diameter is kept in both.
            if (status != eJointStatus.JointStatus_Ok)
            {
                m_joint.SetJointParam(dOldBoltDiameter, "DiagonalBoltsDiameter");
                fillerData.dBoltDiameter = dOldBoltDiameter;
            }
            else
            {
                fillerData.dBoltDiameter = BoltPattern.BoltDiameter;
                //save fit below; save here too*
                m_joint.SetJointParam(fillerData.dBoltDiameter, "DiagonalBoltsDiameter");
            }

            //Check with prefered bolt diameter ==========================================================================================

            getBoltPattern(ref fillerData, out BoltPattern, false);
            // The pattern is then rebuilt from the final diameter and checked again with
            // UsedForChecking set to true, on the same scratch report.
            r.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            r.ConnectionCapacity.resetValues();
            BoltStrengthCheck BoltCheck2 = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), r, m_NAStandard, m_DesignSystem, BoltPattern, dFu, dPlateThickness, false, 0);
            BoltCheck2.UsedForChecking = true; //check if preferred capacity is achieved
            BoltCheck2.ThreadCondition = m_BoltThreadCondition;//use only shear area or shear+tension area based on design code
            BoltCheck2.BoltStandard = sDiagonalBoltStandard;
            BoltCheck2.NumberOfIdenticalConnObjs = fillerData.nCentered == 2 ? 2 : 1;
            BoltCheck2.UseElasticMethod = m_nBoltCheckMethod;

            // Same shear-only rule and force arguments as the loop, so the two checks differ only
            // in UsedForChecking.
            if ((m_dfP[nTorsorsIndex] < 0) || Utils.Equals(m_dfP[nTorsorsIndex], 0))
                BoltCheck2.OnlyShearForceExists = true;
            if ((int)BoltCheck2.Check(System.Math.Abs(m_dfP[nTorsorsIndex]), System.Math.Abs(m_dfP[nTorsorsIndex]), m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) != 0)
                status = eJointStatus.JointStatus_Fail;
            else
                status = eJointStatus.JointStatus_Ok;


            // Copies the capacity values from the scratch report. It then appends a chapter to
            // Report and replaces it with the scratch report's last chapter, so only the final
            // check's chapter is shown.
            Report.ConnectionCapacity.setNecessaryValuesFrom(r.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = r.Chapter[r.Chapter.Length - 1];
            // Returns the result of the second check, which can differ from the result of the
            // loop.
            return status;
        }
    }
}
