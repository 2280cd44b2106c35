/*
 * Presizes the bolts of a bracing-to-plate connection by trying bolt diameters, smallest first,
 * until the strength checks pass. One routine does this for the bolts between the gusset and the
 * column or base plate, the other for the bolts on the column. Each builds a bolt pattern from
 * fillerData, runs the checks against one load set picked by nTorsorsIndex, and on failure moves
 * to the next available diameter from the configured standard, set and material. The diameter is
 * kept in both fillerData and the joint parameter "MemberBoltsDiameter". Each routine builds its
 * own report and copies only its last chapter into the caller's report.
 */
namespace CyvaBex
{
	using AstSTEELAUTOMATIONLib;
	using DSCPROFILESACCESSCOMLib;
	using System;

	public partial class BracingToPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
	{
		/// <summary>
		/// Sizes the gusset bolts for one load set and returns the result of the last check.
		/// bFromColumnConnection picks the column-side data (M1 fields, m_dVc/m_dHc/m_dMc) or the
		/// base-plate data (M2 fields, m_dVb/m_dHb/m_dMb). BoltPattern is always replaced, and
		/// fillerData.dMemberBoltsDiameter and the joint parameter are left at either the passing
		/// diameter or the original one.
		/// </summary>
		private eJointStatus presizeBoltsOnGusset(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, bool bFromColumnConnection, int nTorsorsIndex)
		{
			eJointStatus status = 0;

			double dVDistFromBottomLimitAtBeam, dVDistFromTopLimitAtBeam, TotalLength;
			// The standard, set and material are read once before the loop because every call to
			// getNextAvailableBoltDiameter searches within this same bolt family.
			string standard = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			string set = (string)Utils.getJointParameter(m_joint, "MemberBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
			string material = (string)Utils.getJointParameter(m_joint, "MemberBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
			// Kept so the starting diameter can be restored if no diameter in the family passes.
			double dOriginalBoltsDiameter = fillerData.dMemberBoltsDiameter;

			// The two arrays are paired by index: entry 0 describes the connected member's flange
			// and the angle material, entry 1 the gusset plate and the plate material.
			double[] newThickness = new double[2];
			double[] materialsFus = new double[2];

			DSCPROFILESACCESSCOMLib.ProfType profTy = new DSCPROFILESACCESSCOMLib.ProfType();
			if (bFromColumnConnection)
				profTy.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);
			else
				profTy.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M2, fillerData.sSectionSizeC_BB_BW_WB_M2);

			materialsFus[0] = m_AngleMaterial.Fu;
			materialsFus[1] = m_PlateMaterial.Fu;

			// The profile is built from the M1 or M2 section type and size above, so this is the
			// flange thickness of that member's section.
			newThickness[0] = profTy.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.eProfFlangeThickness);
			newThickness[1] = fillerData.dGussetThickness;

			string sReportTitle = Prompts.Instance["JCheck_ColumnGuss"];
			if (bFromColumnConnection == false)
				sReportTitle = Prompts.Instance["JCheck_BasePlateGuss"];

			bool bFound = true;

			// The attempts are written to a separate report so that only the final one reaches the
			// caller's Report.
			JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
			Report2.Name = Prompts.Instance["CurrentReport"];

			// Ends on the first passing check or when getNextAvailableBoltDiameter reports through
			// bFound that no larger diameter exists.
			while((status != eJointStatus.eJStatusSuccess) && (bFound != false))
			{
				// Each attempt adds a new chapter and resets the capacity values, so the last
				// chapter and the capacities always belong to the latest attempt.
				Report2.AddChapter(sReportTitle);
				Report2.ConnectionCapacity.resetValues();

				if (bFromColumnConnection)
					this.getBoltPatternOnGussetAtColum(ref fillerData, out BoltPattern, false, out TotalLength, out dVDistFromTopLimitAtBeam, out dVDistFromBottomLimitAtBeam);
				else
					this.getBoltPatternOnGussetAtBasePlate(ref fillerData, out BoltPattern, false, out TotalLength, out dVDistFromTopLimitAtBeam, out dVDistFromBottomLimitAtBeam);

				// A new checker is built on each pass because it takes the BoltPattern that was
				// just rebuilt for the current diameter.
				BoltStrengthCheck checkData = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPattern, materialsFus, newThickness, false, 0.0);
				checkData.BoltCheckingOnAdditionalObject = true;

