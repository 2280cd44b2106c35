// Stand-in for the host's DotNetRoots library: AstRegistry, the host's installation settings in the
// registry (Mono keeps a registry of its own). The host's installer is not rebuilt: registerInstallation
// writes the settings the project's code reads, and is called once by the host program and by the test
// fixtures that need them:
//   HKLM\<key>\Environment\DataPath = data/ of this tree (the folder holding db/, Shared/Support/...);
//   <DataPath>/Configuration/DatabaseConfiguration.xml with the connection string of the rules
//   database ("AstorRules", x86 and x64 rows), as the rules library reads it (generated, not committed);
//   the dialogs' paths (registerPaths, AstRegistry.Dialogs.cs).
using System;
using System.IO;
using System.Xml;
using DSCROOTSCOMLib;
using Microsoft.Win32;

namespace DotNetRoots
{
    public static partial class AstRegistry
    {
        /// <summary>The host's registry key under HKEY_LOCAL_MACHINE, as the project's code reads it.</summary>
        public const string InstallationKey = @"SOFTWARE\Welvidex\AdvanceSteel\2010";

        static string EnvironmentKey
        {
            get { return Registry.LocalMachine.Name + @"\" + InstallationKey + @"\Environment"; }
        }

        /// <summary>The folders of the host's binaries (";"-separated), "" when none is set.</summary>
        public static string getAdvanceSteelAddPath()
        {
            return (string)Registry.GetValue(EnvironmentKey, "AddPath", null) ?? "";
        }

        /// <summary>The folder of the host's images, "" when none is set.</summary>
        public static string getAdvanceSteelImagesPath()
        {
            return (string)Registry.GetValue(EnvironmentKey, "ImagesPath", null) ?? "";
        }

        /// <summary>Writes the installation settings (see the top of this file); returns DataPath.</summary>
        public static string registerInstallation()
        {
            string dataPath = Path.GetDirectoryName(Path.GetFullPath(DataSources.DatabaseDirectory).TrimEnd(Path.DirectorySeparatorChar));
            Registry.SetValue(EnvironmentKey, "DataPath", dataPath);
            registerPaths();

            string configuration = Path.Combine(dataPath, "Configuration");
            Directory.CreateDirectory(configuration);
            XmlDocument document = new XmlDocument();
            XmlElement root = document.CreateElement("DatabaseConfiguration");
            document.AppendChild(root);
            foreach (string platform in new[] { "x86", "x64" })
            {
                XmlElement row = document.CreateElement("Database");
                foreach (string[] field in new[] { new[] { "Platform", platform }, new[] { "Name", "AstorRules" },
                    new[] { "Value", DataSources.getDBConnectionString(eDSN.kRulesDatabase) } })
                {
                    XmlElement element = document.CreateElement(field[0]);
                    element.InnerText = field[1];
                    row.AppendChild(element);
                }
                root.AppendChild(row);
            }
            string file = Path.Combine(configuration, "DatabaseConfiguration.xml");
            string temporary = file + "." + Guid.NewGuid().ToString("N");
            document.Save(temporary);
            try
            {
                if (File.Exists(file))
                    File.Delete(file);
                File.Move(temporary, file);
            }
            catch (IOException)
            {
                // Another process wrote the same file in the meantime.
                File.Delete(temporary);
            }
            return dataPath;
        }
    }
}
