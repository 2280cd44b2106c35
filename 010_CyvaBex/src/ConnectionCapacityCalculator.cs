/*
 * Tracks the governing result of many connection checks. Each setCapacity call takes a demand, a
 * capacity and the place of the check, and feeds a demand/capacity ratio into running maxima for
 * three check types: force, axial force and moment. For each type it keeps the largest ratio, the
 * capacity behind it and its chapter and section names. It also keeps the largest and smallest
 * absolute ratio over all three types, and counts calls where demand exceeded capacity.
 * resetValues returns the object to its starting state, and setNecessaryValuesFrom merges in
 * another instance's results.
 */
using System;
namespace CyvaBex
{
    /// <summary>
    /// 連結部の検定比最大比率を求めるためのクラス
    /// DSCJDU用
    /// </summary>
	public class ConnectionCapacityCalculator
	{
		
		/// 最大曲げ反力
		private double m_dfMaxM;
		
		/// 最大軸応力
		private double m_dfMaxP;
		
		/// 最大せん断反力
		private double m_dfMaxV;
		
		/// 最大曲げ反力章名
		private string m_sChapterNameForMaxM;
		
		/// 最大軸応力章名
		private string m_sChapterNameForMaxP;
		
		/// 最大せん断反力章名
		private string m_sChapterNameForMaxV;
		
		/// 最大曲げ反力節名
		private string m_sSectionNameForMaxM;
		
		/// 最大軸応力節名
		private string m_sSectionNameForMaxP;
		
		/// 最大せん断反力節名
		private string m_sSectionNameForMaxV;
		
		/// 最大曲げモーメント検定比
		private double m_dfMRatio;
		
		/// 最大軸力検定比
		private double m_dfPRatio;
		
		/// 最大せん断検定比
		private double m_dfVRatio;
		
		/// 補剛提の場合の0除外しない検定比最大値
		private double m_dfRatioMax;
		
		/// 補剛提の場合の0除く検定比最小値
		private double m_dfRatioMin;
		
		/// エラーの件数 基本的に違反の回数で良い
		private int m_nNumberOfErrors;

		/// <summary>
        /// 初期化
		/// </summary>
        public ConnectionCapacityCalculator()
		{
			
			// The ratio maxima start at 0, so only a positive ratio is ever recorded as a type
			// maximum, and the names stay empty until one is.
			m_dfMaxM = 0.0;

			m_dfMaxP = 0.0;

			m_dfMaxV = 0.0;

			m_dfMRatio = 0.0;

			m_dfPRatio = 0.0;

			m_dfVRatio = 0.0;

			m_sChapterNameForMaxM = "";

			m_sSectionNameForMaxM = "";

			m_sChapterNameForMaxP = "";

			m_sSectionNameForMaxP = "";

			m_sChapterNameForMaxV = "";

			m_sSectionNameForMaxV = "";
			
			m_dfRatioMax = 0.0;

			// RatioMin starts at Double.MaxValue so the first nonzero-capacity ratio replaces it.
			// If no such ratio arrives, it stays at Double.MaxValue.
			m_dfRatioMin = Double.MaxValue;

			m_nNumberOfErrors = 0;
		}
		
