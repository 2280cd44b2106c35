// Stand-in for the host's beam design efforts (AstSTEELAUTOMATIONLib.IDesignEfforts): the end forces
// the user gives a beam per design standard (plastic and elastic moment and shear, axial reaction,
// yielding force), each with the percentage that applies at the start and at the end of the beam.
// The host program sets them from its model file; a straight beam answers them through this interface.
using System.Collections.Generic;

namespace AstSTEELAUTOMATIONLib
{
    public enum eDesignEffortsStandard
    {
        e_Lrfd = 0,
        e_Asd = 1,
    }

    public partial interface IDesignEfforts
    {
        double get_MPlastic(eDesignEffortsStandard standard);
        double get_MElastic(eDesignEffortsStandard standard);
        double get_TRPlastic(eDesignEffortsStandard standard);
        double get_TRElastic(eDesignEffortsStandard standard);
        double get_VR(eDesignEffortsStandard standard);
        double get_PYielding(eDesignEffortsStandard standard);
        double get_MPlasticStartPercentage(eDesignEffortsStandard standard);
        double get_MElasticStartPercentage(eDesignEffortsStandard standard);
        double get_TRPlasticStartPercentage(eDesignEffortsStandard standard);
        double get_TRElasticStartPercentage(eDesignEffortsStandard standard);
        double get_VRStartPercentage(eDesignEffortsStandard standard);
        double get_PYieldingStartPercentage(eDesignEffortsStandard standard);
        double get_MPlasticEndPercentage(eDesignEffortsStandard standard);
        double get_MElasticEndPercentage(eDesignEffortsStandard standard);
        double get_TRPlasticEndPercentage(eDesignEffortsStandard standard);
        double get_TRElasticEndPercentage(eDesignEffortsStandard standard);
        double get_VREndPercentage(eDesignEffortsStandard standard);
        double get_PYieldingEndPercentage(eDesignEffortsStandard standard);
    }

    /// <summary>The design efforts of one beam: values by name ("MPlastic", "VRStartPercentage", ...)
    /// and standard. A value never set is 0, a percentage never set is 100.</summary>
    public partial class DesignEffortsData : IDesignEfforts
    {
        private readonly Dictionary<string, double> m_values = new Dictionary<string, double>();

        public void Set(string name, eDesignEffortsStandard standard, double value)
        {
            m_values[name + "/" + standard] = value;
        }

        private double Get(string name, eDesignEffortsStandard standard)
        {
            double value;
            if (m_values.TryGetValue(name + "/" + standard, out value))
                return value;
            return name.EndsWith("Percentage") ? 100.0 : 0.0;
        }

        public double get_MPlastic(eDesignEffortsStandard standard) { return Get("MPlastic", standard); }
        public double get_MElastic(eDesignEffortsStandard standard) { return Get("MElastic", standard); }
        public double get_TRPlastic(eDesignEffortsStandard standard) { return Get("TRPlastic", standard); }
        public double get_TRElastic(eDesignEffortsStandard standard) { return Get("TRElastic", standard); }
        public double get_VR(eDesignEffortsStandard standard) { return Get("VR", standard); }
        public double get_PYielding(eDesignEffortsStandard standard) { return Get("PYielding", standard); }
        public double get_MPlasticStartPercentage(eDesignEffortsStandard standard) { return Get("MPlasticStartPercentage", standard); }
        public double get_MElasticStartPercentage(eDesignEffortsStandard standard) { return Get("MElasticStartPercentage", standard); }
        public double get_TRPlasticStartPercentage(eDesignEffortsStandard standard) { return Get("TRPlasticStartPercentage", standard); }
        public double get_TRElasticStartPercentage(eDesignEffortsStandard standard) { return Get("TRElasticStartPercentage", standard); }
        public double get_VRStartPercentage(eDesignEffortsStandard standard) { return Get("VRStartPercentage", standard); }
        public double get_PYieldingStartPercentage(eDesignEffortsStandard standard) { return Get("PYieldingStartPercentage", standard); }
        public double get_MPlasticEndPercentage(eDesignEffortsStandard standard) { return Get("MPlasticEndPercentage", standard); }
        public double get_MElasticEndPercentage(eDesignEffortsStandard standard) { return Get("MElasticEndPercentage", standard); }
        public double get_TRPlasticEndPercentage(eDesignEffortsStandard standard) { return Get("TRPlasticEndPercentage", standard); }
        public double get_TRElasticEndPercentage(eDesignEffortsStandard standard) { return Get("TRElasticEndPercentage", standard); }
        public double get_VREndPercentage(eDesignEffortsStandard standard) { return Get("VREndPercentage", standard); }
        public double get_PYieldingEndPercentage(eDesignEffortsStandard standard) { return Get("PYieldingEndPercentage", standard); }
    }

    /// <summary>A straight beam answers the design efforts the host holds for it.</summary>
    public partial class StraightBeamClass : IDesignEfforts
    {
        private readonly DesignEffortsData m_designEfforts = new DesignEffortsData();

        /// <summary>Host side: the beam's design efforts, set from the model file.</summary>
        public DesignEffortsData DesignEfforts { get { return m_designEfforts; } }

        public double get_MPlastic(eDesignEffortsStandard standard) { return m_designEfforts.get_MPlastic(standard); }
        public double get_MElastic(eDesignEffortsStandard standard) { return m_designEfforts.get_MElastic(standard); }
        public double get_TRPlastic(eDesignEffortsStandard standard) { return m_designEfforts.get_TRPlastic(standard); }
        public double get_TRElastic(eDesignEffortsStandard standard) { return m_designEfforts.get_TRElastic(standard); }
        public double get_VR(eDesignEffortsStandard standard) { return m_designEfforts.get_VR(standard); }
        public double get_PYielding(eDesignEffortsStandard standard) { return m_designEfforts.get_PYielding(standard); }
        public double get_MPlasticStartPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_MPlasticStartPercentage(standard); }
        public double get_MElasticStartPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_MElasticStartPercentage(standard); }
        public double get_TRPlasticStartPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_TRPlasticStartPercentage(standard); }
        public double get_TRElasticStartPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_TRElasticStartPercentage(standard); }
        public double get_VRStartPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_VRStartPercentage(standard); }
        public double get_PYieldingStartPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_PYieldingStartPercentage(standard); }
        public double get_MPlasticEndPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_MPlasticEndPercentage(standard); }
        public double get_MElasticEndPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_MElasticEndPercentage(standard); }
        public double get_TRPlasticEndPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_TRPlasticEndPercentage(standard); }
        public double get_TRElasticEndPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_TRElasticEndPercentage(standard); }
        public double get_VREndPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_VREndPercentage(standard); }
        public double get_PYieldingEndPercentage(eDesignEffortsStandard standard) { return m_designEfforts.get_PYieldingEndPercentage(standard); }
    }
}
