/*
 * Checks and presizes two parts of a double gusset connection: the weld that joins the gusset
 * plate to each diagonal, and the bolts that fix the plate to the member at input index 0. The two
 * check methods each build one WeldStrengthCheck or BoltStrengthCheck from the current filler data
 * and write it straight into the caller's report. The two presize methods run the same check in a
 * loop against a scratch report and grow the weld thickness or bolt diameter after each failure.
 * They then store the passing size, or restore the starting size, in both fillerData and the joint
 * parameters. Only the last scratch chapter and its capacity values are copied into the caller's
 * report. All four methods read shared fields: m_joint's input objects, the material Fu values and
 * the force arrays m_dfP1, m_dfP2, m_dfV and m_dfH, which are indexed by torsor.
 */
using System;

using AstSTEELAUTOMATIONLib;

namespace CyvaBex
{
	public partial class DoubleGussetDesign: INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension 
	{
		/**
		 * Check a single weld. 
		 * <param name="fillerData">The parameters data</param> 
		 * <param name="Report">The report, where the check is reported</param> 
		 * <param name="BoltPattern">Parameters used for bolts</param>
		 * <param name="nTorsorsIndex">Index of the torsor</param> 
		 * <returns>eJointStatus</returns> 
		 */
		private eJointStatus checkWeldAtBrace(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex, int nDiagIndex)
		{
			// Stays eJointOk only when the single Check call at the end returns 0.
			eJointStatus status = eJointStatus.eJointOk;
			bool bMainMemberRotated = false;
			// The rotation flag decides whether the diagonal's flange or its web thickness is used as
			// the second connected thickness.
			Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[nDiagIndex] as IBeam, (IBeam)m_joint.InputObjects[0] as IBeam, out bMainMemberRotated, true);

			// An index of 1 selects the first diagonal's fields; any other value selects the
			// second diagonal's fields.
			double									 dWeldThickness	= nDiagIndex == 1 ? fillerData.dDiagGussetWeldTh1 : fillerData.dDiagGussetWeldTh2;
			double									 dWeldLength	= nDiagIndex == 1 ? fillerData.dWeldLength1 : fillerData.dWeldLength2;
			
			// When the pattern has both vertical and horizontal bolts, the stored weld length is
			// replaced by the sum of IntermedDistRows; for example, distances of 75 and 75 give a
			// length of 150. If either count is zero, the filler length is kept.
			if (BoltPattern.nv != 0 && BoltPattern.nh != 0)
			{
				dWeldLength = 0;
				for (int k = 0; k < BoltPattern.IntermedDistRows.Length; k++)
					dWeldLength += BoltPattern.IntermedDistRows[k];
			}

			int                    				 numberOfConnectedObjects = 1;
			int									 combinedWelding = -1;

			double[]                             elementThickness = new double[2];
			double[]                             elementDimension = new double[2];

			// Only the first created object whose role name is "Weld" is queried. If there is no
			// such object, or it returns -1, one connected object is used; any other result counts
			// two.
			for( int i=0; i<m_joint.CreatedObjects.Count; i++ )
			{
				if (((IRole)m_joint.CreatedObjects[i].RoleObject).Name.ToString() == "Weld")
				{
					combinedWelding = ((IWeld)m_joint.CreatedObjects[i]).IsCombiWelding();
					break;
				}
			}

			if (combinedWelding != -1)
				numberOfConnectedObjects = 2;															// for combined welding

			// Element 0 is the gusset plate and element 1 is the diagonal, using THICK3 when
			// rotated and THICK4 otherwise. Despite its name, elementDimension carries each
			// element's ultimate strength Fu.
			elementThickness[0] = fillerData.dPlateThickness;
			elementThickness[1] = bMainMemberRotated ? ((IBeam)m_joint.InputObjects[nDiagIndex]).getProfType().getGeometricalData(
                eProfCommonData.PROFDATA_THICK3) : ((IBeam)m_joint.InputObjects[nDiagIndex]).getProfType().getGeometricalData(
                eProfCommonData.PROFDATA_THICK4);
            elementDimension[0] = m_PlateMaterial.Fu;
            elementDimension[1] = nDiagIndex == 1 ? m_Diagonal1Material.Fu : m_Diagonal2Material.Fu;