		/// <summary>
        /// 与えられた値から検定比を設定する
		/// </summary>
		/// <param name="sType">"Inequality_Force", "Inequality_Moment", "Inequality_AxialForce" のいずれか</param>
		/// <param name="dfVal1">Requriement</param>
		/// <param name="dfVal2">Capicity</param>
		/// <param name="sChapterName">章名</param>
		/// <param name="sSectionName">節名</param>
        public void setCapacity(string sType, double dfVal1, double dfVal2, string sChapterName, string sSectionName)
		{
			// This is a floating-point division, so a zero capacity gives infinity or NaN rather
			// than an exception. The RatioMax/RatioMin block below tests for zero capacity, but
			// the per-type blocks do not.
			double ratio = dfVal1 / dfVal2;
			/*
			 * 今のところ、補剛提の場合の設計のみに使われているが、プレートの設計、溶接の設計の場合には、許容値が？の場合が考えられるので
			 * その場合には0と？を除いて検定比を求めることとする。
			 */
			if ("Inequality_Force" == sType || "Inequality_Moment" == sType || "Inequality_AxialForce" == sType)
			{
                // The error count compares the raw values, not the ratio. For example, demand 120
                // against capacity 100 adds one error and gives a ratio of 1.2.
                if (dfVal1 > dfVal2)
                {
                    m_nNumberOfErrors++;
                }
				if (!Utils.Equals(dfVal2, 0.0))
				{
					// The overall extremes compare magnitudes, while the per-type maxima below use
					// the signed ratio. A ratio of -1.5 can therefore set RatioMax but never a
					// type maximum.
					double ratioa = Math.Abs(ratio);
					
					// The Utils.Equals guard means a value equal to the current extreme does not
					// replace it. The earlier case keeps the record.
					if (ratioa > m_dfRatioMax && !Utils.Equals(ratioa, m_dfRatioMax))
					{
						m_dfRatioMax = ratioa;
					}
					if (ratioa < m_dfRatioMin && !Utils.Equals(ratioa, m_dfRatioMin))
					{
						m_dfRatioMin = ratioa;
					}
				}
				if ((sType == "Inequality_Force"))
				{
					// For example, force ratios of 0.4, then 0.8, then 0.6 leave VRatio at 0.8,
					// with the capacity and names from the 0.8 call.
					if (ratio > m_dfVRatio && !Utils.Equals(ratio, m_dfVRatio))
					{
						m_dfVRatio = ratio;
						// MaxV stores the capacity (dfVal2), not the demand.
						m_dfMaxV = dfVal2;
						m_sChapterNameForMaxV = sChapterName;
						m_sSectionNameForMaxV = sSectionName;
					}
				}
				if ((sType == "Inequality_AxialForce"))
				{
					if (ratio > m_dfPRatio && !Utils.Equals(ratio, m_dfPRatio))
					{
						m_dfPRatio = ratio;
						m_dfMaxP = dfVal2;
						m_sChapterNameForMaxP = sChapterName;
						m_sSectionNameForMaxP = sSectionName;
					}
				}
				// This uses the same update rule as the two branches above, with all conditions
				// joined in a single test.
				if ((sType == "Inequality_Moment") && ratio > m_dfMRatio && !Utils.Equals(ratio, m_dfMRatio))
				{
					m_dfMRatio = ratio;
					m_dfMaxM = dfVal2;
					m_sChapterNameForMaxM = sChapterName;
					m_sSectionNameForMaxM = sSectionName;
				}
			}
		}

		/// <summary>
		/// 最大曲げ反力
		/// </summary>
		public double MaxM
		{
			get
			{
				return m_dfMaxM;
			}
		}
		
		/// <summary>
		/// 最大軸応力
		/// </summary>
		public double MaxP
		{
			get
			{
				return m_dfMaxP;
			}
		}
		
		/// <summary>
		/// 最大せん断反力
		/// </summary>
		public double MaxV
		{
			get
			{
				return m_dfMaxV;
			}
		}
		
		/// <summary>
		/// 最大曲げ検定比
		/// </summary>
		public double MRatio
		{
			get
			{
				return m_dfMRatio;
			}
		}
		
		/// <summary>
		/// 最大軸力検定比
		/// </summary>
		public double PRatio
		{
			get
			{
				return m_dfPRatio;
			}
		}
		
		/// <summary>
		/// 最大せん断検定比
		/// </summary>
		public double VRatio
		{
			get
			{
				return m_dfVRatio;
			}
		}

		/// <summary>
		/// 最大曲げ検定比の章名
		/// </summary>
        public string ChapterNameForMaxM
		{
			get
			{
				return m_sChapterNameForMaxM;
			}
		}
		
		/// <summary>
		/// 最大軸力検定比の章名
		/// </summary>
		public string ChapterNameForMaxP
		{
			get
			{
				return m_sChapterNameForMaxP;
			}
		}
		
		/// <summary>
		/// 最大せん断検定比の章名
		/// </summary>
		public string ChapterNameForMaxV
		{
			get
			{
				return m_sChapterNameForMaxV;
			}
		}
		
		/// <summary>
		/// 最大曲げ検定比の節名
		/// </summary>
		public string SectionNameForMaxM
		{
			get
			{
				return m_sSectionNameForMaxM;
			}
		}
		
