// Stand-in for the host's DSCODBCCOMLib type library: OdbcTable, row search in a table of the host's
// databases over ODBC. SetCurrent names the table (looked up in the rules database first, then in the
// other built databases) and clears the criteria; columns are numbered from 0 in the table's order,
// column 0 is the row's key. Search gives the key of the first row matching every criterion (text
// compared without case, numbers as numbers) and makes it current, or -1.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using DotNetRoots;
using DSCROOTSCOMLib;

namespace DSCODBCCOMLib
{
    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00202"), CoClass(typeof(OdbcTableClass))]
    public partial interface OdbcTable
    {
        void SetCurrent(string tableName);
        void AddSearchCriteria(short column, object value);
        object Search();
        void SetCurrentKey(object key);
        object GetCurrentKey();
        object GetAt(short column);
    }

    public partial class OdbcTableClass : OdbcTable
    {
        DataTable m_table;
        DataRow m_current;
        readonly SortedDictionary<int, object> m_criteria = new SortedDictionary<int, object>();

        public virtual void SetCurrent(string tableName)
        {
            m_criteria.Clear();
            m_current = null;
            m_table = null;
            foreach (string connectionString in candidateDatabases())
            {
                using (OdbcConnection connection = new OdbcConnection(connectionString))
                {
                    connection.Open();
                    OdbcCommand exists = new OdbcCommand("SELECT COUNT(*) FROM sqlite_master WHERE type IN ('table', 'view') AND name = ?", connection);
                    exists.Parameters.AddWithValue("@name", tableName);
                    if (Convert.ToInt32(exists.ExecuteScalar()) == 0)
                        continue;
                    m_table = new DataTable(tableName);
                    new OdbcDataAdapter("SELECT * FROM [" + tableName + "]", connection).Fill(m_table);
                    return;
                }
            }
            throw new ArgumentException("table " + tableName + " is in no database", "tableName");
        }

        static IEnumerable<string> candidateDatabases()
        {
            yield return DataSources.getDBConnectionString(eDSN.kRulesDatabase);
            string rules = DataSources.getDBFilePath(eDSN.kRulesDatabase);
            foreach (string file in Directory.GetFiles(DataSources.DatabaseDirectory, "*.sqlite").OrderBy(f => f, StringComparer.Ordinal))
                if (file != rules)
                    yield return "Driver=SQLite3;Database=" + file + ";NoCreat=1;";
        }

        public virtual void AddSearchCriteria(short column, object value)
        {
            m_criteria[column] = value;
        }

        public virtual object Search()
        {
            foreach (DataRow row in m_table.Rows)
            {
                if (m_criteria.All(c => sameValue(row[c.Key], c.Value)))
                {
                    m_current = row;
                    return row[0];
                }
            }
            m_current = null;
            return -1;
        }

        public virtual void SetCurrentKey(object key)
        {
            // -1 is the "no row" key that the searches answer: it clears the current row.
            if (sameValue(-1, key)) { m_current = null; return; }
            m_current = m_table.Rows.Cast<DataRow>().FirstOrDefault(row => sameValue(row[0], key));
            if (m_current == null)
                throw new ArgumentException("no row with key " + key + " in " + m_table.TableName, "key");
        }

        public virtual object GetCurrentKey()
        {
            return GetAt(0);
        }

        /// <summary>The value in a column of the current row (null for an empty cell).</summary>
        public virtual object GetAt(short column)
        {
            if (m_current == null)
                throw new InvalidOperationException("no current row in " + (m_table == null ? "no table" : m_table.TableName));
            object value = m_current[column];
            return value == DBNull.Value ? null : value;
        }

        static bool sameValue(object cell, object wanted)
        {
            if (cell == DBNull.Value || cell == null)
                return wanted == null || wanted == DBNull.Value || wanted.ToString() == "";
            if (wanted == null)
                return false;
            double a, b;
            if (double.TryParse(Convert.ToString(cell, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out a)
                && double.TryParse(Convert.ToString(wanted, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out b))
                return Math.Abs(a - b) <= 1e-9 * Math.Max(1.0, Math.Abs(a));
            return string.Equals(Convert.ToString(cell, CultureInfo.InvariantCulture), Convert.ToString(wanted, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase);
        }
    }
}
