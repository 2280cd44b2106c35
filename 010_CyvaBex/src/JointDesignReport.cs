/*
 * Writes the checks of a joint design into a chapter, section and paragraph document and then
 * saves it as a short, detailed or RTF report. Each InequalityN method formats a prompt with two
 * values, adds it as a paragraph, compares the values and adds a status paragraph, and some of
 * them return a CheckState. Inequality1_GR also files the compared values in the shared
 * ConnectionCapacityCalculator under the document's current chapter and section, so callers add
 * chapters and sections before running checks. The other members pass straight through to the
 * underlying DocumentReport.
 */
using System;
using AstDocReport;

namespace CyvaBex
{
    /// <summary>
    /// This is the main class used for printing the description. It is independant
    /// of the actual description. Any case-specific Joint Design class should print it 
    /// normally. It can print a detailed description, a short decription and a rtf file. 
    /// The UnitFormattableString class formats the string according to the given Units.
    /// </summary>
    public class JointDesignReport
    {
        /// <summary>
        /// Holds every chapter, section and paragraph; the Add and Generate members all write to or
        /// read from this one object.
        /// </summary>
        private DocumentReport m_Report;
        /// <summary>
        /// Collects values from Inequality1_GR only; the other inequality methods do not record
        /// here.
        /// </summary>
        private ConnectionCapacityCalculator m_ConnectionCapacity;
        /// <summary>
        /// Formats prompt text with values according to the units given to the constructor.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        #region JointDesignReport Constructor
        public JointDesignReport( UnitsManager UM )
		{
			m_ConnectionCapacity = new ConnectionCapacityCalculator();
            m_UnitFormattableString = new UnitFormattableString(UM);

            // The failed-verifications text is read from a prompt table by its number, not from
            // Prompts.Instance.
            m_Report = new AstDocReport.DocumentReport();
            m_Report.m_sFailedVerifications = DbUtils.getUPSPrompt(89199);
		}
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }
        //--------------------------------------------------------------------------
        // Usage : Inequality1_GR(Prompts.Instance["Inequality_ResistingForce"], dfResistanceForce, Math.Abs(dfAppliedForce)); 
        // GR (greater) is in the inequality Resistance-Capacity > 0
        //--------------------------------------------------------------------------
        public CheckState Inequality1_GR(string sInequality, double dfVal1, double dfVal2 )
		{
			CheckState state = CheckState.kOK;
			this.AddParagraph(this.GenericString.Format(Prompts.Instance[sInequality], dfVal1, dfVal2));
			// Only force, moment and axial-force checks get a usage ratio line; other keys go
			// straight to the pass/fail test.
			if( sInequality == "Inequality_Force" ||
				sInequality == "Inequality_Moment" ||
				sInequality == "Inequality_AxialForce" )
			{
				string str;
				// A zero second value would divide by zero, so a not-calculated text is shown
				// instead of a ratio.
				if( Utils.Equals(dfVal2, 0d) )
					str = this.GenericString.Format( Prompts.Instance["VerificationRatio_NotCalculated"]);
				else
				{
                    // Usage ratio as a percentage of the second value, for example 50 and 200 give
                    // 25, and -50 and 200 also give 25 because of Math.Abs.
                    double dfRatio = System.Math.Abs(100*dfVal1/dfVal2);
					str = this.GenericString.Format( Prompts.Instance["Verification_Ratio"], dfRatio);
				}
				this.AddParagraph( str, ParagraphStatus.KNormal);
			}
			if( dfVal1 < dfVal2 || Utils.Equals(dfVal1, dfVal2) )
				this.AddParagraph( Prompts.Instance["Verification_OK"], ParagraphStatus.KOk );
			else
			{
				this.AddParagraph( Prompts.Instance["Verification_Failed"], ParagraphStatus.KBad);
				state = CheckState.kNotOK;
			}
			// Records the check under the names of whichever chapter and section were added last,
			// whether it passed or failed.
			m_ConnectionCapacity.setCapacity( sInequality, dfVal1, dfVal2, m_Report.CurrentChapter.Name, m_Report.CurrentSection.Name);
			return state;
		}

