/*
 * Checks the stiffening parts of a bolted joint against the force left over once the unstiffened
 * components have taken their share, and writes every step to a design report. These parts are top
 * and bottom stiffeners, diagonal and Morris stiffeners, intermediate stiffeners, web plates and
 * rafter stiffeners. Callers fill Stiffeners and set the force and resistance properties, then
 * call Check, which runs each enabled group in a fixed order and ORs their results together. Each
 * group compares the excess demand with a plate resistance, then calls CheckWeld4Stiffeners to
 * size the welds for that same demand. Resistances are stored in fields that the diagonal check
 * reads and that the public getters overwrite.
 */
using System;

namespace EC3JointDesign
{
    /// <summary>
    /// Holds the inputs and results for one joint. Check can be run again after the inputs change.
    /// Groups that are switched off are not visited, though, so their resistance fields keep
    /// whatever value they last held, whether that came from an earlier Check or from a getter.
    /// </summary>
    internal class StiffenersStrengthCheck
    {
        public HaunchData Haunch;
        /// <summary>
        /// Public struct field, so callers set members in place, for example
        /// checker.Stiffeners.bTopStiffeners = true. Editing a copy taken into a local leaves the
        /// checker unchanged. CheckRafterStiffeners writes bTensionRaftStiff back into this field,
        /// and the weld check then reads it.
        /// </summary>
        public StiffenersData Stiffeners;

        /// <summary>
        /// Formatter built from the units manager. The value lines of the report are produced
        /// through it by the GenericString accessor.
        /// </summary>
        UnitFormattableString m_UnitFormattableString;
        JointDesignReport m_Report;
        DesignSystem m_DesignSystem;
        EC3Joints m_EC3Joint;
        UnitsManager m_UM;
        Material m_ColumnMaterial;
        /// <summary>
        /// Both partial factors are read by name from Utils once, in the constructor. Every plate
        /// resistance below is divided by gammaM0, and the weld design strength is divided by
        /// gammaMw.
        /// </summary>
        double m_dGammaM0;
        double m_dGammaMw;

        //Input forces
        //Tension bottom,  top outer and top inner bolts row
        double m_dFt1Ed = 0;
        double m_dFt2Ed = 0;
        /// <summary>
        /// The Fti1/Fti2 pair feeds only CheckMorrisStiffeners. The _interm pair below feeds only
        /// CheckIntermediateStiffeners, so the two checks can be given different bolt rows.
        /// </summary>
        double m_dFti1Ed = 0;
        double m_dFti2Ed = 0;
        double m_dFti1Ed_interm = 0; //for interm stiffener
        double m_dFti2Ed_interm = 0; //for interm stiffener
        double m_dFt12Ed = 0;

        //Resistance bottom,  top outer and top inner bolts row
        double m_dFt1WcRd = 0;
        double m_dFt2WcRd = 0;
        double m_dFti1WcRd = 0;
        double m_dFti2WcRd = 0;
        double m_dFti1WcRd_interm = 0; //for interm stiffener
        double m_dFti2WcRd_interm = 0; //for interm stiffener
        double m_dFt12WcRd = 0;

        //Compression
        double m_dFcWcEd = 0;
        double m_dFcWcRd = 0;      

        //Shear web
        double m_dVWpEd = 0;
        double m_dVWpRd = 0;

        //Tension web
        double m_dFtWbEd = 0;
        double m_dFtWbRd = 0;

        //Compression web
        double m_dFcWbEd = 0;
        double m_dFcWbRd = 0;

        //Stiffeners Resistance
        private double m_dFtStRd = 0;
        private double m_dFcStRd = 0;
        private double m_dFtDiagStRd = 0;
        private double m_dFcDiagStRd = 0;
        private double m_dVwpDiagStRd = 0;
        private double m_dFtMorrisStRd = 0;
        private double m_dFtIntermStRd = 0;
        private double m_dVwpMorrisStRd = 0;

        //Web plate for shear resistance
        private double m_dVwbPlRd = 0;

        //Set only while the intermediate stiffener weld is checked
        private bool m_bIntermWeldCheck = false;

        //Raft stiffeners
        private double m_dFtRaftStRd = 0;
        private double m_dFcRaftStRd = 0;

        /// <summary>
        /// Leaves the report, units manager, column material and Stiffeners.mMaterial null. Check
        /// and the getters dereference these, so the other constructor is needed before any check
        /// runs.
        /// </summary>
        public StiffenersStrengthCheck()
        {
        }

        /// <summary>
        /// Stiffeners starts with every flag false and every dimension zero, except bTopOuterBolts,
        /// which is true. Its material is a new Material built from the name "S235". The caller
        /// replaces that material and sets the flags and geometry before calling Check.
        /// </summary>
        public StiffenersStrengthCheck(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem, Material _ColumnMaterial)
        {

            m_EC3Joint = _EC3Joint;
            m_Report = Report;
            m_UM = UM;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_DesignSystem = _DesignSystem;

            Stiffeners = new StiffenersData();
            Stiffeners.mMaterial = new Material("S235");
            m_ColumnMaterial = _ColumnMaterial;
            Stiffeners.bTopOuterBolts = true;

            Haunch = new HaunchData();

            Utils.getPartialSafetyFactors("gammaM0", out m_dGammaM0);
            Utils.getPartialSafetyFactors("gammaMw", out m_dGammaMw);
            m_dFtStRd = 0.0;

        }

