/*
 * Sizes the column-side bolts and the gusset weld of the triple gusset joint for one load case,
 * picked by nTorsorsIndex from the m_dfV, m_dfH and m_dfM arrays. Each method runs the strength
 * checks and, on failure, grows the size: bolts move to the next available diameter, and the weld
 * grows by a fixed step. This repeats until the checks pass or growth stops. The accepted size is
 * written both to fillerData and to the joint parameter. On final failure the starting size is
 * restored and checked again, so the report shows messages for that size. Checks write into a
 * scratch report, and only its last chapter and capacity values are copied into the caller's
 * Report.
 */
using System;
using System.Windows.Forms;
using System.Xml.Serialization;
using DSCGEOMCOMLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = AstSTEELAUTOMATIONLib.eProfCommonData;
using DotNetRoots;
using AstSTEELAUTOMATIONLib;
using ValsaVel;
using BoltCheckerResult = CyvaBex.CheckState;
using WeldCheckerResult = CyvaBex.CheckState;


namespace CyvaBex
{
  public partial class TripleGussetDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule, AstSTEELAUTOMATIONLib.INodeStressAppAutoConnection, AstSTEELAUTOMATIONLib.INodeStressAppModuleExtension
  {
        /// <summary>
        /// Returns the combined status of the bolt checks on the column end plate. BoltPattern,
        /// dLeftOffset and dRightOffset are passed by ref and hold the pattern built by the last
        /// check when the method returns.
        /// </summary>
        private eJointStatus presizeBoltsOnColumn(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, ref double dLeftOffset, ref double dRightOffset, int nTorsorsIndex)
        {
            // Starts at 0 so the loop below is always entered at least once.
            eJointStatus nStatus = 0;
            string sBoltStandard = fillerData.sBoltsStandard;
            string sBoltSet = fillerData.sBoltsSet;
            string sBoltMaterial = fillerData.sBoltsMaterial;
            // Starting diameter, kept so it can be restored if no available diameter passes.
            double dBoltInitDFactor = fillerData.dBoltsDiameter;
            // Index 0 is the gusset plate (plate material Fu) and index 1 is the column (column
            // material Fu); the checker takes the pair in this order.
            double[] dPlateThicknesses = new double[2];
            double[] dPlateFu = new double[2];
            dPlateFu[0] = m_PlateMaterial.Fu;
            dPlateFu[1] = m_ColumnMaterial.Fu;
            
            bool nIsColRotated;
            Utils.isMainBeamRotated((IBeam)(m_joint.InputObjects[0]), (IBeam)(m_joint.InputObjects[1]), out nIsColRotated, true);
            bool nIsBeamRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out nIsBeamRotated, true);
            // The column thickness comes from the profile's GD_T value, or from GD_t1 when the
            // first input beam is reported as rotated.
            if (!nIsColRotated)
            {
               dPlateThicknesses[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.GD_T);
            }
            else
            {
               dPlateThicknesses[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.GD_t1);
            }
            
            // Turns false once getNextAvailableBoltDiameter cannot supply a larger size, which
            // ends the loop even though the checks still fail.
            bool bVerificationOK = true;
            // Scratch report that gets a new chapter on each try; only the chapter from the last
            // try is copied into Report at the end.
            JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report2.Name = Prompts.Instance["CurrentReport"];
            while (nStatus != eJointStatus.Verified && bVerificationOK != false)
            {
               Report2.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);
               Report2.ConnectionCapacity.resetValues();

               // The pattern is rebuilt from fillerData on each pass, so a diameter stored in
               // fillerData.dBoltsDiameter on the previous pass is picked up here.
               getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);
               // Read after the pattern is rebuilt, so the check uses the plate thickness current
               // at that point.
               dPlateThicknesses[0] = fillerData.dThicknessPg9;

