/*
 * Tests run the AstHost entry point in-process. Each run gets a temporary script of "call" lines
 * and captures the console output. Each test then checks what the class the host creates by name
 * writes.
 */
using System;
using System.IO;
using Xunit;

namespace TorviTo.Tests
{
    /// <summary>The classes the host creates by name (ProgId), started and called by the host program (AstHost).</summary>
    public class StartedByNameTests
    {
        static string Host(string progId, params string[] calls)
        {
            string model = Path.GetTempFileName();
            File.WriteAllLines(model, calls);
            StringWriter output = new StringWriter();
            TextWriter console = Console.Out;
            // Swapping Console.Out captures the host's output. The finally block restores it even
            // when the entry point throws.
            Console.SetOut(output);
            try
            {
                // The string array is wrapped in an object array so that the entry point receives
                // it as its single args parameter.
                System.Reflection.Assembly.Load("AstHost").EntryPoint.Invoke(null, new object[] { new[] { "handler", typeof(AstBomStarter).Assembly.Location, progId, model } });
            }
            finally { Console.SetOut(console); }
            return output.ToString();
        }

        [Fact]
        public void BomStarterWritesTheDstvList()
        {
            // Deleting the file first keeps a leftover from an earlier run from satisfying the
            // assertion.
            File.Delete(Path.Combine(Model.Dir, "host.txt"));
            Host("TorviTo.AstBomStarter", "call ModelExtractKey 1", "call TemplateKey 4", "call TemplateLocation 0", "call ModelPath " + Model.Dir,
                "call ModelName " + Model.Name, "call CommunicationCode 2", "call DetailFullPathName " + Path.Combine(Model.Dir, "host.rdf"), "call Execute");
            Assert.Contains("H;C1;HEA200", File.ReadAllText(Path.Combine(Model.Dir, "host.txt")));
        }

        [Fact]
        public void DcReportWriterWritesItsXml()
        {
            string xml = Path.Combine(Model.Dir, "host.xml");
            File.Delete(xml);
            string output = Host("AstDcReport.AstDcReportWriter", "call StartReport Check", "call addSection Bolts", "call addLine \"M20 ok\"", "call writeXml " + xml);
            // The host's console output reports how often addLine was called.
            Assert.Contains("called addLine: 1", output);
            Assert.Contains("<name>Bolts</name><item>M20 ok</item>", File.ReadAllText(xml));
        }
    }
}
