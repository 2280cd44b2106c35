/*
 * Wraps a DocumentReport so joint checks can add chapters, sections and paragraphs to it, then
 * write it out through the Generate methods. Each verification method adds the formatted
 * inequality prompt, compares the values and adds an OK or failed paragraph. It returns kOK or
 * kNotOK, which callers such as ShearVerification combine with |=. The two-value Inequality and
 * StrictInequality also pass the values to the shared ConnectionCapacityCalculator. With them they
 * pass the names of the report's current chapter and section, so the sections added before a check
 * decide where its capacity is filed.
 */
using System;
using System.Data.Odbc;
using System.Collections.Generic;
using DSCGEOMCOMLib;
using AstDocReport;

namespace EC3JointDesign
{
    /// <summary>
    /// Collects the joint verifications into a design report
    /// </summary>
    public class JointDesignReport
    {
        
// =============================================================================================
// Member Variables
// =============================================================================================

        DocumentReport m_Report;
        /// <summary>
        /// Collects the values of every two-value Inequality and StrictInequality call, tagged with
        /// the chapter and section in force at that moment; callers read it through
        /// ConnectionCapacity.
        /// </summary>
        ConnectionCapacityCalculator m_ConnectionCapacity;
        /// <summary>
        /// Built from the units manager given to the constructor and reached through GenericString
        /// whenever a prompt is filled with numeric values.
        /// </summary>
        UnitFormattableString m_UnitFormattableString;

        // =============================================================================================
        // Constructors
        // =============================================================================================
        /// <summary>
        /// Creates the Report Object
        /// </summary>
        public JointDesignReport(UnitsManager UM)
        {
            m_ConnectionCapacity = new ConnectionCapacityCalculator();
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_Report = new DocumentReport();
            // The failed-verifications text of the DocumentReport comes from a database prompt
            // rather than from the Prompts resources used elsewhere in this class.
            m_Report.m_sFailedVerifications = DbUtils.getUPSPrompt(89199L);
        }

        // ================================================================================================
        // Private methods and Properties
        // ================================================================================================
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        public ConnectionCapacityCalculator ConnectionCapacity
        {
            get
            {
                return m_ConnectionCapacity;
            }
        }


        /// <summary>
        /// Passes when dfVal1 is at most dfVal2, with equality tested through Utils.Equals rather
        /// than ==. The force, moment and axial-force keys also get a percentage ratio. For
        /// example, 45 against a limit of 60 adds 75, and -45 against 60 also gives 75 because of
        /// Math.Abs.
        /// </summary>
        public CheckState Inequality ( string sInequality, double dfVal1,  double dfVal2)
        {
            CheckState checkState = CheckState.kOK;

            // Add Verification Prompt to Detailed Report
            AddParagraph(GenericString.Format(Prompts.Instance [sInequality], dfVal1, dfVal2 ));

            // Add Verification Ratio to Detailed Report
            if ( "Inequality_Force" == sInequality || "Inequality_Moment" == sInequality || "Inequality_AxialForce" == sInequality) 
            {
                string sVerificationRatio;

                // A zero limit would divide by zero, so the ratio is reported as not calculated.
                // The comparison below still runs, so a positive dfVal1 against zero fails.
                if ( Utils.Equals(dfVal2, 0.0) )
                {
                    sVerificationRatio = GenericString.Format(Prompts.Instance["VerificationRatio_NotCalculated"]);
                }    
                else
                {
                    double dfVerificationRatio = Math.Abs(100 * dfVal1 / dfVal2);
                    sVerificationRatio = GenericString.Format(Prompts.Instance["Verification_Ratio"], dfVerificationRatio);
                }
                AddParagraph(sVerificationRatio, ParagraphStatus.kNormal);
            }
            
            // Values equal within Utils.Equals count as a pass, so a force exactly at its limit is
            // OK.
            if (dfVal1 < dfVal2 || Utils.Equals(dfVal1, dfVal2))
            {
                AddParagraph(Prompts.Instance["Verification_OK"], ParagraphStatus.kOk);
                    
            }
            else
            {
                AddParagraph(Prompts.Instance["Verification_Failed"], ParagraphStatus.kError);
                checkState = CheckState.kNotOK;
            }
            
            // Compile connection Report
            m_ConnectionCapacity.setCapacity(sInequality, dfVal1, dfVal2, m_Report.CurrentChapter.Name, m_Report.CurrentSection.Name);

            return checkState;
        }

