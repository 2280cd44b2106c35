// Stand-in for the host's DSCROOTSCOMLib type library: AdvanceInfo, facts about the installation.
using System.Runtime.InteropServices;

namespace DSCROOTSCOMLib
{
    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00042"), CoClass(typeof(AdvanceInfoClass))]
    public partial interface AdvanceInfo
    {
        int InstallationLangId { get; }
    }

    public partial class AdvanceInfoClass : AdvanceInfo
    {
        /// <summary>The language of the installation: this stand-in is an English (US) one.</summary>
        public virtual int InstallationLangId { get { return 1033; } }
    }
}
