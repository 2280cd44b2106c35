// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): AstDotNetExchangeUtilities, the
// kernel object the host hands to its .NET dialogs. The host is not here: the object records, in order,
// what the dialogs ask of it (a command to run, the auto-connection profile or category to use, a dialog
// gone) and hands out an empty filer for a rule's situation pages, which it does not show.
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace AstSTEELAUTOMATIONLib
{
    [Guid("E0640CF8-B6E9-4409-9CAF-DCBF4071EBD2")]
    public partial interface IAstDotNetExchangeUtilities
    {
        void CallASCommand(string command);
        void DestroyAstorCommandDialog();
        void OnUseProfile(int dsn, int profileKey);
        void OnUseCategory(int dsn, int categoryKey);
        IFiler GetFiler();
        void OnShowAutoConnectionSituationPages(IFiler filer, string ruleInternalName, bool readOnly);
    }

    [ComImport, Guid("AC260D48-A12A-429A-BC46-66B21AB0CC59"), CoClass(typeof(AstDotNetExchangeUtilitiesClass))]
    public partial interface AstDotNetExchangeUtilities : IAstDotNetExchangeUtilities
    {
    }

    public partial class AstDotNetExchangeUtilitiesClass : AstDotNetExchangeUtilities
    {
        /// <summary>What the dialogs asked, in order ("CallASCommand &lt;command&gt;", "OnUseProfile &lt;dsn&gt; &lt;key&gt;"...).</summary>
        public readonly List<string> Requests = new List<string>();

        public void CallASCommand(string command) { Requests.Add("CallASCommand " + command); }
        public void DestroyAstorCommandDialog() { Requests.Add("DestroyAstorCommandDialog"); }
        public void OnUseProfile(int dsn, int profileKey) { Requests.Add("OnUseProfile " + dsn + " " + profileKey); }
        public void OnUseCategory(int dsn, int categoryKey) { Requests.Add("OnUseCategory " + dsn + " " + categoryKey); }
        public IFiler GetFiler() { return new FilerClass(); }

        public void OnShowAutoConnectionSituationPages(IFiler filer, string ruleInternalName, bool readOnly)
        {
            Requests.Add("OnShowAutoConnectionSituationPages " + ruleInternalName + " " + filer.Length() / 2 + (readOnly ? " read-only" : ""));
        }
    }
}
