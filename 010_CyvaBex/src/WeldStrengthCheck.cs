/*
 * Runs weld checks for a steel connection and writes each step, formula and inequality result into
 * a JointDesignReport, merging the results into one CheckState by bitwise OR. The constructor
 * fixes the main weld, the connected objects' thicknesses and tensile strengths, the electrode
 * strength and the design system. The caller then tunes optional inputs through the properties
 * (extra weld lines, identical object counts, elastic geometry, flags) before calling a check.
 * Check runs the minimum size check, the optional maximum size check, and then either the bracing
 * or the general strength check, chosen by joint type. The two elastic-method checks are separate
 * entry points that the caller invokes directly. Every strength check uses LRFD formulas with phi
 * 0.75 when the standard is LRFD and ASD formulas with omega 2 otherwise, and the headings and
 * formula lines come from Prompts keys.
 */
using System;

namespace CyvaBex
{
	/// <summary>
	/// Strength checks
	/// </summary>
	internal class WeldStrengthCheck
	{
		/// <summary>
		/// Fills the value lines of the report with unit-aware numbers; it is built from the
		/// UnitsManager in the constructor.
		/// </summary>
		private UnitFormattableString m_UnitFormattableString;
		private JointDesignReport m_Report;
		/// <summary>
		/// LRFD selects the phi formulas in every strength check; any other value falls through to
		/// the ASD formulas.
		/// </summary>
		private NAStandard m_CheckStandard;
		private NAJoints m_NAJoint;
		
		// Weld parameters
		private double m_dfWeldLength;
		private double m_dfWeldThickness;

		//Connection Object Parameters
		private double[] m_ConnObjsThicknesses;
		/// <summary>
		/// Indexed in step with the thickness array. The strength checks read entries 0 and 1, so
		/// both arrays need at least two entries on those paths.
		/// </summary>
		private double[] m_ConnObjTensileStrength;
		
		/// <summary>
		/// True only for the metric design system; it selects the metric tables in the minimum and
		/// maximum size checks.
		/// </summary>
		private bool m_bMMChecking;
		/// <summary>
		/// Electrode strength; every strength check uses 0.6 times this value as the weld design
		/// stress.
		/// </summary>
		private double m_dfFEXX;
		/// <summary>
		/// Multiplies capacity in the multi-object formulas and divides the load in the elastic
		/// stresses, so a value of 0 gives zero capacity or infinite stress.
		/// </summary>
		private int m_nNumberOfWeldSeams;
		
		/// <summary>
		/// Second and third weld lines are added to the main weld's thickness-times-length product
		/// in the strength checks. They are 0 by default, so they add nothing unless set through
		/// the properties.
		/// </summary>
		private double m_dfWeldLengthAdditional;
		private double m_dfWeldThicknessAdditional;

		private double m_dfWeldLengthAdditional2;
		private double m_dfWeldThicknessAdditional2;

		//The welds eccentricity, used in elastic method
		private double m_dfWeldEccentricity;
		//The welds polar moment of inertia, used in elastic method
		private double m_dfPolarMoment;
		//Radial distance from weld centroid to the most extream weld location on X axis.
		private double m_dfRadialDistanceOnX;
		//Radial distance from weld centroid to the most extream weld location on Y axis.
		private double m_dfRadialDistanceOnY;
		//For bracings, check the capacity of how many identical objects ?
		private int m_nNumberOfIdenticalConnObjs;
		//For bracings, check the capacity of how many additional extra identical objects
		private int m_nNumberOfIdenticalConnObjsAdditional;
		//To tell the strength checker if the Max Weld thickness should be checked too.
		private bool m_bCheckMaxWeldSize;
		//True when only one connection object column should be checked. Or else the check will be based on two conn objects.
		private bool m_bStrengthCheck1Obj;
		//Some situations need the 2 thicknesses comparison...
		private bool m_bDoAdditionalWeldCheck;
		//Special case used in steelconnections gusset connector as well as in Column design standalone CaseType Moment connection
		private bool m_bColumnFlangeSituation;
		
