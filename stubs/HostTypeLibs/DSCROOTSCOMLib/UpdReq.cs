// Stand-in for the host's DSCROOTSCOMLib type library: the update-request objects a bill of materials
// hands back to the host (which objects and tokens a derived document used). They only hold what the
// caller puts in.
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace DSCROOTSCOMLib
{
    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00022"), CoClass(typeof(UpdReqUsedObjClass))]
    public partial interface UpdReqUsedObj
    {
        string ObjectId { get; set; }
        int HasGeometryTokens { get; set; }
        void addToken(string token);
        int TokensLength { get; }
        string get_token(int index);
    }

    public partial class UpdReqUsedObjClass : UpdReqUsedObj
    {
        readonly List<string> m_tokens = new List<string>();

        public virtual string ObjectId { get; set; }
        public virtual int HasGeometryTokens { get; set; }
        public virtual void addToken(string token) { m_tokens.Add(token); }
        public virtual int TokensLength { get { return m_tokens.Count; } }
        public virtual string get_token(int index) { return m_tokens[index]; }
    }

    [Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00023")]
    public partial interface IUpdReqDerivedObject
    {
        void AddSelectionObj(string objectId);
        void AddUsedObj(UpdReqUsedObj usedObj);
        int TemplateKey { get; set; }
        int TemplateLocation { get; set; }
        string TemplateRunName { get; set; }
        string FullModelName { get; set; }
        string RelativeDocName { get; set; }
        int UsedObjLength { get; }
        UpdReqUsedObj get_UsedObj(int index);
        int SelectionLength { get; }
        string get_SelectionObj(int index);
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00024"), CoClass(typeof(UpdReqDerivedObjectClass))]
    public partial interface UpdReqDerivedObject : IUpdReqDerivedObject
    {
    }

    public partial class UpdReqDerivedObjectClass : UpdReqDerivedObject
    {
        readonly List<string> m_selection = new List<string>();
        readonly List<UpdReqUsedObj> m_usedObjs = new List<UpdReqUsedObj>();

        public virtual void AddSelectionObj(string objectId) { m_selection.Add(objectId); }
        public virtual void AddUsedObj(UpdReqUsedObj usedObj) { m_usedObjs.Add(usedObj); }
        public virtual int TemplateKey { get; set; }
        public virtual int TemplateLocation { get; set; }
        public virtual string TemplateRunName { get; set; }
        public virtual string FullModelName { get; set; }
        public virtual string RelativeDocName { get; set; }
        public virtual int UsedObjLength { get { return m_usedObjs.Count; } }
        public virtual UpdReqUsedObj get_UsedObj(int index) { return m_usedObjs[index]; }
        public virtual int SelectionLength { get { return m_selection.Count; } }
        public virtual string get_SelectionObj(int index) { return m_selection[index]; }
    }
}
