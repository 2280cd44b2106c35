// Stand-in for the host's DSCROOTSCOMLib type library: XsltUtils, an XSLT run (System.Xml's
// XslCompiledTransform) with the style sheet looked up in searchPath.
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;
using System.Xml.Xsl;

namespace DSCROOTSCOMLib
{
    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00032"), CoClass(typeof(XsltUtilsClass))]
    public partial interface XsltUtils
    {
        string searchPath { get; set; }
        void transform(string sourceFile, string styleSheetName, string outputFile);
    }

    public partial class XsltUtilsClass : XsltUtils
    {
        public virtual string searchPath { get; set; }

        public virtual void transform(string sourceFile, string styleSheetName, string outputFile)
        {
            string styleSheet = styleSheetName;
            if (!File.Exists(styleSheet) && !string.IsNullOrEmpty(searchPath))
                styleSheet = Path.Combine(searchPath, styleSheetName);
            XslCompiledTransform xslt = new XslCompiledTransform();
            xslt.Load(styleSheet, new XsltSettings(true, true), new XmlUrlResolver());
            xslt.Transform(sourceFile, outputFile);
        }
    }
}
