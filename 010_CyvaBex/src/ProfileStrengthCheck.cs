/*
 * ProfileData holds the dimensions of a profile section and a section type string, all freely
 * settable through properties. ProfileStrengthCheck writes one flange check into a
 * JointDesignReport: half the profile width divided by the flange thickness, compared with 35
 * under the "StrictInequality" key. BeamSide chooses the report section heading before the formula
 * lines are written. Check returns kOK in every case, because the result of the inequality call is
 * not assigned to the state it returns.
 */
namespace CyvaBex
{
    /// <summary>
    /// All values are stored as given, with no unit conversion or range check.
    /// </summary>
    class ProfileData
    {
        double m_dfHeight;
        double m_dfWidth;
        double m_dfWebThickness;
        double m_dfFlangeThickness;
        double m_dfKDistance;
        string m_sSectionType;

        /// <summary>
        /// The parameterless constructor leaves every dimension at 0 and SectionType null until the
        /// properties are set.
        /// </summary>
        public ProfileData()
        {
        }

        public ProfileData(double dfHeight, double dfWidth, double dfWebThicness, double dfFlangeThickness, double dfKDist, string sSectionType)
        {
            m_dfHeight = dfHeight;
            m_dfWidth = dfWidth;
            m_dfWebThickness = dfWebThicness;
            m_dfFlangeThickness = dfFlangeThickness;
            m_dfKDistance = dfKDist;
            m_sSectionType = sSectionType;
        }

        public double H
        {
            get
            {
                return m_dfHeight;
            }
            set
            {
                m_dfHeight = value;
            }
        }

        public double W
        {
            get
            {
                return m_dfWidth;
            }
            set
            {
                m_dfWidth = value;
            }
        }

        public double tw
        {
            get
            {
                return m_dfWebThickness;
            }
            set
            {
                m_dfWebThickness = value;
            }
        }

        public double tf
        {
            get
            {
                return m_dfFlangeThickness;
            }
            set
            {
                m_dfFlangeThickness = value;
            }
        }

        public double k
        {
            get
            {
                return m_dfKDistance;
            }
            set
            {
                m_dfKDistance = value;
            }
        }

        public string SectionType
        {
            get
            {
                return m_sSectionType;
            }
            set
            {
                m_sSectionType = value;
            }
        }
    }
    class ProfileStrengthCheck
    {
        private UnitFormattableString m_UnitFormattableString;
        private JointDesignReport m_Report;
        private double m_dfProfileWidth;
        private double m_dfProfileFlangeThick;
        /// <summary>
        /// Holds BeamSide, which starts at 0 so the generic heading is used by default.
        /// </summary>
        private int m_nSide;
        public ProfileStrengthCheck(UnitsManager UM, JointDesignReport Report, double dfProfileWidth, double dfProfileFlangeThick)
        {
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_Report = Report;
            m_dfProfileWidth = dfProfileWidth;
            m_dfProfileFlangeThick = dfProfileFlangeThick;
            m_nSide = 0;
        }
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }
        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }
        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }

        public CheckState Check()
        {
            CheckState state = CheckState.kOK;
            // The value 1 selects the right-side heading and 2 the left-side heading. Any other
            // value except 0 writes no section heading, and the formula lines still follow.
            switch (m_nSide)
            {
                case 0:
                    AddReportSection(Prompts.Instance["ProfileStrengthCheck"]);
                    break;
                case 1:
                    AddReportSection(Prompts.Instance["ProfileStrengthCheck_Right"]);
                    break;
                case 2:
                    AddReportSection(Prompts.Instance["ProfileStrengthCheck_Left"]);
                    break;
            }
            AddReportLine(Prompts.Instance["ProfileStrengthCheck_Formula"]);
            AddReportLine(GenericString.Format(Prompts.Instance["ProfileStrengthCheck_FormulaVals"], m_dfProfileWidth, m_dfProfileFlangeThick));
            // For example, width 200 and flange thickness 10 give 0.5 × 200 / 10 = 10. A flange
            // thickness of 0 makes the ratio infinite under double division.
            m_Report.Inequality2_GO("StrictInequality", 0.5 * m_dfProfileWidth / m_dfProfileFlangeThick, 35);
            return state;
        }

        /// <summary>
        /// This property is read only by Check, so it must be set before that call to change the
        /// heading.
        /// </summary>
        public int BeamSide
        {
            get
            {
                return m_nSide;
            }
            set
            {
                m_nSide = value;
            }
        }
    }
}