            if (1 == nDiagIndex)
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld1"]);
            else
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld2"]);

            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
			dWeldLength, dWeldThickness, m_dfFEXX, numberOfConnectedObjects, elementThickness, elementDimension, false);

			// A value of 2 for nGussetPlCentered counts two identical plates, and any other value
			// counts one. The additional count is the number of input members after index 0.
			WeldCheck.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
			WeldCheck.NumberOfIdenticalConnObjsAdditional = m_joint.InputObjects.Count - 1;
			WeldCheck.WeldThicknessAdditional = dWeldThickness;
			WeldCheck.WeldLengthAdditional = dWeldLength;

			// The force is taken as an absolute value, so tension and compression are checked
			// alike. A Check result of 0 means pass; any other result marks the joint bad.
			if (1 == nDiagIndex)
				status = WeldCheck.Check(Math.Abs(m_dfP1[nTorsorsIndex])) == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;
			else
				status = WeldCheck.Check(Math.Abs(m_dfP2[nTorsorsIndex])) == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;
			
			return status;
		}

		/**
		 * Presize weld to attaching the gusset plate to the diagonal. 
		 * <param name="fillerData">The parameters data</param> 
		 * <param name="Report">The report, where the check is reported</param> 
		 * <param name="BoltPattern">Parameters used for bolts</param> [NOT USED]
		 * <param name="nTorsorsIndex">Index of the torsor</param> 
		 * <returns>eJointStatus</returns> 
		 */
		private eJointStatus presizeWeldAtBrace(ref JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex, int nBeamIndex)
		{
			// Starting as unchecked guarantees that the sizing loop runs at least once.
			eJointStatus status = eJointStatus.eJointUnchecked;
			bool bMainMemberRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[nBeamIndex] as IBeam, (IBeam)m_joint.InputObjects[0] as IBeam, out bMainMemberRotated, true);

			double dWeldThickness, dWeldThicknessInitial;
			
			if (1 == nBeamIndex)
				dWeldThickness = fillerData.dDiagGussetWeldTh1;
			else
				dWeldThickness = fillerData.dDiagGussetWeldTh2;

			// Kept so the starting thickness can be restored if no size within the loop passes.
			dWeldThicknessInitial = dWeldThickness;
            double dWeldLength = nBeamIndex == 1 ? fillerData.dWeldLength1 : fillerData.dWeldLength2;
			// Fixed at one connected object here, because this method does no combined-welding
			// scan.
			int                    numberOfConnectedObjects = 1;
			
			double[] elementThickness = new double[2];
			double[] elementDimension = new double[2];

			elementThickness[0] = fillerData.dPlateThickness;										
            elementThickness[1] = bMainMemberRotated ? ((IBeam)m_joint.InputObjects[nBeamIndex]).getProfType().getGeometricalData(
                eProfCommonData.PROFDATA_THICK3) : ((IBeam)m_joint.InputObjects[nBeamIndex]).getProfType().getGeometricalData(
                eProfCommonData.PROFDATA_THICK4);
			elementDimension[0] =  m_PlateMaterial.Fu;
            elementDimension[1] = nBeamIndex == 1 ? m_Diagonal1Material.Fu : m_Diagonal2Material.Fu;

            double dPresize;
            if (1 == nBeamIndex)
                dPresize = Math.Abs(m_dfP1[nTorsorsIndex]);
            else
                dPresize = Math.Abs(m_dfP2[nTorsorsIndex]);

			double dResult = 0;
			// Closed-form first guess: force divided by the weld resistance per unit thickness.
			// With P=100000, FEXX=480 and L=200, standard 0 gives 100000/(0.75·0.6·480·0.7071·200)
			// ≈ 3.27. The other branch halves the denominator through PhiW=2, which gives ≈ 4.91.
			if ((int)m_NAStandard == 0)
			{//EUROPE
				double BetaW = 0.75;
                dResult = dPresize / (BetaW * numberOfConnectedObjects * 0.6 * m_dfFEXX * System.Math.Cos(45 * System.Math.PI / 180) * (dWeldLength));
			}
			else
			{
				double PhiW = 2;
                dResult = dPresize / (numberOfConnectedObjects * 0.6 * m_dfFEXX * System.Math.Cos(45 * System.Math.PI / 180) * (dWeldLength) / PhiW);
			}

            // The estimate can only raise the stored thickness, never lower it.
            if (dWeldThickness < dResult)
				dWeldThickness = dResult;

			int nLoops = 0;
			// Failed attempts go into this scratch report, so the caller's report receives only
			// the final attempt.
			JointDesignReport CurrentReport = new JointDesignReport(new UnitsManager(m_joint.Units));
			CurrentReport.Name = Prompts.Instance["CurrentReport"];

			// The loop stops after 10 attempts even if no thickness has passed.
			while (eJointStatus.eJointOk != status && nLoops < 10)
			{
				if (1 == nBeamIndex)
                    CurrentReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld1"]);
                else
                    CurrentReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld2"]);

				CurrentReport.ConnectionCapacity.resetValues();

				WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), CurrentReport, m_NAStandard, m_DesignSystem,
				dWeldLength, dWeldThickness, m_dfFEXX, numberOfConnectedObjects, elementThickness, elementDimension, false);

				WeldCheck.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
				WeldCheck.NumberOfIdenticalConnObjsAdditional = m_joint.InputObjects.Count - 1;
				WeldCheck.WeldThicknessAdditional = dWeldThickness;
				WeldCheck.WeldLengthAdditional = dWeldLength;

				status = WeldCheck.Check(Math.Abs(dPresize))  == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;

				if (eJointStatus.eJointOk != status)
				{
					// Design system 0 grows the weld by 1 per attempt; any other system grows it
					// by 0.0625·25.4 = 1.5875. For example, 3.27 reaches 4.27, 5.27 and so on.
					if ((int)m_DesignSystem == 0)
						dWeldThickness += 1;
					else
                        dWeldThickness += 0.0625 * 25.4;            // Sixteenth for ROOTS
				}
				nLoops++;
			}

			// On failure, the starting thickness is written back to both the joint parameter and
			// fillerData. The check then runs once more on a fresh report, so the reported chapter
			// and the returned status match the restored size.
			if (eJointStatus.eJointOk != status)
			{
				if (1 == nBeamIndex)
				{
					m_joint.SetJointParam(dWeldThicknessInitial, "Diag1GussetWeldTh");
					fillerData.dDiagGussetWeldTh1 = dWeldThicknessInitial;
				}
				else
				{
					m_joint.SetJointParam(dWeldThicknessInitial, "Diag2GussetWeldTh");
					fillerData.dDiagGussetWeldTh2 = dWeldThicknessInitial;
				}

				CurrentReport = new JointDesignReport(new UnitsManager(m_joint.Units));
				CurrentReport.Name = Prompts.Instance["CurrentReport"];

				if (1 == nBeamIndex)
                    CurrentReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld1"]);
                else
                    CurrentReport.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld2"]);

				CurrentReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldCheckFinal = new WeldStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), CurrentReport, m_NAStandard, m_DesignSystem,
				dWeldLength, nBeamIndex == 1 ? fillerData.dDiagGussetWeldTh1 : fillerData.dDiagGussetWeldTh2, m_dfFEXX, numberOfConnectedObjects, elementThickness, elementDimension, false);

				WeldCheckFinal.NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
				WeldCheckFinal.NumberOfIdenticalConnObjsAdditional = m_joint.InputObjects.Count - 1;
				WeldCheckFinal.WeldThicknessAdditional = nBeamIndex == 1 ? fillerData.dDiagGussetWeldTh1 : fillerData.dDiagGussetWeldTh2;
				WeldCheckFinal.WeldLengthAdditional = dWeldLength;

				status = WeldCheckFinal.Check(Math.Abs(dPresize)) == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;
			}
			else
			{
				// On success, the passing thickness is stored in both places so later checks read
				// it from fillerData.
				if (1 == nBeamIndex)
				{
					m_joint.SetJointParam(dWeldThickness, "Diag1GussetWeldTh");
					fillerData.dDiagGussetWeldTh1 = dWeldThickness;
				}
				else
				{
					m_joint.SetJointParam(dWeldThickness, "Diag2GussetWeldTh");
					fillerData.dDiagGussetWeldTh2 = dWeldThickness;
				}
			}

			// A new chapter is appended to the caller's report and then overwritten with the
			// scratch report's last chapter, so only the final attempt's details appear.
			Report.ConnectionCapacity.setNecessaryValuesFrom(CurrentReport.ConnectionCapacity);
            if (1 == nBeamIndex)
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld1"]);
            else
                Report.AddChapter(Prompts.Instance["JCheck_GussetBraceWeld2"]);

            Report.Chapter[Report.Chapter.Length - 1] = CurrentReport.Chapter[CurrentReport.Chapter.Length - 1];
			
			return status;
		}



		/**
		 * Check the bolts. 
		 * <param name="fillerData">The parameters data</param> 
		 * <param name="Report">The report, where the check is reported</param> 
		 * <param name="BoltPattern">Parameters used for bolts</param> 
		 * <param name="dLeftOffset">Left space</param> 
		 * <param name="dRightOffset">Right space</param> 
		 * <param name="dAngleThickness">Angle thickness</param> 
		 * <param name="nTorsorsIndex">Index of the torsor</param> 
		 * <returns>eJointStatus</returns> 
		 */
		private eJointStatus checkBoltsOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, double dLeftOffset, double dRightOffset, double dAngleThickness,
		int nTorsorsIndex)
		{
			// The default is replaced by the combined result of the conditions check and the
			// bearing check.
			eJointStatus status = eJointStatus.eJointOk;

			double[] elementThickness = new double[2];
			double[] elementDimension = new double[2];

			// Element 0 is the plate and element 1 is the member at input index 0; each is
			// described by its ultimate strength Fu.
			elementDimension[0] = m_PlateMaterial.Fu;
            elementDimension[1] = m_ColumnMaterial.Fu;
			// The plate thickness comes from fillerData.dThicknessPg9, which the bolt-pattern
			// builder in the presize method refreshes before it is read.
			elementThickness[0] = fillerData.dThicknessPg9;

            // Both calls pass the same two members in the same order. The second flag chooses
            // flange thickness (thf) or web thickness (tw) below.
            bool bMainMemberRotated = false, bSecondaryMemberRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0] as IBeam, (IBeam)m_joint.InputObjects[1] as IBeam, out bMainMemberRotated, true);
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0] as IBeam, (IBeam)m_joint.InputObjects[1] as IBeam, out bSecondaryMemberRotated, true);

            // 2 (3) thickness of element nbr 2: the column flange, or its web when rotated
            if (!bSecondaryMemberRotated)
                elementThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_thf);
            else
                elementThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_tw);

			double dMaximalAbstractBoltLength;
			int nSymHOrgl;
			int nSymHHglp;
			computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dMaximalAbstractBoltLength, out nSymHOrgl, out nSymHHglp);

			BoltStrengthCheck BoltCheckCleat = new BoltStrengthCheck(NAJoints.DoubleGusset,  new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, 
				BoltPattern, elementDimension, elementThickness, true, 0);

			BoltCheckCleat.BoltCheckingOnAdditionalObject = true;
			BoltCheckCleat.NumberOfIdenticalConnObjs = 1;

			// All top and left offsets are zeroed, so the check uses the pattern's own geometry
			// without extra edge offsets.
			BoltCheckCleat.BoltVerticalTopOffset[0] = 0;
			BoltCheckCleat.BoltVerticalTopOffset[1] = 0;
			BoltCheckCleat.BoltHorizontalLeftOffset[0] = 0;
			BoltCheckCleat.BoltHorizontalLeftOffset[1] = 0;
			BoltCheckCleat.ThreadCondition = m_BoltThreadCondition;
			BoltCheckCleat.BoltStandard = fillerData.sBoltsStandard;

			// Conditions are verified first, and the bearing result is OR-ed into that status.
			// Bearing receives m_dfV three times and m_dfH as the horizontal force, with 0 as the
			// second argument.
			status = BoltCheckCleat.VerifyConditions() == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;
			status |= BoltCheckCleat.BoltBearingVerification(m_dfV[nTorsorsIndex], 0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;
			return status;
		}

		/**
		 * Presize bolts on column.
		 * <param name="fillerData">The parameters data</param>
		 * <param name="Report">The report, where the check is reported</param>
		 * <param name="BoltPattern">Parameters used for bolts</param>
		 * <param name="dLeftOffset">Left space</param>
		 * <param name="dRightOffset">Right space</param>
		 * <param name="nTorsorsIndex">Index of the torsor</param>
		 * <returns>eJointStatus</returns>
		 */
		private eJointStatus presizeBoltsOnColumn(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, ref double dLeftOffset, ref double dRightOffset, int nTorsorsIndex)
		{
			eJointStatus status = eJointStatus.eJointUnchecked;
			// The starting standard, set, material and diameter are saved. The first three drive
			// every diameter lookup; the diameter is restored if nothing passes.
			string sOldBoltsStandard = fillerData.sBoltsStandard;
			string sOldBoltSet = fillerData.sBoltsSet;
			string sBoltsMaterial = fillerData.sBoltsMaterial;
			double dOldBoltDimater = fillerData.dBoltsDiameter;
			// Starts true so the loop runs once. It turns false when getNextAvailableBoltDiameter
			// reports that no larger diameter exists, which is the loop's only limit besides
			// success.
			bool bChanged = true;
            double[] elementThickness = new double[2];
            double[] elementDimension = new double[2];

            elementDimension[0] = m_PlateMaterial.Fu;
            elementDimension[1] = m_ColumnMaterial.Fu;

            bool bMainMemberRotated = false, bSecondaryMemberRotated = false;
            
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0] as IBeam, (IBeam)m_joint.InputObjects[1] as IBeam, out bMainMemberRotated, true);
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0] as IBeam, (IBeam)m_joint.InputObjects[1] as IBeam, out bSecondaryMemberRotated, true);

            if (!bSecondaryMemberRotated)                            
                elementThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_thf);
            else
                elementThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMON_tw);

            JointDesignReport CurrentReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            CurrentReport.Name = Prompts.Instance["CurrentReport"];

			while (eJointStatus.eJointOk != status && bChanged != false)
			{
                CurrentReport.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);
                CurrentReport.ConnectionCapacity.resetValues();

				// The pattern and offsets are rebuilt from fillerData on every pass, so a diameter
				// written at the end of the previous pass takes effect here. The updated
				// BoltPattern and offsets also reach the caller through ref.
				getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);				
				
				// Read after the rebuild because fillerData is passed by reference to the builder.
				elementThickness[0] = fillerData.dThicknessPg9;

				double dMaximalAbstractBoltLength;
				int nSymHOrgl;
				int nSymHHglp;
				computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dMaximalAbstractBoltLength, out nSymHOrgl, out nSymHHglp);

				BoltStrengthCheck BoltCheckCleat = new BoltStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), CurrentReport, m_NAStandard, m_DesignSystem,
					BoltPattern, elementDimension, elementThickness, true, 0);

				BoltCheckCleat.BoltCheckingOnAdditionalObject = true;
				BoltCheckCleat.NumberOfIdenticalConnObjs = 1;
				BoltCheckCleat.UsedForChecking = false;       
				BoltCheckCleat.BoltVerticalTopOffset[0] = 0;
				BoltCheckCleat.BoltVerticalTopOffset[1] = 0;
				BoltCheckCleat.BoltHorizontalLeftOffset[0] = 0;
				BoltCheckCleat.BoltHorizontalLeftOffset[1] = 0;
				BoltCheckCleat.ThreadCondition = m_BoltThreadCondition;
				// The starting standard is used, not the current fillerData value.
				BoltCheckCleat.BoltStandard = sOldBoltsStandard;

				status = BoltCheckCleat.VerifyConditions() == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;
				status |= BoltCheckCleat.BoltBearingVerification(m_dfV[nTorsorsIndex], 0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;

				if (eJointStatus.eJointOk != status)
				{
					// Increase diameter
					double dOldDiameter = fillerData.dBoltsDiameter;
					// The next diameter is looked up from the current fillerData diameter. It is
					// then written to the pattern, the joint parameter and fillerData, so the next
					// pass rebuilds the pattern with it.
					BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sOldBoltsStandard, sOldBoltSet, sBoltsMaterial, dOldDiameter, out bChanged);
					m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
					fillerData.dBoltsDiameter = BoltPattern.BoltDiameter;
                }
			}

			// When no available diameter passes, the starting diameter is restored and the pattern
			// is rebuilt from it. The check runs once more into the same scratch report, so its
			// last chapter and the returned status describe the restored bolts.
			if (eJointStatus.eJointOk != status)
			{
				m_joint.SetJointParam(dOldBoltDimater, "BoltsDiameter");
				fillerData.dBoltsDiameter = dOldBoltDimater;

				CurrentReport.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);
				CurrentReport.ConnectionCapacity.resetValues();

				getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);
				elementThickness[0] = fillerData.dThicknessPg9;

				double dMaximalAbstractBoltLength;
				int nSymHOrgl;
				int nSymHHglp;
				computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dMaximalAbstractBoltLength, out nSymHOrgl, out nSymHHglp);

				BoltStrengthCheck BoltCheckCleat = new BoltStrengthCheck(NAJoints.DoubleGusset, new UnitsManager(m_joint.Units), CurrentReport, m_NAStandard, m_DesignSystem,
					BoltPattern, elementDimension, elementThickness, true, 0);

				BoltCheckCleat.BoltCheckingOnAdditionalObject = true;
				BoltCheckCleat.NumberOfIdenticalConnObjs = 1;
				BoltCheckCleat.UsedForChecking = false;         
				BoltCheckCleat.BoltVerticalTopOffset[0] = 0;
				BoltCheckCleat.BoltVerticalTopOffset[1] = 0;
				BoltCheckCleat.BoltHorizontalLeftOffset[0] = 0;
				BoltCheckCleat.BoltHorizontalLeftOffset[1] = 0;
				BoltCheckCleat.ThreadCondition = m_BoltThreadCondition;
				BoltCheckCleat.BoltStandard = sOldBoltsStandard;

				status = BoltCheckCleat.VerifyConditions() == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;
				status |= BoltCheckCleat.BoltBearingVerification(m_dfV[nTorsorsIndex], 0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.eJointOk : eJointStatus.eJointBad;
			}
			else
			{
				// On success, the passing diameter is written back to fillerData and to the joint
				// parameter.
				fillerData.dBoltsDiameter = BoltPattern.BoltDiameter;
				m_joint.SetJointParam(fillerData.dBoltsDiameter, "BoltsDiameter");
			}
			
			// As in the weld presize, only the scratch report's final chapter and its capacity
			// values reach the caller's report.
			Report.ConnectionCapacity.setNecessaryValuesFrom(CurrentReport.ConnectionCapacity);

			Report.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);
			Report.Chapter[Report.Chapter.Length - 1] = CurrentReport.Chapter[CurrentReport.Chapter.Length - 1];
			
			return status;
		}

	}
}
