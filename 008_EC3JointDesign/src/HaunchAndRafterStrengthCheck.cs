/*
 * Checks the haunched end of a secondary beam against design forces and writes each step into a
 * joint design report. Check is the entry point. For the top haunch and then the bottom haunch,
 * when each is enabled, it runs VerifyConditions for thickness and angle limits, then CheckHaunch,
 * which gets its forces from ComputeHaunchDesignForces and compares the haunch flange force with a
 * resistance. CheckBeam then checks the beam web under the force each haunch passes into it.
 * Geometry, flags and StiffenerInspector are set through properties before Check, and every step's
 * CheckState is OR-ed into one result.
 */
using System;

namespace EC3JointDesign
{
	/// <summary>
	/// Keeps the geometry, materials and computed haunch forces in fields between calls, so the
	/// properties must be filled before Check and the force properties read after it.
	/// </summary>
	internal class HaunchAndRafterStrengthCheck
	{
		/// <summary>
		/// Wraps the UnitsManager given to the constructor; GenericString.Format uses it to put
		/// numbers into the report templates.
		/// </summary>
		private UnitFormattableString m_UnitFormattableString;
		/// <summary>
		/// Receives every chapter, section, paragraph and inequality result; Inequality also
		/// returns the CheckState that the check methods OR together.
		/// </summary>
		private JointDesignReport m_Report;
		private DesignSystem m_DesignSystem;
		private EC3Joints m_EC3Joint;
		
		/// <summary>
		/// Supplies H, tw, tf, R and W of the secondary beam, which every force and resistance
		/// formula here reads.
		/// </summary>
		private ProfileData profData_SecBeam;

		
		/// <summary>
		/// Set through SecBeamFlange; only passed on to Utils.getSectionPlasticModulus4Haunch as
		/// the beam flange size.
		/// </summary>
		private double m_dSecBeamFlange;            //<-- Sectional properties of secondary beam
		/// <summary>
		/// Set through SecBeamHeight; used for the summed web area and for the 600 height limit in
		/// the compression branch of CheckHaunch.
		/// </summary>
		private double m_dSecBeamHeight;            //<--
		/// <summary>
		/// Enters only the bottom-haunch branch of ComputeHaunchDesignForces, as half the column
		/// height projected by cos of AlphaBottom.
		/// </summary>
		private double m_dColumnHeight;             //<-- Column height
		
		/// <summary>
		/// Its Fy drives the haunch flange resistances and the plastic modulus term.
		/// </summary>
		private Material m_HaunchMaterial;                 //<-- Haunch beam material
		/// <summary>
		/// Its Fy and E drive the beam web checks; the shear resistance in CheckHaunch uses the
		/// lower Fy of this and the haunch material.
		/// </summary>
		private Material m_SecBeamMaterial;                //<-- Other beams material
		
		
		/// <summary>
		/// When false, Check skips the top haunch chapter entirely and the top force fields keep
		/// their starting values.
		/// </summary>
		private bool   m_bTopHaunch;                //<--
		private double m_dTopHaunchWeb;             //<-- Haunch sizes on top flange of the secondary beam
		private double m_dTopHaunchFlange;          //<--
		private double m_dTopHaunchHeight;          //<--
		private double m_dTopHaunchLength;          //<--
		private double m_dTopHaunchWidth;           //<--
		/// <summary>
		/// Angles are in radians: VerifyConditions converts them to degrees with 180/3.1415927, and
		/// the force formulas pass them straight to Math.Cos and Math.Sin.
		/// </summary>
		private double m_dAlphaTop;                 //<-- Angle beween top bean flange and main beam flange
		private double m_dBetaTop;                  //<-- Angle beween top bean flange and column flange
		
		/// <summary>
		/// When false, Check skips the bottom haunch chapter and the bottom force fields keep their
		/// starting values.
		/// </summary>
		private bool   m_bBottomHaunch;             //<--
		private double m_dBottomHaunchWeb;          //<-- Haunch sizes on bottom flange of the secondary beam
		private double m_dBottomHaunchFlange;       //<--
		private double m_dBottomHaunchHeight;       //<--
		private double m_dBottomHaunchLength;       //<--
		private double m_dBottomHaunchWidth;        //<--
		private double m_dAlphaBottom;              //<-- Angle beween bottom beam flange and main beam flange
		private double m_dBetaBottom;               //<-- Angle beween bottom beam flange and column flange
		
		/// <summary>
		/// Added to the haunch flange thickness in the flange-area term of every haunch resistance,
		/// so a zero value leaves only the flange itself.
		/// </summary>
		private double m_dAdditionalPlateThickness; //Additional plate thickness, near beam, for welding  
		/// <summary>
		/// Scaled by 2*sqrt(2) in CheckBeam's loaded length; the constructor sets it to 4 unless
		/// BeamWeldThickness overrides it.
		/// </summary>
		private double m_dBeamWeldThickness;        //Secondary beam weld thickness
		