		/// <summary>
		/// The metric design system selects the metric size tables. Additional welds, eccentricity
		/// and polar values start at 0 and both identical-object counts at 1, until the caller
		/// changes them through the properties.
		/// </summary>
		public WeldStrengthCheck(NAJoints JointName, UnitsManager UM, JointDesignReport Report, 
			NAStandard CheckStandard, DesignSystem _DesignSystem, double weldLength, double weldThickness, 
			double FEXX, int NumberOnWeldSeams, double[] ConnObjsThicks, double[] TensileStrengths, bool bDoAdditionalWeldCheck)
		{
			m_NAJoint = JointName;
			m_Report = Report;  
			m_dfWeldLength = weldLength;
			m_dfWeldThickness = weldThickness;
			// Arrays are stored by reference, so changes the caller later makes to them show up in
			// the checks.
			m_ConnObjTensileStrength = TensileStrengths;
			m_ConnObjsThicknesses = ConnObjsThicks;
			m_UnitFormattableString = new UnitFormattableString(UM);
			m_CheckStandard = CheckStandard;
			if(_DesignSystem == DesignSystem.kMetric)
				m_bMMChecking = true;
			else
				m_bMMChecking = false;
			m_dfFEXX = FEXX;
			m_nNumberOfWeldSeams = NumberOnWeldSeams;
			m_dfWeldLengthAdditional = 0;
			m_dfWeldThicknessAdditional = 0;
			m_dfWeldLengthAdditional2 = 0;
			m_dfWeldThicknessAdditional2 = 0;
			m_dfWeldEccentricity = 0;
			m_dfPolarMoment = 0;
			m_dfRadialDistanceOnX = 0;
			m_dfRadialDistanceOnY = 0;
			m_nNumberOfIdenticalConnObjs = 1;
			m_nNumberOfIdenticalConnObjsAdditional = 1;
			// The maximum size check is on by default; the single-object formulas and the column
			// flange headings stay off until set.
			m_bCheckMaxWeldSize = true;
			m_bStrengthCheck1Obj = false;
			m_bDoAdditionalWeldCheck = bDoAdditionalWeldCheck;
			m_bColumnFlangeSituation = false;
			
		}
		
		/// <summary>
		/// Order matters for the report, because sections are appended as minimum size, maximum
		/// size, then strength. Bracing and gusset joints go to the bracing check, which also tests
		/// the base metal of two objects; every other joint uses the general check. Example: a
		/// SingleGusset with doCheckMaxWeldSize false reports the minimum size and then the bracing
		/// strength.
		/// </summary>
		public  CheckState Check(double P)
		{

			CheckState State =  CheckState.kOK;
			State |= CheckMinWeldSize();
			if(m_bCheckMaxWeldSize)
				State |= CheckMaxWeldSize();
			
			if(m_NAJoint == NAJoints.BracingToPlate || m_NAJoint == NAJoints.SingleGusset ||
			   m_NAJoint == NAJoints.DoubleGusset || m_NAJoint == NAJoints.TripleGusset)
				State |= CheckWeldStrength_Bracing(P);
			else
				State |= CheckWeldStrength(P);
			
			return State;
		}
		
		/// <summary>
		/// Uses the thinnest connected object. In metric, thicknesses {10, 8} give 8, which falls
		/// in the up-to-13 band, so the required minimum weld is 5. An empty thickness array throws
		/// at index 0.
		/// </summary>
		public CheckState CheckMinWeldSize()
		{
			CheckState State =  CheckState.kOK;
			AddReportSection(Prompts.Instance["JCheck_MinimumWeldSize"]);
			double minThick = m_ConnObjsThicknesses[0];
			for(int i=1;i<m_ConnObjsThicknesses.Length;i++)
			{
				minThick = Math.Min(minThick, m_ConnObjsThicknesses[i]);
			}
			double minWeldThick = 0;
			if(m_bMMChecking)
			{
				if(minThick<=6) minWeldThick = 3;
				else if(minThick<=13) minWeldThick = 5;
				else if(minThick<=19) minWeldThick = 6;
				else minWeldThick = 8;
			}
			else
			{
				// The non-metric bands have their own thickness limits and weld sizes, but they
				// are compared against the same weld thickness field.
				if(minThick<=6.35) minWeldThick = 3.175;
				else if(minThick<=12.70) minWeldThick = 4.762499999999999;
				else if(minThick<=19.049999999999997) minWeldThick = 6.35;
				else minWeldThick = 7.9375;
			}
			AddReportLine(Prompts.Instance["JCheck_MinimumWeldSize_Formula"]);
			// Passes the table minimum first and the actual weld thickness second, the same
			// demand-then-limit order the force checks use with load and capacity.
			State |= m_Report.Inequality1_GR("Inequality_Distance", minWeldThick, m_dfWeldThickness);
			return State;
		}
		
