using System;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TorviTo.Tests
{
    /// <summary>
    /// A model folder as the host leaves it: "Hall1.dwg" standing for the model's project database
    /// (a copy of the built one) and the program's example extract as Hall1\Extracts\Hall1.xml
    /// (extract key 1) and DetailDwgExtract.xml (key -1).
    /// </summary>
    static class Model
    {
        public static readonly string Dir = Path.Combine(Path.GetTempPath(), "TorviToTests");
        public const string Name = "Hall1.dwg";

        static Model()
        {
            if (Directory.Exists(Path.Combine(Dir, "Hall1", "BOM")))
                Directory.Delete(Path.Combine(Dir, "Hall1", "BOM"), true);
            Directory.CreateDirectory(Path.Combine(Dir, "Hall1", "Extracts"));
            File.Copy(DotNetRoots.DataSources.getDBFilePath(DSCROOTSCOMLib.eDSN.kPROJECT), Path.Combine(Dir, Name), true);
            File.Delete(Path.Combine(Path.GetTempPath(), "ExtractExample.xml"));
            string example = BomDbAccess.saveExtractExample();
            File.Copy(example, Path.Combine(Dir, "Hall1", "Extracts", "Hall1.xml"), true);
            File.Copy(example, Path.Combine(Dir, "Hall1", "Extracts", "DetailDwgExtract.xml"), true);
            new AsAccess("", true);
        }

        public static string Bom(string file) { return Path.Combine(Dir, "Hall1", "BOM", file); }

        /// <summary>The file standing for the named pipe the viewer sends its update on.</summary>
        public static string PipeFile
        {
            get { return Path.Combine(Path.GetTempPath(), "BOMUPDCREATIONPIPE_" + System.Diagnostics.Process.GetCurrentProcess().Id); }
        }

        /// <summary>Runs a template of the program's database on extract 1 into an .rdf, as the batch start does.</summary>
        public static BomTemplate Run(int templateKey)
        {
            ForgetProject();
            BomDbAccess.Init(Dir + "\\" + Name);
            BomTemplate template = new BomTemplate(templateKey, eReportLocation.kAdvance, 1, Dir, Name);
            template.SavedFilePath = Path.Combine(Dir, "run" + templateKey + ".rdf");
            template.ShowBom(eModelExtractOptions.kUseFromDb, eOperation.kRdf, "");
            return template;
        }

        /// <summary>
        /// Each command of the program runs in a process of its own; here they share one, so the
        /// project a preview (Init("")) dropped is registered again by the next command.
        /// </summary>
        static void ForgetProject()
        {
            typeof(BomDbAccess).GetField("m_strProjectDatabaseName", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).SetValue(null, "");
        }

        /// <summary>The process XML the last run wrote (the report's data).</summary>
        public static XmlDocument ProcessXml()
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(Path.GetTempPath() + "ProcessXml" + System.Diagnostics.Process.GetCurrentProcess().Id + ".xml");
            return doc;
        }

        /// <summary>Runs BomViewer as the host starts it.</summary>
        public static void Viewer(params string[] args)
        {
            ForgetProject();
            System.Reflection.Assembly.Load("BomViewer").EntryPoint.Invoke(null, new object[] { args });
        }

        /// <summary>
        /// Calls action while a timer answers the dialogs it opens: each open form is handed to
        /// answer, which closes it (or returns false to leave it).
        /// </summary>
        public static void Answering(Func<Form, bool> answer, Action action)
        {
            Timer timer = new Timer { Interval = 300 };
            timer.Tick += delegate
            {
                foreach (Form form in Application.OpenForms)
                    if (form.Visible && answer(form))
                        break;
            };
            timer.Start();
            try { action(); }
            finally { timer.Stop(); timer.Dispose(); }
        }
    }
}
