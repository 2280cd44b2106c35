// Stand-in for the host's DSCROOTSCOMLib type library: the report objects kept in the databases of the
// three report locations (program level eDSN.kADVANCE, user level eDSN.kUSER, the registered project
// eDSN.kPROJECT): report types, templates (their XML in table XmlData), model extracts and reports,
// in the tables of data/Advance, data/User and data/Project. A Save with Key -1 (or a key not in
// the table) adds a row under the next free key and sets Key; result 1 means saved.
using System;
using System.Data.Odbc;
using System.Runtime.InteropServices;
using DotNetRoots;

namespace DSCROOTSCOMLib
{
    #region report types and templates

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00302"), CoClass(typeof(ReportTypeClass))]
    public partial interface ReportType
    {
        int Key { get; set; }
        int Category { get; set; }
        string sRunName { get; set; }
        void Save(Project project, ref int result);
        void SaveToAdvance(UserProjectAccess access, ref int result);
        void SaveToUser(UserProjectAccess access, ref int result);
    }

    public partial class ReportTypeClass : ReportType
    {
        public virtual int Key { get; set; } = -1;
        public virtual int Category { get; set; } = -1;
        public virtual string sRunName { get; set; } = "";

        public virtual void Save(Project project, ref int result) { result = ReportDatabase.Save(eDSN.kPROJECT, this); }
        public virtual void SaveToAdvance(UserProjectAccess access, ref int result) { result = ReportDatabase.Save(eDSN.kADVANCE, this); }
        public virtual void SaveToUser(UserProjectAccess access, ref int result) { result = ReportDatabase.Save(eDSN.kUSER, this); }
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00304"), CoClass(typeof(TemplateClass))]
    public partial interface Template
    {
        int Key { get; set; }
        int Data { get; set; }
        /// <summary>The template's report type key (column Type).</summary>
        int Category { get; set; }
        int ReportHeader { get; set; }
        int ReportFooter { get; set; }
        int PageFooter { get; set; }
        string sRunName { get; set; }
        string Xml { get; set; }
        void Save(Project project, ref int result);
        void SaveToAdvance(UserProjectAccess access, out int result);
        void SaveToUser(UserProjectAccess access, out int result);
    }

    public partial class TemplateClass : Template
    {
        public virtual int Key { get; set; } = -1;
        public virtual int Data { get; set; } = -1;
        public virtual int Category { get; set; } = -1;
        public virtual int ReportHeader { get; set; } = -1;
        public virtual int ReportFooter { get; set; } = -1;
        public virtual int PageFooter { get; set; } = -1;
        public virtual string sRunName { get; set; } = "";
        public virtual string Xml { get; set; } = "";

        public virtual void Save(Project project, ref int result) { result = ReportDatabase.Save(eDSN.kPROJECT, this); }
        public virtual void SaveToAdvance(UserProjectAccess access, out int result) { result = ReportDatabase.Save(eDSN.kADVANCE, this); }
        public virtual void SaveToUser(UserProjectAccess access, out int result) { result = ReportDatabase.Save(eDSN.kUSER, this); }
    }

    #endregion

    #region model extracts and reports (project database)

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00306"), CoClass(typeof(ModelExtractClass))]
    public partial interface ModelExtract
    {
        int Key { get; set; }
        string sRunName { get; set; }
        string sFilenameOrURL { get; set; }
    }

    public partial class ModelExtractClass : ModelExtract
    {
        public virtual int Key { get; set; } = -1;
        public virtual string sRunName { get; set; } = "";
        public virtual string sFilenameOrURL { get; set; } = "";
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00308"), CoClass(typeof(ReportClass))]
    public partial interface Report
    {
        int Key { get; set; }
        int ModelExtract { get; set; }
        int Template { get; set; }
        string sFilenameOrURL { get; set; }
        string sRunName { get; set; }
        int Status { get; set; }
        DateTime Date { get; set; }
        void Save(Project project, ref int result);
    }

    public partial class ReportClass : Report
    {
        public virtual int Key { get; set; } = -1;
        public virtual int ModelExtract { get; set; }
        public virtual int Template { get; set; }
        public virtual string sFilenameOrURL { get; set; } = "";
        public virtual string sRunName { get; set; } = "";
        public virtual int Status { get; set; }
        public virtual DateTime Date { get; set; }

        public virtual void Save(Project project, ref int result)
        {
            result = 0;
            using (OdbcConnection connection = ReportDatabase.Open(eDSN.kPROJECT))
            {
                if (!ReportDatabase.Exists(connection, "Reports", Key))
                {
                    Key = ReportDatabase.NextKey(connection, "Reports");
                    ReportDatabase.Execute(connection, "INSERT INTO Reports ([Key]) VALUES (?)", Key);
                }
                // The table keeps what the reports list reads back: the template a report was made from.
                ReportDatabase.Execute(connection, "UPDATE Reports SET ReportTemplate = ? WHERE [Key] = ?", Template, Key);
            }
            result = 1;
        }
    }