		/// <summary>
		/// 最大軸力検定比の節名
		/// </summary>
		public string SectionNameForMaxP
		{
			get
			{
				return m_sSectionNameForMaxP;
			}
		}

		/// <summary>
		/// 最大せん断検定比の節名
		/// </summary>
		public string SectionNameForMaxV
		{
			get
			{
				return m_sSectionNameForMaxV;
			}
		}

		/// <summary>
		/// 最大検定比（補剛提等の判定用）
		/// </summary>
		public double RatioMax
		{
			get
			{
				return m_dfRatioMax;
			}
		}

		/// <summary>
		/// 最小検定比（補剛提等の判定用）
		/// </summary>
		public double RatioMin
		{
			get
			{
				return m_dfRatioMin;
			}
		}

		/// <summary>
		/// 違反した回数
		/// </summary>
		public int NumberOfErrors
		{
			get
			{
				return m_nNumberOfErrors;
			}
		}

		/// <summary>
        /// 各値をリセットする
		/// </summary>
		public void resetValues()
		{
			// Sets the same values as the constructor, so a reused instance behaves like a new
			// one.
			m_dfMaxM = 0.0;

			m_dfMaxP = 0.0;

			m_dfMaxV = 0.0;

			m_dfMRatio = 0.0;

			m_dfPRatio = 0.0;

			m_dfVRatio = 0.0;

			m_sChapterNameForMaxM = "";

			m_sSectionNameForMaxM = "";

			m_sChapterNameForMaxP = "";

			m_sSectionNameForMaxP = "";

			m_sChapterNameForMaxV = "";

			m_sSectionNameForMaxV = "";
			
			m_dfRatioMin = Double.MaxValue;

			m_dfRatioMax = 0.0;
			
			m_nNumberOfErrors = 0;
		}
		
		/// <summary>
        /// 資料移動とかのために、必要な値をそっくり入れ替える
		/// </summary>
		/// <param name="ccc">設定元</param>
		public void setNecessaryValuesFrom(ConnectionCapacityCalculator ccc)
		{
			// Error counts are added together, while ratios are compared and the larger is kept.
			m_nNumberOfErrors += ccc.m_nNumberOfErrors;
			// A type's ratio, capacity and names are copied together, and only when the source
			// ratio is strictly larger. This keeps each type's four values describing the same
			// case.
			if (ccc.m_dfMRatio > m_dfMRatio && !Utils.Equals(ccc.m_dfMRatio, m_dfMRatio))
			{
				m_dfMRatio = ccc.MRatio;

				m_dfMaxM = ccc.MaxM;

				m_sChapterNameForMaxM = ccc.ChapterNameForMaxM;

				m_sSectionNameForMaxM = ccc.SectionNameForMaxM;
			}
			if (ccc.m_dfPRatio > m_dfPRatio && !Utils.Equals(ccc.m_dfPRatio, m_dfPRatio))
			{
				m_dfPRatio = ccc.PRatio;

				m_dfMaxP = ccc.MaxP;

				m_sChapterNameForMaxP = ccc.ChapterNameForMaxP;

				m_sSectionNameForMaxP = ccc.SectionNameForMaxP;
			}
			if (ccc.m_dfVRatio > m_dfVRatio && !Utils.Equals(ccc.m_dfVRatio, m_dfVRatio))
			{
				m_dfVRatio = ccc.VRatio;

				m_dfMaxV = ccc.MaxV;

				m_sChapterNameForMaxV = ccc.ChapterNameForMaxV;

				m_sSectionNameForMaxV = ccc.SectionNameForMaxV;
			}
			if (ccc.m_dfRatioMax > m_dfRatioMax && !Utils.Equals(ccc.m_dfRatioMax, m_dfRatioMax))
			{
				m_dfRatioMax = ccc.m_dfRatioMax;
			}
			// A source whose RatioMin is still Double.MaxValue never changes this instance's
			// minimum.
			if (ccc.m_dfRatioMin < m_dfRatioMin && !Utils.Equals(ccc.m_dfRatioMin, m_dfRatioMin))
			{
				m_dfRatioMin = ccc.m_dfRatioMin;
			}
		}
	}
}
