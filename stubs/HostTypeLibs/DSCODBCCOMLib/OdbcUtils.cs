// Stand-in for the host's DSCODBCCOMLib type library: OdbcUtils, the host's prompts read from the
// ErrorMessages table (eDSN.kERROR_MESSAGES): GUI strings (ErrorClass 'GUI') and user prompt strings
// (ErrorClass 'UPS'), both of ErrorType 'PRP'. A number with no row gives "".
using System;
using System.Data.Odbc;
using System.Runtime.InteropServices;
using DotNetRoots;
using DSCROOTSCOMLib;

namespace DSCODBCCOMLib
{
    [Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00211")]
    public partial interface IOdbcUtils
    {
        string GetGUIString(int number);
        string GetUPSString(int number);
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00212"), CoClass(typeof(OdbcUtilsClass))]
    public partial interface OdbcUtils : IOdbcUtils
    {
    }

    public partial class OdbcUtilsClass : OdbcUtils
    {
        public virtual string GetGUIString(int number)
        {
            return prompt(number, "GUI");
        }

        public virtual string GetUPSString(int number)
        {
            return prompt(number, "UPS");
        }

        static string prompt(int number, string errorClass)
        {
            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(eDSN.kERROR_MESSAGES)))
            {
                connection.Open();
                OdbcCommand command = new OdbcCommand("SELECT ErrorText FROM ErrorMessages WHERE ErrorNumber = ? AND ErrorClass = ? AND ErrorType = 'PRP'", connection);
                command.Parameters.AddWithValue("@ErrorNumber", number);
                command.Parameters.AddWithValue("@ErrorClass", errorClass);
                object text = command.ExecuteScalar();
                return text == null || text == DBNull.Value ? "" : Convert.ToString(text);
            }
        }
    }
}
