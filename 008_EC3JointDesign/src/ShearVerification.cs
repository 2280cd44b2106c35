using System;
using AstDocReport;

namespace EC3JointDesign
{
	/// <summary>
	/// Check shear: yielding & tensile (in bolts case)
	/// </summary>
    internal class ShearVerification
	{
        /// <summary>
        /// Defines the beam or column's height
        /// </summary>
        private double m_dObjectHeight;
        
        /// <summary>
        /// Defines the beam or column's thickness
        /// </summary>
        private double m_dObjectThickness;
        
        /// <summary>
        /// Defines the number of identical connecting objects
        /// </summary>
        private int m_nNumberOfIdenticalConnObjs;

        /// <summary>
        /// Defines the material object
        /// </summary>
        private Material m_ObjectMaterial;

        /// <summary>
        /// Defines the rectangular bolt pattern
        /// </summary>
        private RectangularBoltPattern m_BoltPattern;

        /// <summary>
        /// The Joint to design
        /// </summary>
        private EC3Joints m_EC3Joint;

        /// <summary>
        /// The Joint design report
        /// </summary>
        private JointDesignReport m_Report;

        /// <summary>
        /// The design system that stores prompts, custom variables, etc
        /// </summary>
        private DesignSystem m_DesignSystem;

        /// <summary>
        /// Indicates the verification order in the case of gusset connections.
        /// True once the verification in the main direction has been started
        /// </summary>
        private bool m_bShearCheckingOnMain;

        /// <summary>
        /// Formats the verification's formulas to display the correct units system
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="_EC3Joint">The joint type</param>
        /// <param name="UM">The current units manager</param>
        /// <param name="Report">The design report</param>
        /// <param name="_DesignSystem">The design system reference</param>
        /// <param name="pattern">The rectangular pattern of the connection</param>
        /// <param name="dObjectHeight">The beam object height</param>
        /// <param name="dObjectThickness">The beam object thickness</param>
        /// <param name="ObjectMaterial">The beam object material</param>
        public ShearVerification(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem, RectangularBoltPattern pattern, double dObjectHeight, double dObjectThickness, Material ObjectMaterial)
        {
            // Filling the variables
            m_EC3Joint = _EC3Joint;
            m_Report = Report;
            m_UnitFormattableString = new UnitFormattableString(UM);
            m_DesignSystem = _DesignSystem;
            m_dObjectHeight = dObjectHeight;
            m_dObjectThickness = dObjectThickness;
            m_nNumberOfIdenticalConnObjs = 1;
            m_ObjectMaterial = ObjectMaterial;
            m_BoltPattern = pattern;

            m_bShearCheckingOnMain = false;
        }

        /// <summary>
        /// Performs shear checking (yielding & tensile) on the design's main direction
        /// </summary>
        /// <param name="dV">The shear force to check</param>
        /// <returns></returns>
        public CheckState Check(double dV)
        {
            CheckState checkState = CheckState.kOK;
            
            // Yielding and tensile for Moment end plate and Single Side end plate joints
            if (m_EC3Joint == 0 || m_EC3Joint == EC3Joints.MomentEndPlate || m_EC3Joint == EC3Joints.SingleSideEndPlate || m_EC3Joint == EC3Joints.FlangeHaunch)
                m_Report.AddChapter(Prompts.Instance["JCheck_PlateShearChecking"]);

            // Yielding and tensile for Gusset Connections
            else if (m_EC3Joint == EC3Joints.SingleGusset || m_EC3Joint == EC3Joints.DoubleGusset || m_EC3Joint == EC3Joints.TripleGusset)
            {
                // Gusset joints call Check twice. The first call labels the section for the Y
                // direction and sets the flag, and the later call uses the generic heading.
                if (m_bShearCheckingOnMain == false)
                {
                    AddReportSection(Prompts.Instance["JCheck_PlateShearCheckingOnY"]);
                    m_bShearCheckingOnMain = true;
                }
                else
                    AddReportSection(Prompts.Instance["JCheck_PlateShearChecking"]);
            }
                
            // Yielding on angles case
            else
            {
                // For angles the flag is only set from outside, so it chooses the heading for the
                // main or the secondary leg.
                if (m_bShearCheckingOnMain)
                    m_Report.AddChapter(Prompts.Instance["JCheck_AngleShearCheckingOnMain"]);
                else
                    m_Report.AddChapter(Prompts.Instance["JCheck_AngleShearCheckingOnSec"]);
            }

            // Every check is ORed into the state, so a single failed inequality makes the result
            // not OK.
            checkState |= CheckObject(dV);
            
            return checkState;
        }