		/// <summary>
		/// Only the first connected object's thickness sets the limit, not the thinnest one; in
		/// metric a thickness of 10 gives a maximum of 8.
		/// </summary>
		public CheckState CheckMaxWeldSize()
		{
			CheckState State =  CheckState.kOK;
			AddReportSection(Prompts.Instance["JCheck_MaximumWeldSize"]);
			double maxThick = 0;
			if(m_bMMChecking)
				maxThick = m_ConnObjsThicknesses[0] - 2;
			else
				maxThick = m_ConnObjsThicknesses[0] - 1.5875;
			AddReportLine(Prompts.Instance["JCheck_MaximumWeldSize_Formula"]);
			// Here the weld thickness is the first argument and the computed limit the second.
			State |= m_Report.Inequality1_GR("Inequality_Distance", m_dfWeldThickness, maxThick);
			return State;
		}
		/// <summary>
		/// Checks the weld group as a whole, then the base metal of the first two connected
		/// objects, all against the same load P, and ORs every result together.
		/// </summary>
		public CheckState CheckWeldStrength_Bracing(double P)
		{
		   CheckState State =  CheckState.kOK;
		   double dfPhi = 0.75;
		   double dfOmega = 2; // For ASD
		
		   //2 seems on the Bracing object and 2 more on the gusset
		   int nLayer = m_nNumberOfWeldSeams;
		
		   // Sums thickness times length for up to three weld lines, then scales the total by the
		   // cosine of the constant, about 0.707. Example: a main weld of 6 by 200 with no
		   // additional welds gives 1200 times 0.707, about 848.5.
		   double dfL = (m_dfWeldThickness * m_dfWeldLength + m_dfWeldLengthAdditional*m_dfWeldThicknessAdditional + 
		   					m_dfWeldLengthAdditional2*m_dfWeldThicknessAdditional2) * Math.Cos(0.785398175);
		   
		   //E70 weldtensile strength or 49 kgf/mm2 for METRIC
		   double dfFexx = 0.6*m_dfFEXX;
		   
		   AddReportSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
		
		   // LRFD multiplies phi by both identical object counts, the seam count, dfL and dfFexx.
		   // Example: counts 1 and 1, two seams, dfL 848.5 and FEXX 490 give 0.75 × 2 × 848.5 ×
		   // 294, about 374,200; the ASD branch drops phi and divides by omega 2, giving about
		   // 249,500.
		   if(m_CheckStandard == NAStandard.kLRFD)
		   {
			   AddReportLine(Prompts.Instance["JCheck_LRFD_WeldStrengthBracing2"]);
			   string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldStrengthBracing2Vals"], 
		   			P, dfPhi, m_nNumberOfIdenticalConnObjsAdditional, m_nNumberOfIdenticalConnObjs, nLayer, dfL, dfFexx);
			   AddReportLine(line);
			   State |= m_Report.Inequality1_GR("Inequality_Force", P, 
			                                    dfPhi * m_nNumberOfIdenticalConnObjsAdditional * m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx);
		   }
		   else
		   {
			   AddReportLine(Prompts.Instance["JCheck_ASD_WeldStrengthBracing2"]);
			   string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldStrengthBracing2Vals"], 
			                                      P, m_nNumberOfIdenticalConnObjsAdditional, m_nNumberOfIdenticalConnObjs, 
			                                      nLayer, dfL, dfFexx, dfOmega);
			   AddReportLine(line);
			   State |= m_Report.Inequality1_GR("Inequality_Force", P, 
			                                    m_nNumberOfIdenticalConnObjsAdditional * m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx/dfOmega);
		   }
		
