/*
 * Looks up bitmaps by name, first as a .gif manifest resource in DotNetResources.dll next to this
 * assembly, then as a file in the JointBitmaps folder under the images path. Returns null when
 * neither source yields a bitmap. The resource assembly is loaded on first use, and a failed load
 * is remembered so that it is not tried again.
 */
using System;
using System.IO;
using System.Drawing;
using System.Reflection;
using DotNetRoots;
using System.Windows.Forms;

namespace DotNetDialogs
{
	class ResourceAssembly
	{

		private const string m_AssemblyName = "DotNetResources.dll";
		private const string m_ManifestResourcePart = "DotNetResources.Resources.";
		private static Assembly m_ResourcesAssembly = null;
		private ResourceAssembly(){m_ResourcesAssembly = null;}

		static string m_ImageResPath = AstRegistry.getAdvanceSteelImagesPath();
		/// <summary>
		/// Once this is set, ModuleWasLoaded stops trying and every lookup goes straight to the
		/// file fallback.
		/// </summary>
		static bool m_bModuleFailedToLoad = false; 

		static bool ModuleWasLoaded()
		{
			if(m_ResourcesAssembly == null && !m_bModuleFailedToLoad)
			{
				try
				{
					string sExeLocation = Assembly.GetCallingAssembly().Location;
					string sExeDir = sExeLocation.Substring(0, sExeLocation.LastIndexOf("\\"));
					m_ResourcesAssembly = Assembly.LoadFrom(sExeDir + "\\" + m_AssemblyName);
				}
				catch(Exception)
				{
					m_ResourcesAssembly = null;
					m_bModuleFailedToLoad = true;
				}
			}
			return (null != m_ResourcesAssembly);
		}

		public static Bitmap getBimapFromResourcesDLL(string _bmpName)
		{
			Bitmap result = null;
			// The extension is always appended, so callers pass bare names such as "StartPicture".
			_bmpName = _bmpName + ".gif";
			if(!string.IsNullOrEmpty(_bmpName) && ModuleWasLoaded())
			{
				try
				{
					// Resource names take the form DotNetResources.Resources.<name>.gif; a missing
					// resource yields null, and the lookup falls through to the file.
					Stream bitmapDataStream = m_ResourcesAssembly.GetManifestResourceStream(m_ManifestResourcePart + _bmpName);
					if(bitmapDataStream != null)
					{
						result = new Bitmap(bitmapDataStream);
					}
				}
				catch(Exception)
				{}
			}
     	if(result == null && File.Exists(m_ImageResPath + @"JointBitmaps\" + _bmpName))
			{
			  // GDI+ opens the file itself, so the path gets the platform's separators (MONO_IOMAP does not reach it).
			  result = (Bitmap)Bitmap.FromFile(Path.Combine(m_ImageResPath, "JointBitmaps", _bmpName));
			}
			return result;
		}
	}
}