               double s1col;
               int nVerticalNoLines;
               int nHorizontalNoLines;
               computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out s1col, out nVerticalNoLines, out nHorizontalNoLines);
               BoltStrengthCheck boltCheckCol = new BoltStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPattern, dPlateFu, dPlateThicknesses, true, 0);
               boltCheckCol.BoltCheckingOnAdditionalObject = true;
               boltCheckCol.NumberOfIdenticalConnObjs = 1;
               boltCheckCol.UsedForChecking = false;
               // All four edge offsets are zeroed for this check.
               boltCheckCol.BoltVerticalTopOffset[0] = 0;
               boltCheckCol.BoltVerticalTopOffset[1] = 0;
               boltCheckCol.BoltHorizontalLeftOffset[0] = 0;
               boltCheckCol.BoltHorizontalLeftOffset[1] = 0;
               boltCheckCol.ThreadCondition = m_BoltThreadCondition;
               boltCheckCol.BoltStandard = sBoltStandard;

               // The general conditions and the bearing check are combined with bitwise OR into
               // nStatus; the joint counts as sized only when the combined value equals Verified.
               nStatus = (boltCheckCol.VerifyConditions() == BoltCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;

               nStatus = nStatus | ((boltCheckCol.BoltBearingVerification(m_dfV[nTorsorsIndex], 0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == BoltCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed);

               if (nStatus != eJointStatus.Verified)
               {
                  double dBoltAlreadyVerifiedDFactor = fillerData.dBoltsDiameter;
                  // The next size is looked up from the diameter just checked, so the sizes step
                  // through the list one at a time, for example from the starting size to the next
                  // larger one, then the one after.
                  BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet, sBoltMaterial, dBoltAlreadyVerifiedDFactor , out bVerificationOK);
                  // The new diameter is written to both the joint and fillerData, because the next
                  // pattern rebuild reads it from fillerData.
                  m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
                  fillerData.dBoltsDiameter = BoltPattern.BoltDiameter;
               }
            }

            // select the correct bolt size depending on phases 1, 2, 3, 4

            // when connection fails for phases 1, 2, 3, 4
            //   1) falls back to original boltdim
            //   2) run checks again to get eventual error messages

            if (nStatus != eJointStatus.Verified)
            {
               // connection status is false, thus checks must be performed with original bolt size
               //   - get back to original bolt diameter
               m_joint.SetJointParam( dBoltInitDFactor, "BoltsDiameter");
               // Restores the starting diameter. The pattern is then rebuilt and checked once more
               // so Report2's last chapter describes the size the joint keeps.
               fillerData.dBoltsDiameter = dBoltInitDFactor;
               Report2.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);
               Report2.ConnectionCapacity.resetValues();

               getBoltPatternOnColumn_PlateConnection(ref fillerData, out BoltPattern, false, out dLeftOffset, out dRightOffset);
               dPlateThicknesses[0] = fillerData.dThicknessPg9;

               double s1col;
               int nVerticalNoLines;
               int nHorizontalNoLines;
               computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out s1col, out nVerticalNoLines, out nHorizontalNoLines);
               BoltStrengthCheck boltCheckCol = new BoltStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPattern, dPlateFu, dPlateThicknesses, true, 0);
               boltCheckCol.BoltCheckingOnAdditionalObject = true;
               boltCheckCol.NumberOfIdenticalConnObjs = 1; 
               boltCheckCol.UsedForChecking = false;
               boltCheckCol.BoltVerticalTopOffset[0] = 0;
               boltCheckCol.BoltVerticalTopOffset[1] = 0;
               boltCheckCol.BoltHorizontalLeftOffset[0] = 0;
               boltCheckCol.BoltHorizontalLeftOffset[1] = 0;

               boltCheckCol.ThreadCondition = m_BoltThreadCondition;
               boltCheckCol.BoltStandard = sBoltStandard;

               // This status, computed for the restored size, is the one returned.
               nStatus = (boltCheckCol.VerifyConditions() == BoltCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;

               nStatus = nStatus | ((boltCheckCol.BoltBearingVerification(m_dfV[nTorsorsIndex], 0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == BoltCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed);
            }
            else
            {
              // make sure that the bolt size is correctly set
              fillerData.dBoltsDiameter = BoltPattern.BoltDiameter;
              // On success the diameter that passed is written back to both places, including the
              // case where the starting size passed on the first try.
              m_joint.SetJointParam(fillerData.dBoltsDiameter, "BoltsDiameter");
            }

            // Only the capacity values and the final chapter of the scratch report reach the
            // caller's Report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_ColumnEp2"]);
            // A new chapter is added to Report and then replaced by Report2's last one, so earlier
            // failed tries do not appear.
            Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];
            return nStatus;
        }

        /// <summary>
        /// Raises the gusset weld size until the minimum size, maximum size and elastic strength
        /// checks pass, trying at most ten sizes. The result is written to BeamGussetWeldTh.
        /// </summary>
        private eJointStatus presizeWeldOnGusset(ref JointFillerData fillerData, JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // 0 forces at least one pass of the check loop.
            eJointStatus nStatus = 0;

            double dPlateThickness = 0;
            double dGussetLength = 0;
            double dTempoWeldSize = 0;
            int nWeldLines = 1;

            // Used below as the second thickness passed to the weld checker.
            dPlateThickness = fillerData.dThicknessPg9; // Plate thickness
            dTempoWeldSize = fillerData.dBeamGussetWeldTh;

            // When nCreateEndPlatePg9 is 2, the weld length is the sum of the bolt pattern's
            // intermediate row distances. With no such rows the length stays 0.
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
               nWeldLines = 2;
            }
            else
            {
               // Otherwise the length comes from the height layout: 0 uses
               // m_dGussetLengthAtColumn, 1 uses the user height dHeightPg9, and any other value
               // adds both height offsets to m_dGussetLengthAtColumn.
               switch (fillerData.nHeightLayoutPg9)
               {
                  case 0: // TYPICAL_COLUMN_FLANGE:
                     dGussetLength = m_dGussetLengthAtColumn;
                     break;
                  case 1: // USER_DEFINED:
                     dGussetLength = fillerData.dHeightPg9;
                     break;
                  default:
                     dGussetLength = m_dGussetLengthAtColumn + fillerData.dHeightOffset1Pg9 + fillerData.dHeightOffset2Pg9;
                     break;
               }
               nWeldLines = 2;
            }

            // Keeps the weld size as it was on entry, to restore if no tried size passes.
            double dOutVar = dTempoWeldSize;
            
            // Both thickness slots are plates, so both Fu values are the plate material's.
            double[] dPlateThicknesses = new double[2];
            double[] dPlateFu = new double[2];
            dPlateThicknesses[0] = fillerData.dPlateThickness;
            dPlateThicknesses[1] = dPlateThickness;
            dPlateFu[0] = m_PlateMaterial.Fu;
            dPlateFu[1] = m_PlateMaterial.Fu;
            int m_NumberOfIdenticalConnObjs = 1;


            // Find the critical stress for reduction
            double dWeldtoBeamFlangeLength = 1 * dGussetLength;
            // Moment of inertia of one weld line of length L and size t, t·L³/12. For example t =
            // 6 and L = 200 gives 6·8,000,000/12 = 4,000,000.
            double s1 = dTempoWeldSize * Math.Pow(dWeldtoBeamFlangeLength, 3) / 12;

            double dLRFD, dLRFD1, dLRFD2;
            // Shear and normal stresses are spread over all weld lines of length L and size t.
            // With two lines, L = 200 and t = 6, the area is 2·200·6 = 2400.
            double dFv = m_dfH[nTorsorsIndex] / (((double)m_NumberOfIdenticalConnObjs) * nWeldLines * dWeldtoBeamFlangeLength * dTempoWeldSize);

            double dFp = m_dfV[nTorsorsIndex] / (((double)m_NumberOfIdenticalConnObjs) * nWeldLines * dWeldtoBeamFlangeLength * dTempoWeldSize);
            // Bending stress at the weld end, M·c/I with c = L/2. The moment is multiplied by 1000
            // before dividing, and the result is split over the weld lines.
            double dFt = ((1000 * m_dfM[nTorsorsIndex]) / (((double)m_NumberOfIdenticalConnObjs) * nWeldLines * s1)) * 0.5 * dWeldtoBeamFlangeLength;

            // Resultant stress: the bending stress adds to the horizontal component, and the
            // vertical component combines with it as the square root of the sum of squares.
            dLRFD1 = Math.Pow((Math.Pow((dFv + dFt), 2)) + (Math.Pow(dFp, 2)), 0.50);
            dLRFD = 0;
            // ASD divides the capacity by 2.00, and the other branch multiplies it by 0.75. Both
            // use 0.60·FEXX on the throat factor cos 45° ≈ 0.7071 over all weld lines.
            if (m_NAStandard == NAStandard.ASD)
            {
               dLRFD2 = nWeldLines * 0.60 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dWeldtoBeamFlangeLength / 2.00;
               dLRFD = dLRFD1 / dLRFD2;
            }
            else
            {
               dLRFD2 = 0.75 * nWeldLines * 0.60 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * dWeldtoBeamFlangeLength;
               dLRFD = dLRFD1 / dLRFD2;
            }

            // The computed size only raises the starting size and never lowers it. For example, a
            // start of 5 with a required 4 stays at 5, while a start of 5 with a required 7.2
            // begins at 7.2.
            if (dTempoWeldSize < dLRFD)
            {
               dTempoWeldSize = dLRFD;
            }

            // Caps the loop at ten tries whatever the weld size reaches.
            int counter = 0;
            JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report2.Name = Prompts.Instance["CurrentReport"];
            string tmpChapName = Prompts.Instance["JCheck_ColumnGuss2"];
            while (nStatus != eJointStatus.Verified && counter < 10)
            {
               Report2.AddChapter(tmpChapName);
               Report2.ConnectionCapacity.resetValues();
               // Check the current weld size

               WeldStrengthCheck weldCheckCol = new WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, dGussetLength, dTempoWeldSize, m_dfFEXX, nWeldLines, dPlateThicknesses, dPlateFu, false);
               weldCheckCol.NumberOfIdenticalConnObjs = m_NumberOfIdenticalConnObjs;
               // The three check results are OR-combined like the bolt checks; only a combined
               // value equal to Verified stops the loop.
               nStatus = (weldCheckCol.CheckMinWeldSize() == WeldCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;
               nStatus |= (weldCheckCol.CheckMaxWeldSize() == WeldCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;
               nStatus |= (weldCheckCol.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == WeldCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;

               if (nStatus != eJointStatus.Verified)
               {
                  // The step is 1.0 for EnglishFS and 1/16·25.4 = 1.5875 otherwise. After ten
                  // failures the size has grown by ten steps, but the last value is not checked
                  // because the loop ends.
                  if (DesignSystem.EnglishFS == m_DesignSystem)
                  {
                     dTempoWeldSize = dTempoWeldSize + 1.0;
                  }
                  else
                  {
                     dTempoWeldSize = dTempoWeldSize + (1.0 / 16.0 * 25.4);
                  }
               }

               counter++;
            }

            // On failure the weld size from before this method ran is restored and checked once
            // more, so the returned status and report describe that size.
            if (nStatus != eJointStatus.Verified)
            {
               // connection status is false, thus checks must be performed with original weld size
               //   - get back to original user-defined weld size
               m_joint.SetJointParam( dOutVar , "BeamGussetWeldTh");
               fillerData.dBeamGussetWeldTh = dOutVar;
               Report2.AddChapter(tmpChapName);
               Report2.ConnectionCapacity.resetValues();

               // Check the original weld size
               WeldStrengthCheck weldCheckCol = new WeldStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, dGussetLength, dOutVar, m_dfFEXX, nWeldLines, dPlateThicknesses, dPlateFu, false);
               weldCheckCol.NumberOfIdenticalConnObjs = m_NumberOfIdenticalConnObjs;
               nStatus = (weldCheckCol.CheckMinWeldSize() == WeldCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;
               nStatus |= (weldCheckCol.CheckMaxWeldSize() == WeldCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;
               nStatus |= (weldCheckCol.CheckWeldStrength_ElasticMethod_Bracing(m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfM[nTorsorsIndex]) == WeldCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;            
            }
            else
            {
               // make sure that the weld size is correctly set in case the minimum
               //   required weld size induced a higher value
               m_joint.SetJointParam( dTempoWeldSize , "BeamGussetWeldTh");
               // On success the size that passed is stored, which can be larger than the entry
               // value because of the required size above or the loop steps.
               fillerData.dBeamGussetWeldTh = dTempoWeldSize;
            }

            // As in the bolt method, only the last scratch chapter and the capacity values are
            // passed to Report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
            Report.AddChapter(tmpChapName);
            Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];
            return nStatus;
        }

        /// <summary>
        /// Sizes the gusset bolts on the column with the BG bolt settings and returns the status of
        /// a final check. Unlike the method above, this final check runs whether or not sizing
        /// succeeded.
        /// </summary>
        private eJointStatus presizeBoltsExtendedOnColumn(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPatternOnColumn, int nTorsorsIndex)
        {
            eJointStatus nStatus = 0;
            double[] dPlateThicknesses = new double[2];
            double[] dPlateFu = new double[2];

            dPlateFu[0] = m_PlateMaterial.Fu;
            dPlateFu[1] = m_ColumnMaterial.Fu;
            // The plate thickness is fixed here and not reread during the loop.
            dPlateThicknesses[0] = fillerData.dPlateThickness;

            bool nIsColRotated;
            Utils.isMainBeamRotated((IBeam)(m_joint.InputObjects[0]), (IBeam)(m_joint.InputObjects[1]), out nIsColRotated, true);
            if (!nIsColRotated)
            {
               dPlateThicknesses[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.GD_T);
            }
            else
            {
               dPlateThicknesses[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.GD_t1);
            }
            // Two identical connection objects are checked when nGussetPlCentered is 2, and one
            // otherwise.
            int NumberOfIdenticalConnObjs = fillerData.nGussetPlCentered == 2 ? 2 : 1;
            // Initialize the bolt dimensions.
            double dColInitBoltDiam = fillerData.dBGDiameter;

            // Initialize the material
            string sColBoltMaterial = fillerData.sBGBoltsMaterial;
            // Standard, set and material stay fixed while only the diameter grows.
            string sColBoltStandard = fillerData.sBGBoltsStandard;
            string sColBoltSet = fillerData.sBGBoltsSet;

            // Becomes false when no larger BG diameter is available, which stops the loop.
            bool bVerificationOK = true;
            JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report2.Name = Prompts.Instance["CurrentReport"];
            // Loops until the OR-combined status equals Verified or the diameters run out.
            while (nStatus != eJointStatus.Verified && bVerificationOK != false)
            {
               // Rebuilds the column bolt pattern from fillerData, so it uses the dBGDiameter
               // stored on the previous failed pass.
               getBoltPatternOnColumn(fillerData, out BoltPatternOnColumn);
               Report2.AddChapter(Prompts.Instance["JCheck_ColumnGuss3"]);
               Report2.ConnectionCapacity.resetValues();

               BoltStrengthCheck boltCheckCol = new BoltStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPatternOnColumn, dPlateFu, dPlateThicknesses, true, 0);
               boltCheckCol.BoltCheckingOnAdditionalObject = true;
               boltCheckCol.NumberOfIdenticalConnObjs = NumberOfIdenticalConnObjs;
               boltCheckCol.BoltVerticalTopOffset[0] = 0;
               boltCheckCol.BoltVerticalTopOffset[1] = 0;
               boltCheckCol.BoltHorizontalLeftOffset[0] = 0;
               boltCheckCol.BoltHorizontalLeftOffset[1] = 0;
               boltCheckCol.ThreadCondition = m_BoltThreadCondition;
               boltCheckCol.BoltStandard = fillerData.sBGBoltsStandard;
               boltCheckCol.BoltCheckingOnAdditionalObject = true;

               nStatus = (boltCheckCol.VerifyConditions() == BoltCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;
               nStatus |= (boltCheckCol.BoltBearingVerification(m_dfV[nTorsorsIndex], 0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == BoltCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;

               // The next diameter is taken from the one just checked and stored in both
               // BGDiameter and fillerData.
               if (nStatus != eJointStatus.Verified)
               {
                  double dAlreadyVerifiedBoltDiam = fillerData.dBGDiameter;
                  BoltPatternOnColumn.BoltDiameter = Utils.getNextAvailableBoltDiameter(sColBoltStandard, sColBoltSet, sColBoltMaterial, dAlreadyVerifiedBoltDiam, out bVerificationOK);
                  m_joint.SetJointParam( BoltPatternOnColumn.BoltDiameter, "BGDiameter");
                  fillerData.dBGDiameter = BoltPatternOnColumn.BoltDiameter;
               }

            }
            // select the correct bolt size depending on phases 1, 2, 3, 4

            // when connection fails for phases 1, 2, 3, 4 
            //   1) falls back to original boltdim
            //   2) run checks again to get eventual error messages

            if (nStatus != eJointStatus.Verified)
            {
               // connection status is false, thus checks must be performed with original bolt size
               //   - get back to original bolt diameter
               m_joint.SetJointParam( dColInitBoltDiam , "BGDiameter");
               // The starting BG diameter is restored when no available size passed.
               fillerData.dBGDiameter = dColInitBoltDiam;
            }
            else
            {
               // make sure that the bolt size is correctly set
               fillerData.dBGDiameter = BoltPatternOnColumn.BoltDiameter;
               m_joint.SetJointParam(fillerData.dBGDiameter, "BGDiameter");
            }

            // The pattern is rebuilt and checked again after the final diameter is set, so the
            // returned status and the copied chapter match the stored size.
            getBoltPatternOnColumn(fillerData, out BoltPatternOnColumn);
            Report2.AddChapter(Prompts.Instance["JCheck_ColumnGuss3"]);
            Report2.ConnectionCapacity.resetValues();

            // Set up the same way as the loop's checker, but on its own instance.
            BoltStrengthCheck boltCheckOutput = new BoltStrengthCheck(NAJoints.TripleGusset, new UnitsManager(m_joint.Units), Report2, m_NAStandard, m_DesignSystem, BoltPatternOnColumn, dPlateFu, dPlateThicknesses, true, 0);
            boltCheckOutput.BoltCheckingOnAdditionalObject = true;
            boltCheckOutput.NumberOfIdenticalConnObjs = NumberOfIdenticalConnObjs;
            boltCheckOutput.BoltVerticalTopOffset[0] = 0;
            boltCheckOutput.BoltVerticalTopOffset[1] = 0;
            boltCheckOutput.BoltHorizontalLeftOffset[0] = 0;
            boltCheckOutput.BoltHorizontalLeftOffset[1] = 0;
            boltCheckOutput.ThreadCondition = m_BoltThreadCondition;
            boltCheckOutput.BoltStandard = fillerData.sBGBoltsStandard;
            boltCheckOutput.BoltCheckingOnAdditionalObject = true;

            // This status decides the return value, for both the sized and the restored diameter.
            nStatus = (boltCheckOutput.VerifyConditions() == BoltCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;
            nStatus |= (boltCheckOutput.BoltBearingVerification(m_dfV[nTorsorsIndex], 0, m_dfH[nTorsorsIndex], m_dfV[nTorsorsIndex], m_dfV[nTorsorsIndex]) == BoltCheckerResult.OK) ? eJointStatus.Verified : eJointStatus.Failed;

            
            // Copies the capacity values, then replaces the new chapter in Report with the scratch
            // report's last one.
            Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_ColumnGuss3"]);
            Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];
            return nStatus;
        }

  }
}
