/*
 * Declares the calls a caller uses to create, design and preview a report from a template and
 * model extract key, to get the derived-object update request, and to delete the data source file.
 */
using DSCROOTSCOMLib;

namespace TorviTo
{
    public interface AstAccessInterface
    {
        int CreateBomAs(int nExtractKey, int lTemplate, eReportLocation dsnSource, string strDirectory, string strName, ref int lOper, string strReserved1, long lReserved1, long lReserved2);
        int DesignBomAs(int lTemplate, eReportLocation dsnSource, int nExtractKey, string strDirectory, string strName, ref int retCode);
        int PreviewRdf(string strFileName);
        UpdReqDerivedObject UpdDerivedObject();
        void DeleteDataSourceFile();
    }
}
