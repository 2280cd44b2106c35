// Stand-in for the host's DotNetRoots library: AstRegistry, the installation settings that the host's
// dialogs read and that the installer is not here to write (HKLM\<key>\Environment):
//   ImagesPath  = data/Images/ of this tree (JointBitmaps/<name>.gif: the connection manager's pictures);
//   InstallPath = data/db (Kernel/Data/model.mdb: the template of a new project or export database).
using System.IO;
using Microsoft.Win32;

namespace DotNetRoots
{
    public static partial class AstRegistry
    {
        /// <summary>Writes ImagesPath and InstallPath (see the top of this file).</summary>
        public static void registerPaths()
        {
            string databases = Path.GetFullPath(DataSources.DatabaseDirectory).TrimEnd(Path.DirectorySeparatorChar);
            Registry.SetValue(EnvironmentKey, "ImagesPath", Path.Combine(Path.GetDirectoryName(databases), "Images") + Path.DirectorySeparatorChar);
            Registry.SetValue(EnvironmentKey, "InstallPath", databases);
        }
    }
}
