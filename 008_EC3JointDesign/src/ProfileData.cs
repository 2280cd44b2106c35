/*
 * Holds the cross-section dimensions of a profile (H, W, tw, tf, k, R) and its SectionType, each
 * readable and writable through a property with no checks. The parameterless constructor leaves
 * every number at 0.0 and SectionType null until the setters fill them.
 */
using DSCPROFILESACCESSCOMLib;
using System.Data.Odbc;

namespace EC3JointDesign
{
	/// <summary>
	/// Stores the profile data
	/// </summary>
	class ProfileData
	{
		// ==================================================
		// Member Vars
		// ==================================================
		private double	m_dfHeight;
		private double	m_dfWidth;
		private double	m_dfWebThickness;
		private double	m_dfFlangeThickness;
		private double	m_dfKDistance;
		private double  m_dfRadiusWeb;
		private string  m_sSectionType;
		// ==================================================
		// Public Functions
		// ==================================================
		public ProfileData()
		{
		}

		/// <summary>
		/// Arguments are stored in parameter order. dfKDist becomes k and dfRadiusWeb becomes R, so
		/// callers must keep that order.
		/// </summary>
		public ProfileData(double dfHeight, double dfWidth, double dfWebThicness, double dfFlangeThickness, double dfKDist, double dfRadiusWeb, string sSectionType)
		{
			m_dfHeight = dfHeight;
			m_dfWidth = dfWidth;
			m_dfWebThickness = dfWebThicness;
			m_dfFlangeThickness = dfFlangeThickness;
			m_dfKDistance = dfKDist;
            m_dfRadiusWeb = dfRadiusWeb;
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

		/// <summary>
		/// R is backed by the web radius field passed as dfRadiusWeb.
		/// </summary>
		public double R
		{
			get
			{
				return m_dfRadiusWeb;
			}
			set
			{
				m_dfRadiusWeb = value;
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

		/// <summary>
		/// Returns the value stored from dfKDist, or 0.0 after the parameterless constructor until
		/// it is set.
		/// </summary>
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

        /// <summary>
        /// Holds whatever string the caller gives, and is null after the parameterless constructor.
        /// </summary>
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
}