        /// <summary>
        /// Unlike Inequality, equal values fail: 60 against 60 gives kNotOK. No ratio paragraph is
        /// added, but the values still go to the capacity calculator.
        /// </summary>
        public CheckState StrictInequality ( string sInequality, double dfVal1,  double dfVal2)
        {
            CheckState checkState = CheckState.kOK;

            // Add Verification Prompt to Detailed Report
            AddParagraph(GenericString.Format(Prompts.Instance [sInequality], dfVal1, dfVal2 ));
            
            if (dfVal1 < dfVal2)
            {
                AddParagraph(Prompts.Instance["Verification_OK"], ParagraphStatus.kOk);    
            }
            else
            {
                AddParagraph(Prompts.Instance["Verification_Failed"], ParagraphStatus.kError);
                checkState = CheckState.kNotOK;
            }
            
            // Compile connection Report
            m_ConnectionCapacity.setCapacity(sInequality, dfVal1, dfVal2, m_Report.CurrentChapter.Name, m_Report.CurrentSection.Name);

            return checkState;
        }
        
        /// <summary>
        /// Checks the chain dfVal1 &lt;= dfVal2 &lt;= dfVal3, each step with the Utils.Equals
        /// tolerance. For example, 1, 2, 2 passes and 3, 2, 5 fails on the first step. Nothing is
        /// sent to the capacity calculator.
        /// </summary>
        public CheckState Inequality (string sInequality, double dfVal1,  double dfVal2,  double dfVal3)
        {
            CheckState checkState = CheckState.kOK;

            // Add Verification Prompt to Detailed Report
            AddParagraph(GenericString.Format(Prompts.Instance [sInequality], dfVal1, dfVal2, dfVal3 ) );

            if ((dfVal1 < dfVal2 || Utils.Equals(dfVal1, dfVal2)) && (dfVal2 < dfVal3 || Utils.Equals(dfVal2, dfVal3)) )
            {
                AddParagraph(Prompts.Instance["Verification_OK"], ParagraphStatus.kOk);
            }
            else
            {
                AddParagraph(Prompts.Instance["Verification_Failed"], ParagraphStatus.kError);
                checkState = CheckState.kNotOK;
            }
            return checkState;
        }
        
        /// <summary>
        /// Both outcomes are shown with warning status, and a failure uses the
        /// WarningVerification_Failed prompt. The returned state is still kNotOK on failure, so it
        /// counts like any other failed check.
        /// </summary>
        public CheckState WarningInequality(string sInequality, double dVal1,  double dVal2)
        {
            CheckState checkState = CheckState.kOK;

            AddParagraph(GenericString.Format(Prompts.Instance [sInequality], dVal1, dVal2 ) );

            if (dVal1 < dVal2 || Utils.Equals(dVal1, dVal2))
            {
                AddParagraph(Prompts.Instance["Verification_OK"],  ParagraphStatus.kWarning);
            }
            else
            {
                AddParagraph(Prompts.Instance["WarningVerification_Failed"],  ParagraphStatus.kWarning);
                checkState = CheckState.kNotOK;
            }

            return checkState;
        }

        /// <summary>
        /// A pass is shown as OK and a failure is shown only as a warning, yet a failure still
        /// returns kNotOK.
        /// </summary>
        public CheckState InequalityWarningColors(string sInequality, double dVal1,  double dVal2)
        {
            CheckState checkState = CheckState.kOK;

            AddParagraph(GenericString.Format(Prompts.Instance [sInequality], dVal1, dVal2 ) );

            if (dVal1 < dVal2 || Utils.Equals(dVal1, dVal2))
            {
                AddParagraph(Prompts.Instance["Verification_OK"],  ParagraphStatus.kOk);
            }
            else
            {
                AddParagraph(Prompts.Instance["Verification_Failed"],  ParagraphStatus.kWarning);
                checkState = CheckState.kNotOK;
            }

            return checkState;
        }


