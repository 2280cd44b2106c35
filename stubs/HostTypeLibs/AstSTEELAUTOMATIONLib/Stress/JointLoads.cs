// Stand-in for the host's joint loads (AstSTEELAUTOMATIONLib): the loading cases a design module
// keeps on its joint (JointLoadingCases -> JointLoadingCase -> JointEfforts -> JointEffort) and the
// effort sets the host imports from an analysis for a node (EffortSet). Plain in-memory lists.
using System.Collections.Generic;

namespace AstSTEELAUTOMATIONLib
{
    /// <summary>One named effort value (the modules store M, N, V in this order).</summary>
    public partial interface IJointEffort
    {
        string Name { get; set; }
        object value { get; set; }
    }

    public partial interface JointEffort : IJointEffort
    {
    }

    public partial class JointEffortClass : JointEffort
    {
        public string Name { get; set; }
        public object value { get; set; }
    }

    /// <summary>The efforts of one loading case, in the order they were added.</summary>
    public partial interface IJointEfforts
    {
        int Count { get; }
        JointEffort this[object index] { get; }
        void Add(JointEffort effort);
    }

    public partial interface JointEfforts : IJointEfforts
    {
    }

    public partial class JointEffortsClass : JointEfforts
    {
        private readonly List<JointEffort> m_items = new List<JointEffort>();

        public int Count { get { return m_items.Count; } }
        public JointEffort this[object index] { get { return m_items[System.Convert.ToInt32(index)]; } }
        public void Add(JointEffort effort) { m_items.Add(effort); }
    }

    /// <summary>A named loading case with its efforts.</summary>
    public partial interface IJointLoadingCase
    {
        string Name { get; set; }
        JointEfforts JointEfforts { get; set; }
    }

    public partial interface JointLoadingCase : IJointLoadingCase
    {
    }

    public partial class JointLoadingCaseClass : JointLoadingCase
    {
        public string Name { get; set; }
        public JointEfforts JointEfforts { get; set; }
    }

    /// <summary>The loading cases a module keeps on its joint.</summary>
    public partial interface IJointLoadingCases
    {
        int Count { get; }
        JointLoadingCase this[object index] { get; }
        void Add(JointLoadingCase loadingCase);
    }

    public partial interface JointLoadingCases : IJointLoadingCases
    {
    }

    public partial class JointLoadingCasesClass : JointLoadingCases
    {
        private readonly List<JointLoadingCase> m_items = new List<JointLoadingCase>();

        public int Count { get { return m_items.Count; } }
        public JointLoadingCase this[object index] { get { return m_items[System.Convert.ToInt32(index)]; } }
        public void Add(JointLoadingCase loadingCase) { m_items.Add(loadingCase); }
    }

    /// <summary>One set of end forces of a member at a node, as an analysis gives it (kN, kNm).</summary>
    public partial interface IEffortSet
    {
        string LoadingCase { get; set; }
        double Fx { get; set; }
        double Fz { get; set; }
        double My { get; set; }
    }

    public partial interface EffortSet : IEffortSet
    {
    }

    public partial class EffortSetClass : EffortSet
    {
        public string LoadingCase { get; set; }
        public double Fx { get; set; }
        public double Fz { get; set; }
        public double My { get; set; }
    }
}
