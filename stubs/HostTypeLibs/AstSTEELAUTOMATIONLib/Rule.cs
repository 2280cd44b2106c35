// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the rule protocol. The host
// creates a rule, gives it its joint, asks it to select its inputs (Query), to create the joint's
// objects (CreateObjects), for its property pages (GetUserPages), to save and load its data
// (OutField/InField through a filer) and for its export data (GetExportData).
using System.Collections;
using System.Collections.Generic;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IRule
    {
        Joint Joint { get; set; }
        void Query(AstUI pAstUI);
        void CreateObjects();
        void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData);
        void OutField(IFiler pFiler);
        void InField(IFiler pFiler);
        void GetExportData(IRuleExportFiler pExportFiler);
        bool GetFeatureName(ref string FeatureName);
        void InvalidFeature(int reserved);
    }

    /// <summary>A page the rule adds to the host's property sheet: its caption (a prompt id) and the
    /// window handle of the page.</summary>
    public partial interface RulePage
    {
        int title { get; set; }
        int hWnd { get; set; }
    }

    public partial class RulePageClass : RulePage
    {
        public int title { get; set; }
        public int hWnd { get; set; }
    }

    public partial interface RulePageArray : IEnumerable
    {
        void Add(RulePage page);
        int Count { get; }
    }

    public partial class RulePageArrayClass : RulePageArray
    {
        readonly List<RulePage> m_pages = new List<RulePage>();

        public void Add(RulePage page) { m_pages.Add(page); }
        public int Count { get { return m_pages.Count; } }
        public RulePage this[int index] { get { return m_pages[index]; } }
        public IEnumerator GetEnumerator() { return m_pages.GetEnumerator(); }
    }

    /// <summary>The property sheet's title (prompt id) and the bitmap id of its first page.</summary>
    public partial interface PropertySheetData
    {
        int SheetPrompt { get; set; }
        int FirstPageBitmap { get; set; }
    }

    public partial class PropertySheetDataClass : PropertySheetData
    {
        public int SheetPrompt { get; set; }
        public int FirstPageBitmap { get; set; }
    }
}