        //=================================================================================
        // Report Generation
        //=================================================================================

        /// <summary>
        /// Stores the report objects and generates all the report content
        /// </summary>
        internal void AddSection(string sSectionName)
        {
            m_Report.AddSection(sSectionName);
        }

        /// <summary>
        /// Stores the report objects and generates all the report content
        /// </summary>
        internal void AddSubSection(string sSectionName)
        {
            m_Report.AddSubSection(sSectionName);
        }

        /// <summary>
        /// Stores the report objects and generates all the report content
        /// </summary>
        internal void AddParagraph(string sParagraphName)
        {
            m_Report.AddParagraph(sParagraphName);
        }

        /// <summary>
        /// Stores the report objects and generates
        /// </summary>
        internal void AddParagraphBold(string sParagraphName)
        {
            // Bold text is an ordinary paragraph stored with kBold status.
            m_Report.AddParagraph(sParagraphName, ParagraphStatus.kBold);
        }

        /// <summary>
        /// Stores the report objects and generates all the report content
        /// </summary>
        internal void AddPicture(string sParagraphName)
        {
            // A picture is stored as a paragraph with kPicture status. The string is handed on
            // unchanged.
            m_Report.AddParagraph(sParagraphName, ParagraphStatus.kPicture);
        }
        

        /// <summary>
        /// Stores the report objects and generates all the report content
        /// </summary>
        internal void AddParagraph(string sParagraphName,  ParagraphStatus status)
        {
            m_Report.AddParagraph(sParagraphName, status);
        }

        /// <summary>
        /// Stores the report objects and generates all the report content
        /// </summary>
        internal void AddChapter(string sChapterName)
        {
            m_Report.AddChapter(sChapterName);
        }

        /// <summary>
        /// Dumps the report to a file (Classic Format)
        /// </summary>
        internal void GenerateShortReport(string sReportPath)
        {
            // Each Generate method passes the path straight to DocumentReport, so it should follow
            // all the Add calls that build the content.
            m_Report.GenerateShortReport(sReportPath);
        }

        /// <summary>
        /// Dumps the complete model to a report (Classic Format)
        /// </summary>
        internal void GenerateDetailedReport(string sReportPath)
        {
            m_Report.GenerateDetailedReport(sReportPath);
        }

        /// <summary>
        /// Dumps the complete model to a report (RTF Format)
        /// </summary>
        internal void GenerateDetailedRTFReport(string sReportPath)
        {
            m_Report.GenerateDetailedRTFReport(sReportPath);
        }

        //=================================================================================
        // Properties
        //=================================================================================

        /// <summary>
        /// (In) Name of the report
        /// </summary>
        internal string Name
        {
            get
            {
                return m_Report.Name;
            }
            set
            {
                m_Report.Name = value;
            }
        }

        /// <summary>
        /// (In) List of chapters in the report
        /// </summary>
        internal DocumentChapter[] Chapter
        {
            // Gets or sets the DocumentReport chapter array directly, with no checks in this
            // class.
            get
            {
                return m_Report.Chapter;
            }
            set
            {
                m_Report.Chapter = value;
            }
        }

        public void SetSupportMathMl(bool bSupportMathMl)
        {
            // Writes straight into the DocumentReport field; this class keeps no copy of the
            // setting.
            m_Report.m_bSupportMathMl = bSupportMathMl;
        }
        public void SetSupportGreekLetters(bool bSupportGreekLetters)
        {
            // Sets the DocumentReport Greek-substitution flag from the given value.
            m_Report.m_bMakeGreekSubstitutions = bSupportGreekLetters;
        }

    }
}
