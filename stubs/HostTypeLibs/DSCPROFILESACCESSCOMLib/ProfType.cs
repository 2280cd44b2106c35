// Stand-in for the host's DSCPROFILESACCESSCOMLib type library: ProfType, one cross-section read from
// the profile catalogue (data/Profiles: ProfileMasterTable names the table of each profile class, that
// table holds one row per section). Lengths in mm, areas in mm2, moments of inertia in mm4.
using System;
using System.Runtime.InteropServices;

namespace DSCPROFILESACCESSCOMLib
{
    /// <summary>Quantities of a section. Each caller spells them its own way; names for the same
    /// quantity share a value: 1 height, 2 width, 3 flange thickness, 4 web thickness, 6 area. An
    /// angle's rows hold the longer leg as height and the shorter as width; both thicknesses are its
    /// leg thickness.</summary>
    public enum eProfCommonData
    {
        ProfCommonData_d = 1,
        PROF_A = 1,
        epcdHeight = 1,
        PRFCMN_D = 1,
        eProf_dIyz = 1,
        PROFILE_LENGTH = 1,
        eProfMaxFlange = 1,
        ProfCommonData_B = 2,
        PROF_B = 2,
        epcdFlangeWidth = 2,
        eProfWidth = 2,
        PRFCMN_BF1 = 2,
        PROFILE_WIDTH = 2,
        eProfMinFlange = 2,
        ProfCommonData_Tf = 3,
        PROF_TF = 3,
        PROFILE_THICKNESS = 3,
        epcdFlangeThickness = 3,
        eProfFlangeThickness = 3,
        COMPROF_FlangeThickness = 3,
        PRFCMN_TF1 = 3,
        know_t1 = 3,
        COMPROF_WebThickness = 4,
        eProfWebThickness = 4,
        PT_geo_Area = 6,
    }

    [Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00101")]
    public partial interface IProfTypeDSTVValues
    {
        double W1 { get; }
        double W2 { get; }
        double W3 { get; }
    }

    public partial class ProfTypeDSTVValuesClass : IProfTypeDSTVValues
    {
        public virtual double W1 { get; set; }
        public virtual double W2 { get; set; }
        public virtual double W3 { get; set; }
    }

    [Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00102")]
    public partial interface IProfType
    {
        void createProfType(string profileClass, string sectionName);
        double getGeometricalData(eProfCommonData data);
        IProfTypeDSTVValues getDSTVValues();
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00103"), CoClass(typeof(ProfTypeClass))]
    public partial interface ProfType : IProfType
    {
    }

    public partial class ProfTypeClass : ProfType
    {
        // The section as the model's sections read it (AstSTEELAUTOMATIONLib/IProfType.cs).
        AstSTEELAUTOMATIONLib.SectionData m_data;

        /// <summary>Reads the section: profileClass is the class's internal name or its type name
        /// (ProfileMasterTable.ClassName or TypeNameText), sectionName the row's SectionName.</summary>
        public virtual void createProfType(string profileClass, string sectionName)
        {
            m_data = AstSTEELAUTOMATIONLib.SectionData.Find(profileClass, sectionName);
            if (!m_data.Exists)
                throw new ArgumentException("unknown section " + sectionName + " of " + profileClass, "sectionName");
        }

        public virtual double getGeometricalData(eProfCommonData data)
        {
            switch (data)
            {
                case eProfCommonData.PROF_A: return m_data.H;
                case eProfCommonData.PROF_B: return m_data.B;
                case eProfCommonData.PROF_TF: return m_data.Tf;
                case eProfCommonData.COMPROF_WebThickness: return m_data.Tw;
                case eProfCommonData.PT_geo_Area: return m_data.Area;
            }
            throw new ArgumentOutOfRangeException("data");
        }

        /// <summary>The gauge distances W1..W3 of the section (DSTV).</summary>
        public virtual IProfTypeDSTVValues getDSTVValues()
        {
            return new ProfTypeDSTVValuesClass { W1 = m_data.W1, W2 = m_data.W2, W3 = m_data.W3 };
        }
    }
}
