/*
 * Checks and presizes the fillet welds that join a bracing gusset, or the plate or angles that
 * carry it, to a column and to a base plate or beam. For each side, the code derives a weld
 * height, the two joined thicknesses and their tensile strengths from fillerData, the gusset size
 * fields and the joint's input objects. It hands these to a WeldStrengthCheck that runs minimum
 * size, maximum size and elastic strength checks against one load case, picked by nTorsorsIndex
 * from the column arrays m_dHc, m_dVc, m_dMc or the base arrays m_dHb, m_dVb, m_dMb. The presize
 * methods estimate a weld size, raise it in fixed steps until the checks pass, and store it in
 * fillerData.dWeldColumnGusset or dWeldBasePlateGusset and in a joint parameter. The check methods
 * read those same fields as the weld size they verify. Check results are combined with bitwise OR,
 * so error bits set by any check stay in the returned status.
 */
using System;

using AstSTEELAUTOMATIONLib;
using DSCPROFILESACCESSCOMLib;

using System.Windows;
using System.Windows.Forms;

namespace CyvaBex
{
    public partial class BracingToPlateDesign
    {
        /// <summary>
        /// Checks the weld between the gusset and the plate or angle it meets, on the column side
        /// when bAtColumn is true and on the base plate side otherwise. Each side reads its own
        /// connection type, gusset dimension and weld size, so the two branches below mirror each
        /// other with M1 and M2 fields.
        /// </summary>
        private eJointStatus checkWeldOnGusset(JointFillerData fillerData, JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bAtColumn, int nTorsorsIndex)
        {
            eJointStatus eResult = eJointStatus.JSTATE_PASS;

            double dThickness = 0.0;
            double dHeight = 0.0;
            double dTotalWeldLength = 0.0;
            // nRows stays 1 only for connection types 3, 4 and 5; every other branch sets 2 before
            // it is passed to WeldStrengthCheck.
            int nRows = 1;
            if (bAtColumn)
            {
                dThickness = fillerData.dThicknessPWBM1;
                dHeight = m_dGussetHeight;
                dTotalWeldLength = fillerData.dWeldColumnGusset;
                if (fillerData.nConnectionAtMember1 == 5 || fillerData.nConnectionAtMember1 == 4 ||
                    fillerData.nConnectionAtMember1 == 3)//Bolt Bearing
                {
                    // Height spans the bolt group: both edge distances plus the gaps between
                    // bolts. For example, edges 1.5 and 1.5 with 3 bolts at 3.0 spacing give 1.5 +
                    // 1.5 + 2 × 3.0 = 9.0. The thickness then comes from the web of the named
                    // section profile instead of the plate thickness read above.
                    dHeight = fillerData.dEdgeDistance2C_BB_BW_WB_M1 + fillerData.dEdgeDistance1C_BB_BW_WB_M1 +
                        (fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1) * fillerData.dSpacingC_BB_BW_WB_M1;
                    DSCPROFILESACCESSCOMLib.ProfType prof = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
                    prof.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);
                    dThickness = prof.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.COMPROF_WebThickness);
                }
                else if (fillerData.nConnectionAtMember1 == 2)//Through Bolt
                {
                    // When the bolt pattern has intermediate row distances, the height becomes
                    // their sum (rows 3.0 and 3.0 give 6.0); an empty array keeps the gusset
                    // height.
                    if (BoltPattern.IntermedDistRows.Length > 0)
                    {
                        dHeight = 0.0;
                        for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                            dHeight += BoltPattern.IntermedDistRows[i];
                    }
                    nRows = 2;
                }
                else//Others
                {
                    // Layout 0 keeps the full gusset height, layout 1 uses the entered height, and
                    // any other value extends the gusset height by both offsets, e.g. 12 + 1 + 1 =
                    // 14.
                    if (fillerData.nHeightLayoutPWBM1 == 0)
                        dHeight = m_dGussetHeight;
                    else
                    {
                        if (fillerData.nHeightLayoutPWBM1 == 1)
                            dHeight = fillerData.dHeightPWBM1;
                        else
                            dHeight = m_dGussetHeight + fillerData.dHeightOffset1PWBM1 + fillerData.dHeightOffset2PWBM1;
                    }
                    nRows = 2;
                }
            }
            else
            {
                // The base plate side uses the gusset width as its default height and the base
                // plate weld size in place of the column values.
                dThickness = fillerData.dThicknessPWBM2;
                dHeight = m_dGussetWidth;
                dTotalWeldLength = fillerData.dWeldBasePlateGusset;


                if (fillerData.nConnectionAtMember2 == 5 || fillerData.nConnectionAtMember2 == 4 ||
                    fillerData.nConnectionAtMember2 == 3)//Bolt Bearing
                {
                    dHeight = fillerData.dEdgeDistance2C_BB_BW_WB_M2 + fillerData.dEdgeDistance1C_BB_BW_WB_M2 +
                        (fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1) * fillerData.dSpacingC_BB_BW_WB_M2;
                    DSCPROFILESACCESSCOMLib.ProfType prof = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
                    prof.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M2, fillerData.sSectionSizeC_BB_BW_WB_M2);
                    dThickness = prof.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.COMPROF_WebThickness);
                }
                else if (fillerData.nConnectionAtMember2 == 2)//Through Bolt
                {
                    if (BoltPattern.IntermedDistRows.Length > 0)
                    {
                        dHeight = 0.0;
                        for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                            dHeight += BoltPattern.IntermedDistRows[i];
                    }
                    nRows = 2;
                }
                else//Others
                {
                    

                    // Same layout rule as the column side, except that for layouts above 1 the two
                    // offsets are subtracted from the gusset width, e.g. 12 − 1 − 1 = 10.
                    if (fillerData.nHeightLayoutPWBM2 == 0)
                        dHeight = m_dGussetWidth;
                    else
                    {
                        if (fillerData.nHeightLayoutPWBM2 == 1)
                            dHeight = fillerData.dHeightPWBM2;
                        else
                            dHeight = m_dGussetWidth - fillerData.dHeightOffset1PWBM2 - fillerData.dHeightOffset2PWBM2;
                    }
                    nRows = 2;
                }
            }

            // Index 0 describes the gusset itself and index 1 the part welded to it, for both
            // thickness and ultimate strength.
            double[] dThickList = new double[2];
            double[] dFuList = new double[2];

            dThickList[0] = fillerData.dGussetThickness;
            dThickList[1] = dThickness;
            dFuList[0] = m_PlateMaterial.Fu;
            // The second metal is the angle material when the member welded here uses an angle
            // type (above 2). It is the plate material otherwise.
            dFuList[1] = ((bAtColumn ? fillerData.nConnectionAtMember1 : fillerData.nConnectionAtMember2) > 2)? m_AngleMaterial.Fu : m_PlateMaterial.Fu;
            // The height, weld size, electrode strength m_dfFEXX, row count and the two-part
            // thickness and strength lists fully define the weld being checked.
            WeldStrengthCheck WS_Check = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dHeight, dTotalWeldLength, m_dfFEXX, nRows, dThickList, dFuList, false);
            // Starts at one welded object; for angle connection types (above 2) on the side being
            // checked, a zero angle count field means two identical objects and any other count
            // means one.
            WS_Check.NumberOfIdenticalConnObjs = 1;
            if (fillerData.nConnectionAtMember1 > 2 && bAtColumn == true)
                WS_Check.NumberOfIdenticalConnObjs = (fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0) ? 2 : 1;
            else if (fillerData.nConnectionAtMember2 > 2 && bAtColumn == false)
                WS_Check.NumberOfIdenticalConnObjs = (fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0) ? 2 : 1;

            // The three checks run in order on the same WeldStrengthCheck; each failing check
            // contributes JSTATE_ERROR, and OR keeps those bits even when later checks pass.
            eResult = (eJointStatus)((WS_Check.CheckMinWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
            eResult |= (eJointStatus)((WS_Check.CheckMaxWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
            // The column side is checked with the column load arrays and the base plate side with
            // the base arrays, both at the same torsor index.
            if (bAtColumn)
                eResult |= (eJointStatus)((WS_Check.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dMc[nTorsorsIndex]) == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
            else
                eResult |= (eJointStatus)((WS_Check.CheckWeldStrength_ElasticMethod_Bracing(m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dMb[nTorsorsIndex]) == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);

            return eResult;
        }

        /// <summary>
        /// Checks the weld between the column and the part meeting it: the gusset by default, the
        /// connection plate for type 1, or the section named in fillerData for type 5. Other types
        /// keep the gusset thickness and gusset height.
        /// </summary>
        private eJointStatus checkWeldOnColumn(JointFillerData fillerData, JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus eResult = eJointStatus.JSTATE_PASS;

            double dThickness = fillerData.dGussetThickness;
            double dHeight = m_dGussetHeight;
            double dTotalWeldLength = fillerData.dWeldColumnGusset;
            if (fillerData.nConnectionAtMember1 == 1)//Fillet
            {
                dThickness = fillerData.dThicknessPWBM1;
                // Layout 1 uses the entered height, layout 2 adds both offsets to the gusset
                // height, and any other layout keeps the gusset height.
                if (fillerData.nHeightLayoutPWBM1 == 1)
                    dHeight = fillerData.dHeightPWBM1;
                else if (fillerData.nHeightLayoutPWBM1 == 2)
                    dHeight = m_dGussetHeight + fillerData.dHeightOffset1PWBM1 + fillerData.dHeightOffset2PWBM1;
            }
            else if (fillerData.nConnectionAtMember1 == 5)//Bolt Bearing
            {
                dHeight = fillerData.dEdgeDistance2C_BB_BW_WB_M1 + fillerData.dEdgeDistance1C_BB_BW_WB_M1 +
                    (fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1) * fillerData.dSpacingC_BB_BW_WB_M1;
                DSCPROFILESACCESSCOMLib.ProfType prof = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
                prof.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);
                dThickness = prof.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.COMPROF_WebThickness);
            }

            bool bRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[2], out bRotated, true); ;

            // The column's flange thickness is used when it is rotated relative to input object 2,
            // its web thickness otherwise.
            double dColThickness = (bRotated == false) ? ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.COMPROF_WebThickness) : ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.COMPROF_FlangeThickness);
            // Only type 5 uses a single row; all other types, including 0, use two.
            int nRows = 1;
            if (fillerData.nConnectionAtMember1 != 5)
                nRows = 2;

            double[] dThickList = new double[2];
            double[] dFuList = new double[2];

            dThickList[0] = dThickness;
            dThickList[1] = dColThickness;
            dFuList[0] = m_PlateMaterial.Fu;
            dFuList[1] = m_ColumnMaterial.Fu;
            WeldStrengthCheck WS_Check = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dHeight, dTotalWeldLength, m_dfFEXX, nRows, dThickList, dFuList, false);
            // Type 0 counts two identical objects only when nCentered equals 2; other types count
            // one, or two for angle types whose angle count field is 0.
            if (fillerData.nConnectionAtMember1 == 0)
                WS_Check.NumberOfIdenticalConnObjs = (fillerData.nCentered == 2) ? 2 : 1;//Centered
            else
            {
                WS_Check.NumberOfIdenticalConnObjs = 1;
                if (fillerData.nConnectionAtMember1 > 2)
                    WS_Check.NumberOfIdenticalConnObjs = (fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0) ? 2 : 1;
            }

            eResult = (eJointStatus)((WS_Check.CheckMinWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
            eResult |= (eJointStatus)((WS_Check.CheckMaxWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
            eResult |= (eJointStatus)((WS_Check.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dMc[nTorsorsIndex]) == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);

            return eResult;
        }

        /// <summary>
        /// Finds a weld size at the column that passes all three checks, starting from
        /// fillerData.dWeldColumnGusset, and writes it back through the ref parameter and the
        /// "ColumnGusset" joint parameter. Height, thickness, rows and object count are derived as
        /// in checkWeldOnColumn, so the size chosen here is the one that method will verify.
        /// </summary>
        private eJointStatus presizeWeldOnColumn(ref JointFillerData fillerData, JointDesignReport Report, bool bMemberConnection, int nTorsorsIndex)
        {
            // Starting at FAILURE forces the search loop to run at least once.
            eJointStatus eResult = eJointStatus.JSTATE_FAILURE;

            double dThickness = fillerData.dGussetThickness;
            double dHeight = m_dGussetHeight;
            double dTotalWeldLength = fillerData.dWeldColumnGusset;
            //Determine the weld parameters. Height & Thickness
            double dInitialWeldInc = fillerData.dWeldColumnGusset;

            if (fillerData.nConnectionAtMember1 == 1)//Fillet
            {
                dThickness = fillerData.dThicknessPWBM1;
                if (fillerData.nHeightLayoutPWBM1 == 1)
                    dHeight = fillerData.dHeightPWBM1;
                else if (fillerData.nHeightLayoutPWBM1 == 2)
                    dHeight = m_dGussetHeight + fillerData.dHeightOffset1PWBM1 + fillerData.dHeightOffset2PWBM1;
            }
            else if (fillerData.nConnectionAtMember1 == 5)//Bolt Bearing
            {
                dHeight = fillerData.dEdgeDistance2C_BB_BW_WB_M1 + fillerData.dEdgeDistance1C_BB_BW_WB_M1 +
                    (fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1) * fillerData.dSpacingC_BB_BW_WB_M1;
                DSCPROFILESACCESSCOMLib.ProfType prof = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
                prof.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);
                dThickness = prof.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.COMPROF_WebThickness);
            }

            bool bRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[2], out bRotated, true); ;
            double dColThickness = (bRotated == false) ? ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.COMPROF_WebThickness) : ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.COMPROF_FlangeThickness);
            int nRows = 1;
            if (fillerData.nConnectionAtMember1 != 5)
                nRows = 2;
            // nWelds repeats the identical object count rule of checkWeldOnColumn and is used both
            // in the estimate below and as NumberOfIdenticalConnObjs.
            int nWelds = 1;
            if (fillerData.nConnectionAtMember1 == 0)
                nWelds = (fillerData.nCentered == 2) ? 2 : 1;//Centered
            else
            {
                nWelds = 1;
                if (fillerData.nConnectionAtMember1 > 2)
                    nWelds = (fillerData.nNumberOfAnglesC_BB_BW_WB_M1 == 0) ? 2 : 1;
            }

            double[] dThickList = new double[2];
            double[] dFuList = new double[2];

            dThickList[0] = dThickness;
            dThickList[1] = dColThickness;
            dFuList[0] = m_PlateMaterial.Fu;
            dFuList[1] = m_ColumnMaterial.Fu;

            double dInertia = dTotalWeldLength * Math.Pow(dHeight, 3) / 12.0;
            double fa = m_dHc[nTorsorsIndex] /(nWelds * nRows * dHeight * dTotalWeldLength);
            double fv = m_dVc[nTorsorsIndex] / (nWelds * nRows * dHeight * dTotalWeldLength);
            double fb = 1000.0 * m_dMc[nTorsorsIndex] / (nWelds * nRows * dInertia) * 0.5 * dHeight;


            // Axial and bending stresses add directly, and shear combines with them as the root of
            // the sum of squares; fa + fb = 3 and fv = 4 give 5.
            double fResultant = Math.Pow(Math.Pow(fa + fb, 2) + Math.Pow(fv, 2), 0.5);
            double dMinRequired = 0.0;
            // The required size divides the resultant by a unit capacity of 0.60 × FEXX × cos 45°
            // (about 0.707) × height × rows. That capacity is reduced by phi 0.75 for AISC and
            // divided by 2 otherwise.
            if (m_NAStandard == NAStandard.AISC)
            {
                double dPhi = 0.75;
                dMinRequired = fResultant / (dPhi * nRows * 0.60 * m_dfFEXX * Math.Cos(45 * Math.PI / 180.0) * dHeight);
            }
            else
            {
                double dFs = 2;
                dMinRequired = fResultant / (nRows * 0.60 * m_dfFEXX * Math.Cos(45 * Math.PI / 180.0) * dHeight / dFs);
            }

            // The estimate can only raise the starting size. A NaN estimate, which zero inputs can
            // produce under double arithmetic, fails this test and leaves the start unchanged.
            if (dTotalWeldLength < dMinRequired)//satisfies the pressure generated by bending
                dTotalWeldLength = dMinRequired;

            // Each attempt writes a fresh chapter into a scratch report, so failed attempts never
            // reach the caller's Report.
            int nCount = 0;
            JointDesignReport TempReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            TempReport.Name = Prompts.Instance["CurrentReport"];
            string sChapter = Prompts.Instance["JCheck_WeldOnColumnGusset"];
            if (bMemberConnection == true)
                sChapter = Prompts.Instance["JCheck_ColumnEp"];

            // At most ten attempts are made; after each failure the size rises by 1 in US
            // customary units or by 1.5875 otherwise. A start of 5 in US units that fails three
            // times is next tried, and may pass, at 8.
            while (eResult != eJointStatus.JSTATE_PASS && nCount < 10)
            {
                TempReport.AddChapter(sChapter);
                TempReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck TempWS_Check = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), TempReport, m_NAStandard, m_DesignSystem, dHeight, dTotalWeldLength, m_dfFEXX, nRows, dThickList, dFuList, false);
                TempWS_Check.NumberOfIdenticalConnObjs = nWelds;
                eResult = (eJointStatus)((TempWS_Check.CheckMinWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                eResult |= (eJointStatus)((TempWS_Check.CheckMaxWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                eResult |= (eJointStatus)((TempWS_Check.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dMc[nTorsorsIndex]) == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                if (eResult != eJointStatus.JSTATE_PASS)
                {
                    if (m_DesignSystem == DesignSystem.USCustomary)
                        dTotalWeldLength++;
                    else
                        dTotalWeldLength += (1.5875);
                }
                nCount++;
            }

            // After ten failures the starting size is restored in both the joint and fillerData.
            // The checks then run once more at that size, so the copied chapter and the returned
            // status describe the size actually stored.
            if (eResult != eJointStatus.JSTATE_PASS)
            {
                m_joint.SetJointParam(dInitialWeldInc, "ColumnGusset");
                fillerData.dWeldColumnGusset = dInitialWeldInc;

                TempReport.AddChapter(sChapter);
                TempReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck TempWS_Check = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), TempReport, m_NAStandard, m_DesignSystem, dHeight, dInitialWeldInc, m_dfFEXX, nRows, dThickList, dFuList, false);
                TempWS_Check.NumberOfIdenticalConnObjs = nWelds;
                eResult = (eJointStatus)((TempWS_Check.CheckMinWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                eResult |= (eJointStatus)((TempWS_Check.CheckMaxWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                eResult |= (eJointStatus)((TempWS_Check.CheckWeldStrength_ElasticMethod_Bracing(m_dHc[nTorsorsIndex], m_dVc[nTorsorsIndex], m_dMc[nTorsorsIndex]) == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
            }
            else
            {
                // On success the passing size becomes both the joint parameter and the new
                // fillerData value seen by the caller.
                m_joint.SetJointParam(dTotalWeldLength, "ColumnGusset");
                fillerData.dWeldColumnGusset = dTotalWeldLength;
            }
            // Only the last scratch chapter is carried over: a new chapter is added to Report,
            // then replaced by the scratch report's final one, along with its capacity values.
            Report.ConnectionCapacity.setNecessaryValuesFrom(TempReport.ConnectionCapacity);            
            Report.AddChapter(sChapter);
            Report.Chapter[Report.Chapter.Length - 1] = TempReport.Chapter[TempReport.Chapter.Length - 1];
            return eResult;
        }

        /// <summary>
        /// Finds a passing weld size between the gusset and the base plate or beam, starting from
        /// fillerData.dWeldBasePlateGusset and storing the result there and in the
        /// "PlateBeam_Gusset" joint parameter. The estimate, search and fallback follow
        /// presizeWeldOnColumn, using the gusset width as height and the base loads.
        /// </summary>
        private eJointStatus presizeWeldOnBasePlate(ref JointFillerData fillerData, JointDesignReport Report, bool bMemberConnection, int nTorsorsIndex)
        {
            eJointStatus eResult = eJointStatus.JSTATE_FAILURE;

            double dThickness = 0;
            double dHeight = m_dGussetWidth;
            double dTotalWeldLength = fillerData.dWeldBasePlateGusset;

            


            
            //Determine the weld parameters. Height & Thickness
            double dInitialWeldInc = fillerData.dWeldBasePlateGusset;

            

            bool bRotated = false;
            // Input object 1 may be a plate, whose thickness is used directly, or a beam, whose
            // web or flange thickness is chosen by its rotation relative to input object 2.
            if (m_joint.InputObjects[1].IsKindOf(eClassType.CLASS_PLATE))
                dThickness = ((IPlate)m_joint.InputObjects[1]).Thickness;
            else
            {
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[1], (IBeam)m_joint.InputObjects[2], out bRotated, true);
                dThickness = (bRotated == false) ? ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.COMPROF_WebThickness) : ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.COMPROF_FlangeThickness);
            }

            
            // Type 5 alone uses one row; nWelds follows the column rule, with types 1 and 2
            // keeping the initial count of 1.
            int nRows = 1;
            if (fillerData.nConnectionAtMember2 != 5)
                nRows = 2;
            int nWelds = 1;
            if (fillerData.nConnectionAtMember2 == 0)
                nWelds = (fillerData.nCentered == 2) ? 2 : 1;//Centered
            else if (fillerData.nConnectionAtMember2 > 2)                
                    nWelds = (fillerData.nNumberOfAnglesC_BB_BW_WB_M2 == 0) ? 2 : 1;


            double[] dThickList = new double[2];
            double[] dFuList = new double[2];

            // Unlike the column presize, the first thickness here is always the gusset's, whatever
            // the connection type.
            dThickList[0] = fillerData.dGussetThickness;
            dThickList[1] = dThickness;
            dFuList[0] = m_PlateMaterial.Fu;
            dFuList[1] = m_BasePlateMaterial.Fu;




            // Same rectangular estimate as at the column, using the gusset width as height and the
            // base plate load case.
            double dInertia = dTotalWeldLength * Math.Pow(dHeight, 3) / 12.0;
            double fa = m_dHb[nTorsorsIndex] / (nWelds * nRows * dHeight * dTotalWeldLength);
            double fv = m_dVb[nTorsorsIndex] / (nWelds * nRows * dHeight * dTotalWeldLength);
            double fb = 1000.0 * m_dMb[nTorsorsIndex] / (nWelds * nRows * dInertia) * 0.5 * dHeight;


            double fResultant = Math.Pow(Math.Pow(fa + fb, 2) + Math.Pow(fv, 2), 0.5);
            double dMinRequired = 0.0;
            if (m_NAStandard == NAStandard.AISC)
            {
                double dPhi = 0.75;
                dMinRequired = fResultant / (dPhi * nRows * 0.60 * m_dfFEXX * Math.Cos(45 * Math.PI / 180.0) * dHeight);
            }
            else
            {
                double dFs = 2;
                dMinRequired = fResultant / (nRows * 0.60 * m_dfFEXX * Math.Cos(45 * Math.PI / 180.0) * dHeight / dFs);
            }

            if (dTotalWeldLength < dMinRequired)//satisfies the pressure generated by bending
                dTotalWeldLength = dMinRequired;

            int nCount = 0;
            JointDesignReport TempReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            TempReport.Name = Prompts.Instance["CurrentReport"];
            string sChapter = Prompts.Instance["JCheck_WeldOnBeamBasePlate"];
            if (bMemberConnection == true)
                sChapter = Prompts.Instance["JCheck_BasePlConnection"];

            // Same ten-step search as at the column, checked against the base loads.
            while (eResult != eJointStatus.JSTATE_PASS && nCount < 10)
            {
                TempReport.AddChapter(sChapter);
                TempReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck TempWS_Check = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), TempReport, m_NAStandard, m_DesignSystem, dHeight, dTotalWeldLength, m_dfFEXX, nRows, dThickList, dFuList, false);
                TempWS_Check.NumberOfIdenticalConnObjs = nWelds;
                eResult = (eJointStatus)((TempWS_Check.CheckMinWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                eResult |= (eJointStatus)((TempWS_Check.CheckMaxWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                eResult |= (eJointStatus)((TempWS_Check.CheckWeldStrength_ElasticMethod_Bracing(m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dMb[nTorsorsIndex]) == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                if (eResult != eJointStatus.JSTATE_PASS)
                {
                    if (m_DesignSystem == DesignSystem.USCustomary)
                        dTotalWeldLength++;
                    else
                        dTotalWeldLength += (1.5875);
                }
                nCount++;
            }

            // Restores and rechecks the starting size when no passing size was found, so the
            // report and status match the stored value.
            if (eResult != eJointStatus.JSTATE_PASS)
            {
                m_joint.SetJointParam(dInitialWeldInc, "PlateBeam_Gusset");
                fillerData.dWeldBasePlateGusset = dInitialWeldInc;

                TempReport.AddChapter(sChapter);
                TempReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck TempWS_Check = new WeldStrengthCheck(NAJoints.BracingToPlate, new UnitsManager(m_joint.Units), TempReport, m_NAStandard, m_DesignSystem, dHeight, dInitialWeldInc, m_dfFEXX, nRows, dThickList, dFuList, false);
                TempWS_Check.NumberOfIdenticalConnObjs = nWelds;
                eResult = (eJointStatus)((TempWS_Check.CheckMinWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                eResult |= (eJointStatus)((TempWS_Check.CheckMaxWeldSize() == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
                eResult |= (eJointStatus)((TempWS_Check.CheckWeldStrength_ElasticMethod_Bracing(m_dHb[nTorsorsIndex], m_dVb[nTorsorsIndex], m_dMb[nTorsorsIndex]) == 0) ? (int)eJointStatus.JSTATE_PASS : (int)eJointStatus.JSTATE_ERROR);
            }
            else
            {
                m_joint.SetJointParam(dTotalWeldLength, "PlateBeam_Gusset");
                fillerData.dWeldBasePlateGusset = dTotalWeldLength;
            }

            // Copies the capacity values and the final scratch chapter into the caller's Report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(TempReport.ConnectionCapacity);            
            Report.AddChapter(sChapter);
            Report.Chapter[Report.Chapter.Length - 1] = TempReport.Chapter[TempReport.Chapter.Length - 1];

            return eResult;
        }
    }
}