        /// <summary>
        /// Order matters. The top and bottom check runs first because the diagonal check subtracts
        /// the m_dFtStRd and m_dFcStRd it leaves behind. If both top and bottom are off, that step
        /// is skipped and the fields keep their previous values. Results are merged with |=, so a
        /// state raised by any group is kept.
        /// </summary>
        public CheckState Check()
        {
            CheckState iCheckState = CheckState.kOK;

            if (Stiffeners.bTopStiffeners || Stiffeners.bBottomStiffeners)
            {
                iCheckState |= CheckTopAndBottomStiffeners();
            }

            if (Stiffeners.bDiagStiffeners)
            {
                iCheckState |= CheckDiagonalStiffeners();
            }

            if (Stiffeners.bWebPlates)
            {
                iCheckState |= CheckWebPlates();
            }

            if (Stiffeners.bMorrisStiffeners)
            {
                iCheckState |= CheckMorrisStiffeners();
            }

            if (Stiffeners.bIntermStiffener)
            {
                iCheckState |= CheckIntermediateStiffeners();
            }

            if (Stiffeners.bRaftStiff)
            {
                iCheckState |= CheckRafterStiffeners();
            }

            return iCheckState;
        }
        #region Private Members

        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// Thin wrappers over JointDesignReport. They keep the check methods short and place every
        /// heading and paragraph in the order the checks produce them.
        /// </summary>
        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }

        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }
        
        private void AddReportLineBold(string Line)
        {
            m_Report.AddParagraphBold(Line);
        }
        private void AddReportSubSection(string Line)
        {
            m_Report.AddSubSection(Line);
        }

       

        /// <summary>
        /// Handles the tension (top) and compression (bottom) stiffener pairs in that order. Each
        /// part opens its own report chapter, computes a demand and a resistance, and compares them
        /// when the demand is positive. It then runs the matching weld check with the same demand.
        /// A flag that is switched off zeroes its resistance field, so the diagonal check subtracts
        /// nothing for it.
        /// </summary>
        private CheckState CheckTopAndBottomStiffeners()
        {
            CheckState iCheckState = CheckState.kOK;
            double dF_StEd = 0;

            double dA_St = 0;

            double lambda_bar = 0;
            double xi = 0;

            if (Stiffeners.bTopStiffeners)
            {
                m_Report.AddChapter(Prompts.Instance["JCheck_TensionStiff"]);
                AddReportSection(Prompts.Instance["JCheck_StiffVer"]);

                // With outer bolts, the demand is twice the larger row excess. For example,
                // Ft1Ed=300 with Ft1WcRd=200 and Ft2Ed=250 with Ft2WcRd=220 give max(200, 60)=200.
                // Without outer bolts, the next line replaces it with the first row's excess
                // alone, undoubled, which is 100 here.
                dF_StEd = Math.Max(2.0 * (m_dFt1Ed - m_dFt1WcRd), 2.0 * (m_dFt2Ed - m_dFt2WcRd));
                //V8.6.40 - 02/06/19 - Fix 0 diagonal resistance when no outer bolts (frame island)
                if (!Stiffeners.bTopOuterBolts)
                    dF_StEd = (m_dFt1Ed - m_dFt1WcRd);

                // Two plates, each of width dWidth less the corner cut. For example, dWidth=100,
                // dCornerSize=20 and dThicknessTop=10 give 2*80*10=1600. With Fy=235 and
                // gammaM0=1.0, the resistance is 376000.
                dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize) * Stiffeners.dThicknessTop;
                m_dFtStRd = dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;

                // When the demand is not positive, the resistance is zeroed rather than kept. The
                // diagonal tension check then subtracts nothing for the top stiffeners and carries
                // the whole row excess itself.
                if (dF_StEd > 0)
                {
                    AddReportLine(Prompts.Instance["JCheck_TensionStiffVer_Formula"]);

                    if (Stiffeners.bTopOuterBolts)
                    {
                        AddReportLine(Prompts.Instance["JCheck_TensionStiffVer_Formula_Extended"]);

                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiffVer_Formula_Vals"], m_dFt1Ed, m_dFt1WcRd, m_dFt2Ed, m_dFt2WcRd,
                            dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));
                    }
                    else
                    {
                        AddReportLine(Prompts.Instance["JCheck_TensionStiffVer_Formula_Extended2"]);
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiffVer_Formula_Vals2"], m_dFt1Ed, m_dFt1WcRd,
                           dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));
                    }

                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, m_dFtStRd);                    
                }
                else
                {
                    m_dFtStRd = 0.0;
                    AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
                }

                // Called even when the plate check was not necessary. CheckWeld4Stiffeners then
                // finds dF_StEd <= 0 and only reports that no weld check is needed.
                iCheckState |= CheckWeld4Stiffeners(true, false, false, false, dF_StEd, 0);
            }
            else
            {
                m_dFtStRd = 0;              
            }
            if (Stiffeners.bBottomStiffeners)
            {
                m_Report.AddChapter(Prompts.Instance["JCheck_CompressionStiff"]);
                AddReportSection(Prompts.Instance["JCheck_StiffVer"]);

                dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize) * Stiffeners.dThicknessBottom;

                lambda_bar = 0;
                if (Stiffeners.bFullBottomStiffener)
                {
                    // Slenderness uses the plate outstand (width less corner) and a length that
                    // loses two corner cuts for a full stiffener and one otherwise. For b=80,
                    // L=260, Fy=235, E=210000 and t=10: 0.932*sqrt(80*260*235/(210000*100)) is
                    // about 0.45.
                    lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidth - Stiffeners.dCornerSize) * (Stiffeners.dLengthBottom-2*Stiffeners.dCornerSize) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessBottom * Stiffeners.dThicknessBottom));
                }
                else
                {
                    lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidth - Stiffeners.dCornerSize) * (Stiffeners.dLengthBottom-Stiffeners.dCornerSize) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessBottom * Stiffeners.dThicknessBottom));
                }                

                // xi stays 1.0 up to lambda_bar 0.72 and then falls as (lambda-0.2)/lambda². At
                // lambda 1.0 it is 0.8, at 2.0 it is 0.45, and just above 0.72 it is about 1.003,
                // so the two sides meet almost exactly.
                xi = 1.0;
                if (lambda_bar > 0.72)
                    xi = (lambda_bar - 0.2) / (lambda_bar * lambda_bar);

                m_dFcStRd = xi * dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;

                // Unlike the tension side, the compression demand is not doubled and does not
                // depend on the outer-bolt option.
                dF_StEd = m_dFcWcEd - m_dFcWcRd;


                if (dF_StEd > 0)
                {
                    AddReportLine(Prompts.Instance["JCheck_CompressionStiff_Formula"]);

                    AddReportLine(Prompts.Instance["JCheck_CompressionStiff_Formula_Extended"]);

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_CompressionStiff_Formula_Vals"], m_dFcWcEd, m_dFcWcRd, xi, dA_St,
                                                Stiffeners.mMaterial.Fy, m_dGammaM0));

                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, m_dFcStRd);                    
                }
                else
                {
                    m_dFcStRd = 0.0;
                    AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
                }

                // All-false flags route this call to the compression weld branch. It is not
                // marked as intermediate, so CheckWeld4Stiffeners keeps it out of that branch.
                iCheckState |= CheckWeld4Stiffeners(false, false, false, false, dF_StEd, 0);
            }
            else
            {
                m_dFcStRd = 0;
            }

            return iCheckState;
        }

        /// <summary>
        /// Chooses between a tension and a compression check for the rafter stiffeners from the
        /// FtWb and FcWb pairs. At most one of them is carried out. The choice is recorded in
        /// Stiffeners.bTensionRaftStiff for the weld report, and the weld check gets the demand of
        /// whichever branch ran.
        /// </summary>
        private CheckState CheckRafterStiffeners()
        {
            CheckState iCheckState = CheckState.kOK;
            m_Report.AddChapter(Prompts.Instance["JCheck_RaftStiff"]);
            AddReportSection(Prompts.Instance["JCheck_StiffVer"]);
            double dF_StEd = 0;
            bool bTension = true;
            double dA_St = 0;
            double lambda_bar = 0;
            double xi = 0;


            // Tension is checked only when its excess is above 1e-6 and at least one of the two
            // values is itself above 1e-6. An excess that comes from a negative resistance alone,
            // such as Ed=0 with Rd=-1, falls through to the compression branch.
            if ((m_dFtWbEd - m_dFtWbRd) > 1e-6)
            {
                if (m_dFtWbEd > 1e-6 || m_dFtWbRd > 1e-6)
                {
                    AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Tension"]);
                    AddReportLine(Prompts.Instance["JCheck_RaftStiff_Tension_Formula"]);
                    AddReportLine(Prompts.Instance["JCheck_RaftStiff_Tension_FormulaExtended"]);
                    dA_St = 2.0 * (Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize) * Stiffeners.dThicknessRaftStiff;
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RaftStiff_Tension_FormulaExtended_Vals"], m_dFtWbEd, m_dFtWbRd, dA_St,
                                                Stiffeners.mMaterial.Fy, m_dGammaM0));
                    m_dFtRaftStRd = dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    dF_StEd = m_dFtWbEd - m_dFtWbRd;
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, m_dFtRaftStRd);                    
                }
                else
                {
                    bTension = false;
                }
            }
            else
            {
                // The tension heading with a not-necessary line is written only when some tension
                // value is present. When both are tiny, the tension part leaves no trace in the
                // report. In both cases control moves on to the compression branch.
                if (m_dFtWbEd > 1e-6 || m_dFtWbRd > 1e-6)
                {
                    bTension = false;
                    m_dFtRaftStRd = 0;
                    AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Tension"]);
                    AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
                }
                else
                    bTension = false;
            }
            // Compression is looked at only when tension was not checked, so a joint with excess
            // in both gets only the tension check.
            if (!bTension)
            {
                if ((m_dFcWbEd - m_dFcWbRd) > 1e-6 && (m_dFcWbEd > 1e-6 || m_dFcWbRd > 1e-6))
                {
                    AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Compression"]);
                    AddReportLine(Prompts.Instance["JCheck_RaftStiff_Compression_Formula"]);
                    AddReportLine(Prompts.Instance["JCheck_RaftStiff_Compression_FormulaExtended"]);
                    dA_St = 2.0 * (Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize) * Stiffeners.dThicknessRaftStiff;
                    lambda_bar = 0;
                    if (Stiffeners.bFullRaftStiff)
                    {
                        // The same slenderness and xi rule as the bottom stiffener, using the
                        // rafter plate's width, length and thickness. The full option removes two
                        // corner cuts from the length instead of one.
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize) * (Stiffeners.dLengthRafterStiff - 2.0 * Stiffeners.dCornerSize) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessRaftStiff * Stiffeners.dThicknessRaftStiff));
                    }
                    else
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize) * (Stiffeners.dLengthRafterStiff - Stiffeners.dCornerSize) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessRaftStiff * Stiffeners.dThicknessRaftStiff));
                    }

                    xi = 1.0;
                    if (lambda_bar > 0.72)
                        xi = (lambda_bar - 0.2) / (lambda_bar * lambda_bar);

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_RaftStiff_Compression_FormulaExtended_Vals"], m_dFcWbEd, m_dFcWbRd, xi,
                                        dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));

                    m_dFcRaftStRd = xi * dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    dF_StEd = m_dFcWbEd - m_dFcWbRd;
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, m_dFcRaftStRd);
                }
                else
                {
                    m_dFtRaftStRd = 0;

                    AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Compression"]);
                    AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
                }
            }
            // Written back into the struct field before the weld call, because the weld report
            // reads it to choose between the tension and compression wording.
            Stiffeners.bTensionRaftStiff = bTension;
            // dF_StEd still holds 0 when neither branch found excess. The weld check then reports
            // that it is not necessary.
            iCheckState |= CheckWeld4Stiffeners(false,false, false, true, dF_StEd, 0);

            return iCheckState;
        }

        /// <summary>
        /// Checks one intermediate stiffener in tension against the _interm row forces, then checks
        /// its welds. The flag test inside repeats the one in Check, so a direct call with the flag
        /// off only zeroes m_dFtIntermStRd.
        /// </summary>
        private CheckState CheckIntermediateStiffeners()
        {
            CheckState iCheckState = CheckState.kOK;
            double dF_StEd = 0;

            double dA_St = 0;

            if (Stiffeners.bIntermStiffener)
            {
                m_Report.AddChapter(Prompts.Instance["JCheck_IntermStiff"]);
                AddReportSection(Prompts.Instance["JCheck_StiffVer"]);

                // Index 0 uses only the second row's excess, not doubled. Any other index doubles
                // the larger excess of the two rows.
                if (Stiffeners.nIntermStiffIndex != 0)
                {
                    // For example, row excesses of 40 and 70 give max(80, 140)=140. With index 0,
                    // only the second row counts, giving 70.
                    dF_StEd = Math.Max(2.0 * (m_dFti1Ed_interm - m_dFti1WcRd_interm), 2.0 * (m_dFti2Ed_interm - m_dFti2WcRd_interm));
                }
                else
                {
                    dF_StEd = (m_dFti2Ed_interm - m_dFti2WcRd_interm);
                }

                // The area uses dThicknessInterm as the plate thickness. FtIntermStRd computes
                // it the same way, so the report and the property agree.
                dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize) * Stiffeners.dThicknessInterm;

                // The resistance is computed before the demand test and then zeroed when the
                // demand is not positive, so after the call the field holds 0 for an unneeded
                // stiffener.
                m_dFtIntermStRd = dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;

                if (dF_StEd > 0)
                {
                    AddReportLine(Prompts.Instance["JCheck_IntermStiffVer_Formula"]);

                    if (Stiffeners.nIntermStiffIndex != 0)
                    {
                        // Row labels for the report: the index is passed twice and index+1 twice,
                        // to fill the prompt's placeholders for the two rows.
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_IntermStiffVer_Formula_Extended1"], Stiffeners.nIntermStiffIndex, Stiffeners.nIntermStiffIndex, 
                                                                                                                        Stiffeners.nIntermStiffIndex + 1, Stiffeners.nIntermStiffIndex+1));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiffVer_Formula_Vals"], m_dFti1Ed_interm, m_dFti1WcRd_interm, m_dFti2Ed_interm, m_dFti2WcRd_interm,
                                dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));
                    }
                    else
                    {
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_IntermStiffVer_Formula_Extended2"], Stiffeners.nIntermStiffIndex+1, Stiffeners.nIntermStiffIndex+1));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiffVer_Formula_Vals2"], m_dFti2Ed_interm, m_dFti2WcRd_interm,
                           dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));
                    }

                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, m_dFtIntermStRd);
                }
                else
                {
                    m_dFtIntermStRd = 0.0;
                    AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
                }

                // This all-false call is marked so that it takes the intermediate branch in
                // the weld check.
                m_bIntermWeldCheck = true;
                iCheckState |= CheckWeld4Stiffeners(false, false, false, false, dF_StEd, 0);
                m_bIntermWeldCheck = false;
            }
            else
            {
                m_dFtIntermStRd = 0;                
            }

            return iCheckState;
        }

        /// <summary>
        /// Runs either the tension or the compression check, chosen by bTensionDiagStiffener. It
        /// always follows with the web-shear check and then one weld check that receives both axial
        /// demands. The axial demands subtract the top and bottom stiffener resistances left in the
        /// fields by the earlier check.
        /// </summary>
        private CheckState CheckDiagonalStiffeners()
        {
            CheckState iCheckState = CheckState.kOK;
            m_Report.AddChapter(Prompts.Instance["JCheck_DiagStiff"]);
            AddReportSection(Prompts.Instance["JCheck_StiffVer"]);
            double dF_StEdTens = 0;
            double dF_StEdComp = 0;

            double dA_St = 0;
            double lambda_bar = 0;
            double xi = 0;
            double cos = 0;

            //Tension
            if (Stiffeners.bTensionDiagStiffener)
            {
                AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Tension"]);
                // Tension area uses the diagonal's own corner size, dCornerSizeDiag, with the
                // shared dWidth.
                dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSizeDiag) * Stiffeners.dThicknessDiag;
                m_dFtDiagStRd = dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                double tension1 = 0;
                double tension2 = 0;
                // With outer bolts, each term works out to twice the row excess minus the full top
                // resistance. For example, Ft1Ed=300, Ft1WcRd=200 and m_dFtStRd=120 give
                // 2*(100-60)=80. Without outer bolts, the same row gives 100-120=-20, so that row
                // needs nothing.
                if (Stiffeners.bTopOuterBolts)
                {
                    tension1 = 2.0 * (m_dFt1Ed - m_dFt1WcRd - m_dFtStRd/2.0);
                    tension2 = 2.0 * (m_dFt2Ed - m_dFt2WcRd - m_dFtStRd/2.0);
                }                       
                else
                {
                    tension1 = (m_dFt1Ed - m_dFt1WcRd - m_dFtStRd);
                    tension2 = (m_dFt2Ed - m_dFt2WcRd - m_dFtStRd);
                }
                  

                // Stored for the weld check. It is reset to 0 below when no tension remains, so
                // the weld never sees a negative tension demand from this branch.
                dF_StEdTens = Math.Max(tension1, tension2);

                if (Math.Max(tension1, tension2) > 0)
                {
                    AddReportLine(Prompts.Instance["JCheck_DiagStiff_Tension_Formula"]);

                    //Option top bolts and tension stiffeners
                    if (Stiffeners.bTopOuterBolts)
                    {
                        string str = Prompts.Instance["JCheck_DiagStiff_Tension_Formula_ExtendedTension"] +
                                    Prompts.Instance["JCheck_DiagStiff_Tension_Formula_ExtendedTension2"];
                        AddReportLine(str);

                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_DiagStiff_Tension_Formula_Vals"], m_dFt1Ed, m_dFt1WcRd, m_dFtStRd,
                               m_dFt2Ed, m_dFt2WcRd, m_dFtStRd, dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));
                    }
                    else
                    {
                        string str = Prompts.Instance["JCheck_DiagStiff_Tension_Formula_ExtendedTension3"] +
                            Prompts.Instance["JCheck_DiagStiff_Tension_Formula_ExtendedTension2"];
                        AddReportLine(str);

                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_DiagStiff_Tension_Formula_Vals2"], m_dFt1Ed, m_dFt1WcRd, m_dFtStRd,
                               m_dFt2Ed, m_dFt2WcRd, m_dFtStRd, dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));
                    }



                    iCheckState |= m_Report.Inequality("Inequality_Force", Math.Max(tension1, tension2), m_dFtDiagStRd);
                }
                else
                {
                    dF_StEdTens = 0;
                    m_dFtDiagStRd = 0;                    
                    AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
                }
            }

            //Compression
            else
            {
                AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Compression"]);
                // What the bottom stiffeners (m_dFcStRd) do not carry of the compression excess is
                // left to the diagonal.
                dF_StEdComp = (m_dFcWcEd - m_dFcWcRd - m_dFcStRd);
                if (dF_StEdComp > 0)
                {
                    AddReportLine(Prompts.Instance["JCheck_DiagStiff_Compression_Formula"]);

                    AddReportLine(Prompts.Instance["JCheck_DiagStiff_Compression_FormulaExtended"]);

                    dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize) * Stiffeners.dThicknessDiag;
                    lambda_bar = 0;

                    if (Stiffeners.bFullDiagStiffener)
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidth - Stiffeners.dCornerSizeDiag) * (Stiffeners.dLengthDiag-2*Stiffeners.dCornerSizeDiag) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessDiag * Stiffeners.dThicknessDiag));
                    }
                    else
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidth - Stiffeners.dCornerSizeDiag) * (Stiffeners.dLengthDiag-Stiffeners.dCornerSizeDiag) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessDiag * Stiffeners.dThicknessDiag));
                    }                    

                    xi = 1.0;
                    if (lambda_bar > 0.72)
                        xi = (lambda_bar - 0.2) / Math.Pow(lambda_bar, 2.0);

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_DiagStiff_Compression_FormulaExtended_Vals"], m_dFcWcEd, m_dFcWcRd, 
                        m_dFcStRd, xi, dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));

                    m_dFcDiagStRd = xi * dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEdComp, m_dFcDiagStRd);
                }
                else
                {
                    dF_StEdComp = 0;
                    m_dFcDiagStRd = 0;
                    
                    AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
                }
                            
            }        

            // The shear part runs whether the diagonal is set for tension or compression, and its
            // resistance field is zeroed when the web-panel shear has no excess.
            double dV_StEd = VWpEd - VWpRd;
            AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Shear"]);//V8.6.37.Batch18 - 20/05/2019

            if (dV_StEd > 0)
            {
                AddReportLine(Prompts.Instance["JCheck_DiagStiff_Shear_Formula"]);
                AddReportLine(Prompts.Instance["JCheck_DiagStiff_Shear_Formula_Extended"]);


                double dA_v = 0;

                if (Stiffeners.bFullDiagStiffener)
                {
                    dA_v = (Stiffeners.dLengthDiag - 2.0 * Stiffeners.dCornerSizeDiag) * Stiffeners.dThicknessDiag;
                }
                else
                {
                    dA_v = (Stiffeners.dLengthDiag - Stiffeners.dCornerSizeDiag) * Stiffeners.dThicknessDiag;
                }

                // Math.Cos takes radians, so dAlphaDiag must be given in radians.
                cos = Math.Cos(Stiffeners.dAlphaDiag);
                // Two plates share the shear. For example, full length 400 with corner 20 and
                // thickness 10 gives Av=3600. With Fy=235, alpha=0.7854 (cos 0.707) and
                // gammaM0=1.0: 2*3600*235*0.707/1.732 is about 690700.
                m_dVwpDiagStRd = 2.0 * dA_v * Stiffeners.mMaterial.Fy * cos / (Math.Sqrt(3) * m_dGammaM0);

                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_DiagStiff_Shear_Formula_Extended_Vals"], VWpEd, VWpRd, 2, dA_v,
                                        Stiffeners.mMaterial.Fy, cos, Math.Sqrt(3), m_dGammaM0));

                iCheckState |= m_Report.Inequality("Inequality_Force", dV_StEd, m_dVwpDiagStRd);
            }
            else
            {
                m_dVwpDiagStRd = 0;
                AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
            }

            // Tension and compression demands go in separately. At most one of them is non-zero,
            // and the weld check takes their larger value or falls back to the shear excess.
            iCheckState |= CheckWeld4Stiffeners(false, true, false, false, dF_StEdTens, dF_StEdComp);

            return iCheckState;
            
        }

        /// <summary>
        /// Checks Morris stiffeners in tension from the inner rows, when bTensionMorrisStiffener is
        /// set, and always checks them against web-panel shear. One weld check follows. Without
        /// tension, dF_StEd stays 0, so the weld is sized only when the shear excess is above 1e-6.
        /// </summary>
        private CheckState CheckMorrisStiffeners()
        {
            double dF_StEd = 0;

            double dA_St = 0;
            
            double cos = 0;

            CheckState iCheckState = CheckState.kOK;
            m_Report.AddChapter(Prompts.Instance["JCheck_MorrisStiff"]);
            AddReportSection(Prompts.Instance["JCheck_StiffVer"]);

            //Tension
            if (Stiffeners.bTensionMorrisStiffener)
            {
                AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Tension"]);
                // The doubled larger excess of the two inner rows. With index 0, the next lines
                // replace it by the second row's excess alone.
                dF_StEd = Math.Max(2.0 * (m_dFti1Ed - m_dFti1WcRd), 2.0 * (m_dFti2Ed - m_dFti2WcRd));
                if (Stiffeners.nMorrisStiffIndex == 0)
                {
                    dF_StEd = (m_dFti2Ed - m_dFti2WcRd);
                }                                        

                dA_St = 2.0 * (Stiffeners.dWidthMorris - Stiffeners.dCornerSizeMorris) * Stiffeners.dThicknessMorris;

                m_dFtMorrisStRd = dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;

                // Uses a 1e-6 threshold where the top and intermediate checks use > 0, so a tiny
                // positive excess counts as not necessary here.
                if (dF_StEd > 1e-6)
                {
                    AddReportLine(Prompts.Instance["JCheck_MorrisStiffVer_Formula"]);

                    if (Stiffeners.nMorrisStiffIndex != 0)
                    {
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_MorrisStiffVer_Formula_Extended"], Stiffeners.nMorrisStiffIndex, Stiffeners.nMorrisStiffIndex, 
                                                                                                                        Stiffeners.nMorrisStiffIndex + 1, Stiffeners.nMorrisStiffIndex + 1));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiffVer_Formula_Vals"], m_dFti1Ed, m_dFti1WcRd, m_dFti2Ed, m_dFti2WcRd,
                                dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));
                    }
                    else
                    {
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_MorrisStiffVer_Formula_Extended2"], Stiffeners.nMorrisStiffIndex + 1, Stiffeners.nMorrisStiffIndex + 1));
                        AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiffVer_Formula_Vals2"], m_dFti2Ed, m_dFti2WcRd,
                            dA_St, Stiffeners.mMaterial.Fy, m_dGammaM0));
                    }

                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, m_dFtMorrisStRd);                    
                }
                else
                {
                    m_dFtMorrisStRd = 0.0;
                    AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
                }
            }

            //Shear
            double dV_StEd = VWpEd - VWpRd;

            AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Shear"]);
            if (dV_StEd > 0)
            {
                AddReportLine(Prompts.Instance["JCheck_MorrisStiff_Shear_Formula"]);               

                AddReportLine(Prompts.Instance["JCheck_MorrisStiff_Shear_Formula_Extended"]);

                // The Morris shear area has no full-length option. It always removes one corner
                // cut from dLengthMorris.
                double dA_v = (Stiffeners.dLengthMorris - Stiffeners.dCornerSizeMorris) * Stiffeners.dThicknessMorris;
   
                cos = Math.Cos(Stiffeners.dAlphaMorris);

                m_dVwpMorrisStRd = 2.0 * dA_v * Stiffeners.mMaterial.Fy * cos / (Math.Sqrt(3) * m_dGammaM0);

                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_DiagStiff_Shear_Formula_Extended_Vals"], VWpEd, VWpRd, 2, dA_v,
                                                Stiffeners.mMaterial.Fy, cos, Math.Sqrt(3), m_dGammaM0));

                iCheckState |= m_Report.Inequality("Inequality_Force", dV_StEd, m_dVwpMorrisStRd);
            }
            else
            {
                m_dVwpMorrisStRd = 0;
                AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
            }

            iCheckState |= CheckWeld4Stiffeners(false, true, false, false, dF_StEd, 0);
            return iCheckState;
        }

        /// <summary>
        /// Checks web plates against the web-panel shear excess, then checks their welds with that
        /// same excess.
        /// </summary>
        private CheckState CheckWebPlates()
        {
            double dV_WPEd = 0;

            CheckState iCheckState = CheckState.kOK;
            m_Report.AddChapter(Prompts.Instance["JCheck_WebPlates"]);
            AddReportSection(Prompts.Instance["JCheck_WebPlates_Verification"]);


            AddReportSubSection(Prompts.Instance["JCheck_DiagStiff_Shear"]);

            dV_WPEd = m_dVWpEd - m_dVWpRd;
         
            if (dV_WPEd > 0)
            {
                AddReportLine(Prompts.Instance["JCheck_WebPlates_Shear"]);

                
                double dA_vf = Stiffeners.dWidthWebPl * Stiffeners.dThicknessWebPl;
                // Each plate contributes width*thickness. For example, two plates of 300x8 with
                // Fy=235 and gammaM0=1.0 give 2*235*2400/1.732, about 651200.
                m_dVwbPlRd = Stiffeners.nNoWebPl * Stiffeners.mMaterial.Fy * dA_vf / (Math.Sqrt(3) * m_dGammaM0);

                

                AddReportLine(Prompts.Instance["JCheck_WebPlates_Shear_Formula"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheck_WebPlates_Shear_Formula_Vals"], m_dVWpEd, m_dVWpRd,
                                            Stiffeners.nNoWebPl, Stiffeners.mMaterial.Fy, dA_vf, m_dGammaM0, Math.Sqrt(3)));

                iCheckState |= m_Report.Inequality("Inequality_Force", dV_WPEd, m_dVwbPlRd);
            }
            else
            {
                m_dVwbPlRd = 0;
                AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
            }

            // The shear excess is passed as the weld force even when it is not positive. The weld
            // check then reports that it is not necessary.
            iCheckState |= CheckWeld4Stiffeners(false, false, true, false, dV_WPEd, 0);
            return iCheckState;
        }

        /// <summary>
        /// One weld routine for every group. The four flags pick the data set: diagonal, then
        /// intermediate, web plates, rafter, and otherwise the top and bottom set, where
        /// bTensionStiffeners picks between tension and compression text. It checks minimum throat,
        /// minimum length and weld strength, and reports each step. dF_StEd2 is read only on the
        /// diagonal path.
        /// </summary>
        private CheckState CheckWeld4Stiffeners(bool bTensionStiffeners, bool bDiagonalStiffeners, bool bWebPlates, bool bRafterStiffeners, double dF_StEd, double dF_StEd2)
        {
            CheckState iCheckState = CheckState.kOK;

            bool bInter = false;
            // Only the call made by CheckIntermediateStiffeners counts as intermediate, so
            // compression and rafter calls keep their own weld data.
            if (!bTensionStiffeners && !bDiagonalStiffeners && !bWebPlates && !bRafterStiffeners)
            {
                if (Stiffeners.bIntermStiffener && m_bIntermWeldCheck)
                    bInter = true;
            }
            // Web plates get their own heading. Every other caller shares the stiffener weld
            // heading.
            if (!bWebPlates)
            {
                AddReportSection(Prompts.Instance["JCheck_Stiffeners_Weld"]);
            }
            else
            {
                AddReportSection(Prompts.Instance["JCheck_WebPlates_Weld"]);
            }
            // Read from the properties on every call, but only the diagonal paths use it, both in
            // the entry test and in the demand used for the strength check.
            double dV_StEd = this.VWpEd - this.VWpRd;
                //Weld Verification 8.6.36
            if (dF_StEd > 0 || (bDiagonalStiffeners && Math.Max(Math.Max(dF_StEd, dF_StEd2), dV_StEd) > 1e-6))
            {
                AddReportSubSection(Prompts.Instance["JCheckWeld_Conditions"]);
                //EN1090-2 3.2.3(5)
                AddReportSubSection(Prompts.Instance["JCheckWeld_MinWeldThick"]);
                AddReportLine(Prompts.Instance["JCheckWeld_MinWeldThick_Formula"]);
                // Each of the if-chains below uses the same priority order: diagonal, Morris,
                // intermediate, web plates, rafter, then the default. A new branch has to be added
                // to every chain at the same position. Whenever bMorrisStiffeners is set, the
                // Morris data is used for any diagonal call.
                if (bDiagonalStiffeners && !Stiffeners.bMorrisStiffeners)
                {
                    // The weld thickness of the chosen set must be at least 3.0.
                    iCheckState |= m_Report.Inequality("Inequality_Distance", 3.0, Stiffeners.dWeldThicknessDiag);
                }
                else if (bDiagonalStiffeners && Stiffeners.bMorrisStiffeners)
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", 3.0, Stiffeners.dWeldThicknessMorris);
                }
                else if (bInter)
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", 3.0, Stiffeners.dWeldThicknessInterm);
                }
                else if (bWebPlates)
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", 3.0, Stiffeners.dWeldThicknessWebPl);
                }
                else if (bRafterStiffeners)
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", 3.0, Stiffeners.dWeldThicknessRaftStiff);
                }
                else
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", 3.0, Stiffeners.dWeldThickness);
                }

                AddReportSubSection(Prompts.Instance["JCheckWeld_MinWeldLength"]);
                //EN1090-2 3.2.3(7)
                AddReportLine(Prompts.Instance["JCheckWeld_MinWeldLength_Formula"]);
                        
                // Weld length along the plate edges less the corner cuts. For a full top stiffener
                // with L=300, corner 20 and width 100, it is 260+2*80=420. The partial form gives
                // 280+80=360.
                double lw = 0;
                if (bDiagonalStiffeners && !Stiffeners.bMorrisStiffeners)
                {
                    if (Stiffeners.bFullDiagStiffener)
                    {
                        lw = Stiffeners.dLengthDiag - 2.0 * Stiffeners.dCornerSize + 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize);
                    }
                    else
                    {
                        lw = Stiffeners.dLengthDiag - Stiffeners.dCornerSize + Stiffeners.dWidth - Stiffeners.dCornerSize;
                    }
                    
                }
                else if (bDiagonalStiffeners && Stiffeners.bMorrisStiffeners)
                {
                    lw = Stiffeners.dLengthMorris - Stiffeners.dCornerSizeMorris + Stiffeners.dWidthMorris - Stiffeners.dCornerSizeMorris;
                }
                else if (bInter)
                {
                    lw = Stiffeners.dLengthInterm - Stiffeners.dCornerSize + Stiffeners.dWidth - Stiffeners.dCornerSize;//V8.6.47 oct19 Ex8
                }
                else if (bWebPlates)
                {
                    // Web plates use their full perimeter with no corner deduction. For example,
                    // 500 by 300 gives 1600.
                    lw = 2.0 * (Stiffeners.dLengthWebPl + Stiffeners.dWidthWebPl);
                }
                else if (bRafterStiffeners)
                {
                    if (Stiffeners.bFullRaftStiff)
                    {
                        lw = Stiffeners.dLengthRafterStiff - 2.0 * Stiffeners.dCornerSize + 2 * (Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize);
                    }
                    else
                    {
                        lw = Stiffeners.dLengthRafterStiff - Stiffeners.dCornerSize + (Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize);
                    }
                }
                else if (bTensionStiffeners)
                {
                    if (Stiffeners.bFullTopStiffener)
                    {
                        lw = Stiffeners.dLengthTop - 2.0 * Stiffeners.dCornerSize + 2 * (Stiffeners.dWidth - Stiffeners.dCornerSize);
                    }
                    else
                    {
                        lw = Stiffeners.dLengthTop - Stiffeners.dCornerSize + (Stiffeners.dWidth - Stiffeners.dCornerSize);
                    }               
                }
                else
                {
                    if (Stiffeners.bFullBottomStiffener)
                    {
                        lw = Stiffeners.dLengthBottom - 2.0 * Stiffeners.dCornerSize + 2 * (Stiffeners.dWidth - Stiffeners.dCornerSize);
                    }
                    else
                    {
                        lw = Stiffeners.dLengthBottom - Stiffeners.dCornerSize + (Stiffeners.dWidth - Stiffeners.dCornerSize);
                    }                                       
                }
                
                //EN1090-2 3.2.3(7)
                if (bDiagonalStiffeners && !Stiffeners.bMorrisStiffeners)
                {
                    // The weld length must be at least the larger of 30.0 and the weld thickness
                    // of the chosen set.
                    iCheckState |= m_Report.Inequality("Inequality_Distance", System.Math.Max(30.0, Stiffeners.dWeldThicknessDiag), lw);
                }
                else if (bDiagonalStiffeners && Stiffeners.bMorrisStiffeners)
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", System.Math.Max(30.0, Stiffeners.dWeldThicknessMorris), lw);
                }
                else if (bInter)
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", System.Math.Max(30.0, Stiffeners.dWeldThicknessInterm), lw);
                }
                else if (bWebPlates)
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", System.Math.Max(30.0, Stiffeners.dWeldThicknessWebPl), lw);
                }
                else if (bRafterStiffeners)
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", System.Math.Max(30.0, Stiffeners.dWeldThicknessRaftStiff), lw);
                }
                else
                {
                    iCheckState |= m_Report.Inequality("Inequality_Distance", System.Math.Max(30.0, Stiffeners.dWeldThickness), lw);
                }

                AddReportSubSection(Prompts.Instance["JCheck_WeldVer2"]);
                if (bDiagonalStiffeners && !Stiffeners.bMorrisStiffeners)
                {
                    AddReportLine(Prompts.Instance["JCheck_DiagStiff_Weld_Formula"]);
                }
                else if (bDiagonalStiffeners && Stiffeners.bMorrisStiffeners)
                {
                    AddReportLine(Prompts.Instance["JCheck_MorrisStiff_Weld_Formula"]);
                }
                else if (bInter)
                {
                    AddReportLine(Prompts.Instance["JCheck_IntermStiff_Weld"]);
                }
                else if (bWebPlates)
                {
                    AddReportLine(Prompts.Instance["JCheck_WebPlates_Weld_Formula"]);
                }
                else if (bRafterStiffeners)
                {
                    if (Stiffeners.bTensionRaftStiff)
                    {
                        AddReportLine(Prompts.Instance["JCheck_RaftStiff_Tension_Weld"]);
                    }
                    else
                    {
                        AddReportLine(Prompts.Instance["JCheck_RaftStiff_Compression_Weld"]);
                    }
                }
                else if (bTensionStiffeners)
                {
                    AddReportLine(Prompts.Instance["JCheck_TensionStiff_Weld"]);
                }
                else
                {
                    AddReportLine(Prompts.Instance["JCheck_CompressionStiff_Weld"]);
                }

                //Ex13, EN3 rules Table 8.5
                double fu1 = Stiffeners.mMaterial.Fu;
                double correctionFactor = 0;
                if (fu1 > m_ColumnMaterial.Fu)
                {
                    fu1 = m_ColumnMaterial.Fu;
                    Utils.getFilletWeldCorrelationFactorBeta(m_ColumnMaterial.MaterialName, out correctionFactor);
                }
                else
                    Utils.getFilletWeldCorrelationFactorBeta(Stiffeners.mMaterial.MaterialName, out correctionFactor);

                // For example, fu=360, beta=0.8 and gammaMw=1.25 give 360/(1.732*0.8*1.25), about
                // 207.8 per unit throat area.
                double dF_WeldRd = fu1 / (Math.Sqrt(3) * correctionFactor * m_dGammaMw);
                
                double den = 0;

                // Resistance is 2 times seams times strength times throat times length for every
                // set except web plates. Those use the plate count instead of 2. For example, with
                // 1 seam, throat 4 and length 420: 2*1*207.8*4*420 is about 698200.
                if (bDiagonalStiffeners && !Stiffeners.bMorrisStiffeners)
                {
                    den = 2.0 * Stiffeners.nNoSeamsDiag * dF_WeldRd * (Stiffeners.dWeldThicknessDiag) * lw;//end of diagonal doublers
                }
                else if (bDiagonalStiffeners && Stiffeners.bMorrisStiffeners)
                {
                    den = 2.0 * Stiffeners.nNoSeamsMorris * dF_WeldRd * (Stiffeners.dWeldThicknessMorris) * lw;//end of morris doublers
                }
                else if (bInter)
                {
                    den = 2.0 * Stiffeners.nNoSeamsInterm * dF_WeldRd * (Stiffeners.dWeldThicknessInterm) * lw;
                }
                else if (bWebPlates)
                {
                    den = Stiffeners.nNoWebPl * Stiffeners.nNoSeamsWebPl * dF_WeldRd * (Stiffeners.dWeldThicknessWebPl) * lw;
                }
                else if (bRafterStiffeners)
                {
                    den = 2.0 * Stiffeners.nNoSeamsRaftStiff * dF_WeldRd * (Stiffeners.dWeldThicknessRaftStiff) * lw;//2 sides Ex 13
                }
                else
                {
                    den = 2.0 * Stiffeners.nNoSeams * dF_WeldRd * (Stiffeners.dWeldThickness) * lw;//2 sides Ex 13
                }

                if (bDiagonalStiffeners && !Stiffeners.bMorrisStiffeners)
                {
                    if (!Stiffeners.bTensionDiagStiffener)
                    {
                        AddReportLine(Prompts.Instance["JCheck_DiagStiff_Weld_FormulaCompression"]);
                    }
                    else
                    {
                        AddReportLine(Prompts.Instance["JCheck_DiagStiff_Weld_FormulaTension"]);
                    }
                    // The larger axial demand is used. When it is below 1e-6 the shear excess
                    // takes its place, and a positive shear excess caps it. For example, tension
                    // 50 with shear 80 gives 50, tension 0 with shear 80 gives 80, and tension 50
                    // with shear -10 gives 50.
                    double dF_S355 = Math.Max(dF_StEd, dF_StEd2);
                    if (dF_S355 < 1e-6)
                        dF_S355 = dV_StEd;
                    if (dV_StEd > 1e-6)
                        dF_S355 = Math.Min(dF_S355, dV_StEd);
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Weld_Vals"], dF_S355, 2, Stiffeners.nNoSeamsDiag, 
                                                    dF_WeldRd, (Stiffeners.dWeldThicknessDiag), lw));
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_S355, den);
                }
                else if (bDiagonalStiffeners && Stiffeners.bMorrisStiffeners)
                {
                    AddReportLine(Prompts.Instance["JCheck_MorrisStiff_Weld_FormulaTension"]);

                    // The same fallback and cap as the diagonal, applied to the single Morris
                    // tension demand.
                    double dF_S355 = dF_StEd;
                    if (dF_StEd < 1e-6)
                        dF_S355 = dV_StEd;
                    if (dV_StEd > 1e-6)
                        dF_S355 = Math.Min(dF_S355, dV_StEd);

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Weld_Vals"], dF_StEd, 2, Stiffeners.nNoSeamsMorris,
                                                    dF_WeldRd, (Stiffeners.dWeldThicknessMorris), lw));
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_S355, den);
                }
                else if (bWebPlates)
                {
                    AddReportLine(Prompts.Instance["JCheck_WebPlates_Weld_Formula_Extended"]);
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Weld_Vals"], dF_StEd, Stiffeners.nNoWebPl, Stiffeners.nNoSeamsWebPl,
                                                    dF_WeldRd, (Stiffeners.dWeldThicknessWebPl), lw));
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, den);
                }
                else if (bInter)
                {
                    AddReportLine(Prompts.Instance["JCheck_IntermStiff_Weld_Formula"]);

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Weld_Vals"], dF_StEd, 2, Stiffeners.nNoSeamsInterm,
                                                    dF_WeldRd, (Stiffeners.dWeldThicknessInterm), lw));
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, den);
                }
                else if (bRafterStiffeners)
                {
                    if (Stiffeners.bTensionRaftStiff)
                    {
                        AddReportLine(Prompts.Instance["JCheck_RaftStiff_Tension_Weld_Formula"]);
                    }
                    else
                    {
                        AddReportLine(Prompts.Instance["JCheck_RaftStiff_Compression_Weld_Formula"]);
                    }

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Weld_Vals"], dF_StEd, 2, Stiffeners.nNoSeamsRaftStiff,
                                                    dF_WeldRd, (Stiffeners.dWeldThicknessRaftStiff), lw));
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, den);
                }                
                else //if bTensionStiffeners || bCompressionStiffeners
                {
                    if (bTensionStiffeners)
                    {
                        AddReportLine(Prompts.Instance["JCheck_TensionStiff_Weld_Formula"]);
                    }
                    else
                    {
                        AddReportLine(Prompts.Instance["JCheck_CompressionStiff_Weld_Formula"]);
                    }

                    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_TensionStiff_Weld_Vals"], dF_StEd, 2, Stiffeners.nNoSeams,
                                                    dF_WeldRd, (Stiffeners.dWeldThickness), lw));
                    iCheckState |= m_Report.Inequality("Inequality_Force", dF_StEd, den);
                }
            }
            else
            {
                // Reached when the demand is not positive. For diagonal calls, this also needs no
                // demand above 1e-6.
                AddReportLine(Prompts.Instance["JCheck_NotNecessary"]);
            }

            return iCheckState;
        }
        #endregion

        /// <summary>
        /// Recomputed from Stiffeners on every read and written back into m_dFtStRd. The result is
        /// the full resistance even after Check zeroed the field as not necessary, so reading this
        /// before CheckDiagonalStiffeners changes what the diagonal subtracts.
        /// </summary>
        public double FtStRd
        {
            get
            {
                if (!Stiffeners.bTopStiffeners)
                    return m_dFtStRd = 0.0;
                else
                {
                    m_dFtStRd = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize) * Stiffeners.dThicknessTop * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    return m_dFtStRd;
                }

            }            
        }

        /// <summary>
        /// Depends only on geometry and material, not on the row forces, so it returns the full
        /// resistance whenever the flag is on.
        /// </summary>
        public double FtIntermStRd
        {
            get
            {
                if (!Stiffeners.bIntermStiffener)
                    return m_dFtStRd = 0.0;
                else
                {
                    m_dFtIntermStRd = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize) * Stiffeners.dThicknessInterm * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    return m_dFtIntermStRd;
                }

            }            
        }

        /// <summary>
        /// Repeats the bottom-stiffener buckling calculation from the check, including the full or
        /// partial length choice and the xi reduction, and stores the result in m_dFcStRd.
        /// </summary>
        public double FcStRd
        {
            get
            {
                if (!Stiffeners.bBottomStiffeners)
                    return m_dFcStRd = 0.0;
                else
                {
                    double dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize) * Stiffeners.dThicknessBottom;

                    double lambda_bar = 0;
                    if (Stiffeners.bFullBottomStiffener)
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidth - Stiffeners.dCornerSize) * (Stiffeners.dLengthBottom-2*Stiffeners.dCornerSize) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessBottom * Stiffeners.dThicknessBottom));
                    }
                    else
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidth - Stiffeners.dCornerSize) * (Stiffeners.dLengthBottom-Stiffeners.dCornerSize) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessBottom * Stiffeners.dThicknessBottom));
                    }                                       

                    double xi = 1.0;
                    if (lambda_bar > 0.72)
                        xi = (lambda_bar - 0.2) / (lambda_bar * lambda_bar);

                    m_dFcStRd = xi * dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    return m_dFcStRd;
                }

            }            
        }

        /// <summary>
        /// Non-zero only for a diagonal set to tension, and it uses the same area as the tension
        /// check.
        /// </summary>
        public double FtDiagStRd
        {
            get
            {
                if (!Stiffeners.bDiagStiffeners || !Stiffeners.bTensionDiagStiffener)
                    return m_dFtDiagStRd = 0.0;
                else
                {
                    double dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSizeDiag) * Stiffeners.dThicknessDiag;


                    m_dFtDiagStRd = dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    return m_dFtDiagStRd;
                }

            }            
        }

        /// <summary>
        /// Computed whenever rafter stiffeners are on, whichever of tension or compression the
        /// check picked. The same holds for FtRaftStRd below.
        /// </summary>
        public double FcRaftStRd
        {
            get
            {
                if (!Stiffeners.bRaftStiff)
                    return m_dFcRaftStRd = 0.0;
                else
                {
                    double dA_St = 2.0 * (Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize) * Stiffeners.dThicknessRaftStiff;
                    double lambda_bar = 0;
                    if (Stiffeners.bFullRaftStiff)
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize) * (Stiffeners.dLengthRafterStiff - 2.0 * Stiffeners.dCornerSize) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessRaftStiff * Stiffeners.dThicknessRaftStiff));
                    }
                    else
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize) * (Stiffeners.dLengthRafterStiff - Stiffeners.dCornerSize) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessRaftStiff * Stiffeners.dThicknessRaftStiff));
                    }
                    double xi = 1.0;
                    if (lambda_bar > 0.72)
                        xi = (lambda_bar - 0.2) / (lambda_bar * lambda_bar);

                    m_dFcRaftStRd = xi * dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    return m_dFcRaftStRd;
                }

            }
        }

        public double FtRaftStRd
        {
            get
            {
                if (!Stiffeners.bRaftStiff)
                    return m_dFtRaftStRd = 0.0;
                else
                {
                    double dA_St = 2.0 * (Stiffeners.dWidthRaftStiff - Stiffeners.dCornerSize) * Stiffeners.dThicknessRaftStiff;

                    m_dFtRaftStRd = dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    return m_dFtRaftStRd;
                }

            }
        }

        /// <summary>
        /// Non-zero only when Morris stiffeners are on and set to tension.
        /// </summary>
        public double FtMorrisStRd
        {
            get
            {
                if (!Stiffeners.bMorrisStiffeners || !Stiffeners.bTensionMorrisStiffener)
                    return m_dFtMorrisStRd = 0.0;
                else
                {
                    double dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSizeMorris) * Stiffeners.dThicknessMorris;

                    m_dFtMorrisStRd = dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    return m_dFtMorrisStRd;
                }

            }          
        }

        /// <summary>
        /// Returns 0 for a tension diagonal. Otherwise it repeats the compression calculation of
        /// the check, including the xi reduction above lambda_bar 0.72.
        /// </summary>
        public double FcDiagStRd
        {
            get
            {
                if (!Stiffeners.bDiagStiffeners || Stiffeners.bTensionDiagStiffener)
                    return m_dFcDiagStRd = 0.0;
                else
                {
                    double dA_St = 2.0 * (Stiffeners.dWidth - Stiffeners.dCornerSize) * Stiffeners.dThicknessDiag;

                    double lambda_bar = 0;

                    if (Stiffeners.bFullDiagStiffener)
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidth - Stiffeners.dCornerSizeDiag) * (Stiffeners.dLengthDiag-2*Stiffeners.dCornerSizeDiag) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessDiag * Stiffeners.dThicknessDiag));
                    }
                    else
                    {
                        lambda_bar = 0.932 * Math.Sqrt((Stiffeners.dWidth - Stiffeners.dCornerSizeDiag) * (Stiffeners.dLengthDiag-Stiffeners.dCornerSizeDiag) * Stiffeners.mMaterial.Fy / (Stiffeners.mMaterial.E * Stiffeners.dThicknessDiag * Stiffeners.dThicknessDiag));
                    }                                        


                    double xi = 1.0;
                    if (lambda_bar > 0.72)
                        xi = (lambda_bar - 0.2) / Math.Pow(lambda_bar,2.0);

                    m_dFcDiagStRd = xi * dA_St * Stiffeners.mMaterial.Fy / m_dGammaM0;
                    return m_dFcDiagStRd;
                }

            }            

        }

        /// <summary>
        /// Depends only on geometry, angle and material, so it returns a value for any diagonal
        /// whether or not there is a shear excess.
        /// </summary>
        public double VwpDiagStRd
        {
            get
            {
                if (!Stiffeners.bDiagStiffeners)
                    return m_dVwpDiagStRd = 0.0;
                else
                {        
                    double dA_v;
                    if (Stiffeners.bFullDiagStiffener)
                    {
                        dA_v = (Stiffeners.dLengthDiag - 2.0 * Stiffeners.dCornerSizeDiag) * Stiffeners.dThicknessDiag;
                    }
                    else
                    {
                        dA_v = (Stiffeners.dLengthDiag - Stiffeners.dCornerSizeDiag) * Stiffeners.dThicknessDiag;
                    }

                    double cos = Math.Cos(Stiffeners.dAlphaDiag);

                    m_dVwpDiagStRd = 2.0 * dA_v * Stiffeners.mMaterial.Fy * cos / (Math.Sqrt(3) * m_dGammaM0);
                    return m_dVwpDiagStRd;
                }
            }
        }

        public double VwpMorrisStRd
        {
            get
            {
                if (!Stiffeners.bMorrisStiffeners)
                    return m_dVwpMorrisStRd = 0.0;
                else
                {
                    double dA_v = (Stiffeners.dLengthMorris - Stiffeners.dCornerSizeMorris) * Stiffeners.dThicknessMorris;

                    double cos = Math.Cos(Stiffeners.dAlphaMorris);

                    m_dVwpMorrisStRd = 2.0 * dA_v * Stiffeners.mMaterial.Fy * cos / (Math.Sqrt(3) * m_dGammaM0);
                    return m_dVwpMorrisStRd;
                }

            }
            
        }

        /// <summary>
        /// A multiplier that is 1 without web plates. Fillet-welded plates give 1.4 for names
        /// starting S235, S275 or S355, 1.3 for S420 or S460, and 1 for any other name. Butt-welded
        /// plates give 1.5 for exactly one plate and 2 for any other count.
        /// </summary>
        public double twc_WebDoublerInfluence
        {
            get
            {
                if (!Stiffeners.bWebPlates)
                    return 1;                    
                else
                {                  
                    if (!Stiffeners.bButtWeldWebPl)
                    {
                        string materialName = Stiffeners.mMaterial.MaterialName;
                        if (materialName.StartsWith("S235") || materialName.StartsWith("S275") || materialName.StartsWith("S355"))
                        {
                            return 1.4;
                        }
                        else if (materialName.StartsWith("S420") || materialName.StartsWith("S460"))
                        {
                            return 1.3;
                        }
                    }
                    else
                    {
                        if (Stiffeners.nNoWebPl == 1)
                            return 1.5;
                        else
                            return 2;
                    }
                    return 1;
                }

            }            
        }

        /// <summary>
        /// Reset first, so the field holds 0 whenever web plates are off. Otherwise it uses the
        /// same formula as CheckWebPlates.
        /// </summary>
        public double VwbPlRd
        {
            get
            {
                m_dVwbPlRd = 0.0;
                if (!Stiffeners.bWebPlates)
                    return m_dVwbPlRd;
                else
                {
                    double dA_vf = Stiffeners.dWidthWebPl * Stiffeners.dThicknessWebPl;
                    m_dVwbPlRd = Stiffeners.nNoWebPl * Stiffeners.mMaterial.Fy * dA_vf / (Math.Sqrt(3) * m_dGammaM0);
                    return (m_dVwbPlRd);
                }

            }
            
        }

        #region properties
        /// <summary>
        /// Plain inputs that the caller sets before Check. Each Ed is a design force and each Rd is
        /// the resistance of the unstiffened component. The checks work on Ed minus Rd, so a
        /// resistance left at 0 makes the whole force count as excess.
        /// </summary>
        public double Ft1Ed
        {
            get
            {
                return m_dFt1Ed;
            }
            set
            {
                m_dFt1Ed = value;
            }
        }
        public double Ft2Ed
        {
            get
            {
                return m_dFt2Ed;
            }
            set
            {
                m_dFt2Ed = value;
            }
        }
        public double Fti1Ed
        {
            get
            {
                return m_dFti1Ed;
            }
            set
            {
                m_dFti1Ed = value;
            }
        }
        public double Fti2Ed
        {
            get
            {
                return m_dFti2Ed;
            }
            set
            {
                m_dFti2Ed = value;
            }
        }

        public double Fti1Ed_interm
        {
            get
            {
                return m_dFti1Ed_interm;
            }
            set
            {
                m_dFti1Ed_interm = value;
            }
        }
        public double Fti2Ed_interm
        {
            get
            {
                return m_dFti2Ed_interm;
            }
            set
            {
                m_dFti2Ed_interm = value;
            }
        }

        public double Ft12Ed
        {
            get
            {
                return m_dFt12Ed;
            }
            set
            {
                m_dFt12Ed = value;
            }
        }
        public double Ft1WcRd
        {
            get
            {
                return m_dFt1WcRd;
            }
            set
            {
                m_dFt1WcRd = value;
            }
        }
        public double Ft2WcRd
        {
            get
            {
                return m_dFt2WcRd;
            }
            set
            {
                m_dFt2WcRd = value;
            }
        }
        public double Fti1WcRd
        {
            get
            {
                return m_dFti1WcRd;
            }
            set
            {
                m_dFti1WcRd = value;
            }
        }
        public double Fti2WcRd
        {
            get
            {
                return m_dFti2WcRd;
            }
            set
            {
                m_dFti2WcRd = value;
            }
        }
        public double Fti1WcRd_interm
        {
            get
            {
                return m_dFti1WcRd_interm;
            }
            set
            {
                m_dFti1WcRd_interm = value;
            }
        }
        public double Fti2WcRd_interm
        {
            get
            {
                return m_dFti2WcRd_interm;
            }
            set
            {
                m_dFti2WcRd_interm = value;
            }
        }
        public double Ft12WcRd
        {
            get
            {
                return m_dFt12WcRd;
            }
            set
            {
                m_dFt12WcRd = value;
            }
        }
        public double FcWcEd
        {
            get
            {
                return m_dFcWcEd;
            }
            set
            {
                m_dFcWcEd = value;
            }
        }
        public double FcWcRd
        {
            get
            {
                return m_dFcWcRd;
            }
            set
            {
                m_dFcWcRd = value;
            }
            }
        public double VWpEd
        {
            get
            {
                return m_dVWpEd;
            }
            set
            {
                m_dVWpEd = value;
            }
        }
        public double VWpRd
        {
            get
            {
                return m_dVWpRd;
            }
            set
            {
                m_dVWpRd = value;
            }
        }
        public double FtWbEd
        {
            get
            {
                return m_dFtWbEd;
            }
            set
            {
                m_dFtWbEd = value;
            }
        }
        public double FtWbRd
        {
            get
            {
                return m_dFtWbRd;
            }
            set
            {
                m_dFtWbRd = value;
            }
        }
        public double FcWbEd
        {
            get
            {
                return m_dFcWbEd;
            }
            set
            {
                m_dFcWbEd = value;
            }
        }
        public double FcWbRd
        {
            get
            {
                return m_dFcWbRd;
            }
            set
            {
                m_dFcWbRd = value;
            }
        }
        #endregion

        // struct HaunchData
        public struct HaunchData
        {
            /// <summary>
            /// Plain data with no logic. The constructor stores a default instance, with both flags
            /// false and every dimension zero.
            /// </summary>
            public bool bTopHaunch;
            public bool bBottomHaunch;
            public double dBottomHaunchHeight;
            public double dBottomHaunchLength;
            public double dBottomHaunchFlange;
            public double dTopHaunchHeight;
            public double dTopHaunchLength;
            public double dTopHaunchFlange;
        }

        // struct StiffenersData
        public struct StiffenersData
        {
            /// <summary>
            /// Each stiffener group has an enable flag, a full-length option where it has one,
            /// plate sizes, and a weld thickness and seam count. The weld check multiplies the
            /// resistance by the seam count, so a seam count of 0 gives zero weld resistance.
            /// </summary>
            public bool bTopStiffeners;
            public bool bFullTopStiffener;
            public double dLengthTop;
            public double dThicknessTop;
            public bool bBottomStiffeners;
            public bool bFullBottomStiffener;
            public double dLengthBottom;
            public double dThicknessBottom;
            public double dWeldThickness;
            public int nNoSeams;        

            public bool bIntermStiffener;
            public double dLengthInterm;
            public double dThicknessInterm;
            /// <summary>
            /// Zero-based bolt row index. Index 0 selects the single-row demand.
            /// </summary>
            public int nIntermStiffIndex;
            public double dWeldThicknessInterm;
            public int nNoSeamsInterm;

            public bool bDiagStiffeners;
            public bool bFullDiagStiffener;
            public bool bTensionDiagStiffener;
            public double dThicknessDiag;
            public double dLengthDiag;
            public double dWeldThicknessDiag;
            public double dCornerSizeDiag;
            public int nNoSeamsDiag;
            /// <summary>
            /// Passed to Math.Cos, so it is in radians, as is dAlphaMorris.
            /// </summary>
            public double dAlphaDiag;

            public bool bMorrisStiffeners;
            public bool bTensionMorrisStiffener;
            public double dThicknessMorris;
            public double dLengthMorris;
            public double dWeldThicknessMorris;
            public double dCornerSizeMorris;
            public double dWidthMorris;
            public int nNoSeamsMorris;
            public double dAlphaMorris;
            /// <summary>
            /// Same role as nIntermStiffIndex: 0 selects the single second-row demand, and any
            /// other value doubles the larger excess of the two inner rows.
            /// </summary>
            public int nMorrisStiffIndex;

            public bool bRaftStiff;
            public bool bFullRaftStiff;
            /// <summary>
            /// Overwritten by CheckRafterStiffeners on every run, so any value set by the caller is
            /// replaced before the weld report reads it.
            /// </summary>
            public bool bTensionRaftStiff;
            public double dThicknessRaftStiff;
            public double dWidthRaftStiff;
            public double dLengthRafterStiff;
            public double dWeldThicknessRaftStiff;
            public int nNoSeamsRaftStiff;

            public bool bWebPlates;
            public bool bButtWeldWebPl;
            public int nNoSeamsWebPl;
            /// <summary>
            /// Multiplies both the plate shear resistance and the web-plate weld resistance. The
            /// doubler factor also tests whether it equals 1.
            /// </summary>
            public int nNoWebPl;
            public double dWeldThicknessWebPl;
            public double dLengthWebPl;
            public double dWidthWebPl;
            public double dThicknessWebPl;

            /// <summary>
            /// The constructor sets it true. When false, the top and diagonal tension demands use
            /// only the first row and drop the doubling.
            /// </summary>
            public bool bTopOuterBolts;

            /// <summary>
            /// Subtracted from widths and lengths wherever a group has no corner size of its own,
            /// which includes most weld lengths.
            /// </summary>
            public double dCornerSize;
            public double dWidth;

            /// <summary>
            /// Supplies Fy and E for the plate checks, Fu and MaterialName for the weld check, and
            /// MaterialName for the doubler factor.
            /// </summary>
            public Material mMaterial;
        }
    }
}
