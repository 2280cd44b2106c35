// Stand-in for the host's DotNetRoots library: AstHelp, which opens the host's help at a command's
// topic. The host's help system is not rebuilt and there are no help files here: the call shows nothing.
using System.Windows.Forms;

namespace DotNetRoots
{
    public static partial class AstHelp
    {
        public static void showHelp(Control owner, string command)
        {
        }
    }
}