        /// <summary>
        /// Performs shear checking (yielding & tensile) on the design's other direction
        /// </summary>
        /// <param name="dN">The axial force</param>
        /// <returns></returns>
        public CheckState CheckOnOtherDir(double dN)
        {
            CheckState checkState = CheckState.kOK;

            AddReportSection(Prompts.Instance["JCheck_PlateShearCheckingOnX"]);
            checkState |= CheckObjectOnOtherDir(dN);

            return checkState;
        }

        /// <summary>
        /// Formats the verification's formulas to display the correct units system
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// Adds a new section on the joint report
        /// </summary>
        /// <param name="Line"></param>
        private void AddReportSection(string Line)
        {
            m_Report.AddSection(Line);
        }

        /// <summary>
        /// Adds a new paragraph on the current report section
        /// </summary>
        /// <param name="Line"></param>
        private void AddReportLine(string Line)
        {
            m_Report.AddParagraph(Line);
        }

        /// <summary>
        /// Adds a new sub paragraph on the current report section
        /// </summary>
        /// <param name="Line"></param>
        private void AddReportSubSection(string Line)
        {
            m_Report.AddSubSection(Line);
        }

        /// <summary>
        /// Performs the shear yield, ultimate and tearing checks on the main direction
        /// </summary>
        /// <returns></returns>
        private CheckState CheckObject(double dV)
        {
            CheckState checkState = CheckState.kOK;

            // Get the partial safety factors of the current beam material
            double dfGammaM0, dfGammaM2;
            Utils.getPartialSafetyFactors ("gammaM0", out dfGammaM0);
            Utils.getPartialSafetyFactors ("gammaM2", out dfGammaM2);

            // Gusset joints nest each check as a subsection under the direction section, while
            // other joints give each check its own section.
            if ( m_EC3Joint == EC3Joints.SingleGusset ||  m_EC3Joint == EC3Joints.DoubleGusset ||  m_EC3Joint == EC3Joints.TripleGusset)
                AddReportSubSection(Prompts.Instance["JCheck_ShearYield"]);
            else 
                AddReportSection(Prompts.Instance["JCheck_ShearYield"]);
            
            // Shear yield resistance: n * fy * h * t / (gammaM0 * sqrt 3). For n=1, fy=0.355,
            // h=200, t=10 and gammaM0=1.0, this gives about 409.9.
            double dfShearLimit = NumberOfIdenticalConnObjs  * m_ObjectMaterial.Fy * (m_dObjectHeight * m_dObjectThickness) / (dfGammaM0 * Math.Sqrt(3));

            AddReportLine (Prompts.Instance["JCheckShearYield_Formula"]);
            AddReportLine (Prompts.Instance["JCheckShearYield_Formula_Extended"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearYield_Formula_Extended_Vals"], dV, NumberOfIdenticalConnObjs, m_ObjectMaterial.Fy, m_dObjectHeight * m_dObjectThickness, dfGammaM0, Math.Sqrt(3)));

            checkState |= m_Report.Inequality("Inequality_Force", dV, dfShearLimit);

            if ( m_EC3Joint == EC3Joints.SingleGusset ||  m_EC3Joint == EC3Joints.DoubleGusset ||  m_EC3Joint == EC3Joints.TripleGusset)
                AddReportSubSection(Prompts.Instance["JCheck_ShearUltimate"]);
            else 
                AddReportSection(Prompts.Instance["JCheck_ShearUltimate"]);

             // Effective area
            double dfVnet;
            // The net area removes one vertical hole length per bolt row. With no pattern or no
            // rows, the gross area is used.
            if(m_BoltPattern != null && m_BoltPattern.nv != 0)
                dfVnet = (m_dObjectHeight - (m_BoltPattern.nv * m_BoltPattern.Hole.VertLength[0])) * m_dObjectThickness;
            else
                dfVnet =  m_dObjectHeight * m_dObjectThickness;


            // Net-section rupture: n * 0.9 * fu * Avnet / (gammaM2 * sqrt 3).
            dfShearLimit = NumberOfIdenticalConnObjs * 0.9 * m_ObjectMaterial.Fu * dfVnet / (dfGammaM2 * Math.Sqrt(3));

            AddReportLine (Prompts.Instance["JCheckShearUltimate_Formula"]);
            AddReportLine (Prompts.Instance["JCheckShearUltimate_Formula_Extended"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearUltimate_Formula_Extended_Vals"], dV, NumberOfIdenticalConnObjs, m_ObjectMaterial.Fu, dfVnet, dfGammaM2, Math.Sqrt(3)));

            checkState |= m_Report.Inequality("Inequality_Force", dV, dfShearLimit);

            // Tearing
            if (m_BoltPattern != null && m_BoltPattern.nv != 0 && m_BoltPattern.nh != 0)
            {
                if ( m_EC3Joint == EC3Joints.SingleGusset ||  m_EC3Joint == EC3Joints.DoubleGusset ||  m_EC3Joint == EC3Joints.TripleGusset)
                    AddReportSubSection(Prompts.Instance["JCheck_ShearTear"]);
                else
                    AddReportSection(Prompts.Instance["JCheck_ShearTear"]);

                 // Single tension edge: the right edge distance plus the column spacing, less half
                 // a hole for the outer column and a full hole for each inner column.
                 double dfAnt = (m_BoltPattern.ehR + (m_BoltPattern.nh - 1) * m_BoltPattern.sh - (m_BoltPattern.nh - 0.5) * m_BoltPattern.Hole.HorizLength[0]) * m_dObjectThickness;

                // Two-sided joints take the smaller of two tension paths: the edges plus the
                // spacing, or the sum of the column gaps less the edges. The holes are deducted in
                // both cases.
                if ( m_EC3Joint == EC3Joints.MomentEndPlate || m_EC3Joint == EC3Joints.SingleSideEndPlate || m_EC3Joint == EC3Joints.FlangeHaunch || 
                     m_EC3Joint == EC3Joints.SingleGusset || m_EC3Joint == EC3Joints.DoubleGusset || m_EC3Joint == EC3Joints.TripleGusset)
                {
                    double total = 0.0;
                    for (int iCounter = 0; iCounter < m_BoltPattern.IntermedDistCols.Length; iCounter++)
                        total += m_BoltPattern.IntermedDistCols[iCounter];
                        
                    dfAnt = Math.Min((m_BoltPattern.ehR + m_BoltPattern.ehL + (m_BoltPattern.nh - 2) * m_BoltPattern.sh - (m_BoltPattern.nh - 1) * m_BoltPattern.Hole.HorizLength[0]) * m_dObjectThickness, 
                        (total - m_BoltPattern.ehR - m_BoltPattern.ehL - (m_BoltPattern.nh - 1) * m_BoltPattern.Hole.HorizLength[0]) * m_dObjectThickness);
                }


                // Shear area from the top edge distance, less nv - 0.5 holes. It is doubled
                // below for two shear planes.
                double dfAvt = (m_dObjectHeight - m_BoltPattern.evT - (m_BoltPattern.nv - 0.5) * m_BoltPattern.Hole.VertLength[0]) * m_dObjectThickness;

                if ( m_EC3Joint == EC3Joints.MomentEndPlate || m_EC3Joint == EC3Joints.SingleSideEndPlate || m_EC3Joint == EC3Joints.FlangeHaunch || 
                     m_EC3Joint == EC3Joints.SingleGusset ||  m_EC3Joint == EC3Joints.DoubleGusset ||  m_EC3Joint == EC3Joints.TripleGusset)
                {
                    dfAvt *= 2;
                }

                // The tension term is halved only before the main direction has been flagged, and
                // the full fu term is used afterwards.
                if (m_bShearCheckingOnMain == false)
                {
                    dfShearLimit =NumberOfIdenticalConnObjs * (0.5 * m_ObjectMaterial.Fu * dfAnt / dfGammaM2 + m_ObjectMaterial.Fy * dfAvt / (dfGammaM0 * Math.Sqrt(3)));

                    AddReportLine (Prompts.Instance["JCheckShearTear_Formula"]);
                    AddReportLine (Prompts.Instance["JCheckShearTear_Formula_Extended"]);
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearTear_Formula_Extended_Vals"], dV, NumberOfIdenticalConnObjs, m_ObjectMaterial.Fu, dfAnt, dfGammaM2, m_ObjectMaterial.Fy, dfAvt, dfGammaM0, Math.Sqrt(3)));

                    checkState |= m_Report.Inequality("Inequality_Force", dV, dfShearLimit);
                }
                else
                {
                    dfShearLimit = NumberOfIdenticalConnObjs * (m_ObjectMaterial.Fu * dfAnt / dfGammaM2 + m_ObjectMaterial.Fy * dfAvt / (dfGammaM0 * Math.Sqrt(3)));

                    AddReportLine (Prompts.Instance["JCheckShearTear_Formula2"]);
                    AddReportLine (Prompts.Instance["JCheckShearTear_Formula_Extended2"]);
                    AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearTear_Formula_Extended_Vals2"], dV, NumberOfIdenticalConnObjs, m_ObjectMaterial.Fu, dfAnt, dfGammaM2, m_ObjectMaterial.Fy, dfAvt, dfGammaM0, Math.Sqrt(3)));

                    checkState |= m_Report.Inequality("Inequality_Force", dV, dfShearLimit);
                }
            }
            
            return checkState;
        }


        private CheckState CheckObjectOnOtherDir(double dN)
        {
            CheckState checkState = CheckState.kOK;

            // Get the partial safety factors of the current beam material
            double dfGammaM0, dfGammaM2;
            Utils.getPartialSafetyFactors ("gammaM0", out dfGammaM0);
            Utils.getPartialSafetyFactors ("gammaM2", out dfGammaM2);

            if ( m_EC3Joint == EC3Joints.SingleGusset ||  m_EC3Joint == EC3Joints.DoubleGusset ||  m_EC3Joint == EC3Joints.TripleGusset)
                AddReportSubSection(Prompts.Instance["JCheck_ShearYield"]);
            else 
                AddReportSection(Prompts.Instance["JCheck_ShearYield"]);
            
            double dfShearLimit = NumberOfIdenticalConnObjs  * m_ObjectMaterial.Fy * (m_dObjectHeight * m_dObjectThickness) / (dfGammaM0 * Math.Sqrt(3));

            AddReportLine (Prompts.Instance["JCheckShearYield_FormulaOtherDir"]);
            AddReportLine (Prompts.Instance["JCheckShearYield_Formula_ExtendedOtherDir"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearYield_Formula_Extended_Vals"], dN, NumberOfIdenticalConnObjs, m_ObjectMaterial.Fy, m_dObjectHeight * m_dObjectThickness, dfGammaM0, Math.Sqrt(3)));

            checkState |= m_Report.Inequality("Inequality_Force", dN, dfShearLimit);

            if ( m_EC3Joint == EC3Joints.SingleGusset ||  m_EC3Joint == EC3Joints.DoubleGusset ||  m_EC3Joint == EC3Joints.TripleGusset)
                AddReportSubSection(Prompts.Instance["JCheck_ShearUltimate"]);
            else 
                AddReportSection(Prompts.Instance["JCheck_ShearUltimate"]);

             // Effective area
            double dfVnet;
            if(m_BoltPattern != null && m_BoltPattern.nv != 0)
                dfVnet = (m_dObjectHeight - (m_BoltPattern.nv * m_BoltPattern.Hole.VertLength[0])) * m_dObjectThickness;
            else
                dfVnet =  m_dObjectHeight * m_dObjectThickness;


            dfShearLimit = NumberOfIdenticalConnObjs * 0.9 * m_ObjectMaterial.Fu * dfVnet / (dfGammaM2 * Math.Sqrt(3));

            AddReportLine (Prompts.Instance["JCheckShearUltimate_FormulaOtherDir"]);
            AddReportLine (Prompts.Instance["JCheckShearUltimate_Formula_ExtendedOtherDir"]);
            AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearUltimate_Formula_Extended_Vals"], dN, NumberOfIdenticalConnObjs, m_ObjectMaterial.Fu, dfVnet, dfGammaM2, Math.Sqrt(3)));

            checkState |= m_Report.Inequality("Inequality_Force", dN, dfShearLimit);

            // Tearing
            if (m_BoltPattern != null && m_BoltPattern.nv != 0 && m_BoltPattern.nh != 0)
            {
                if ( m_EC3Joint == EC3Joints.SingleGusset ||  m_EC3Joint == EC3Joints.DoubleGusset ||  m_EC3Joint == EC3Joints.TripleGusset)
                    AddReportSubSection(Prompts.Instance["JCheck_ShearTear"]);
                else
                    AddReportSection(Prompts.Instance["JCheck_ShearTear"]);

                 double dfAnt = (m_BoltPattern.ehR + (m_BoltPattern.nh - 1) * m_BoltPattern.sh - (m_BoltPattern.nh - 0.5) * m_BoltPattern.Hole.HorizLength[0]) * m_dObjectThickness;

                if ( m_EC3Joint == EC3Joints.MomentEndPlate || m_EC3Joint == EC3Joints.SingleSideEndPlate || m_EC3Joint == EC3Joints.FlangeHaunch || 
                     m_EC3Joint == EC3Joints.SingleGusset || m_EC3Joint == EC3Joints.DoubleGusset || m_EC3Joint == EC3Joints.TripleGusset)
                {
                    double total = 0.0;
                    for (int iCounter = 0; iCounter < m_BoltPattern.IntermedDistCols.Length; iCounter++)
                        total += m_BoltPattern.IntermedDistCols[iCounter];
                        
                    dfAnt = Math.Min((m_BoltPattern.ehR + m_BoltPattern.ehL + (m_BoltPattern.nh - 2) * m_BoltPattern.sh - (m_BoltPattern.nh - 1) * m_BoltPattern.Hole.HorizLength[0]) * m_dObjectThickness, 
                        (total - m_BoltPattern.ehR - m_BoltPattern.ehL - (m_BoltPattern.nh - 1) * m_BoltPattern.Hole.HorizLength[0]) * m_dObjectThickness);
                }


                double dfAvt = (m_dObjectHeight - m_BoltPattern.evT - (m_BoltPattern.nv - 0.5) * m_BoltPattern.Hole.VertLength[0]) * m_dObjectThickness;

                if ( m_EC3Joint == EC3Joints.MomentEndPlate || m_EC3Joint == EC3Joints.SingleSideEndPlate || m_EC3Joint == EC3Joints.FlangeHaunch || 
                     m_EC3Joint == EC3Joints.SingleGusset ||  m_EC3Joint == EC3Joints.DoubleGusset ||  m_EC3Joint == EC3Joints.TripleGusset)
                {
                    dfAvt *= 2;
                }

                // The other direction always uses the full tension term, with no halving.
                dfShearLimit = NumberOfIdenticalConnObjs * (m_ObjectMaterial.Fu * dfAnt / dfGammaM2 + m_ObjectMaterial.Fy * dfAvt / (dfGammaM0 * Math.Sqrt(3)));

                AddReportLine (Prompts.Instance["JCheckShearTear_Formula2OtherDir"]);
                AddReportLine (Prompts.Instance["JCheckShearTear_Formula_Extended2OtherDir"]);
                AddReportLine(GenericString.Format(Prompts.Instance["JCheckShearTear_Formula_Extended_Vals2"], dN, NumberOfIdenticalConnObjs, m_ObjectMaterial.Fu, dfAnt, dfGammaM2, m_ObjectMaterial.Fy, dfAvt, dfGammaM0, Math.Sqrt(3)));

                checkState |= m_Report.Inequality("Inequality_Force", dN, dfShearLimit);
            }
            
            return checkState;
        }

        /// <summary>
        /// Support variable to calculate the connection's effective bearing area
        /// </summary>
        public int NumberOfIdenticalConnObjs
        {
            get
            {
                return m_nNumberOfIdenticalConnObjs;
            }
            set
            {
                m_nNumberOfIdenticalConnObjs = value;
            }
        }

        /// <summary>
        /// Support variable to verify in composite gusset connections if all the shear checkings have been performed
        /// </summary>
        public bool ShearCheckingOnMain
        {
            get
            {
                return m_bShearCheckingOnMain;
            }
            set
            {
                m_bShearCheckingOnMain = value;
            }
        }

        /// <summary>
        /// Provides de math object height necessary to design connections made with pin type joints (corbels)
        /// </summary>
        public double ObjectHeight
        {
            get
            {
                return m_dObjectHeight;
            }
            set
            {
                m_dObjectHeight = value;
            }
        }
	}
}
