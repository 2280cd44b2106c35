/*
 * Tests the three outputs of DocumentReport: a plain-text short report, an HTML detailed report
 * and an RTF detailed report. Each is generated from the joint report that JointReport builds and
 * is checked by reading the written file back. Every test gets its own temporary folder through
 * m_Dir, since xUnit makes a new instance of the class per test. The Generate methods signal
 * failure by returning false.
 */
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using Xunit;

namespace AstDocReport.Tests
{
    public class DocumentReportTests
    {
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());

        /// <summary>
        /// A report as the design modules fill it: a chapter with the joint's picture, then a load
        /// case with a passed and a failed check, formulas in MathML-style markup.
        /// </summary>
        private DocumentReport JointReport()
        {
            DotNetRoots.AstRegistry.registerInstallation();
            Directory.CreateDirectory(m_Dir);
            using (Bitmap picture = new Bitmap(4, 3))
                picture.Save(Path.Combine(m_Dir, "joint.bmp"), ImageFormat.Bmp);

            DocumentReport report = new DocumentReport();
            report.Name = "Shear plate joint";
            report.m_bSupportMathMl = true;
            report.m_bMakeGreekSubstitutions = true;
            report.AddChapter("Input data");
            report.AddSection("Joint picture");
            report.AddParagraph(Path.Combine(m_Dir, "joint.bmp"), ParagraphStatus.kPicture);
            report.AddChapter("Load case 1");
            report.AddSection("Bolt shear");
            // Reaches the Bolt shear section by index. The report-level AddParagraph calls below
            // go to the last section added, as the short report's layout shows.
            report.Chapter[1].Section[0].AddParagraph("V = 42.0 kN ≤ F<sub>v,Rd</sub> = 60.3 kN");
            report.AddParagraph("OK", ParagraphStatus.kOk);
            report.AddSection("Plate bearing");
            report.AddParagraph("F = 80.0 kN ≤ F<sub>b,Rd</sub> = 71.5 kN, alpha = 0.6", ParagraphStatus.KNormal);
            report.AddParagraph("Failed", ParagraphStatus.kError);
            return report;
        }

        [Fact]
        public void ShortReportListsChaptersSectionsAndParagraphsWithTheirCheckResults()
        {
            string path = Path.Combine(m_Dir, "joint.txt");

            Assert.True(JointReport().GenerateShortReport(path));

            // Sections are indented by two spaces and paragraphs by four. The <sub> markup is
            // dropped, the picture paragraph gives no line, and statuses become [OK] and [FAILED].
            // Each failed check is listed as chapter - section, and alpha is left as a word here,
            // unlike in the HTML.
            Assert.Equal(new[] {
                "Shear plate joint", "", "Input data", "  Joint picture", "", "Load case 1", "  Bolt shear",
                "    V = 42.0 kN ≤ Fv,Rd = 60.3 kN", "    [OK] OK", "  Plate bearing",
                "    F = 80.0 kN ≤ Fb,Rd = 71.5 kN, alpha = 0.6", "    [FAILED] Failed", "",
                "Failed verifications:", "  Load case 1 - Plate bearing" }, File.ReadAllLines(path));
        }

        [Fact]
        public void DetailedReportWritesHtmlWithStatusColoursAndThePicture()
        {
            string path = Path.Combine(m_Dir, "joint.html");

            Assert.True(JointReport().GenerateDetailedReport(path));

            string html = File.ReadAllText(path);
            Assert.Contains("<h2>Load case 1</h2>", html);
            Assert.Contains("<h3>Plate bearing</h3>", html);
            Assert.Contains("<p class=\"ok\">OK</p>", html);
            Assert.Contains("<p class=\"failed\">Failed</p>", html);
            Assert.Contains("<img src=\"" + Path.Combine(m_Dir, "joint.bmp") + "\">", html);
            // With m_bMakeGreekSubstitutions set, the word alpha becomes U+03B1 in the HTML.
            Assert.Contains("\u03B1 = 0.6", html);
        }

        [Fact]
        public void ShortAndDetailedReportsFailWhenAParagraphIsNoMarkup()
        {
            // "<=" is no markup, so the report is no XML after the MathML substitutions.
            DocumentReport report = JointReport();
            report.AddParagraph("V = 42.0 kN <= F<sub>v,Rd</sub> = 60.3 kN");

            Assert.False(report.GenerateShortReport(Path.Combine(m_Dir, "nomarkup.txt")));
            Assert.False(report.GenerateDetailedReport(Path.Combine(m_Dir, "nomarkup.html")));
        }

        [Fact]
        public void DetailedRtfReportWritesHeadingsStatusFormatsFormulasAndThePicture()
        {
            string path = Path.Combine(m_Dir, "joint.rtf");

            Assert.True(JointReport().GenerateDetailedRTFReport(path));

            string rtf = File.ReadAllText(path);
            // No \ansicpg follows \ansi, so the report opens the engine with code page 0.
            Assert.StartsWith("{\\rtf1\\ansi\\deff0\\deflang1033", rtf);
            // Colours enter the table in the order they are registered, after the automatic entry
            // 0, so \cf2 is black, \cf4 green for OK and \cf5 red for Failed.
            Assert.Contains("{\\colortbl;\\red255\\green165\\blue0;\\red0\\green0\\blue0;\\red0\\green0\\blue255;\\red0\\green128\\blue0;\\red255\\green0\\blue0;}", rtf);
            // The engine doubles point sizes for \fs, so the title is 24 pt and a chapter 16 pt;
            // spacing is in twips.
            Assert.Contains("\\pard\\ql\\sb300\\sa300\\sl300\\slmult0 {\\f0\\fs48\\b\\cf2 Shear plate joint}\\par", rtf);
            Assert.Contains("\\pard\\ql\\sb200\\sa200\\sl200\\slmult0 {\\f0\\fs32\\b\\i\\cf2 Load case 1}\\par", rtf);
            Assert.Contains("{\\pict\\dibitmap0\\picw4\\pich3", rtf);
            Assert.Contains("V = 42.0 kN \\u8804\\  F}{\\f0\\fs22\\cf2  {\\sub v,Rd}}", rtf);
            Assert.Contains("\\u945\\  = 0.6", rtf);
            Assert.Contains("\\pard\\qc\\sb0\\sa100 ", rtf);
            Assert.Contains("{\\f0\\fs22\\b\\i\\cf4 OK}", rtf);
            Assert.Contains("{\\f0\\fs22\\b\\i\\cf5 Failed}", rtf);
            // The picture file no longer exists after the RTF is written, so generating the RTF
            // report removes it.
            Assert.False(File.Exists(Path.Combine(m_Dir, "joint.bmp")));
        }

        [Fact]
        public void DetailedRtfReportEndsWhenTheLastParagraphHasNoText()
        {
            // A paragraph without text is written as an empty element, so the reader runs on to
            // the end of the document while looking for the paragraph's end.
            foreach (bool bMathMl in new[] { true, false })
            {
                DocumentReport report = JointReport();
                report.m_bSupportMathMl = bMathMl;
                report.AddParagraph(null);
                string path = Path.Combine(m_Dir, "empty" + bMathMl + ".rtf");

                // Running on a task lets the 30-second wait turn a report that never ends into a
                // failed assert instead of a hung test run.
                System.Threading.Tasks.Task<bool> run = System.Threading.Tasks.Task.Run(() => report.GenerateDetailedRTFReport(path));

                Assert.True(run.Wait(30000));
                Assert.True(run.Result);
                // The failed check written before the empty paragraph must still be in the file.
                Assert.Contains("Failed", File.ReadAllText(path));
            }
        }
    }
}