		/// <summary>
		/// The six force fields are filled only by CheckHaunch, the top three for the top pass and
		/// the bottom three for the bottom pass.
		/// </summary>
		private double m_dFfHEd_sloped_top;         //Secondary beam to top haunch connection, sloped region, parallel to haunch
		private double m_dFfHEd_top;                //Secondary beam to top haunch connection, sloped region, transversal to haunch  
		private double m_dFfBEd_sloped_top;         //Top haunch flange design force
		private double m_dFfHEd_sloped_bottom;      //Secondary beam to bottom haunch connection, sloped region, parallel to haunch
		private double m_dFfHEd_bottom;             //Secondary beam to bottom haunch connection, sloped region, transversal to haunch 
		private double m_dFfBEd_sloped_bottom;      //Bottom haunch flange design force
		
		
		/// <summary>
		/// CheckBeam both reads stiffener resistances from this object and writes the web demand
		/// and resistance into it, so it must be assigned through StiffenerInspector before Check
		/// runs.
		/// </summary>
		private StiffenersStrengthCheck m_StiffenerInspector;

		
		//**************************************************************************/
        //    Constructors
        //**************************************************************************/
        public HaunchAndRafterStrengthCheck(EC3Joints _EC3Joint, UnitsManager UM, JointDesignReport Report, DesignSystem _DesignSystem, ProfileData _profData_SecBeam, Material _HaunchMaterial, Material _SecBeamMaterial)
		{
			m_EC3Joint = _EC3Joint;
			
			m_Report = Report;
			
			// Built once here, so every report value in this object is formatted with the same
			// UnitsManager.
			m_UnitFormattableString = new UnitFormattableString(UM);
			
			
			profData_SecBeam = _profData_SecBeam;
			
			m_DesignSystem = _DesignSystem;

			// With both flags false, Check runs only the beam web check until a caller enables a
			// haunch.
			m_bTopHaunch = false;
			m_bBottomHaunch = false;
			
			m_HaunchMaterial = _HaunchMaterial;
			m_SecBeamMaterial = _SecBeamMaterial;
			
			// Default weld throat used in CheckBeam's loaded length when the caller does not set
			// BeamWeldThickness.
			m_dBeamWeldThickness = 4;
			
			// Double.MaxValue marks a force as not computed; a haunch that is never checked keeps
			// this value in its property after Check.
			m_dFfHEd_sloped_top = Double.MaxValue;
			m_dFfHEd_top = Double.MaxValue;
			m_dFfBEd_sloped_top = Double.MaxValue; 
			m_dFfHEd_sloped_bottom = Double.MaxValue;    
			m_dFfHEd_bottom = Double.MaxValue;           
			m_dFfBEd_sloped_bottom = Double.MaxValue;    
			
		}
		
		
		//**************************************************************************/
        //   CheckState	Check()
        //**************************************************************************/
        public CheckState Check(double dM, double dN, double dV, double dN_proj)
		{
			// Each step's state is OR-ed into rc with |=, so a state raised by any step is kept in
			// the value returned.
			CheckState rc = CheckState.kOK;
			
			// Stays 0 when neither haunch exists, so CheckBeam then receives zero force, takes its
			// tension branch and uses the bottom haunch flange in the loaded length.
			double dFWbEd = 0;
			double dFWbEdTop = 0;
			
			
			// Runs VerifyConditions and CheckHaunch with the top angles and top haunch web and
			// flange sizes against the beam's tw and tf.
			if(m_bTopHaunch)
			{
				m_Report.AddChapter(Prompts.Instance["JCheck_Haunch_Top"]);
				rc |= VerifyConditions(m_dAlphaTop, m_dBetaTop, profData_SecBeam.tw, m_dTopHaunchWeb, profData_SecBeam.tf, m_dTopHaunchFlange);
				// dFWbEd is an out value that each haunch pass overwrites. When both haunches
				// exist, the bottom pass runs last, so the top force is kept in dFWbEdTop.
				rc |= CheckHaunch(dM, dN, dV, dN_proj, true, out dFWbEd); 
				dFWbEdTop = dFWbEd;
			}
			// Runs the bottom haunch pass after the top one, so its dFWbEd is the value left for
			// the final CheckBeam call.
			if(m_bBottomHaunch)
			{
				m_Report.AddChapter(Prompts.Instance["JCheck_Haunch_Bottom"]);
				rc |= VerifyConditions(m_dAlphaBottom, m_dBetaBottom, profData_SecBeam.tw, m_dBottomHaunchWeb, profData_SecBeam.tf, m_dBottomHaunchFlange);
				rc |= CheckHaunch(dM, dN, dV, dN_proj, false, out dFWbEd);
			}

		
			// Opens the beam chapter after the haunch chapters, so the web checks follow the
			// haunch results in the report.
			m_Report.AddChapter(Prompts.Instance["JCheck_Beam"]);
			// With both haunches the rafter web is checked under each haunch, top first.
			if(m_bTopHaunch && m_bBottomHaunch)
				rc |= CheckBeam(dM, dN, dV, dN_proj, dFWbEdTop, true);
			// bOnTop is true only when the top haunch is the only one. With a bottom haunch
			// present, dFWbEd last came from the bottom pass, so the bottom flange is used for the
			// loaded length.
			rc |= CheckBeam(dM, dN, dV, dN_proj, dFWbEd, m_bTopHaunch && !m_bBottomHaunch);

			
			return rc;
		}
		
		
		//**************************************************************************/
        //   Properties
        //**************************************************************************/
        private UnitFormattableString GenericString
		{
			// Short alias used by every formatted report line in the check methods.
			get
			{
				return m_UnitFormattableString;
			}
		}
		
		
		//**************************************************************************/
        //    void	AddReportSection()
        //**************************************************************************/
        private void AddReportSection(string Line)
		{
			m_Report.AddSection(Line);
        }
		
		
		//**************************************************************************/
        //   void	AddReportLine()
        //**************************************************************************/
        private void AddReportLine(string Line)
		{
			m_Report.AddParagraph(Line);
        }
		
		//**************************************************************************/
        //   void	AddReportsubSection()
        //**************************************************************************/
        private void AddReportSubSection(string Line)
		{
			m_Report.AddSubSection(Line);
        }
		