		   //2 Thicknesses, for 0-The Bracing / 1-The Gusset
		   for(int i=0; i<2; i++)
		   {
			   	// Index 1 gets the brace subsection heading and index 0 the gusset heading; both
			   	// use the same formula, varying only in that object's tensile strength and
			   	// thickness.
			   	if(i == 1)
				{
			        i = 1;
					AddReportSubSection(Prompts.Instance["JCheck_WeldStrengthCheck_Brace"]);
				}
				else
					AddReportSubSection(Prompts.Instance["JCheck_WeldStrengthCheck_Gusset"]);
				// Base metal capacity is 0.6 times tensile strength times thickness times the main
				// plus first additional weld length; the second additional length does not enter
				// here. LRFD multiplies this by phi, and ASD divides it by omega.
				if(m_CheckStandard == NAStandard.kLRFD)
				{
					AddReportLine(Prompts.Instance["JCheck_LRFD_WeldStrengthBracing"]);
					string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldStrengthBracingVals"], 
					                                   P, dfPhi, // As in LRFD
					                                   m_ConnObjTensileStrength[i], m_ConnObjsThicknesses[i],
					                                   m_dfWeldLength, m_dfWeldLengthAdditional);
					AddReportLine(line);
					State |= m_Report.Inequality1_GR("Inequality_Force", P,
					                                 dfPhi * 0.6 * m_ConnObjTensileStrength[i] * m_ConnObjsThicknesses[i] * (m_dfWeldLength + m_dfWeldLengthAdditional));
				}
				else
				{
					AddReportLine(Prompts.Instance["JCheck_ASD_WeldStrengthBracing"]);
					string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldStrengthBracingVals"], 
					                                   P, m_ConnObjTensileStrength[i], 
					                          			m_ConnObjsThicknesses[i], m_dfWeldLength, 
					                                   m_dfWeldLengthAdditional, dfOmega);
					AddReportLine(line);
					State |= m_Report.Inequality1_GR("Inequality_Force", P,
					                                 0.6 * m_ConnObjTensileStrength[i] * m_ConnObjsThicknesses[i] * (m_dfWeldLength + m_dfWeldLengthAdditional)/dfOmega);
				}
			}
			return State;
		}

		/// <summary>
		/// Weld group check for non-bracing joints. The formula is picked by three flags: the
		/// column flange flag (which changes heading keys only), the additional thickness
		/// comparison (which can reduce capacity), and the one-object flag (which drops the
		/// counts).
		/// </summary>
		public CheckState CheckWeldStrength(double P)
		{
		   CheckState State =  CheckState.kOK;
		   double dfPhi = 0.75;
		   double dfOmega = 2; // For ASD
		
		   //2 seems on the Bracing object and 2 more on the gusset
		   int nLayer = m_nNumberOfWeldSeams;
		
		   // Same combined weld measure as the bracing check, including any additional weld lines.
		   double dfL = (m_dfWeldThickness * m_dfWeldLength + m_dfWeldLengthAdditional*m_dfWeldThicknessAdditional + 
		   					m_dfWeldLengthAdditional2*m_dfWeldThicknessAdditional2) * Math.Cos(0.785398175);
		   
		   //E70 weldtensile strength or 49 kgf/mm2 for METRIC
		   double dfFexx = 0.6*m_dfFEXX;
		   
		   AddReportSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);

		   
		   //2 Thicknesses, for 0-The Bracing / 1-The Main Column Base Plate
		   int nEnd = 1;
		   //In some cases the min thickness should be doubled.
		   if(m_NAJoint == NAJoints.SingleSideEndPlate || m_NAJoint == NAJoints.DoubleSideEndPlate
		   	|| m_NAJoint == NAJoints.FrontPlateSplice || m_NAJoint == NAJoints.GableWallEndPlate
		   	|| m_NAJoint == NAJoints.MomentEndPlate)
		   	nEnd=getMinThick4AdditionalWeldCheck();
		   	
		   //Additional weld check values
		   double Target = m_ConnObjsThicknesses[1];
		   // wsize is the thickness of the second object that matches the weld's strength: object
		   // count times nEnd times weld thickness times dfFexx times about 0.707, over 0.6 times
		   // that object's tensile strength. Example: one object, an end plate joint (nEnd 2),
		   // weld 6, FEXX 490 and strength 400 give 2 × 6 × 294 × 0.707 / 240, about 10.4. It is
		   // computed even when the comparison is off, so index 1 of both arrays is always read.
		   double wsize = NumberOfIdenticalConnObjs * nEnd * m_dfWeldThickness * dfFexx * Math.Cos(0.785398175) / (m_ConnObjTensileStrength[1] * 0.6);
		   
		   // Both branches of this flag compute identical capacities and pass the same value
		   // prompts; only the heading keys differ, with a _CF suffix in the column flange branch.
		   if(!m_bColumnFlangeSituation)
		   {
			   // The plain formulas apply when the comparison is off, or when the second object is
			   // at least wsize thick or equal to it by Utils.Equals. With the example wsize of
			   // 10.4, a 12 thick object takes this path and an 8 thick one takes the reduced
			   // path.
			   if(!m_bDoAdditionalWeldCheck ||
		          (m_bDoAdditionalWeldCheck && (Target > wsize || Utils.Equals(Target, wsize))) )// to build or not to build...
		   	   {
				   if(m_CheckStandard == NAStandard.kLRFD)
				   {
				   		// The multi-object form multiplies phi by the identical object count, seam
				   		// count, dfL and dfFexx; the single-object form keeps only phi, dfL and
				   		// dfFexx, dropping both counts.
				   		if(!m_bStrengthCheck1Obj)
				   		{
						    AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCheckFormula"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCheckFormulaVals"], 
						                                   P, dfPhi, // As in AISC
						                                   nLayer, dfL, dfFexx, m_nNumberOfIdenticalConnObjs);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 dfPhi * m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx);
						}
						else
						{
							AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCheckFormula1Obj"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCheckFormulaVals1Obj"], 
						                                   P, dfPhi, // As in AISC
						                                   dfL, dfFexx);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 dfPhi * dfL * dfFexx);
						}
				   }
				   else
				   {
				   		// ASD mirrors the LRFD forms with phi removed and the result divided by
				   		// omega 2.
				   		if(!m_bStrengthCheck1Obj)
				   		{
						    AddReportLine(Prompts.Instance["JCheck_ASD_WeldCheckFormula"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCheckFormulaVals"], 
						                                   P, // As in AISC
						                                   nLayer, dfL, dfFexx, dfOmega, m_nNumberOfIdenticalConnObjs);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx/dfOmega);
						}
						else
						{
							AddReportLine(Prompts.Instance["JCheck_ASD_WeldCheckFormula1Obj"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCheckFormulaVals1Obj"], 
						                                   P, // As in AISC
						                                   dfL, dfFexx, dfOmega);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                     dfL * dfFexx/dfOmega);
						}
				   }
			   }
			   else// a different formula
			   {
				   // Reduced capacity is the plain capacity times the second object's thickness
				   // over wsize. Example: a thickness of 8 against a wsize of 10.4 scales the
				   // capacity by about 0.77.
				   if(m_CheckStandard == NAStandard.kLRFD)
				   {
				   		if(!m_bStrengthCheck1Obj)
						{
							AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCheckFormula_Additional"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCheckFormulaVals_Additional"], 
						                                   P, dfPhi, // As in AISC
						                                   nLayer, dfL, dfFexx,
						                                   m_ConnObjsThicknesses[1], wsize, m_nNumberOfIdenticalConnObjs);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 dfPhi * m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx * m_ConnObjsThicknesses[1]/wsize);
						}
						else
						{
							AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCheckFormula_Additional1Obj"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCheckFormulaVals_Additional1Obj"], 
						                                   P, dfPhi, // As in AISC
						                                   dfL, dfFexx,
						                                   m_ConnObjsThicknesses[1], wsize);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 dfPhi * dfL * dfFexx * m_ConnObjsThicknesses[1]/wsize);
						}
				   }
				   else
				   {
				   		if(!m_bStrengthCheck1Obj)
						{
							AddReportLine(Prompts.Instance["JCheck_ASD_WeldCheckFormula_Additional"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCheckFormulaVals_Additional"], 
						                                   P, // As in AISC
						                                   nLayer, dfL, dfFexx, dfOmega,
						                                   m_ConnObjsThicknesses[1], wsize, m_nNumberOfIdenticalConnObjs);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx/dfOmega * m_ConnObjsThicknesses[1]/wsize);
						}
						else
						{
							AddReportLine(Prompts.Instance["JCheck_ASD_WeldCheckFormula_Additional1Obj"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCheckFormulaVals_Additional1Obj"], 
						                                   P, // As in AISC
						                                   dfL, dfFexx, dfOmega,
						                                   m_ConnObjsThicknesses[1], wsize);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                     dfL * dfFexx/dfOmega * m_ConnObjsThicknesses[1]/wsize);
						}
				   }
			   }
		   }
		   else //COLUMN FLANGE CASE
		   {
			   // The wsize comparison and flag handling match the other branch; only the heading
			   // keys differ.
			   if(!m_bDoAdditionalWeldCheck ||
		          (m_bDoAdditionalWeldCheck && (Target > wsize || Utils.Equals(Target, wsize))) )// to build or not to build...
		   	   {
				   if(m_CheckStandard == NAStandard.kLRFD)
				   {
				   		if(!m_bStrengthCheck1Obj)
				   		{
						    AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCheckFormula_CF"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCheckFormulaVals"], 
						                                   P, dfPhi, // As in AISC
						                                   nLayer, dfL, dfFexx, m_nNumberOfIdenticalConnObjs);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 dfPhi * m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx);
						}
						else
						{
							AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCheckFormula1Obj_CF"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCheckFormulaVals1Obj"], 
						                                   P, dfPhi, // As in AISC
						                                   dfL, dfFexx);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 dfPhi * dfL * dfFexx);
						}
				   }
				   else
				   {
				   		if(!m_bStrengthCheck1Obj)
				   		{
						    AddReportLine(Prompts.Instance["JCheck_ASD_WeldCheckFormula_CF"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCheckFormulaVals"], 
						                                   P, // As in AISC
						                                   nLayer, dfL, dfFexx, dfOmega, m_nNumberOfIdenticalConnObjs);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx/dfOmega);
						}
						else
						{
							AddReportLine(Prompts.Instance["JCheck_ASD_WeldCheckFormula1Obj_CF"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCheckFormulaVals1Obj"], 
						                                   P, // As in AISC
						                                   dfL, dfFexx, dfOmega);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                     dfL * dfFexx/dfOmega);
						}
				   }
			   }
			   else// a different formula
			   {
				   if(m_CheckStandard == NAStandard.kLRFD)
				   {
				   		if(!m_bStrengthCheck1Obj)
						{
							AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCheckFormula_Additional_CF"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCheckFormulaVals_Additional"], 
						                                   P, dfPhi, // As in AISC
						                                   nLayer, dfL, dfFexx,
						                                   m_ConnObjsThicknesses[1], wsize, m_nNumberOfIdenticalConnObjs);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 dfPhi * m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx * m_ConnObjsThicknesses[1]/wsize);
						}
						else
						{
							AddReportLine(Prompts.Instance["JCheck_LRFD_WeldCheckFormula_Additional1Obj_CF"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_LRFD_WeldCheckFormulaVals_Additional1Obj"], 
						                                   P, dfPhi, // As in AISC
						                                   dfL, dfFexx,
						                                   m_ConnObjsThicknesses[1], wsize);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 dfPhi * dfL * dfFexx * m_ConnObjsThicknesses[1]/wsize);
						}
				   }
				   else
				   {
				   		if(!m_bStrengthCheck1Obj)
						{
							AddReportLine(Prompts.Instance["JCheck_ASD_WeldCheckFormula_Additional_CF"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCheckFormulaVals_Additional"], 
						                                   P, // As in AISC
						                                   nLayer, dfL, dfFexx, dfOmega,
						                                   m_ConnObjsThicknesses[1], wsize, m_nNumberOfIdenticalConnObjs);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                 m_nNumberOfIdenticalConnObjs * nLayer * dfL * dfFexx/dfOmega * m_ConnObjsThicknesses[1]/wsize);
						}
						else
						{
							AddReportLine(Prompts.Instance["JCheck_ASD_WeldCheckFormula_Additional1Obj_CF"]);
						    string line = GenericString.Format(Prompts.Instance["JCheck_ASD_WeldCheckFormulaVals_Additional1Obj"], 
						                                   P, // As in AISC
						                                   dfL, dfFexx, dfOmega,
						                                   m_ConnObjsThicknesses[1], wsize);
						    AddReportLine(line);
						    State |= m_Report.Inequality1_GR("Inequality_Force", P,
						                                     dfL * dfFexx/dfOmega * m_ConnObjsThicknesses[1]/wsize);
						}
				   }
			   }
		   }
		   return State;
		}
		
		/// <summary>
		/// Thickness of the second weld line. The strength checks use only its product with
		/// WeldLengthAdditional, so set both together.
		/// </summary>
		public double WeldThicknessAdditional
		{
			get{ return m_dfWeldThicknessAdditional; }
			set{ m_dfWeldThicknessAdditional = value; }
		}
		/// <summary>
		/// Also added to the main length in the bracing base metal check, so a length set with zero
		/// thickness still raises that capacity.
		/// </summary>
		public double WeldLengthAdditional
		{
			get{ return m_dfWeldLengthAdditional; }
			set{ m_dfWeldLengthAdditional = value; }
		}

		/// <summary>
		/// Third weld line; it enters only the dfL sum of the two strength checks, never the base
		/// metal check.
		/// </summary>
		public double WeldThicknessAdditional2
		{
			get{ return m_dfWeldThicknessAdditional2; }
			set{ m_dfWeldThicknessAdditional2 = value; }
		}
		public double WeldLengthAdditional2
		{
			get{ return m_dfWeldLengthAdditional2; }
			set{ m_dfWeldLengthAdditional2 = value; }
		}
		/// <summary>
		/// Changes only which heading prompts CheckWeldStrength writes; the computed capacities do
		/// not depend on it.
		/// </summary>
		public bool ColumnFlangeSituation
		{
			get{ return m_bColumnFlangeSituation; }
			set{ m_bColumnFlangeSituation = value; }
		}
		/// <summary>
		/// Elastic method for an eccentric weld group, not called by Check. The caller must set e,
		/// cx, cy and Ip first. If Ip is left at 0 the moment stresses become infinite, or NaN when
		/// e is also 0.
		/// </summary>
		public CheckState CheckWeldStrength_ElasticMethod(double P, double V)
		{
		   CheckState State =  CheckState.kOK;
		
		   AddReportSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
		
		   double dfPhi = 0.75;
		   double dfOmega = 2; // ASD = 1/2 = 0.5
		
		   //E70 weldtensile strength or 49 kgf/mm2 for METRIC
		   double dfFexx = 0.6*m_dfFEXX;
		   // stress1 and stress3 are the direct stresses of P and V spread over seams times
		   // thickness times length. stress2 and stress4 are moment stresses: V times e times a
		   // radial distance, over seams times Ip. stress2 takes cy and stress4 takes cx.
		   double stress1 =  P/(m_nNumberOfWeldSeams * m_dfWeldThickness * m_dfWeldLength);
		   double stress2 = V * e * cy / (m_nNumberOfWeldSeams * Ip);
		   double stress3 = V /(m_nNumberOfWeldSeams * m_dfWeldThickness * m_dfWeldLength);
		   double stress4 = V * e * cx / (m_nNumberOfWeldSeams * Ip);
		
		   // Pairs stress1 with stress2 and stress3 with stress4, then takes the square root of
		   // the sum of their squares. Example: pairs 3 plus 1 and 2 plus 1 give sqrt(16 + 9) = 5.
		   double fv = Math.Pow(Math.Pow(stress1 + stress2,2) + Math.Pow(stress3 + stress4,2),0.5);
		
		   AddReportLine(Prompts.Instance["JCheck_ElasticWeldNominalStressFormula"]);
		   string line = GenericString.Format(Prompts.Instance["JCheck_ElasticWeldNominalStressFormulaVals"], 
		                                      fv, stress1, stress2, stress3, stress4);
		   AddReportLine(line);
		
		   // The resultant is compared with phi times dfFexx under LRFD or with dfFexx over omega
		   // under ASD. With FEXX 490 those limits are 220.5 and 147.
		   if(m_CheckStandard == NAStandard.kLRFD)
		   {
			   AddReportLine(Prompts.Instance["JCheck_LRFD_ElasticWeldCheckFormula"]);
			   line = GenericString.Format(Prompts.Instance["JCheck_LRFD_ElasticWeldCheckFormulaVals"], 
		   			fv, dfPhi, dfFexx);
			   AddReportLine(line);
			   State |= m_Report.Inequality1_GR("Inequality_Stress", fv, 
			                                    dfPhi * dfFexx);
		   }
		   else
		   {
			   AddReportLine(Prompts.Instance["JCheck_ASD_ElasticWeldCheckFormula"]);
			   line = GenericString.Format(Prompts.Instance["JCheck_ASD_ElasticWeldCheckFormulaVals"], 
			                                      fv, dfFexx, dfOmega);
			   AddReportLine(line);
			   State |= m_Report.Inequality1_GR("Inequality_Stress", fv, 
			                                    dfFexx/dfOmega);
		   }
		   return State;
		}
		
		/// <summary>
		/// Elastic check for bracing under horizontal force H, vertical force V and moment M. Like
		/// the other elastic method it is not called by Check, and it divides by the identical
		/// object count and seam count.
		/// </summary>
		public CheckState CheckWeldStrength_ElasticMethod_Bracing(double H, double V, double M)
		{
		   CheckState State =  CheckState.kOK;
		
		   AddReportSection(Prompts.Instance["JCheck_WeldStrengthCheck"]);
		
		   double dfPhi = 0.75;
		   double dfOmega = 2; // ASD = 1/2 = 0.5
		
		   //E70 weldtensile strength or 49 kgf/mm2 for METRIC
		   double dfFexx = 0.6*m_dfFEXX;
		
		   //Moment of inertia of the weld, S = b*d^3/12
		   double wdth = m_dfWeldThickness;
		   // Second moment of one weld line about its mid-length: thickness times length cubed
		   // over 12. Example: thickness 6 and length 200 give 6 × 8,000,000 / 12 = 4,000,000.
		   double S = (wdth * Math.Pow(m_dfWeldLength,3)) / 12;
		   
		   double stress1 =  H/(m_nNumberOfIdenticalConnObjs * m_nNumberOfWeldSeams * m_dfWeldLength * wdth);
		   // Bending stress at the end of the line: M times 1000, divided by the counts times S,
		   // then times half the length. Example: M 10, one object, two seams, S 4,000,000 and
		   // length 200 give 10000 / 8,000,000 × 100 = 0.125.
		   double stress3 = 1000*M /(m_nNumberOfIdenticalConnObjs * m_nNumberOfWeldSeams * S) * 0.5 * m_dfWeldLength;
		   double stress4 = V /(m_nNumberOfIdenticalConnObjs * m_nNumberOfWeldSeams * m_dfWeldLength * wdth);
		
		   // The H and moment stresses add along one direction while V acts perpendicular to them,
		   // so the two are combined as a root sum of squares.
		   double fv = Math.Pow(Math.Pow(stress1 + stress3,2) + Math.Pow(stress4,2),0.5);
		
		   AddReportLine(Prompts.Instance["JCheck_ElasticWeldNominalStressFormula2"]);
		   string line = GenericString.Format(Prompts.Instance["JCheck_ElasticWeldNominalStressFormulaVals2"],
		                                      fv, stress1, stress3, stress4);
		   AddReportLine(line);
		
		   // Uses the same LRFD and ASD limits as the other elastic method.
		   if(m_CheckStandard == NAStandard.kLRFD)
		   {
			   AddReportLine(Prompts.Instance["JCheck_LRFD_ElasticWeldCheckFormula"]);
			   line = GenericString.Format(Prompts.Instance["JCheck_LRFD_ElasticWeldCheckFormulaVals"], 
		   			fv, dfPhi, dfFexx);
			   AddReportLine(line);
			   State |= m_Report.Inequality1_GR("Inequality_Stress", fv, 
			                                    dfPhi * dfFexx);
		   }
		   else
		   {
			   AddReportLine(Prompts.Instance["JCheck_ASD_ElasticWeldCheckFormula"]);
			   line = GenericString.Format(Prompts.Instance["JCheck_ASD_ElasticWeldCheckFormulaVals"], 
			                                      fv, dfFexx, dfOmega);
			   AddReportLine(line);
			   State |= m_Report.Inequality1_GR("Inequality_Stress", fv, 
			                                    dfFexx/dfOmega);
		   }
		   return State;
		}
		
		/// <summary>
		/// The radial distances and polar moment are used only by CheckWeldStrength_ElasticMethod
		/// and start at 0.
		/// </summary>
		public double cx
		{
			get{ return m_dfRadialDistanceOnX; }
			set{ m_dfRadialDistanceOnX = value; }
		}
		public double cy
		{
			get{ return m_dfRadialDistanceOnY; }
			set{ m_dfRadialDistanceOnY = value; }
		}
		public double Ip
		{
			get{ return m_dfPolarMoment; }
			set{ m_dfPolarMoment = value; }
		}
		/// <summary>
		/// Eccentricity multiplies V in both moment stress terms of the elastic method; left at 0,
		/// those terms vanish.
		/// </summary>
		public double e
		{
			get{ return m_dfWeldEccentricity; }
			set{ m_dfWeldEccentricity = value; }
		}
		/// <summary>
		/// Multiplies capacity in the multi-object formulas, divides the load in the bracing
		/// elastic stresses, and scales wsize in the additional thickness comparison.
		/// </summary>
		public int NumberOfIdenticalConnObjs
		{
			get{ return m_nNumberOfIdenticalConnObjs; }
			set{ m_nNumberOfIdenticalConnObjs = value; }
		}
		/// <summary>
		/// Used only by the bracing strength check, as a further multiplier on weld group capacity.
		/// </summary>
		public int NumberOfIdenticalConnObjsAdditional
		{
			get{ return m_nNumberOfIdenticalConnObjsAdditional; }
			set{ m_nNumberOfIdenticalConnObjsAdditional = value; }
		}
		/// <summary>
		/// When false, Check skips the maximum size section entirely.
		/// </summary>
		public bool doCheckMaxWeldSize
		{
			get{ return m_bCheckMaxWeldSize; }
			set{ m_bCheckMaxWeldSize = value; }
		}
		/// <summary>
		/// Selects the single-object formulas in CheckWeldStrength, which ignore the seam and
		/// object counts; the bracing and elastic checks do not read it.
		/// </summary>
		public bool StrengthCheck1Obj
		{
			get{ return m_bStrengthCheck1Obj; }
			set{ m_bStrengthCheck1Obj = value; }
		}
				

		private UnitFormattableString  GenericString
		{
			get{ return m_UnitFormattableString;}
		}
		/// <summary>
		/// Sections, subsections and paragraphs reach the report in call order, so the order in
		/// which the check methods are called sets the report's layout.
		/// </summary>
		private void  AddReportSection(string Line)
		{
			m_Report.AddSection(Line);
		}
		private void  AddReportSubSection(string Line)
		{
			m_Report.AddSubSection(Line);
		}
		private void  AddReportLine(string Line)
		{
			m_Report.AddParagraph(Line);
		}
		/// <summary>
		/// Returns 2 for the end plate and splice joint types and 1 otherwise. CheckWeldStrength
		/// calls it only for those same types, so there it always yields 2 and doubles wsize.
		/// </summary>
		private int getMinThick4AdditionalWeldCheck()
		{
			int nEnd = 1;
			if(   m_NAJoint == NAJoints.SingleSideEndPlate || m_NAJoint == NAJoints.DoubleSideEndPlate
		   	   || m_NAJoint == NAJoints.FrontPlateSplice || m_NAJoint == NAJoints.GableWallEndPlate
		   	   || m_NAJoint == NAJoints.MomentEndPlate)
		   	 nEnd=2;
		   	return nEnd;
		}
	}
}
