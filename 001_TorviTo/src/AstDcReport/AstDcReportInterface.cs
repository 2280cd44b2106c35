/*
 * Contract for building a report from sections and lines, written as XML.
 */
namespace AstDcReport
{
    public interface AstDcReportInterface
    {
        int StartReport(string reportName);
        int addSection(string sectionName);
        int addLine(string line);
        int writeXml(string fileName);
        string writeXml();
    }
}