				// Two identical connection objects are assumed when the member has no angles, and
				// one otherwise.
				if (bFromColumnConnection)
					checkData.NumberOfIdenticalConnObjs = ((fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0) ? 2 : 1);
				else
					checkData.NumberOfIdenticalConnObjs = ((fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0) ? 2 : 1);

				checkData.BoltVerticalTopOffset[0] = 0.0;
				checkData.BoltVerticalTopOffset[1] = 0.0;
				checkData.BoltHorizontalLeftOffset[0] = 0.0;
				checkData.BoltHorizontalLeftOffset[1] = 0.0;

				checkData.ThreadCondition = m_BoltThreadCondition;
				checkData.BoltStandard = standard;
				checkData.UseElasticMethod = m_nBoltCheckMethod;
				checkData.BoltsOnGusset = true;
				checkData.UsedForChecking = false;

				if (bFromColumnConnection == true)
				{
					// A horizontal force that is zero or negative is treated as a shear-only case.
					// Utils.Equals catches values that are only close to zero.
					if ((m_dHc[nTorsorsIndex] < 0.0) || Utils.Equals(m_dHc[nTorsorsIndex], 0.0))
						checkData.OnlyShearForceExists = true;
					checkData.Moment = m_dMc[nTorsorsIndex];

					// The first argument is the resultant of the vertical and horizontal forces.
					// For example, V = 30 and H = 40 give sqrt(900 + 1600) = 50. A zero result
					// from Check maps to success, and any other value maps to failure.
					status = (checkData.Check(Math.Sqrt(m_dVc[nTorsorsIndex] * m_dVc[nTorsorsIndex] + m_dHc[nTorsorsIndex] * m_dHc[nTorsorsIndex]), m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				}
				else
				{
					if ((m_dHb[nTorsorsIndex] < 0.0) || Utils.Equals(m_dHb[nTorsorsIndex], 0.0))
						checkData.OnlyShearForceExists = true;
					checkData.Moment = m_dMb[nTorsorsIndex];
					status = (checkData.Check(Math.Sqrt(m_dVb[nTorsorsIndex] * m_dVb[nTorsorsIndex] + m_dHb[nTorsorsIndex] * m_dHb[nTorsorsIndex]), m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dVb[nTorsorsIndex]) == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				}

				if (status != eJointStatus.eJStatusSuccess) // Search a new biger diameter until get all verifications ok or until no larger diameters are available
				{
					// The next diameter is searched from the one held in fillerData. Writing the
					// new value back to fillerData lets the next pass, and the next search, start
					// from it. The joint parameter is updated to match.
					double dCurrBoltDiameter = fillerData.dMemberBoltsDiameter;
					BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(standard, set, material, dCurrBoltDiameter, out bFound);
					m_joint.SetJointParam(BoltPattern.BoltDiameter, "MemberBoltsDiameter");
					fillerData.dMemberBoltsDiameter = BoltPattern.BoltDiameter;
				}
			}

			if (status != eJointStatus.eJStatusSuccess) // Restore original diameter, at least as a safe diameter
			{
				// This branch also runs when the search ran out of diameters. The pattern and
				// check are then rebuilt with the original diameter, so the report and the
				// returned status describe that diameter and not the last one tried.
				m_joint.SetJointParam(dOriginalBoltsDiameter, "MemberBoltsDiameter");
				fillerData.dMemberBoltsDiameter = dOriginalBoltsDiameter;

				Report2.AddChapter(sReportTitle);
				Report2.ConnectionCapacity.resetValues();

				if (bFromColumnConnection)
					this.getBoltPatternOnGussetAtColum(ref fillerData, out BoltPattern, false, out TotalLength, out dVDistFromTopLimitAtBeam, out dVDistFromBottomLimitAtBeam);
				else
					this.getBoltPatternOnGussetAtBasePlate(ref fillerData, out BoltPattern, false, out TotalLength, out dVDistFromTopLimitAtBeam, out dVDistFromBottomLimitAtBeam);

				BoltStrengthCheck checkData = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPattern, materialsFus, newThickness, false, 0.0);
				checkData.BoltCheckingOnAdditionalObject = true;

				if (bFromColumnConnection)
					checkData.NumberOfIdenticalConnObjs = ((fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0) ? 2 : 1);
				else
					checkData.NumberOfIdenticalConnObjs = ((fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0) ? 2 : 1);

				checkData.BoltVerticalTopOffset[0] = 0.0;
				checkData.BoltVerticalTopOffset[1] = 0.0;
				checkData.BoltHorizontalLeftOffset[0] = 0.0;
				checkData.BoltHorizontalLeftOffset[1] = 0.0;

				checkData.ThreadCondition = m_BoltThreadCondition;
				checkData.BoltStandard = standard;
				checkData.UseElasticMethod = m_nBoltCheckMethod;
				checkData.BoltsOnGusset = true;
				checkData.UsedForChecking = false;

				if (bFromColumnConnection == true)
				{
					if ((m_dHc[nTorsorsIndex] < 0.0) || Utils.Equals(m_dHc[nTorsorsIndex], 0.0))
						checkData.OnlyShearForceExists = true;
					checkData.Moment = m_dMc[nTorsorsIndex];
					status = (checkData.Check(Math.Sqrt(m_dVc[nTorsorsIndex] * m_dVc[nTorsorsIndex] + m_dHc[nTorsorsIndex] * m_dHc[nTorsorsIndex]), m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				}
				else
				{
					if ((m_dHb[nTorsorsIndex] < 0.0) || Utils.Equals(m_dHb[nTorsorsIndex], 0.0))
						checkData.OnlyShearForceExists = true;
					checkData.Moment = m_dMb[nTorsorsIndex];
					status = (checkData.Check(Math.Sqrt(m_dVb[nTorsorsIndex] * m_dVb[nTorsorsIndex] + m_dHb[nTorsorsIndex] * m_dHb[nTorsorsIndex]), m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dVb[nTorsorsIndex]) == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				}
			}
			else
			{
				// On success, BoltPattern holds the diameter that passed. Copying it back keeps
				// fillerData and the joint parameter in line with the pattern.
				fillerData.dMemberBoltsDiameter = BoltPattern.BoltDiameter; // Set the bolt diameter used for verify until overall status is true (last call of this procedure)
                m_joint.SetJointParam(fillerData.dMemberBoltsDiameter, "MemberBoltsDiameter");
			}

			// Only the capacities and the final chapter of Report2 are carried over. Earlier
			// attempts stay out of the caller's report.
			Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
			Report.AddChapter(sReportTitle);
			Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];

			return status;
		}

		/// <summary>
		/// Sizes the bolts on the column for one load set, using the column forces m_dMc, m_dHc and
		/// m_dVc. Each attempt runs a moment end-plate check and a web-shear/bearing check, and
		/// bEndPlate chooses the plate or angle bolt pattern. dLeftOffset, dRightOffset and
		/// BoltPattern come back as rebuilt for the final diameter.
		/// </summary>
		private eJointStatus presizeBoltsOnColumn(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, ref double dLeftOffset, ref double dRightOffset, double dAngleThickness, bool bEndPlate, int nTorsorsIndex)
		{
			eJointStatus status = 0;
			eJointStatus finalStatus = 0;

			string standard = (string)Utils.getJointParameter(m_joint, "MemberBoltsStandard", Utils.getDefaultSTR("C401_Norm"));
			string set = (string)Utils.getJointParameter(m_joint, "MemberBoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
			string material = (string)Utils.getJointParameter(m_joint, "MemberBoltsMaterial", Utils.getDefaultSTR("C401_Material"));
			double dOriginalBoltsDiameter = fillerData.dMemberBoltsDiameter;
			double[] newThickness = new double[2];
			double[] materialsFus = new double[2];

			// The connected part is the plate when bEndPlate is true and the angle otherwise; the
			// column is the second part.
			materialsFus[0] = (bEndPlate == true ? m_PlateMaterial.Fu : m_AngleMaterial.Fu);
			materialsFus[1] = m_ColumnMaterial.Fu;

			bool bMainReferenceBeamIsRotated;
			// The rotation check on input objects 0 and 2 decides which thickness of object 0 the
			// bolts bear on: the flange when it is not rotated, the web when it is.
			Utils.isMainBeamRotated(((IBeam)m_joint.InputObjects[0]), ((IBeam)m_joint.InputObjects[2]), out bMainReferenceBeamIsRotated, true);
			bool bSecReferenceBeamIsRotated;
			Utils.isMainBeamRotated(((IBeam)m_joint.InputObjects[0]), ((IBeam)m_joint.InputObjects[2]), out bSecReferenceBeamIsRotated, true);

			if (bMainReferenceBeamIsRotated == false)
				newThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfFlangeThickness);
			else
				newThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfWebThickness);

			bool bFound = true;

			JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
			Report2.Name = Prompts.Instance["CurrentReport"];

			// Loop exit follows the same rules as in the gusset routine.
			while((status != eJointStatus.eJStatusSuccess) && (bFound != false))
			{
				Report2.AddChapter(Prompts.Instance["JCheck_ColumnEp"]);
				Report2.ConnectionCapacity.resetValues();

				if (bEndPlate == true)
				{
					getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);
				}
				else
				{
					// newThickness[0] is set only after the pattern is built, because in the angle
					// case dAngleThickness is an output of this call.
					getBoltPatternOnColumn_AngleConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset, out dAngleThickness);
				}
				newThickness[0] = (bEndPlate == true ? fillerData.dThicknessPWBM1 : dAngleThickness);

				double dDistanceApplyingTensileFor;
				int nNumOfBoltsAtFlangeTip, nMaxNumOfBoltsRemovedByFillet;
				// The tensile distance and the flange-tip and fillet bolt counts are taken from
				// the freshly built pattern. They must be computed before the end-plate checker,
				// which receives them in its constructor.
				computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dDistanceApplyingTensileFor, out nNumOfBoltsAtFlangeTip, out nMaxNumOfBoltsRemovedByFillet);

