/*
 * Reads BOM settings from the Windows registry through static properties that keep the values in
 * fields. XSLTPath, DSCMode and LastOpenTemplate read the registry only while their field is null;
 * RdfViewerFileName reads it on every get. The two setters ignore null or empty values and
 * otherwise write to the per-user BOM key as well as the field.
 */
using System;
using System.Windows.Forms;
using Microsoft.Win32;

namespace TorviTo
{
	internal static class RegistryUtility
	{
		private const string EnvironmentKey = @"HKEY_LOCAL_MACHINE\Software\Welvidex\AdvanceSteel\2010\Environment";
		private const string BOMKey = @"HKEY_CURRENT_USER\Software\Welvidex\AdvanceSteel\2010\Settings\BOM";

		private const string TargetVal = "DataPath";
		private const string DSCModeVal = "UseDSCMode";
		private const string LastOpenTemplateVal = "LastOpenTemplate";
		private const string RdfViewerFileNameVal = "RdfViewerFileName";

		private const string TransformationsRelativePath = @"\Shared\Support\Transformations";

		private static string m_XSLTPath;
		private static string m_DSCMode;
		private static string m_LastOpenTemplate;
		private static string m_RdfViewerFileName;

		public static string XSLTPath
		{
			get
			{
				if (m_XSLTPath == null)
				{
					// Reading from the registry only the first time :
					m_XSLTPath = (string) Registry.GetValue(EnvironmentKey, TargetVal, "");
					// then adding the fixed part of path :
					m_XSLTPath += TransformationsRelativePath;
				}
				return m_XSLTPath;
			}
		}

		public static string DSCMode
		{
			get{
				if (m_DSCMode == null)
				{
					m_DSCMode = (string) Registry.GetValue(BOMKey, DSCModeVal, "0");
				}
				return m_DSCMode;
			}
		}

		public static string LastOpenTemplate
		{
			get{
				if (m_LastOpenTemplate == null)
				{
					m_LastOpenTemplate = (string) Registry.GetValue(BOMKey, LastOpenTemplateVal, "-1");
				}
				return m_LastOpenTemplate;
			}
			set{
				// Null or empty leaves both the cached field and the registry unchanged.
				if (!string.IsNullOrEmpty(value))
				{
					m_LastOpenTemplate = value;
					Registry.SetValue(BOMKey, LastOpenTemplateVal, m_LastOpenTemplate);
				}
			}
		}

		public static string RdfViewerFileName
		{
			get
			{
				// Read again on each get, so a change made outside this process is picked up.
				m_RdfViewerFileName = (string) Registry.GetValue(BOMKey, RdfViewerFileNameVal, "");
				return m_RdfViewerFileName;
			}
			set{
				if (!string.IsNullOrEmpty(value))
				{
					m_RdfViewerFileName = value;
					Registry.SetValue(BOMKey, RdfViewerFileNameVal, m_RdfViewerFileName);
				}
			}
		}
	}
}
