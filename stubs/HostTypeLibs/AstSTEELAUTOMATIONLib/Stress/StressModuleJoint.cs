// Stand-in for the host's stress-module joint (AstSTEELAUTOMATIONLib.StressModuleJoint): what the
// host hands a design module. It holds the joint's input and created objects, the user's units,
// the joint parameters (plain and override values), each module's own data and loading cases, and
// the effort sets the host imported for the input members' nodes. The host program fills it from
// its model file; the module reads and writes it.
using System;
using System.Collections.Generic;
using System.IO;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IStressModuleJoint
    {
        AstObjectsArr InputObjects { get; set; }
        AstObjectsArr CreatedObjects { get; set; }
        IUnitsManager Units { get; set; }
        bool UseDetailedTorsors { get; set; }
        string JointName { get; set; }
        string GetModuleOutputFileName(INodeStressAppModule module);
        RulePage CreateRulePage();
        object GetJointParam(string key, ref bool bExists);
        void SetJointParam(object value, string key);
        object GetOvrdJointParam(string key);
        void SetOvrdJointParam(object value, string key);
        int GetOvrdJointParamAttr(string key);
        void SetOvrdJointParamAttr(string key, int value);
        object GetJointNSAModuleSpecificData(INodeStressAppModule module, string key);
        void SetJointNSAModuleSpecificData(INodeStressAppModule module, object value, string key);
        JointLoadingCases GetJointNSAModuleLoadingCases(INodeStressAppModule module);
        void SetJointNSAModuleLoadingCases(INodeStressAppModule module, JointLoadingCases cases);
        JointLoadingCases CreateJointLoadingCases();
        JointLoadingCase CreateJointLoadingCase();
        JointEfforts CreateJointEfforts();
        JointEffort CreateJointEffort();
        int GetNodeInputObjectIds(IAstObject inputObject, ref string nodeId, ref string nodeName);
        int GetNodeEffortSetsLengthAtId(string nodeId);
        EffortSet GetNodeEffortSetAtId(string nodeId, int index);
        IAstCreator GetCreator();
    }

    public partial interface StressModuleJoint : IStressModuleJoint
    {
    }

    public partial class StressModuleJointClass : StressModuleJoint
    {
        private readonly Dictionary<string, object> m_params = new Dictionary<string, object>();
        private readonly Dictionary<string, object> m_ovrdParams = new Dictionary<string, object>();
        private readonly Dictionary<string, int> m_ovrdAttrs = new Dictionary<string, int>();
        private readonly Dictionary<string, object> m_moduleData = new Dictionary<string, object>();
        private readonly Dictionary<Guid, JointLoadingCases> m_loadingCases = new Dictionary<Guid, JointLoadingCases>();
        // Imported analysis results: node id per input object, effort sets per node id.
        private readonly Dictionary<IAstObject, KeyValuePair<string, string>> m_nodes = new Dictionary<IAstObject, KeyValuePair<string, string>>();
        private readonly Dictionary<string, List<EffortSet>> m_effortSets = new Dictionary<string, List<EffortSet>>();

        public StressModuleJointClass()
        {
            JointName = "";
            OutputFolder = Path.GetTempPath();
            Units = (IUnitsManager)new DSCROOTSCOMLib.UnitsManagerClass();
        }

        public AstObjectsArr InputObjects { get; set; }
        public AstObjectsArr CreatedObjects { get; set; }
        public IUnitsManager Units { get; set; }
        public bool UseDetailedTorsors { get; set; }
        public string JointName { get; set; }

        /// <summary>Folder of the module's report files (host setting).</summary>
        public string OutputFolder { get; set; }

        /// <summary>Output path without extension: one per joint and module class.</summary>
        public string GetModuleOutputFileName(INodeStressAppModule module)
        {
            string name = (JointName.Length > 0 ? JointName : "Joint") + "_" + module.GetType().Name;
            foreach (char c in Path.GetInvalidFileNameChars())
                name = name.Replace(c, '_');
            return Path.Combine(OutputFolder, name);
        }

        public RulePage CreateRulePage()
        {
            return new RulePageClass();
        }

        /// <summary>Throws for a key the joint does not hold, as the modules expect on a first run.</summary>
        public object GetJointParam(string key, ref bool bExists)
        {
            object value;
            bExists = m_params.TryGetValue(key, out value);
            if (!bExists)
                throw new ArgumentException("Joint parameter not found: " + key);
            return value;
        }

        public void SetJointParam(object value, string key)
        {
            m_params[key] = value;
        }

        public object GetOvrdJointParam(string key)
        {
            object value;
            if (!m_ovrdParams.TryGetValue(key, out value))
                throw new ArgumentException("Override parameter not found: " + key);
            return value;
        }

        public void SetOvrdJointParam(object value, string key)
        {
            m_ovrdParams[key] = value;
        }

        public int GetOvrdJointParamAttr(string key)
        {
            int value;
            m_ovrdAttrs.TryGetValue(key, out value);
            return value;
        }

        public void SetOvrdJointParamAttr(string key, int value)
        {
            m_ovrdAttrs[key] = value;
        }

        // Module data and loading cases are kept per module class (its COM class id).
        public object GetJointNSAModuleSpecificData(INodeStressAppModule module, string key)
        {
            object value;
            if (!m_moduleData.TryGetValue(module.GetType().GUID + "/" + key, out value))
                throw new ArgumentException("Module data not found: " + key);
            return value;
        }

        public void SetJointNSAModuleSpecificData(INodeStressAppModule module, object value, string key)
        {
            m_moduleData[module.GetType().GUID + "/" + key] = value;
        }

        public JointLoadingCases GetJointNSAModuleLoadingCases(INodeStressAppModule module)
        {
            JointLoadingCases cases;
            if (!m_loadingCases.TryGetValue(module.GetType().GUID, out cases))
            {
                cases = CreateJointLoadingCases();
                m_loadingCases[module.GetType().GUID] = cases;
            }
            return cases;
        }

        public void SetJointNSAModuleLoadingCases(INodeStressAppModule module, JointLoadingCases cases)
        {
            m_loadingCases[module.GetType().GUID] = cases;
        }

        public JointLoadingCases CreateJointLoadingCases() { return new JointLoadingCasesClass(); }
        public JointLoadingCase CreateJointLoadingCase() { return new JointLoadingCaseClass(); }
        public JointEfforts CreateJointEfforts() { return new JointEffortsClass(); }
        public JointEffort CreateJointEffort() { return new JointEffortClass(); }

        /// <summary>Host side: an analysis result of the node where the input object meets the joint.</summary>
        public void AddNodeEffortSet(IAstObject inputObject, string nodeId, EffortSet effortSet)
        {
            m_nodes[inputObject] = new KeyValuePair<string, string>(nodeId, nodeId);
            List<EffortSet> sets;
            if (!m_effortSets.TryGetValue(nodeId, out sets))
                m_effortSets[nodeId] = sets = new List<EffortSet>();
            sets.Add(effortSet);
        }

        /// <summary>Number of analysis nodes known for the object (0 or 1); gives the node's id and name.</summary>
        public int GetNodeInputObjectIds(IAstObject inputObject, ref string nodeId, ref string nodeName)
        {
            KeyValuePair<string, string> node;
            if (inputObject == null || !m_nodes.TryGetValue(inputObject, out node))
                return 0;
            nodeId = node.Key;
            nodeName = node.Value;
            return 1;
        }

        public int GetNodeEffortSetsLengthAtId(string nodeId)
        {
            List<EffortSet> sets;
            return m_effortSets.TryGetValue(nodeId, out sets) ? sets.Count : 0;
        }

        public EffortSet GetNodeEffortSetAtId(string nodeId, int index)
        {
            return m_effortSets[nodeId][index];
        }

        /// <summary>The creator that answers the model ids of the joint's objects.</summary>
        public IAstCreator GetCreator()
        {
            return new AstCreatorClass();
        }
    }
}
