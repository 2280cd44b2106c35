/*
 * Reads bitmaps embedded in a separate resources assembly. The assembly is loaded on first request
 * and kept in static fields; after one failed load the failure flag stops every later attempt for
 * the life of the process, and requests return null. Resource names are the manifest prefix
 * followed by the bitmap name.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;
using System.IO;

namespace TorviTo
{
    class ResourceAssembly
    {
        const string m_AssemblyName = "AstBomResources";
        const string m_ManifestResourcePart = "AstBomResources.Resources.";
        static Assembly m_BomResourcesAssembly;
        static bool m_bModuleFailedToLoad = false;

        private ResourceAssembly()
        {
            m_BomResourcesAssembly = null;
        }

        private static bool ModuleWasLoaded()
        {
            if ((null == m_BomResourcesAssembly) && (false == m_bModuleFailedToLoad))
            {
                try
                {
                    m_BomResourcesAssembly = Assembly.Load(m_AssemblyName);
                }
                catch (Exception) {
                    m_BomResourcesAssembly = null;
                    m_bModuleFailedToLoad = true;
                }
            }
            return null != m_BomResourcesAssembly;
        }


        /// <summary>
        /// Returns null for an empty name, an unloadable assembly, a missing resource or any
        /// exception while reading; for example "Open.bmp" looks up
        /// "AstBomResources.Resources.Open.bmp".
        /// </summary>
        public static Bitmap getBimapFromResourcesDLL(string _bmpName)
        {
            Bitmap bmp = null;

            if ((false == String.IsNullOrEmpty(_bmpName)) && ModuleWasLoaded())
            {
                try
                {
                    Stream stream = m_BomResourcesAssembly.GetManifestResourceStream(m_ManifestResourcePart + _bmpName);
                    if (null != stream)
                        bmp = new Bitmap(stream);
                }
                catch (Exception) {
                }
            }
            return bmp;
        }
    }
}
