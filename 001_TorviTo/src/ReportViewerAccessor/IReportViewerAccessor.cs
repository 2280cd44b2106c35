/*
 * Contract to load a report file by full path and show it.
 */
namespace ReportViewerAccessor
{
    public interface IReportViewerAccessor
    {
        void LoadReport(string strFullPathReportName);
        void ShowReport();
    }
}