				BoltStrengthCheck_MomentEndPlate checkEndPlateData = new BoltStrengthCheck_MomentEndPlate(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPattern, newThickness, dDistanceApplyingTensileFor, nNumOfBoltsAtFlangeTip, nMaxNumOfBoltsRemovedByFillet, 0.0, !bSecReferenceBeamIsRotated);
				BoltStrengthCheck checkWebShearData = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPattern, materialsFus, newThickness, true, 0.0);

				checkEndPlateData.BoltStandard = standard;
				checkEndPlateData.SecBeamWidth = ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfWidth);
				checkEndPlateData.BoltHorizontalRightOffset[1] = dRightOffset;
				checkEndPlateData.BoltHorizontalLeftOffset[1] = dLeftOffset;

				checkWebShearData.BoltCheckingOnAdditionalObject = true;
				// For an end plate the count is always 1. For angles it is 2 when no angles are
				// recorded for M1, and 1 otherwise.
				checkWebShearData.NumberOfIdenticalConnObjs = (bEndPlate == true ? 1 : ((fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0) ? 2 : 1));
				checkWebShearData.UsedForChecking = false;

				checkWebShearData.BoltVerticalTopOffset[0] = 0.0;
				checkWebShearData.BoltVerticalTopOffset[1] = 0.0;
				checkWebShearData.BoltHorizontalLeftOffset[0] = 0.0;
				checkWebShearData.BoltHorizontalLeftOffset[1] = 0.0;

				checkWebShearData.ThreadCondition = m_BoltThreadCondition;
				checkWebShearData.BoltStandard = standard;

				// The result of VerifyConditions is stored in finalStatus but not in the status
				// that drives the loop. Only the end-plate and bearing checks below decide whether
				// a larger diameter is tried.
				status = (checkWebShearData.VerifyConditions() == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				finalStatus = status;

				// Both results are folded into status with a bitwise OR, and that combined value
				// is then OR-ed into finalStatus, so the returned value reflects all three checks
				// of the last pass.
				status = (checkEndPlateData.Check(m_dMc[nTorsorsIndex], m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				status |= (checkWebShearData.BoltBearingVerification(m_dVc[nTorsorsIndex], 0.0, m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				finalStatus |= status;

				// The next diameter is taken from fillerData and written back to both fillerData
				// and the joint parameter, as in the gusset routine.
				if (status != eJointStatus.eJStatusSuccess) // Search a new biger diameter until get all verifications ok or until no larger diameters are available
				{
					double dCurrBoltDiameter = fillerData.dMemberBoltsDiameter;
					BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(standard, set, material, dCurrBoltDiameter, out bFound);
					m_joint.SetJointParam(BoltPattern.BoltDiameter, "MemberBoltsDiameter");
					fillerData.dMemberBoltsDiameter = BoltPattern.BoltDiameter;
				}
			}

			// Rebuilds everything with the original diameter so the returned status and the report
			// chapter describe what the joint keeps.
			if (status != eJointStatus.eJStatusSuccess)  // Restore original diameter, at least as a safe diameter
			{
				m_joint.SetJointParam(dOriginalBoltsDiameter, "MemberBoltsDiameter");
				fillerData.dMemberBoltsDiameter = dOriginalBoltsDiameter;			

				Report2.AddChapter(Prompts.Instance["JCheck_ColumnEp"]);
				Report2.ConnectionCapacity.resetValues();

				if (bEndPlate == true)
				{
					getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);
				}
				else
				{
					getBoltPatternOnColumn_AngleConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset, out dAngleThickness);
				}
				newThickness[0] = (bEndPlate == true ? fillerData.dThicknessPWBM1 : dAngleThickness);

				double dDistanceApplyingTensileFor;
				int nNumOfBoltsAtFlangeTip, nMaxNumOfBoltsRemovedByFillet;
				computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dDistanceApplyingTensileFor, out nNumOfBoltsAtFlangeTip, out nMaxNumOfBoltsRemovedByFillet);

				BoltStrengthCheck_MomentEndPlate checkEndPlateData = new BoltStrengthCheck_MomentEndPlate(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPattern, newThickness, dDistanceApplyingTensileFor, nNumOfBoltsAtFlangeTip, nMaxNumOfBoltsRemovedByFillet, 0.0, !bSecReferenceBeamIsRotated);
				BoltStrengthCheck checkWebShearData = new BoltStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPattern, materialsFus, newThickness, true, 0.0);

				checkEndPlateData.BoltStandard = standard;
				checkEndPlateData.SecBeamWidth = ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfWidth);
				checkEndPlateData.BoltHorizontalRightOffset[1] = dRightOffset;
				checkEndPlateData.BoltHorizontalLeftOffset[1] = dLeftOffset;

				checkWebShearData.BoltCheckingOnAdditionalObject = true;
				checkWebShearData.NumberOfIdenticalConnObjs = (bEndPlate == true ? 1 : ((fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0) ? 2 : 1));
				checkWebShearData.UsedForChecking = false;

				checkWebShearData.BoltVerticalTopOffset[0] = 0.0;
				checkWebShearData.BoltVerticalTopOffset[1] = 0.0;
				checkWebShearData.BoltHorizontalLeftOffset[0] = 0.0;
				checkWebShearData.BoltHorizontalLeftOffset[1] = 0.0;

				checkWebShearData.ThreadCondition = m_BoltThreadCondition;
				checkWebShearData.BoltStandard = standard;

				// In this final pass, status starts from VerifyConditions and all three check
				// results are OR-ed into it.
				status = (checkWebShearData.VerifyConditions() == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				finalStatus = status;
				status |= (checkEndPlateData.Check(m_dMc[nTorsorsIndex], m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				status |= (checkWebShearData.BoltBearingVerification(m_dVc[nTorsorsIndex], 0.0, m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dVc[nTorsorsIndex]) == 0 ? eJointStatus.eJStatusSuccess : eJointStatus.eJStatusFail);
				finalStatus |= status;
			}
			else
			{
				// On success, the passing pattern's diameter is written back so fillerData and the
				// joint parameter agree with it.
				fillerData.dMemberBoltsDiameter = BoltPattern.BoltDiameter; // Set the bolt diameter used for verify until overall status is true (last call of this procedure)
                m_joint.SetJointParam(fillerData.dMemberBoltsDiameter, "MemberBoltsDiameter");
			}

			// As in the gusset routine, only the last attempt's capacities and chapter reach the
			// caller's report.
			Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
			Report.AddChapter(Prompts.Instance["JCheck_ColumnEp"]);
			Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];

			// The method returns finalStatus, not status, so a failed VerifyConditions is reported
			// even when the loop ended on a passing end-plate and bearing check.
			return finalStatus;
		}
	}
}