		//**************************************************************************/
        //   CheckState VerifyConditions()
        //**************************************************************************/
        private CheckState VerifyConditions(double dAlpha, double dBeta, double dTwb, double dTwh, double dTfb, 
											double dTfh)
		{
			// Adds three inequality checks to the report under one section and returns their OR-ed
			// state.
			CheckState rc = CheckState.kOK;

			
			AddReportSection(Prompts.Instance["JCheckBolts_Conditions"]);
			
			AddReportSubSection(Prompts.Instance["JCheck_Haunch_Conditions1"]);
			AddReportLine(Prompts.Instance["JCheck_Haunch_Conditions1_Formula"]);
			// Compares the beam web thickness with the haunch web thickness passed in for this
			// haunch.
			rc |= m_Report.Inequality("Inequality_Distance", dTwb, dTwh);
			
			
			AddReportSubSection(Prompts.Instance["JCheck_Haunch_Conditions2"]);
			AddReportLine(Prompts.Instance["JCheck_Haunch_Conditions2_Formula"]);
			// Compares the beam flange thickness with the haunch flange thickness in the same way.
			rc |= m_Report.Inequality("Inequality_Distance", dTfb, dTfh);
			
			
			AddReportSubSection(Prompts.Instance["JCheck_Haunch_Conditions2"]);
			AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Haunch_Conditions3_Formula"],45.0));
			AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Haunch_Conditions3_Formula_Extended"],
				        dBeta * 180/3.1415927, dAlpha * 180/3.1415927, 45.0));
			// Compares the angle difference, converted from radians to degrees, with 45. For
			// example, beta 0.5236 and alpha 0 give about 30 degrees against the 45 limit; the
			// order of the two angles does not matter because of Math.Abs.
			rc |= m_Report.Inequality("Inequality_Angle", Math.Abs(dBeta - dAlpha) * 180/3.1415927, 45);
			
		
			return rc;
		}
		
		//**************************************************************************/
        //   CheckState CheckHaunch()
        //**************************************************************************/
        private CheckState CheckHaunch(double dM, double dN, double dV, double dN_proj, bool bOnTop, out double dFWbEd)
		{
			
			CheckState rc = CheckState.kOK;
			// The out call must assign gammaM0, so the starting value of 1 never reaches the
			// formulas.
			double gammaM0 = 1;
			
			Utils.getPartialSafetyFactors("gammaM0", out  gammaM0);
			
			double dFfBEd;       
			double dMEdHaunch;   
			double dFfHEd;       
			double dFfHEd_sloped;
			double dFfBEd_sloped;
			
			// Fills every force for the chosen haunch; dFWbEd goes straight back to Check through
			// the out parameter, unchanged by the rest of this method.
			ComputeHaunchDesignForces(dM, dN, dV, dN_proj, bOnTop, out dFfBEd, out dFfBEd_sloped, out dMEdHaunch, out dFfHEd, out dFfHEd_sloped, out dFWbEd);
			
			// Stores the forces of the haunch just computed so the matching properties expose them
			// after Check; the other haunch's fields stay untouched.
			if(bOnTop)
			{
				m_dFfHEd_sloped_top = dFfHEd_sloped;
				m_dFfHEd_top = dFfHEd;
				m_dFfBEd_sloped_top = dFfBEd_sloped;
			}
			else{
				m_dFfHEd_sloped_bottom = dFfHEd_sloped;
				m_dFfHEd_bottom = dFfHEd;
				m_dFfBEd_sloped_bottom = dFfBEd_sloped;
			}
			
			// (EC3 1-8, Exp. 6.19a)

			
			if(dFfHEd < 0 || Math.Abs(dFfHEd) < 1e-6)
			{		
				// A negative force, or one within 1e-6 of zero, takes the tension branch. Only its
				// magnitude is compared, so -120 is reported and checked as 120.
				dFfHEd = Math.Abs(dFfHEd);
				
				AddReportSection(Prompts.Instance["JCheck_Haunch_Tension"]);
				
				double dRefHeight = 0;
				double dWebArea = 0;
				double dW_ultimate = 0;
				double dFcHEd = 0;
				
				// && binds tighter than ||, so the full two-haunch height is used whenever the
				// other haunch also exists. Otherwise the height runs from this haunch's flange
				// centre to mid beam flange. For example, H 400, alpha 0, tf 10, bottom haunch
				// height 300 and flange 12 give 400 - 5 + 294 = 689.
				if(!bOnTop && m_bTopHaunch || bOnTop && m_bBottomHaunch)
				{
			       dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaBottom) + (m_dBottomHaunchHeight - m_dBottomHaunchFlange/2) + (m_dTopHaunchHeight - m_dTopHaunchFlange/2);
				}
				else if(!bOnTop)
				{
				   dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaBottom) - profData_SecBeam.tf/2 + (m_dBottomHaunchHeight - m_dBottomHaunchFlange/2);
				}
				else
				{
                   dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaTop) - profData_SecBeam.tf/2 + (m_dTopHaunchHeight - m_dTopHaunchFlange/2);
				}
				
				// Sums the beam web with both haunch webs; a haunch whose height or web was never
				// set adds zero, since numeric fields start at 0.
				dWebArea = m_dSecBeamHeight*profData_SecBeam.tw + m_dTopHaunchHeight*m_dTopHaunchWeb + m_dBottomHaunchHeight*m_dBottomHaunchWeb;
				// Plastic shear resistance Fy*A/(gammaM0*sqrt(3)), using the lower yield strength
				// of the haunch and beam materials.
				dW_ultimate = Math.Min(m_HaunchMaterial.Fy, m_SecBeamMaterial.Fy)*dWebArea/(gammaM0*Math.Sqrt(3));
				
				// Shear reduction factor 1 - (2V/Vpl - 1)^2, divided by gammaM0. With V at 0.75 of
				// Vpl and gammaM0 1, (1.5 - 1)^2 = 0.25 gives k = 0.75.
				double k = Math.Abs((1 - Math.Pow(2*dV/dW_ultimate - 1, 2))/gammaM0);
				
				// At or below half the shear resistance, with equality judged by Utils.Equals, the
				// reduction is dropped and k becomes 1; the report line names which variant
				// applied.
				if(dV < 0.5*dW_ultimate  || Utils.Equals(dV, 0.5*dW_ultimate))
				{
					k = 1;
					AddReportLine(Prompts.Instance["JCheckCope_Variant1_Formula"]);
					AddReportLine(""); 
				}
				else { AddReportLine(Prompts.Instance["JCheckCope_Variant2_Formula"]);
					AddReportLine(""); 
				}
				
				AddReportLine(Prompts.Instance["JCheck_Haunch_Tension_Formula"]);
				AddReportLine(Prompts.Instance["JCheck_Haunch_Tension_Formula_Extended"]);
				
				double dWpl = 0;
				
				if(!bOnTop)
				{
					// The /1000 here and the 1000* in the next step cancel, so the first
					// resistance term is k*Fy*Wpl/(h - tf) with the plastic modulus from Utils.
					dWpl = k*m_HaunchMaterial.Fy/1000*Utils.getSectionPlasticModulus4Haunch(m_dSecBeamFlange, profData_SecBeam.tw, m_dSecBeamHeight, 
										profData_SecBeam.W,m_dBottomHaunchFlange, m_dBottomHaunchWeb, m_dBottomHaunchHeight, 
										m_dBottomHaunchWidth);
					
					// Takes the smaller of the bending-derived force and the flange yield force
					// (tf + plate)*b*Fy. For example, flange 12, plate 0, width 150 and Fy 235
					// give 423000 for the second term.
					dFcHEd = Math.Min(1000*dWpl/(dRefHeight - m_dBottomHaunchFlange), (m_dBottomHaunchFlange + m_dAdditionalPlateThickness)*m_dBottomHaunchWidth*m_HaunchMaterial.Fy);
				
					AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Haunch_Compression_FormulaExtended1_Vals"],
										dFfHEd, dWpl, dRefHeight, m_dBottomHaunchFlange, m_dBottomHaunchFlange, 
											m_dAdditionalPlateThickness, m_dBottomHaunchWidth,m_HaunchMaterial.Fy));
				}
				else
				{
					dWpl = k*m_HaunchMaterial.Fy/1000*Utils.getSectionPlasticModulus4Haunch(m_dSecBeamFlange, profData_SecBeam.tw, m_dSecBeamHeight, 
										profData_SecBeam.W,m_dTopHaunchFlange, m_dTopHaunchWeb, m_dTopHaunchHeight, 
										m_dTopHaunchWidth);

					dFcHEd = Math.Min(1000*dWpl/(dRefHeight - m_dTopHaunchFlange), (m_dTopHaunchFlange + m_dAdditionalPlateThickness)*m_dTopHaunchWidth*m_HaunchMaterial.Fy);
					
					AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Haunch_Compression_FormulaExtended1_Vals"],
										dFfHEd, dWpl, dRefHeight, m_dTopHaunchFlange, m_dTopHaunchFlange, 
											m_dAdditionalPlateThickness, m_dTopHaunchWidth, m_HaunchMaterial.Fy));
				}
				
				// The magnitude of the haunch force must not exceed the chosen resistance; the
				// result joins rc.
				rc |= m_Report.Inequality("Inequality_Force", dFfHEd, dFcHEd);

			}
			else
			{
				
				// Positive forces above 1e-6 reach this branch, which uses the same lever arm and
				// shear reduction as the tension branch but a height-dependent flange term.
				AddReportSection(Prompts.Instance["JCheck_Haunch_Compression"]);
				
				bool b_IfHeightsSum_LT_600 = true;
				// The haunch height plus beam height is tested against 600. For example, 400 + 250
				// = 650 exceeds it and selects the second formula, whose flange term is divided by
				// 0.8.
				if(!bOnTop && m_dBottomHaunchHeight+m_dSecBeamHeight > 600 || bOnTop && m_dTopHaunchHeight+m_dSecBeamHeight > 600)
				{
					b_IfHeightsSum_LT_600 = false;
				}
				
				double dRefHeight = 0;
				// Same reference height choice as in the tension branch, with the same && over ||
				// precedence.
				if(!bOnTop && m_bTopHaunch || bOnTop && m_bBottomHaunch)
				{
			       dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaBottom) + (m_dBottomHaunchHeight - m_dBottomHaunchFlange/2) + (m_dTopHaunchHeight - m_dTopHaunchFlange/2);
				}
				else if(!bOnTop)
				{
				   dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaBottom) - profData_SecBeam.tf/2 + (m_dBottomHaunchHeight - m_dBottomHaunchFlange/2);
				}
				else
				{
                   dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaTop) - profData_SecBeam.tf/2 + (m_dTopHaunchHeight - m_dTopHaunchFlange/2);
				}
				
				double dWebArea = m_dSecBeamHeight*profData_SecBeam.tw + m_dTopHaunchHeight*m_dTopHaunchWeb + m_dBottomHaunchHeight*m_dBottomHaunchWeb;
				double dW_ultimate = Math.Min(m_HaunchMaterial.Fy, m_SecBeamMaterial.Fy)*dWebArea/(gammaM0*Math.Sqrt(3));
				
				// Same shear reduction expression as the tension branch but without Math.Abs; it
				// is replaced by 1 whenever V is at most half the shear resistance.
				double k = (1 - Math.Pow(2*dV/dW_ultimate - 1, 2))/gammaM0;
				
				if(dV < 0.5*dW_ultimate  || Utils.Equals(dV, 0.5*dW_ultimate))
				{
					k = 1;
					AddReportLine(Prompts.Instance["JCheckCope_Variant1_Formula"]);
					AddReportLine(""); 
				}
				else { AddReportLine(Prompts.Instance["JCheckCope_Variant2_Formula"]);
					AddReportLine(""); 
				}
				
				AddReportLine(Prompts.Instance["JCheck_Haunch_Compression_Formula"]);
				
				double dWpl = 0;
				double dFcHEd = 0;
				
				
				// Height sums up to 600 use the flange yield force as it is; larger sums go to the
				// else branch.
				if(b_IfHeightsSum_LT_600)
				{
					AddReportLine(Prompts.Instance["JCheck_Haunch_Compression_FormulaExtended1"]);

					if(!bOnTop)
					{
						dWpl = k*m_HaunchMaterial.Fy/1000*Utils.getSectionPlasticModulus4Haunch(m_dSecBeamFlange, profData_SecBeam.tw, m_dSecBeamHeight, 
											profData_SecBeam.W, m_dBottomHaunchFlange, m_dBottomHaunchWeb, m_dBottomHaunchHeight, 
											m_dBottomHaunchWidth);
						
						dFcHEd = Math.Min(1000*dWpl/(dRefHeight - m_dBottomHaunchFlange), (m_dBottomHaunchFlange + m_dAdditionalPlateThickness)*m_dBottomHaunchWidth*m_HaunchMaterial.Fy);
					
						AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Haunch_Compression_FormulaExtended1_Vals"],
										    dFfHEd, dWpl, dRefHeight, m_dBottomHaunchFlange, m_dBottomHaunchFlange, 
											m_dAdditionalPlateThickness, m_dBottomHaunchWidth, m_HaunchMaterial.Fy));
					}
					else
					{
						dWpl = k*m_HaunchMaterial.Fy/1000*Utils.getSectionPlasticModulus4Haunch(m_dSecBeamFlange, profData_SecBeam.tw, m_dSecBeamHeight, 
										    profData_SecBeam.W, m_dTopHaunchFlange, m_dTopHaunchWeb, m_dTopHaunchHeight, 
										    m_dTopHaunchWidth);

						dFcHEd = Math.Min(1000*dWpl/(dRefHeight - m_dTopHaunchFlange), (m_dTopHaunchFlange + m_dAdditionalPlateThickness)*m_dTopHaunchWidth*m_HaunchMaterial.Fy);
					
						AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Haunch_Compression_FormulaExtended1_Vals"],
										    dFfHEd, dWpl, dRefHeight, m_dTopHaunchFlange, m_dTopHaunchFlange, 
											m_dAdditionalPlateThickness, m_dTopHaunchWidth, m_HaunchMaterial.Fy));
					}
				}
				else
				{
					AddReportLine(Prompts.Instance["JCheck_Haunch_Compression_FormulaExtended2"]);

					if(!bOnTop)
					{
						dWpl = k*m_HaunchMaterial.Fy/1000*Utils.getSectionPlasticModulus4Haunch(m_dSecBeamFlange, profData_SecBeam.tw, m_dSecBeamHeight, 
											profData_SecBeam.W, m_dBottomHaunchFlange, m_dBottomHaunchWeb, m_dBottomHaunchHeight, 
											m_dBottomHaunchWidth);
						
						// Dividing the flange term by 0.8 raises it by a quarter, so 423000
						// becomes 528750; the bending-derived term is the same as in the first
						// formula.
						dFcHEd = Math.Min(1000*dWpl/(dRefHeight - m_dBottomHaunchFlange), (m_dBottomHaunchFlange + m_dAdditionalPlateThickness)*m_dBottomHaunchWidth*m_HaunchMaterial.Fy/0.8);
					
						AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Haunch_Compression_FormulaExtended2_Vals"],
										    dFfHEd, dWpl, dRefHeight, m_dBottomHaunchFlange, m_dBottomHaunchFlange, 
											m_dAdditionalPlateThickness, m_dBottomHaunchWidth, m_HaunchMaterial.Fy));
					}
					else
					{
						dWpl = k*m_HaunchMaterial.Fy/1000*Utils.getSectionPlasticModulus4Haunch(m_dSecBeamFlange, profData_SecBeam.tw, m_dSecBeamHeight, 
										    profData_SecBeam.W, m_dTopHaunchFlange, m_dTopHaunchWeb, m_dTopHaunchHeight, 
										    m_dTopHaunchWidth);

						dFcHEd = Math.Min(1000*dWpl/(dRefHeight - m_dTopHaunchFlange), (m_dTopHaunchFlange + m_dAdditionalPlateThickness)*m_dTopHaunchWidth*m_HaunchMaterial.Fy/0.8);
					
						AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Haunch_Compression_FormulaExtended2_Vals"],
										    dFfHEd, dWpl, dRefHeight, m_dTopHaunchFlange, m_dTopHaunchFlange, 
											m_dAdditionalPlateThickness, m_dTopHaunchWidth, m_HaunchMaterial.Fy));
					}
				}

				// As in tension, the haunch force must not exceed the smaller resistance term.
				rc |= m_Report.Inequality("Inequality_Force", dFfHEd, dFcHEd);

			}
			
			return rc;
					
		}
		
		//**************************************************************************/
        //   CheckState CheckBeam()
        //**************************************************************************/
        private CheckState CheckBeam(double dM, double dN, double dV, double dN_proj, double dFWbEd, bool bOnTop)
		{	
			// Checks the beam web under the concentrated haunch force: a negative dFWbEd is
			// treated as compression with a buckling reduction, anything else as tension.
			CheckState rc = CheckState.kOK;
			
			double gammaM0 = 1;
			double gammaM1 = 1;
			
			Utils.getPartialSafetyFactors("gammaM0", out gammaM0);
			Utils.getPartialSafetyFactors("gammaM1", out gammaM1);
			
			// Effective loaded length: haunch flange plus 2*sqrt(2) times the weld thickness plus
			// tf + R. For example, flange 12, weld 4, tf 10, R 15 give 12 + 11.31 + 25 = 48.31.
			double dLW = 0;
			
			// The effective loaded length uses the flange of the haunch whose force dFWbEd is.
			if(bOnTop)
			{
				dLW = m_dTopHaunchFlange + 2*Math.Sqrt(2)*m_dBeamWeldThickness + (profData_SecBeam.tf + profData_SecBeam.R);
			}
			else{
				dLW = m_dBottomHaunchFlange + 2*Math.Sqrt(2)*m_dBeamWeldThickness + (profData_SecBeam.tf + profData_SecBeam.R);
			}
			
			// Web area is taken as full beam height times web thickness, not clear depth.
			double dWebArea = profData_SecBeam.H*profData_SecBeam.tw;
			
			// Interaction factor 1/sqrt(1 + 1.3(Lw*tw/A)^2). With Lw 48.31, tw 8 and H 400, the
			// ratio is 0.1208, and 1.3 times its square is 0.019, giving beta of about 0.991.
			double dBeta = 1/Math.Sqrt(1 + 1.3*Math.Pow(dLW*profData_SecBeam.tw/dWebArea, 2));
			
			// Clear web depth between root radii, used only in the slenderness below.
			double dDw = profData_SecBeam.H - 2*(profData_SecBeam.tf + profData_SecBeam.R);
			// Web slenderness from loaded length, clear depth, Fy, E and tw squared; larger values
			// mean a more slender web.
			double dLambdaBar = 0.932*Math.Sqrt(dLW*dDw*m_SecBeamMaterial.Fy/(m_SecBeamMaterial.E*Math.Pow(profData_SecBeam.tw,2)));
			double dRho = 1;
			
			// Up to 0.72 there is no buckling reduction. Above it, rho is (lambda - 0.2)/lambda^2;
			// for example, lambda 1.0 gives 0.8.
			if(dLambdaBar > 0.72)
			{
				dRho = (dLambdaBar - 0.2)/Math.Pow(dLambdaBar, 2);
			}
			
			double dFWbRd = 0;             
			
			string sTmp1, sTmp2, sTmp3, sTmp4;
			
			// Negative dFWbEd is handled as compression; its magnitude is used from here on, and
			// the stiffener inspector receives the positive value.
			if(dFWbEd < 0)
			{
				dFWbEd = Math.Abs((dFWbEd));
				// Resistance is the lower of the yield term with gammaM0 and the rho-reduced term
				// with gammaM1; the literal 1 is kept as a factor so it shows in the report
				// values.
				dFWbRd = Math.Min(dBeta*1*dLW*profData_SecBeam.tw*m_SecBeamMaterial.Fy/gammaM0, dBeta*1*dRho*dLW*profData_SecBeam.tw*m_SecBeamMaterial.Fy/gammaM1);
				
				// Hands demand and resistance to the stiffener checker before any stiffener
				// contribution is added, so it sees the web resistance alone.
				m_StiffenerInspector.FcWbEd = dFWbEd;
				m_StiffenerInspector.FcWbRd = dFWbRd;
				
				AddReportSection(Prompts.Instance["JCheck_Beam_Compression"]);				
				AddReportLine(Prompts.Instance["JCheck_Beam_Compression_Formula"]); 
				
				
				// The stiffener contribution is added only when demand exceeds the web resistance,
				// rafter stiffeners are enabled and their compression resistance is at least 1e-6.
				// Otherwise the plain formula is reported.
				if(dFWbEd < dFWbRd || dFWbRd == dFWbEd || !StiffenerInspector.Stiffeners.bRaftStiff || m_StiffenerInspector.FcRaftStRd< 1e-6)
				{
					AddReportLine(Prompts.Instance["JCheck_Beam_Compression_Formula_Extended"]);
				    AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Beam_Compression_Formula_Vals"], dFWbEd,
					        								dBeta, 1, dLW, profData_SecBeam.tw, m_SecBeamMaterial.Fy, gammaM0,
					        								dBeta, 1, dRho, dLW, profData_SecBeam.tw, m_SecBeamMaterial.Fy, gammaM1));
				}
				else
				{
					// The stiffener influence is appended to the same two report lines rather than
					// written as separate lines.
					sTmp1 = Prompts.Instance["JCheck_Beam_Compression_Formula_Extended"];
					sTmp2 = GenericString.Format(Prompts.Instance["JCheck_Beam_Compression_Formula_Vals"], dFWbEd,
					        								dBeta, 1, dLW, profData_SecBeam.tw, m_SecBeamMaterial.Fy, gammaM0,
					        								dBeta, 1, dRho, dLW, profData_SecBeam.tw, m_SecBeamMaterial.Fy, gammaM1);
					sTmp3 = " " +  Prompts.Instance["JCheck_RaftStiff_Compression_Influence"];
					sTmp4 = " " +  GenericString.Format(Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"], m_StiffenerInspector.FcRaftStRd);
					
					sTmp1 += sTmp3;
					sTmp2 += sTmp4;
					
					AddReportLine(sTmp1);
				    AddReportLine(sTmp2);
				    
				    // The final inequality then compares the demand with web resistance plus
				    // stiffener compression resistance.
				    dFWbRd += m_StiffenerInspector.FcRaftStRd;
				}
			}
			else
			{
				// Tension resistance is the plain yield term over the loaded length, with no beta
				// or rho reduction.
				dFWbRd = dLW*profData_SecBeam.tw*m_SecBeamMaterial.Fy/gammaM0;
				
				// Tension values go into separate inspector properties from the compression ones.
				m_StiffenerInspector.FtWbEd = dFWbEd;
				m_StiffenerInspector.FtWbRd = dFWbRd;
			
				AddReportSection(Prompts.Instance["JCheck_Beam_Tension"]);				
				AddReportLine(Prompts.Instance["JCheck_Beam_Tension_Formula"]); 

				// Same rule as in compression, but using the stiffener tension resistance
				// FtRaftStRd.
				if(dFWbEd < dFWbRd || dFWbRd == dFWbEd || !StiffenerInspector.Stiffeners.bRaftStiff || m_StiffenerInspector.FtRaftStRd < 1e-6)
				{
					AddReportLine(Prompts.Instance["JCheck_Beam_Tension_Formula_Extended"]);
					AddReportLine(GenericString.Format(Prompts.Instance["JCheck_Beam_Tension_Formula_Vals"],
						         						dFWbEd, dLW, profData_SecBeam.tw, m_SecBeamMaterial.Fy,gammaM0));   
				}
				else
				{
					sTmp1 = Prompts.Instance["JCheck_Beam_Tension_Formula_Extended"];
					sTmp2 = GenericString.Format(Prompts.Instance["JCheck_Beam_Tension_Formula_Vals"],
						         						dFWbEd, dLW, profData_SecBeam.tw, m_SecBeamMaterial.Fy,gammaM0);
					sTmp3 = " " +  Prompts.Instance["JCheck_RaftStiff_Tension_Influence"];
					sTmp4 = " " +  GenericString.Format(Prompts.Instance["JCheck_CompressionStiff_Influence_Formula_Vals"], m_StiffenerInspector.FtRaftStRd);
					
					sTmp1 += sTmp3;
					sTmp2 += sTmp4;
					
					AddReportLine(sTmp1);
				    AddReportLine(sTmp2);

					// The tension resistance is raised by the stiffener tension contribution
					// before the final comparison.
					dFWbRd += m_StiffenerInspector.FtRaftStRd;
				}
			}
			
			
			// Compares the demand with the final resistance, including any stiffener contribution
			// added above.
			rc |= m_Report.Inequality("Inequality_Force", dFWbEd, dFWbRd);
		
		    return rc;
		}
		
		//**************************************************************************/
        //   void ComputeHaunchDesignForces()
        //**************************************************************************/
        private void ComputeHaunchDesignForces(double dM, double dN, double dV, double dN_proj, bool bOnTop,out double dFfBEd, out double dFfBEd_sloped,
		                                       out double dMEdHaunch, out double dFfHEd, out double dFfHEd_sloped, out double dFWbEd)
		{
			// Splits the joint moment and axial force into flange forces for one haunch. The
			// moment term is 1000*dM divided by a depth; half of dN or dN_proj is subtracted on
			// the bottom side and added on the top side.
			double dRefHeight = 0;
			
			if(!bOnTop)
			{
            	// compression and shear acting on secondary beam cross section, at the cross section corresponding to the end of bottom haunch
            	dFfBEd = 1000*dM/profData_SecBeam.H - dN/2;
            	// Divides by the bottom haunch length plus half the column height projected by cos
            	// of AlphaBottom.
            	dMEdHaunch = dM - dV/(m_dBottomHaunchLength + m_dColumnHeight/(2*Math.Cos(m_dAlphaBottom)));

	            // tension acting on bottom haunch
				
				dRefHeight = 0;
	            if(!m_bTopHaunch)
				{
					// Without a top haunch the lever arm runs from the bottom haunch flange centre
					// to mid top beam flange; with both, it spans between the two haunch flange
					// centres.
					dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaBottom) - profData_SecBeam.tf/2 + (m_dBottomHaunchHeight - m_dBottomHaunchFlange/2);
				}
				else
				{
						dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaBottom) + (m_dBottomHaunchHeight - m_dBottomHaunchFlange/2) + (m_dTopHaunchHeight - m_dTopHaunchFlange/2);
				}
	            // For example, dM 100, lever arm 500 and dN_proj 0 give 1000*100/500 = 200. A
	            // negative result later sends CheckHaunch to its tension branch.
	            dFfHEd = 1000*dM/dRefHeight - dN_proj/2;

	            // Dividing by cos of beta gives the force along the sloped haunch flange; with
	            // beta 0.5236 (cos 0.866), 200 becomes about 230.9.
	            dFfHEd_sloped = dFfHEd/Math.Cos(m_dBetaBottom);

				 // this forse acts normaly on beam flange/haunch weld

				 dFWbEd = dFfHEd_sloped*Math.Sin(Math.Abs(m_dBetaBottom - m_dAlphaBottom));

	            // the resting part of the normal forse added to the compression

	            dFfBEd_sloped = dFfBEd - dFfHEd_sloped*Math.Cos(m_dBetaBottom - m_dAlphaBottom);
			
			}
			else
			{
				// compression and shear acting on top haunch cross section, end of top haunch
            	dFfBEd = 1000*dM/profData_SecBeam.H + dN/2;
            	dMEdHaunch = dM - dV/(m_dBottomHaunchLength);

	            // force acting on top haunch
	            dRefHeight = 0;
				// The top pass uses the same two lever-arm cases as the bottom pass, keyed on
				// whether a bottom haunch exists.
				if(!m_bBottomHaunch)
				{
					dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaTop) - profData_SecBeam.tf/2 + (m_dTopHaunchHeight - m_dTopHaunchFlange/2);
				}
				else
				{
						dRefHeight = profData_SecBeam.H/Math.Cos(m_dAlphaBottom) + (m_dBottomHaunchHeight - m_dBottomHaunchFlange/2) + (m_dTopHaunchHeight - m_dTopHaunchFlange/2);
				}
				// Adds half the projected axial force instead of subtracting it, mirroring the
				// bottom branch.
				dFfHEd = 1000*dM/dRefHeight + dN_proj/2;

	            // For the top haunch, the sloped force and its split into normal and along-flange
	            // parts follow the same steps as the bottom branch, but with the top angles.
	            dFfHEd_sloped = dFfHEd/Math.Cos(m_dBetaTop);

				 // this forse acts normaly on beam flange/haunch weld

				 dFWbEd = dFfHEd_sloped*Math.Sin(Math.Abs(m_dBetaTop - m_dAlphaTop));

	            // the resting part of the normal forse added to the compression

	            dFfBEd_sloped = dFfBEd - dFfHEd_sloped*Math.Cos(m_dBetaTop - m_dAlphaTop);
			
			
			}

		}
		
		#region Properties & Methods
		//**************************************************************************/
        //    Properties
        //**************************************************************************/
        public double SecBeamFlange
		{
			// Passed unchanged into the plastic modulus calculation; no validation is done on set.
			get { return m_dSecBeamFlange; }
			set { m_dSecBeamFlange = value; }
		}
		
		//**************************************************************************/
        //    void	SecBeamHeight
        //**************************************************************************/
        public double SecBeamHeight
		{
			get { return m_dSecBeamHeight; }
			set { m_dSecBeamHeight = value; }
		}
		
		//**************************************************************************/
        //    void	ColumnHeight
        //**************************************************************************/
        public double ColumnHeight
		{
			get { return m_dColumnHeight; }
			set { m_dColumnHeight = value; }
		}
		
		//**************************************************************************/
        //    void	TopHaunch
        //**************************************************************************/
        public bool TopHaunch
		{
			// Enables or disables the top haunch pass in Check; the top geometry fields are read
			// only when it is true, except in the shared two-haunch height formulas.
			get { return m_bTopHaunch; }
			set { m_bTopHaunch = value; }
		}
		
		//**************************************************************************/
        //    void	TopHaunchWeb
        //**************************************************************************/
        public double TopHaunchWeb
		{
			get { return m_dTopHaunchWeb; }
			set { m_dTopHaunchWeb = value; }
		}
		
		//**************************************************************************/
        //    void	TopHaunchFlange
        //**************************************************************************/
        public double TopHaunchFlange
		{
			get { return m_dTopHaunchFlange; }
			set { m_dTopHaunchFlange = value; }
		}
		
		//**************************************************************************/
        //    void	TopHaunchHeight
        //**************************************************************************/
        public double TopHaunchHeight
		{
			get { return m_dTopHaunchHeight; }
			set { m_dTopHaunchHeight = value; }
		}
		
		//**************************************************************************/
        //    void	TopHaunchLength
        //**************************************************************************/
        public double TopHaunchLength
		{
			get { return m_dTopHaunchLength; }
			set { m_dTopHaunchLength = value; }
		}
		
		//**************************************************************************/
        //    void	TopHaunchWidth
        //**************************************************************************/
        public double TopHaunchWidth
		{
			get { return m_dTopHaunchWidth; }
			set { m_dTopHaunchWidth = value; }
		}
		
		//**************************************************************************/
        //    void	AlphaTop
        //**************************************************************************/
        public double AlphaTop
		{
			// Expected in radians, matching the conversions in VerifyConditions and the
			// trigonometry in ComputeHaunchDesignForces.
			get { return m_dAlphaTop; }
			set { m_dAlphaTop = value; }
		}
		
		//**************************************************************************/
        //    void	BetaTop
        //**************************************************************************/
        public double BetaTop
		{
			get { return m_dBetaTop; }
			set { m_dBetaTop = value; }
		}

		//**************************************************************************/
        //    void	BottomHaunch
        //**************************************************************************/
        public bool BottomHaunch
		{
			// Also decides which flange CheckBeam uses when only one haunch exists.
			get { return m_bBottomHaunch; }
			set { m_bBottomHaunch = value; }
		}
		
		//**************************************************************************/
        //    void	BottomHaunchWeb
        //**************************************************************************/
        public double BottomHaunchWeb
		{
			get { return m_dBottomHaunchWeb; }
			set { m_dBottomHaunchWeb = value; }
		}
		
		//**************************************************************************/
        //    void	BottomHaunchFlange
        //**************************************************************************/
        public double BottomHaunchFlange
		{
			get { return m_dBottomHaunchFlange; }
			set { m_dBottomHaunchFlange = value; }
		}
		
		//**************************************************************************/
        //    void	BottomHaunchHeight
        //**************************************************************************/
        public double BottomHaunchHeight
		{
			get { return m_dBottomHaunchHeight; }
			set { m_dBottomHaunchHeight = value; }
		}
		
		//**************************************************************************/
        //    void	BottomHaunchLength
        //**************************************************************************/
        public double BottomHaunchLength
		{
			get { return m_dBottomHaunchLength; }
			set { m_dBottomHaunchLength = value; }
		}
		
		//**************************************************************************/
        //    void	BottomHaunchWidth
        //**************************************************************************/
        public double BottomHaunchWidth
		{
			get { return m_dBottomHaunchWidth; }
			set { m_dBottomHaunchWidth = value; }
		}
		
		//**************************************************************************/
        //    void	AlphaBottom
        //**************************************************************************/
        public double AlphaBottom
		{
			get { return m_dAlphaBottom; }
			set { m_dAlphaBottom = value; }
		}
		
		//**************************************************************************/
        //    void	BetaBottom
        //**************************************************************************/
        public double BetaBottom
		{
			get { return m_dBetaBottom; }
			set { m_dBetaBottom = value; }
		}

		//**************************************************************************/
        //    void	AdditionalPlateThickness
        //**************************************************************************/
        public double AdditionalPlateThickness
		{
			// Zero is allowed and simply drops the plate from the flange yield term.
			get { return m_dAdditionalPlateThickness; }
			set { m_dAdditionalPlateThickness = value; }
		}

		//**************************************************************************/
        //    void	BeamWeldThickness
        //**************************************************************************/
        public double BeamWeldThickness
		{
			// Replaces the constructor default of 4 used in the loaded length.
			get { return m_dBeamWeldThickness; }
			set { m_dBeamWeldThickness = value; }
		}
		
		//**************************************************************************/
        //    void	FfHEd_sloped_top
        //**************************************************************************/
        public double FfHEd_sloped_top
		{
			// Returns Double.MaxValue until a top haunch pass has run in Check.
			get { return m_dFfHEd_sloped_top; }
			set { m_dFfHEd_sloped_top = value; }
		}

		//**************************************************************************/
        //    void	FfHEd_top
        //**************************************************************************/
        public double FfHEd_top
		{
			get { return m_dFfHEd_top; }
			set { m_dFfHEd_top = value; }
		}

		//**************************************************************************/
        //    void	FfBEd_sloped_top
        //**************************************************************************/
        public double FfBEd_sloped_top
		{
			get { return m_dFfBEd_sloped_top; }
			set { m_dFfBEd_sloped_top = value; }
		}

		//**************************************************************************/
        //    void	FfHEd_sloped_bottom
        //**************************************************************************/
        public double FfHEd_sloped_bottom
		{
			// Returns Double.MaxValue until a bottom haunch pass has run in Check.
			get { return m_dFfHEd_sloped_bottom; }
			set { m_dFfHEd_sloped_bottom = value; }
		}
		
		//**************************************************************************/
        //    void	FfHEd_bottom
        //**************************************************************************/
        public double FfHEd_bottom
		{
			get { return m_dFfHEd_bottom; }
			set { m_dFfHEd_bottom = value; }
		}

		//**************************************************************************/
        //    void	FfBEd_sloped_bottom
        //**************************************************************************/
        public double FfBEd_sloped_bottom
		{
			get { return m_dFfBEd_sloped_bottom; }
			set { m_dFfBEd_sloped_bottom = value; }
		}

		//**************************************************************************/
        //    void	StiffenerInspector
        //**************************************************************************/
        public StiffenersStrengthCheck StiffenerInspector
		{
			// Must be assigned before Check, because CheckBeam reads and writes this object on
			// every call.
			get { return m_StiffenerInspector; }
			set { m_StiffenerInspector = value; }
		}
		#endregion
	}
}
