/*
 * Runs BomViewer's entry point and the batch starter inside the test process, with the same
 * arguments the host passes. It uses the model folder that Model prepares. It then checks what
 * each command leaves behind: text, HTML and Excel exports under Hall1\BOM, saved .rdf reports,
 * per-page metafiles in the temp folder, and the file standing for the update pipe. Dialogs opened
 * during a command are answered by the callback given to Model.Answering. That callback runs on a
 * timer every 300 ms, so it must return true for a form it has handled and false for one it leaves
 * alone.
 */
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace TorviTo.Tests
{
    /// <summary>BomViewer's commands and the program's other entry points, run as the host runs them.</summary>
    public class CommandTests
    {
        [Fact]
        public void TxtExportListsTheParts()
        {
            // The export is read from Hall1\BOM, which Model's static constructor deletes once,
            // before the first test runs.
            Model.Viewer("/txt", Model.Dir, Model.Name, "1", "0", "1");
            string text = File.ReadAllText(Model.Bom("TextExport_1_1.txt"));
            Assert.Contains("HEA200", text);
            Assert.Contains("PL 20x300", text);
            Assert.Contains("M20", text);
        }

        [Fact]
        public void HtmlExportListsTheParts()
        {
            Model.Viewer("/html", Model.Dir, Model.Name, "2", "0", "1");
            Assert.Contains("IPE300", File.ReadAllText(Model.Bom("HtmlExport1.html")));
        }

        [Fact]
        public void ExcelExportWritesTheSheetAndSaysWhere()
        {
            string message = null;
            // Every visible form is accepted with OK. The message keeps the title of the last such
            // form that has any controls, and forms without controls leave it unchanged.
            Model.Answering(f => { message = f.Controls.Count > 0 ? f.Text : message; f.DialogResult = DialogResult.OK; return true; },
                () => Model.Viewer("/excel", Model.Dir, Model.Name, "3", "0", "1"));
            Assert.Contains("HEA200", File.ReadAllText(Model.Bom("XlsExport1.xls")));
            Assert.NotNull(message);
        }

        [Fact]
        public void PreviewWithExportPathSavesTheReportAndSendsTheUpdate()
        {
            string rdf = Path.Combine(Model.Dir, "saved.rdf");
            // The two extra arguments give the path to save the report to and a trailing flag. The
            // pipe file's first line and the ids in it are checked as written, without being
            // interpreted.
            Model.Viewer("/p", Model.Dir, Model.Name, "1", "0", "1", rdf, "0");
            Assert.True(File.Exists(rdf));
            string[] update = File.ReadAllLines(Model.PipeFile);
            Assert.Equal("7", update[0]);
            Assert.Contains("1A01", update);
            Assert.Contains("kName", update);
        }

        [Fact]
        public void WmfWritesOneMetafilePerPageAndSendsTheUpdate()
        {
            Model.Viewer("/wmf", Model.Dir, Model.Name, "1", "0", "1");
            // The file name is built from the process id and page index 0, so this is the first
            // page's metafile.
            Assert.True(File.Exists(Path.Combine(Path.GetTempPath(), "grWmfTemp_" + System.Diagnostics.Process.GetCurrentProcess().Id + "_0.wmf")));
            Assert.Contains("1A02", File.ReadAllLines(Model.PipeFile));
        }

        [Fact]
        public void DesignerOpensTheTemplateAndRemembersIt()
        {
            string title = null;
            // Returning false for every other form lets the timer go on to the next open form. The
            // designer itself is dismissed with Cancel.
            Model.Answering(f => { if (!(f is frmDesignerForm)) return false; title = ((frmDesignerForm)f).Text; f.DialogResult = DialogResult.Cancel; return true; },
                () => Model.Viewer("/d", Model.Dir, Model.Name, "2", "0", "1"));
            Assert.NotNull(title);
            // The remembered template is read by reflection through BomTemplate's assembly. "0/2"
            // pairs the "0" and "2" given on the command line.
            object lastOpen = typeof(BomTemplate).Assembly.GetType("TorviTo.RegistryUtility").GetProperty("LastOpenTemplate").GetValue(null);
            Assert.Equal("0/2", lastOpen);
        }

        [Fact]
        public void DesignerDstvControlLoadedAgainOffersEachHeaderTokenOnce()
        {
            BomDstvTemplate dstv = Model.Run(4).m_DstvTemplate;
            int[] offered = new int[2];
            // The same template object is loaded twice, each time into a fresh control and form.
            // If the second load offered more items than the first, tokens would be getting added
            // again on reload.
            for (int i = 0; i < 2; i++)
                using (Form form = new Form())
                {
                    frmDstvControl control = new frmDstvControl();
                    form.Controls.Add(control);
                    form.Show();
                    // The header part's node sits on the designer tree's sixth level.
                    TreeNode node = new TreeNode();
                    // A chain of five nested nodes below a fresh root puts the last node on the
                    // sixth level.
                    for (int level = 0; level < 5; level++)
                        node = node.Nodes.Add("");
                    node.Tag = eDstvTemplatePart.kDstvTag_Header;
                    control.DstvTemplate = dstv;
                    control.CurrentNode = node;
                    // Column 1 of the grid named dataGrid is a combo column. Its item count is the
                    // number of header tokens on offer.
                    offered[i] = ((DataGridViewComboBoxColumn)((DataGridView)control.Controls.Find("dataGrid", true)[0]).Columns[1]).Items.Count;
                }
            Assert.True(offered[0] > 1);
            Assert.Equal(offered[0], offered[1]);
        }

        [Fact]
        public void ViewerStaysOpenWhenTheSaveIsCancelled()
        {
            // Close, answer Yes to saving, cancel the file dialog: the report must stay; the second close answers No.
            int prompts = 0;
            Model.Answering(f =>
            {
                if (f is frmViewerForm)
                {
                    // While another form (a prompt or file dialog) is open, the viewer is skipped,
                    // so the dialog gets answered first.
                    if (Application.OpenForms.Count > 1) return false;
                    // Close is posted rather than called, so it runs after the timer tick returns.
                    // The prompt it raises is then answered by a later tick.
                    f.BeginInvoke((MethodInvoker)f.Close);
                }
                else if (f.GetType().Name == "MessageBoxForm")
                    f.DialogResult = ++prompts == 1 ? DialogResult.Yes : DialogResult.No;
                else
                    f.DialogResult = DialogResult.Cancel;
                return true;
            }, () => Model.Viewer("/p", Model.Dir, Model.Name, "1", "0", "1"));
            Assert.Equal(2, prompts);
        }

        [Fact]
        public void PreviewOfASavedReportShowsItsPages()
        {
            // run1.rdf is the path Model.Run(1) saves its report to.
            string rdf = Path.Combine(Model.Dir, "run1.rdf");
            Model.Run(1);
            int pages = -1;
            // The first visible form is taken to be the viewer. Its page count is read and it is
            // closed, which lets the viewer run return.
            Model.Answering(f => { pages = ((frmViewerForm)f).GetReportDoc.Pages.Count; f.Close(); return true; },
                () => Model.Viewer(rdf));
            Assert.Equal(1, pages);
        }

        [Fact]
        public void BatchStarterWritesTheDstvFile()
        {
            AstBomStarter starter = new AstBomStarter
            {
                ModelExtractKey = 1, TemplateKey = 4, TemplateLocation = 0, ModelPath = Model.Dir, ModelName = Model.Name,
                CommunicationCode = 2, DetailFullPathName = Path.Combine(Model.Dir, "batch.rdf")
            };
            starter.Execute();
            // The DSTV output lands next to DetailFullPathName, with the same name and a .txt
            // extension.
            Assert.Contains("H;C1;HEA200", File.ReadAllText(Path.Combine(Model.Dir, "batch.txt")));
            Assert.True(starter.UpdDerivedObject.UsedObjLength > 0);
        }

        [Fact]
        public void DcReportWriterWritesSectionsAndLines()
        {
            AstDcReport.AstDcReportWriter writer = new AstDcReport.AstDcReportWriter();
            writer.StartReport("Check");
            // A line added before any section is rejected and returns -1.
            Assert.Equal(-1, writer.addLine("before any section"));
            writer.addSection("Bolts");
            writer.addLine("M20 ok");
            string xml = writer.writeXml();
            Assert.Contains("Bolts", xml);
            Assert.Contains("M20 ok", xml);
        }
    }
}