		//--------------------------------------------------------------------------
		// Usage : Inequality2_GO(Prompts.Instance["WarningInequality_AbsoluteObliquity"], dVal1, dVal2);
		// GO (greater or equal) is in the inequality Recommandations < Actual
		//--------------------------------------------------------------------------
		public void Inequality2_GO(string sInequality, double dVal1, double dVal2)
		{
			this.AddParagraph(this.GenericString.Format(Prompts.Instance[sInequality], dVal1, dVal2));
			if( dVal1 < dVal2 || Utils.Equals(dVal1, dVal2) )
				this.AddParagraph( Prompts.Instance["Verification_OK"], ParagraphStatus.KOk );
			else
                this.AddParagraph(Prompts.Instance["WarningVerification_Failed"], ParagraphStatus.KWarning);
		}
        //--------------------------------------------------------------------------
        // Usage : Inequality3_OR(Prompts.Instance["Inequality_MaximumStiffenerWidth"], dfObliquity, dHoriBeta1); 
        // OR (or) is in the inequality Capacity >= Resistance
        //--------------------------------------------------------------------------
        public CheckState Inequality3_OR(string sInequality, double dVal1, double dVal2)
		{
			CheckState state = CheckState.kOK;
			this.AddParagraph(this.GenericString.Format(Prompts.Instance[sInequality], dVal1, dVal2));
			if( dVal1 < dVal2 || Utils.Equals(dVal1, dVal2) )
				this.AddParagraph( Prompts.Instance["WarningVerification_OK"], ParagraphStatus.KWarning );
			else
			{
				this.AddParagraph( Prompts.Instance["Verification_Failed"], ParagraphStatus.KBad);
				state = CheckState.kNotOK;
			}
			return state;
		}

		//--------------------------------------------------------------------------
		// Usage : Inequality4_GO(Prompts.Instance["Inequality_RatioMomentMC"], dfRatio, dVal)
		// GO (greater or equal) is in the inequality Capacity > Resistance
		//--------------------------------------------------------------------------
		public CheckState Inequality4_GO(string sInequality, double dVal1, double dVal2)
		{
			CheckState state = CheckState.kOK;
			this.AddParagraph(this.GenericString.Format(Prompts.Instance[sInequality], dVal1, dVal2));
			if( dVal1 < dVal2 || Utils.Equals(dVal1, dVal2) )
				this.AddParagraph( Prompts.Instance["Verification_OK"], ParagraphStatus.KOk );
			else
			{
				this.AddParagraph( Prompts.Instance["Verification_Failed"], ParagraphStatus.KWarning);
				state = CheckState.kNotOK;
			}
			return state;
		}

        public ConnectionCapacityCalculator ConnectionCapacity
        {
            get
            {
                return m_ConnectionCapacity;
            }
        }

        #endregion

        #region JointDesignReport interface Methods

        internal void AddSection( string sSectionName)
        {
            m_Report.AddSection( sSectionName);
        }
        internal void AddSubSection( string sSectionName)
        {
            m_Report.AddSubSection( sSectionName);
        }
        internal void AddParagraph( string sParagraphName)
        {
            m_Report.AddParagraph( sParagraphName);
        }
        internal void AddParagraph( string sParagraphName, ParagraphStatus status)
        {
            m_Report.AddParagraph( sParagraphName, status);
        }
        /// <summary>
        /// Bold text is expressed as a paragraph status, not a separate call on the report.
        /// </summary>
        internal void AddParagraphBold( string sParagraphName)
        {
            m_Report.AddParagraph( sParagraphName, ParagraphStatus.KBoldFont);
        }
        /// <summary>
        /// The argument is passed as paragraph text with picture status, so the report decides how
        /// to show it.
        /// </summary>
        internal void AddPicture( string sParagraphName)
        {
            m_Report.AddParagraph( sParagraphName, ParagraphStatus.KPicture);
        }
        internal void AddChapter( string sChapterName)
        {
            m_Report.AddChapter( sChapterName);
        }
        /// <summary>
        /// The three Generate methods each write the content added so far to the given path.
        /// </summary>
        internal void GenerateShortReport( string sReportPath)
        {
            m_Report.GenerateShortReport( sReportPath);
		}
		internal void GenerateDetailedReport( string sReportPath)
		{
			m_Report.GenerateDetailedReport( sReportPath);
		}
		internal void GenerateDetailedRTFReport( string sReportPath)
        {
            m_Report.GenerateDetailedRTFReport( sReportPath);
        }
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
        /// Replaces or exposes the whole chapter array of the underlying report.
        /// </summary>
        internal DocumentChapter[] Chapter
        {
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
            m_Report.m_bSupportMathMl = bSupportMathMl;
        }
        #endregion
    }
}
