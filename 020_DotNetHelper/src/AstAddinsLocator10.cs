/*
 * Reads a semicolon-separated list of directories from a machine-wide registry value. When the
 * value is non-empty, it hooks the AppDomain's AssemblyResolve event so that assemblies the
 * runtime cannot find are looked for in those directories. InstallLocator must therefore run
 * before the loads it is meant to rescue.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using System.Reflection;
using System.IO;


namespace DotNetHelper
{
    [ComVisible(true)]
    [Guid("6A0C28B8-5822-425c-923D-4C5AD85B9744")]
    public class AstAddinsLocator10 : DotNetHelper.IAddinsLocator10
    {
        private static string s_RegLocalPath = @"\Environment";
        private static string s_RegValueName = @"NETAddinsPath";

        /// <summary>
        /// Directories in registry order. They are appended on every install, never cleared, and
        /// searched first to last by the resolve handler.
        /// </summary>
        private System.Collections.ArrayList m_paths = new System.Collections.ArrayList();

        public AstAddinsLocator10()
        {

        }
    
        public void InstallLocator(string strASRegPathBase)
        {
            // LocalMachine converts to its root name, giving a full key name such as
            // HKEY_LOCAL_MACHINE\<base>\Environment, the form Registry.GetValue expects.
            string strRegKey = Registry.LocalMachine
                             + @"\" + strASRegPathBase + s_RegLocalPath;

            string strAddinsPaths = (string) Registry.GetValue(strRegKey, s_RegValueName, null);

            // See if the extension is Configured via registry.
            if (strAddinsPaths != null && strAddinsPaths != "")
            {
                int start = 0;
                int i = 0;
                int textLength = strAddinsPaths.Length;

                i = strAddinsPaths.IndexOf(';', start);
                if (i == -1)
                    i = textLength;

                // For "A;B" (length 3), "A" is added, start becomes 2, no ';' remains so i is 3
                // and "B" is added, then start 4 passes the end and breaks.
                while (i - start > 0)
                {
                    string addinsDir = strAddinsPaths.Substring(start, i - start);
                    m_paths.Add(addinsDir);

                    start = i + 1;
                    if (start > textLength - 1)
                        break;

                    i = strAddinsPaths.IndexOf(';', start);
                    if (i == -1)
                        i = strAddinsPaths.Length;
                }

                // this handler wires the paths
                AppDomain.CurrentDomain.AssemblyResolve +=
                    new ResolveEventHandler(CurrentDomain_AssemblyResolve);
            }
        }

        private System.Reflection.Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            string assemblyToResolveName = args.Name;

            // Display names look like "Name, Version=..., Culture=...", so only the text before
            // the first comma becomes the file name.
            int length = args.Name.IndexOf(",");

            if (length > -1)
                assemblyToResolveName = args.Name.Substring(0, length);

            int iCount = m_paths.Count;
            for (int i = 0; i < iCount; i++)
            {
                string cachePath = ((string)m_paths[i]) + @"\" + assemblyToResolveName + ".dll";

                if (File.Exists(cachePath))
                    return Assembly.LoadFrom(cachePath);
            }

            return null;
        }

    }
}