    #endregion

    #region access to the three locations

    [Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00309")]
    public partial interface IAdvanceProjectAccess
    {
        void getReportTypeByKey(ref int key, ReportType reportType);
        void getReportTypeByName(ref string name, ReportType reportType);
        void getTemplateByKey(ref int key, Template template);
        void getTemplateByName(ref string name, Template template);
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D0030A"), CoClass(typeof(AdvanceProjectAccessClass))]
    public partial interface AdvanceProjectAccess : IAdvanceProjectAccess
    {
    }

    public partial class AdvanceProjectAccessClass : AdvanceProjectAccess
    {
        public virtual void getReportTypeByKey(ref int key, ReportType reportType) { ReportDatabase.Read(eDSN.kADVANCE, "[Key]", key, reportType); }
        public virtual void getReportTypeByName(ref string name, ReportType reportType) { ReportDatabase.Read(eDSN.kADVANCE, "RunName", name, reportType); }
        public virtual void getTemplateByKey(ref int key, Template template) { ReportDatabase.Read(eDSN.kADVANCE, "[Key]", key, template); }
        public virtual void getTemplateByName(ref string name, Template template) { ReportDatabase.Read(eDSN.kADVANCE, "RunName", name, template); }
    }

    [Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D0030B")]
    public partial interface IUserProjectAccess
    {
        void getReportTypeByKey(ref int key, ReportType reportType);
        void getReportTypeByName(ref string name, ReportType reportType);
        void getTemplateByKey(ref int key, Template template);
        void getTemplateByName(ref string name, Template template);
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D0030C"), CoClass(typeof(UserProjectAccessClass))]
    public partial interface UserProjectAccess : IUserProjectAccess
    {
    }

    public partial class UserProjectAccessClass : UserProjectAccess
    {
        public virtual void getReportTypeByKey(ref int key, ReportType reportType) { ReportDatabase.Read(eDSN.kUSER, "[Key]", key, reportType); }
        public virtual void getReportTypeByName(ref string name, ReportType reportType) { ReportDatabase.Read(eDSN.kUSER, "RunName", name, reportType); }
        public virtual void getTemplateByKey(ref int key, Template template) { ReportDatabase.Read(eDSN.kUSER, "[Key]", key, template); }
        public virtual void getTemplateByName(ref string name, Template template) { ReportDatabase.Read(eDSN.kUSER, "RunName", name, template); }
    }

    [Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D0030D")]
    public partial interface IProject
    {
        /// <summary>Makes the database file the active project (eDSN.kPROJECT).</summary>
        void registProject(string databaseFile);
        void reopenDatabase();
        void getModelExtractByKey(int key, ModelExtract extract);
        void getReportTypeByKey(int key, ReportType reportType);
        void getReportTypeByName(string name, ReportType reportType);
        void getTemplateByKey(int key, Template template);
        void getTemplateByName(string name, Template template);
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D0030E"), CoClass(typeof(ProjectClass))]
    public partial interface Project : IProject
    {
    }

    public partial class ProjectClass : Project
    {
        public virtual void registProject(string databaseFile) { DataSources.registerDBFile(eDSN.kPROJECT, databaseFile); }

        public virtual void reopenDatabase()
        {
            // Every call opens its own connection, so there is nothing cached to reopen.
        }

        public virtual void getModelExtractByKey(int key, ModelExtract extract)
        {
            using (OdbcConnection connection = ReportDatabase.Open(eDSN.kPROJECT))
            using (OdbcDataReader reader = ReportDatabase.Query(connection, "SELECT [Key], Runname, FileName FROM ModelExtracts WHERE [Key] = ?", key))
            {
                if (!reader.Read())
                    return;
                extract.Key = reader.GetInt32(0);
                extract.sRunName = reader.IsDBNull(1) ? "" : reader.GetString(1);
                extract.sFilenameOrURL = reader.IsDBNull(2) ? "" : reader.GetString(2);
            }
        }

        public virtual void getReportTypeByKey(int key, ReportType reportType) { ReportDatabase.Read(eDSN.kPROJECT, "[Key]", key, reportType); }
        public virtual void getReportTypeByName(string name, ReportType reportType) { ReportDatabase.Read(eDSN.kPROJECT, "RunName", name, reportType); }
        public virtual void getTemplateByKey(int key, Template template) { ReportDatabase.Read(eDSN.kPROJECT, "[Key]", key, template); }
        public virtual void getTemplateByName(string name, Template template) { ReportDatabase.Read(eDSN.kPROJECT, "RunName", name, template); }
    }

    #endregion

    /// <summary>Reads and writes the rows behind the report objects.</summary>
    static class ReportDatabase
    {
        internal static OdbcConnection Open(eDSN location)
        {
            OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(location));
            connection.Open();
            return connection;
        }

        static OdbcCommand Command(OdbcConnection connection, string sql, object[] values)
        {
            OdbcCommand command = new OdbcCommand(sql, connection);
            for (int i = 0; i < values.Length; i++)
                command.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
            return command;
        }

        internal static OdbcDataReader Query(OdbcConnection connection, string sql, params object[] values)
        {
            return Command(connection, sql, values).ExecuteReader();
        }

        internal static void Execute(OdbcConnection connection, string sql, params object[] values)
        {
            Command(connection, sql, values).ExecuteNonQuery();
        }

        internal static bool Exists(OdbcConnection connection, string table, int key)
        {
            return key != -1 && Convert.ToInt32(Command(connection, "SELECT COUNT(*) FROM [" + table + "] WHERE [Key] = ?", new object[] { key }).ExecuteScalar()) > 0;
        }

        internal static int NextKey(OdbcConnection connection, string table)
        {
            return Convert.ToInt32(new OdbcCommand("SELECT COALESCE(MAX([Key]), 0) + 1 FROM [" + table + "]", connection).ExecuteScalar());
        }

        internal static void Read(eDSN location, string column, object value, ReportType reportType)
        {
            using (OdbcConnection connection = Open(location))
            using (OdbcDataReader reader = Query(connection, "SELECT [Key], RunName, Category FROM ReportTypes WHERE " + column + " = ?", value))
            {
                if (!reader.Read())
                    return;
                reportType.Key = reader.GetInt32(0);
                reportType.sRunName = reader.IsDBNull(1) ? "" : reader.GetString(1);
                reportType.Category = reader.IsDBNull(2) ? -1 : reader.GetInt32(2);
            }
        }

        internal static int Save(eDSN location, ReportType reportType)
        {
            using (OdbcConnection connection = Open(location))
            {
                if (!Exists(connection, "ReportTypes", reportType.Key))
                {
                    reportType.Key = NextKey(connection, "ReportTypes");
                    Execute(connection, "INSERT INTO ReportTypes ([Key]) VALUES (?)", reportType.Key);
                }
                Execute(connection, "UPDATE ReportTypes SET RunName = ?, Category = ? WHERE [Key] = ?", reportType.sRunName, reportType.Category, reportType.Key);
            }
            return 1;
        }

        internal static void Read(eDSN location, string column, object value, Template template)
        {
            using (OdbcConnection connection = Open(location))
            {
                int xmlKey;
                using (OdbcDataReader reader = Query(connection, "SELECT [Key], RunName, Type, Data, ReportHeader, ReportFooter, PageFooter, Xml FROM ReportTemplates WHERE " + column + " = ?", value))
                {
                    if (!reader.Read())
                        return;
                    template.Key = reader.GetInt32(0);
                    template.sRunName = reader.IsDBNull(1) ? "" : reader.GetString(1);
                    template.Category = reader.IsDBNull(2) ? -1 : reader.GetInt32(2);
                    template.Data = reader.IsDBNull(3) ? -1 : reader.GetInt32(3);
                    template.ReportHeader = reader.IsDBNull(4) ? -1 : reader.GetInt32(4);
                    template.ReportFooter = reader.IsDBNull(5) ? -1 : reader.GetInt32(5);
                    template.PageFooter = reader.IsDBNull(6) ? -1 : reader.GetInt32(6);
                    xmlKey = reader.IsDBNull(7) ? -1 : reader.GetInt32(7);
                }
                template.Xml = "";
                using (OdbcDataReader reader = Query(connection, "SELECT Xml FROM XmlData WHERE [Key] = ?", xmlKey))
                    if (reader.Read() && !reader.IsDBNull(0))
                        template.Xml = reader.GetString(0);
            }
        }

        internal static int Save(eDSN location, Template template)
        {
            using (OdbcConnection connection = Open(location))
            {
                if (!Exists(connection, "ReportTemplates", template.Key))
                {
                    template.Key = NextKey(connection, "ReportTemplates");
                    Execute(connection, "INSERT INTO ReportTemplates ([Key]) VALUES (?)", template.Key);
                }
                object xmlKey = Command(connection, "SELECT Xml FROM ReportTemplates WHERE [Key] = ?", new object[] { template.Key }).ExecuteScalar();
                if (xmlKey == null || xmlKey == DBNull.Value || !Exists(connection, "XmlData", Convert.ToInt32(xmlKey)))
                {
                    xmlKey = NextKey(connection, "XmlData");
                    Execute(connection, "INSERT INTO XmlData ([Key]) VALUES (?)", xmlKey);
                }
                Execute(connection, "UPDATE XmlData SET Xml = ? WHERE [Key] = ?", template.Xml, xmlKey);
                Execute(connection, "UPDATE ReportTemplates SET RunName = ?, Type = ?, Data = ?, ReportHeader = ?, ReportFooter = ?, PageFooter = ?, Xml = ? WHERE [Key] = ?",
                    template.sRunName, template.Category, template.Data, template.ReportHeader, template.ReportFooter, template.PageFooter, xmlKey, template.Key);
            }
            return 1;
        }
    }
}
