using System;

namespace EC3JointDesign
{
	/// <summary>
	/// Collects the ratios of the verifications (demand / resistance) of a joint: the largest and
	/// smallest ratio, the number of failed verifications and, for axial force and shear, the resistance of
	/// the verification with the largest ratio and where it stands in the report.
	/// </summary>
	public class ConnectionCapacityCalculator
	{
		private double m_dfMaxN;
		private double m_dfMaxV;
		private string m_sChapterNameForMaxN;
		private string m_sChapterNameForMaxV;
		private double m_dfNRatio;
		private double m_dfVRatio;
		private double m_dfRatioMax;
		private double m_dfRatioMin;
		private int m_nNumberOfErrors;

		public ConnectionCapacityCalculator()
		{
			m_dfMaxN = 0.0;
			m_dfMaxV = 0.0;
			m_dfNRatio = 0.0;
			m_dfVRatio = 0.0;
			m_sChapterNameForMaxN = "";
			m_sChapterNameForMaxV = "";
			m_dfRatioMax = 0.0;
			// Starts at Double.MaxValue so the first nonzero-capacity ratio always replaces it.
			m_dfRatioMin = Double.MaxValue;
			m_nNumberOfErrors = 0;
		}
		
		/// <summary>
		/// Records one verification.
		/// </summary>
		/// <param name="sType">"Inequality_Force", "Inequality_Moment" or "Inequality_AxialForce"; other kinds are not recorded</param>
		/// <param name="dfVal1">demand</param>
		/// <param name="dfVal2">resistance</param>
		/// <param name="sChapterName">chapter of the verification</param>
		/// <param name="sSectionName">section of the verification</param>
		public void setCapacity(string sType, double dfVal1, double dfVal2, string sChapterName, string sSectionName)
		{
			double ratio = dfVal1 / dfVal2;
			if ("Inequality_Force" == sType || "Inequality_Moment" == sType || "Inequality_AxialForce" == sType)
			{
				if (dfVal1 > dfVal2)
				{
					m_nNumberOfErrors++;
				}
				// Zero capacity is left out of RatioMax/RatioMin.
				if (!Utils.Equals(dfVal2, 0.0))
				{
					double ratioa = Math.Abs(ratio);
					if (ratioa > m_dfRatioMax && !Utils.Equals(ratioa, m_dfRatioMax))
					{
						m_dfRatioMax = ratioa;
					}
					if (ratioa < m_dfRatioMin && !Utils.Equals(ratioa, m_dfRatioMin))
					{
						m_dfRatioMin = ratioa;
					}
				}
				if (sType == "Inequality_Force" && ratio > m_dfVRatio && !Utils.Equals(ratio, m_dfVRatio))
				{
					m_dfVRatio = ratio;
					m_dfMaxV = dfVal2;
					m_sChapterNameForMaxV = sChapterName;
				}
				if (sType == "Inequality_AxialForce" && ratio > m_dfNRatio && !Utils.Equals(ratio, m_dfNRatio))
				{
					m_dfNRatio = ratio;
					m_dfMaxN = dfVal2;
					m_sChapterNameForMaxN = sChapterName;
				}
			}
		}

		/// <summary>
		/// Resistance of the axial-force verification with the largest ratio
		/// </summary>
		public double MaxN
		{
			get { return m_dfMaxN; }
		}

		/// <summary>
		/// Resistance of the shear verification with the largest ratio
		/// </summary>
		public double MaxV
		{
			get { return m_dfMaxV; }
		}

		public string ChapterNameForMaxN
		{
			get { return m_sChapterNameForMaxN; }
		}

		public string ChapterNameForMaxV
		{
			get { return m_sChapterNameForMaxV; }
		}

		/// <summary>
		/// Largest ratio of all recorded verifications
		/// </summary>
		public double RatioMax
		{
			get { return m_dfRatioMax; }
		}

		/// <summary>
		/// Smallest ratio of all recorded verifications (Double.MaxValue while none is recorded)
		/// </summary>
		public double RatioMin
		{
			get { return m_dfRatioMin; }
		}

		/// <summary>
		/// Number of failed verifications
		/// </summary>
		public int NumberOfErrors
		{
			get { return m_nNumberOfErrors; }
		}
	}
}
