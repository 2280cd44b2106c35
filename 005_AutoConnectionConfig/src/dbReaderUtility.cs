using System;
using System.Collections.Generic;
using System.Text;
using System.Data.Odbc;
using System.Data;
using DotNetRoots;
using DSCROOTSCOMLib;
using System.Windows.Forms;
using System.Xml.XPath;
namespace AutoConnectionConfig
{
    /// <summary>
    /// Provides static helpers that read defaults, rule names and prompts from the databases
    /// </summary>
    internal static class dbReaderUtility
    {
        /// <summary>
        /// Represents variable which is used to determine from which key to start for the new added value
        /// </summary>
        public static int ODBCNewValueStart
        {
            get
            {
                // -2 is the "not yet read" marker; reopenDatabase resets it so the next access
                // queries Default_INT again.
                if (m_nODBCNewValueStart == -2)
                {
                    // A missing key still returns true with -1, so -2 can only survive here if the
                    // read itself failed; the fallback of 1 covers only that failure case.
                    getDefault("ODBC", "NewKeyValueStart", out m_nODBCNewValueStart);
                    if (m_nODBCNewValueStart == -2)
                        m_nODBCNewValueStart = 1;
                }

                return m_nODBCNewValueStart;
            }
        }

        /// <summary>
        /// Represents variable which is used to determine the markup for a new added value
        /// </summary>
        public static string ODBCOwnerKey
        {
            get
            {
                // "#%#" is the "not yet read" marker. The fallback "#%# " carries a trailing
                // space, so a failed or unchanged read is cached and never queried again.
                if (string.Compare(m_strODBCOwnerKey, "#%#", StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    getDefault("ODBC", "OwnerKey", out m_strODBCOwnerKey);
                    // A missing row leaves the value as an empty string, not "#%#", so the
                    // fallback applies only when the stored value is itself "#%#" or the read
                    // failed before any assignment.
                    if (string.Compare(m_strODBCOwnerKey, "#%#", StringComparison.InvariantCultureIgnoreCase) == 0)
                        m_strODBCOwnerKey = "#%# ";
                }

                return m_strODBCOwnerKey;
            }
        }
        /// <summary>
        /// Represents variable which is used to determine if the current machine running the AutoConnection application is a developer or not
        /// </summary>
        /// 
        public static bool isDeveloper
        {
            get
            {
                if (m_nIsDeveloper == -2)
                {
                    // The result is cached as 1 or 0. RangeStart and RangeEnd stay -2 unless a
                    // matching DevelopersIDs row was read here.
                    m_nIsDeveloper = setDeveloperRange() ? 1 : 0;
                }


                return (m_nIsDeveloper == 1);
            }
        }
        /// <summary>
        /// Represents variable which is used to define the start of the developer range
        /// </summary>
        public static int RangeStart
        {
            get
            {
                // Stays -2 until isDeveloper has been read at least once and found a matching row.
                return m_nRangeStart;
            }
        }
        /// <summary>
        /// Represents variable which is used to define the end of the developer range
        /// </summary>
        public static int RangeEnd
        {
            get
            {
                return m_nRangeEnd;
            }
        }

        /// <summary>
        /// Represents the internal rule names to the display rule names of the rules
        /// </summary>
        public static Dictionary<string, string> Rules
        {
            get
            {
                // Built lazily. A failed query leaves an empty dictionary rather than null, so the
                // database is not retried until reopenDatabase.
                if (m_dicRules == null)
                {
                    getRuleNameDictionary();
                }
                return m_dicRules;
            }
        }
        /// <summary>
        /// Represents the internal rule names to the display rule names of the HRL rules
        /// </summary>
        public static Dictionary<string, string> HRLRules
        {
            get
            {
                if (m_dicHRLRules == null)
                {
                    getHRLRuleNameDictionary();
                }
                return m_dicHRLRules;
            }
        }
        /// <summary>
        /// Represents the internal rule names to the table name that holds the rule comments
        /// </summary>
        public static Dictionary<string, string> RulesTableName
        {
            get
            {
                if (m_dicRulesTableName == null)
                {
                    InitRulesTableNameDictionary();
                }
                return m_dicRulesTableName;
            }
        }

        /// <summary>
        /// Returns the default _value of default class/name
        /// </summary>
        /// <param name="_class">the default class</param>
        /// <param name="_name">the default name</param>
        /// <param name="_value">The default _value</param>
        /// <returns></returns>
        public static bool getDefault(string _class, string _name, out int _value)
        {
            // -1 is returned when no row matches the key, and the method still returns true; false
            // means only that the connection or query threw.
            _value = -1;

            // The key is "class_name", e.g. ("ODBC", "NewKeyValueStart") looks up
            // "ODBC_NewKeyValueStart".
            string strKey = _class + "_" + _name;
            string strCommand = "SELECT Value FROM Default_INT WHERE Key = ?";
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eAutoConnectionConfig)))
            {
                try
                {
                    OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                    // ODBC binds parameters by position to "?", so the name "@key" is ignored.
                    odbcComm.Parameters.AddWithValue("@key", strKey);
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();
                    if (reader.Read())
                    {

                        _value = reader.GetInt32(0);
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Returns the default _value of default class/name
        /// </summary>
        /// <param name="_class">the default class</param>
        /// <param name="_name">the default name</param>
        /// <param name="_value">The default _value</param>
        /// <returns></returns>
        public static bool getDefault(string _class, string _name, out double _value)
        {
            // 0 is returned when no row matches, with a true result, so a stored 0 and a missing
            // key cannot be told apart.
            _value = 0;

            string strKey = _class + "_" + _name;
            string strCommand = "SELECT Value FROM Default_DBL WHERE Key = ?";
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eAutoConnectionConfig)))
            {
                try
                {
                    OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                    odbcComm.Parameters.AddWithValue("@key", strKey);
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();
                    if (reader.Read())
                    {
                        
                        _value = reader.GetDouble(0);
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Returns the default name of default class/name
        /// </summary>
        /// <param name="_class">the default class</param>
        /// <param name="_name">the default name</param>
        /// <param name="_value">The default _value</param>
        /// <returns></returns>
        public static bool getDefault(string _class, string _name, out string _value)
        {
            // A missing key yields an empty string with a true result.
            _value = "";

            string strKey = _class + "_" + _name;
            string strCommand = "SELECT Value FROM Default_STR WHERE Key = ?";
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eAutoConnectionConfig)))
            {
                try
                {
                    OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                    odbcComm.Parameters.AddWithValue("@key", strKey);
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();

                    if (reader.Read())
                    {


                        _value = reader.GetString(0);
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                    return false;
                }
            }
            // Results are capped at 15 characters, e.g. a 20-character value keeps only its first
            // 15.
            if (_value.Length > 15)
            {
                string truncatedString = _value.Remove(15);
                _value = truncatedString;
            }
            return true;
        }

        /// <summary>
        /// Clears every cached value so each is reread from the current databases. The prompts
        /// dictionary is not reset here.
        /// </summary>
        public static void reopenDatabase()
        {
            //odbc new definitions
            m_nODBCNewValueStart = -2;
            m_strODBCOwnerKey = "#%#";

            //developer definitions
            m_nIsDeveloper = -2;
            m_nRangeStart = -2;
            m_nRangeEnd = -2;

            // The three dictionaries are rebuilt eagerly rather than lazily, so each opens its own
            // connection at this point.
            InitRulesTableNameDictionary();
            getHRLRuleNameDictionary();
            getRuleNameDictionary();
        }
        /// <summary>
        /// This function builds a dictionary of a pair of a rule internal name and its rule display name by a SQL query
        /// </summary>
        private static void getRuleNameDictionary()
        {
            string strCommand = "SELECT AutoConnectionRules.RuleInternalName, HRLDefinition.RuleRunName FROM HRLDefinition INNER JOIN AutoConnectionRules ON HRLDefinition.InternalName = AutoConnectionRules.RuleInternalName";
            m_dicRules = new Dictionary<string, string>();
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eAutoConnection)))
            {
                OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                try
                {
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();
                    while (reader.Read())
                    {
                        // A duplicate RuleInternalName makes Add throw. The catch then ends the
                        // loop, leaving only the rows read so far.
                        m_dicRules.Add(reader.GetString(0), reader.GetString(1));
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                    //note - readError(strFileExceptionName, ex) could not be used in this function due to a non-static member reference.
                }
            }
        }
        /// <summary>
        /// This function builds a dictionary of a pair of a rule internal name and its hrl rule display name by a SQL query
        /// </summary>
        private static void getHRLRuleNameDictionary()
        {
            string strCommand = "SELECT AutoConnectionRules.RuleInternalName, Rules2nd.JointName FROM Rules2nd INNER JOIN AutoConnectionRules ON Rules2nd.JointID = AutoConnectionRules.RuleInternalName";
            m_dicHRLRules = new Dictionary<string, string>();
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eAutoConnection)))
            {
                OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                try
                {
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();
                    while (reader.Read())
                    {
                        // Only the first JointName per internal name is kept, so a join that
                        // yields several rows does not throw.
                        if (!m_dicHRLRules.ContainsKey(reader.GetString(0)))
                        {
                            // The match is case-insensitive through ToLower, so any casing of this
                            // rule is left out.
                            if (reader.GetString(0).ToLower() != "bracingtoplate")
                                m_dicHRLRules.Add(reader.GetString(0), reader.GetString(1));
                        }
                    }
                    reader.Close();

                }
                catch (Exception)
                {
                    //note - readError(strFileExceptionName, ex) could not be used in this function due to a non-static member reference.
                }
            }
            // Removed after the read, so this rule never appears in HRLRules even if the query
            // returned it.
            if (m_dicHRLRules.ContainsKey("ShearPlate"))
                m_dicHRLRules.Remove("ShearPlate");
        }

        /// <summary>
        /// This function excepts an internal rule name and returns the corresponding display rule name
        /// </summary>
        /// <param name="_ruleInternalName">The string variable which contains the rule internal name</param>
        /// <returns>The rule run name which is connected to the rule interal name</returns>
        public static string getJointRunName(string _ruleInternalName)
        {
            // Falls back to the internal name itself when neither dictionary knows it.
            string runName = _ruleInternalName;

            if (m_dicRules == null)
                getRuleNameDictionary();
            if (m_dicHRLRules == null)
                getHRLRuleNameDictionary();

            if (m_dicRules.ContainsKey(_ruleInternalName))
                m_dicRules.TryGetValue(_ruleInternalName, out runName);
            // Checked after Rules, so a name found in both maps resolves to the HRL display name.
            if (m_dicHRLRules.ContainsKey(_ruleInternalName))
                m_dicHRLRules.TryGetValue(_ruleInternalName, out runName);
            return runName;

        }
        /// <summary>
        /// A list of the tables which must exist in the database in order for it to be valid
        /// </summary>
        static string[] m_tablesName = 
        { 
//AutoConnectionCategories
                "AutoConnectionCategories",
//AutoConnectionCategoriesItems
                "AutoConnectionCategoriesItems",
//AutoConnectionCategoriesItemsDesc
                "AutoConnectionCategoriesItemsDesc",
//AutoConnectionConfig
                "AutoConnectionConfig",
//AutoConnectionGeomConditions
                "AutoConnectionGeomConditions",
//AutoConnectionInputObjectCondItems
                "AutoConnectionInputObjectCondItems",
//AutoConnectionInputObjectCondSet
                "AutoConnectionInputObjectCondSet",
//AutoConnectionInputObjects 
                "AutoConnectionInputObjects",
//AutoConnectionInputSet 
                "AutoConnectionInputSet",
//AutoConnectionModelRoles
                "AutoConnectionModelRoles",
//AutoConnectionModelRolesItems
                "AutoConnectionModelRolesItems",
//AutoConnectionObjectsOrderForJoints
                "AutoConnectionObjectsOrderForJoints",
//AutoConnectionProfiles
                "AutoConnectionProfiles",
//AutoConnectionRule*
                "AutoConnectionRuleSettingsGeneral",
                "AutoConnectionRuleSettingsProfiles",
                "AutoConnectionRuleSettingsCategories",
                "AutoConnectionRuleSettingsConfigurations",
            };
        /// <summary>
        /// Per-rule tables are named this prefix plus "_" plus the rule internal name, e.g.
        /// "AutoConnectionParamSetItems_ShearPlate".
        /// </summary>
        static string m_RuleSettingsTableName = "AutoConnectionParamSetItems";
        /// <summary>
        /// This function tests if the data base is valid by checking its tables
        /// </summary>
        /// <param name="_connectionString">The connection string for the datasource</param>
        /// <param name="_missingTables">store the missing tables</param>
        /// <returns>return true if the database is valid</returns>
        public static bool isValidDatabase(string _connectionString, out string[] _missingTables)
        {
            #region get missing tables list
            string str = "";
            using (OdbcConnection conn = new OdbcConnection(_connectionString))
            {
                // Unlike the other readers, connection and schema errors are not caught here and
                // reach the caller.
                conn.Open();

                System.Data.DataTable tablesDataSchema = getTablesSchema(conn);
                bool foundTable;
                foreach (string tableName in m_tablesName)
                {
                    foundTable = false;
                    foreach (DataRow row in tablesDataSchema.Rows)
                    {
                        // Column 2 of the ODBC "Tables" schema is TABLE_NAME.
                        string strDBtableName = (string)row.ItemArray[2];
                        // Matching is case-insensitive here, unlike tableExist, which compares
                        // exactly.
                        if (strDBtableName.Equals(tableName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            foundTable = true;
                            break;
                        }
                    }
                    if (!foundTable)
                        if (str.Length == 0)
                            str = tableName;
                        else
                            str = str + "#" + tableName;
                }


            }
            if (str.Length == 0)
            {
                // Null, not an empty array, signals that nothing is missing.
                _missingTables = null;
                return true;
            }
            else
            {
                _missingTables = str.Split('#');
                return false;
            }
            #endregion
        }
        /// <summary>
        /// The ODBC "Tables" schema, column 2 holding the table name. Mono's System.Data lacks the ODBC
        /// schema description and throws; the names are then read from the SQLite catalog.
        /// </summary>
        private static System.Data.DataTable getTablesSchema(OdbcConnection conn)
        {
            try
            {
                return conn.GetSchema("Tables");
            }
            catch (ArgumentNullException)
            {
                System.Data.DataTable tables = new System.Data.DataTable();
                new OdbcDataAdapter("SELECT NULL, NULL, name FROM sqlite_master WHERE type = 'table'", conn).Fill(tables);
                return tables;
            }
        }
        /// <summary>
        /// check if a table exist in a data base
        /// </summary>
        /// <param name="_tableName">the table name</param>
        /// <param name="_dsn">the data base dsn name</param>
        /// <returns></returns>
        public static bool tableExist(string _tableName, string _dsn)
        {
            bool tableExist = false;
            System.Data.DataTable tablesDataSchema = null;
            // Any connection or schema failure leaves tablesDataSchema null, so the method reports
            // the table as absent.
            try
            {
                OdbcConnection cc = new OdbcConnection(_dsn);
                cc.Open();
                tablesDataSchema = getTablesSchema(cc);
                cc.Close();
            }
            catch (SystemException )
            {
            }
            if (tablesDataSchema != null)
            {
                foreach (DataRow row in tablesDataSchema.Rows)
                {
                    string strDBtableName = (string)row.ItemArray[2];
                    // Exact, case-sensitive comparison, so a table differing only in case is
                    // treated as missing and a create is attempted.
                    if (_tableName == strDBtableName)
                    {
                        tableExist = true;
                        break;
                    }
                }
            }
            return tableExist;
        }
        /// <summary>
        /// Create the uniqe rule joint tables
        /// </summary>
        /// <param name="_connectionString">the data source</param>
        public static void createJointTables(string _connectionString)
        {
            // Reading Rules forces the lazy load of m_dicRules before it is iterated directly.
            if (Rules != null)
            {
                foreach (KeyValuePair<string, string> item in m_dicRules)
                {
                    string tableCreatingName = m_RuleSettingsTableName + "_" + item.Key;
                    bool isTableExist = tableExist(tableCreatingName, _connectionString);
                    if (!isTableExist)
                    {
                        // The table name comes from rule names in the database and is
                        // concatenated, not parameterized. The column types use the Access/Jet SQL
                        // dialect.
                        string strTableCreate = "CREATE TABLE " + tableCreatingName + "([Key] long CONSTRAINT [Key] PRIMARY KEY," +
                            "[ConfigKey] long,[FilerVersion] long,[NameOnFiler] TEXT(64),[ParamType] long,[Value] TEXT(64),[Override] long)";
                        using (OdbcConnection conn = new OdbcConnection(_connectionString))
                        {
                            OdbcCommand odbcComm = new OdbcCommand(strTableCreate, conn);
                            try
                            {
                                conn.Open();
                                // A failed create is silently ignored, so the caller gets no
                                // signal that a table is still missing.
                                odbcComm.ExecuteNonQuery();

                            }
                            catch (Exception )
                            {
                            }
                        }


                    }
                }
            }
        }

        /// <summary>
        /// Returns true if a row of the specified table is referenced by a row matching the given column conditions
        /// </summary>
        /// <param name="table">the table whose rows are checked</param>
        /// <returns></returns>
        public static bool hasDependencies(System.Data.DataTable table, string colNameEquals, int colValueEquals, string colNameDifferent, int colValueDifferent, eDSN dsn)
        {
            bool result = false;
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(dsn)))
            {
                // Names and values are concatenated into the SQL; both integers are formatted with
                // the current culture's ToString.
                string strCommand = "SELECT Key FROM " + table.TableName
                                                                + " WHERE ["
                                                                + colNameEquals + "] = " + colValueEquals
                                                                + " AND ["
                                                                + colNameDifferent + "] <> " + colValueDifferent;
                OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                try
                {
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();
                    if (reader.HasRows)
                    {
                        result = false;

                        // Reports true as soon as any returned Key matches column 0 of a row not
                        // marked Deleted, so uncommitted additions count but pending deletions do
                        // not.
                        while (reader.Read() && result == false)
                        {
                            foreach (DataRow dataRow in table.Rows)
                            {
                                if (dataRow.RowState != DataRowState.Deleted
                                    && (int)dataRow[0] == reader.GetInt32(0))
                                {
                                    result = true;
                                    break;
                                }
                            }

                        }
                    }
                    reader.Close();

                }
                catch (Exception )
                {
                    // Any query or cast failure is reported as "no dependencies".
                    result = false;
                }
            }

            return result;
        }

        /// <summary>
        /// Returns the GUI_PRP name string for a specified number '35tXXX'
        /// </summary>
        /// <param name="_errorNumber">the error number</param>
        /// <returns>GUI-PRP number as string</returns>
        public static string get_GUIPRP(int _errorNumber)
        {
            // Used unchanged when the prompt is unknown, e.g. 35150 gives "GUI-PRP 35150".
            string strReturn = "GUI-PRP " + _errorNumber.ToString();
            if (m_dicPrompts == null)
                readPrompts();
            if (m_dicPrompts.ContainsKey(_errorNumber))
                m_dicPrompts.TryGetValue(_errorNumber, out strReturn);
            return strReturn;
        }

        /// <summary>
        /// Determines if the current machine running the application is a developer or not
        /// </summary>
        /// <returns></returns>
        private static bool setDeveloperRange()
        {
            bool bIsDeveloper = false;
            // Reading ODBCOwnerKey may itself query the configuration database before the
            // developer lookup runs.
            string ownerKeyText = ODBCOwnerKey;
            string strCommand = "SELECT RangeStart,RangeEnd FROM DevelopersIDs WHERE CompanyText = ?";
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eReplicate)))
            {

                OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                odbcComm.Parameters.AddWithValue("@owner", ownerKeyText);
                try
                {
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();
                    // Only the first matching row is used. No match leaves the ranges at -2 and
                    // reports a non-developer.
                    if (reader.Read())
                    {
                        m_nRangeStart = reader.GetInt32(0);
                        m_nRangeEnd = reader.GetInt32(1);
                        bIsDeveloper = true;
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                }
            }
            return bIsDeveloper;
        }
        /// <summary>
        /// This function reads all the prompt messages from the database to the a dictionary.
        /// The dictionary sorts (key, value) pairs of an error number to its prompt text. 
        /// </summary> 
        private static void readPrompts()
        {
            m_dicPrompts = new Dictionary<int, string>();
            string strCommand = "SELECT ErrorNumber,ErrorText FROM ErrorMessages WHERE ErrorClass = 'GUI' AND ErrorType = 'PRP' AND ErrorNumber >= 35100 AND ErrorNumber < 35200";
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eErrorMessages)))
            {
                OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                try
                {
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();
                    while (reader.Read())
                    {
                        // A duplicate ErrorNumber throws; the catch keeps only the prompts read
                        // before it.
                        m_dicPrompts.Add(reader.GetInt32(0), reader.GetString(1));
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                    //note - readError(strFileExceptionName, ex) could not be used in this function due to a non-static member reference.
                }
            }
        }
        /// <summary>
        /// Represents a list of [key,value] of all the existing rules.<br />
        /// The key is the string of the rule's internal name and the value is 
        /// the external name (name in the table that the rule point at) of the rule.
        /// </summary>  
        private static Dictionary<string, string> m_dicRules = null;
        /// <summary>
        /// Represents a list of [key,value] of all the existing HRL rules.<br />
        /// The key is the string of the rule's internal name and the value is 
        /// the external name (name in the table that the rule point at) of the HRL rule.
        /// </summary>  
        private static Dictionary<string, string> m_dicHRLRules = null;
        /// <summary>
        /// This function builds a dictionary of a pair of a rule internal name and its comments table name by a SQL query
        /// </summary>
        private static void InitRulesTableNameDictionary()
        {
            string strCommand = "SELECT RuleInternalName, TableName FROM AutoConnectionRules";
            m_dicRulesTableName = new Dictionary<string, string>();
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eAutoConnection)))
            {
                OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                try
                {
                    conn.Open();
                    OdbcDataReader reader = odbcComm.ExecuteReader();
                    while (reader.Read())
                    {
                        // "-" marks a null table name; getRuleCommentList treats "-" as "no
                        // comment table".
                        string strRuleInternalName = "-";
                        string strTableName = "-";
                        if (!reader.IsDBNull(1))
                            strTableName = reader.GetString(1);
                        // Rows with a null internal name are skipped. A duplicate name throws and
                        // ends the load early.
                        if (!reader.IsDBNull(0))
                        {
                            strRuleInternalName = reader.GetString(0);
                            m_dicRulesTableName.Add(strRuleInternalName, strTableName);
                        }
                    }
                    reader.Close();

                }
                catch (Exception)
                {
                    //note - readError(strFileExceptionName, ex) could not be used in this function due to a non-static member reference.
                }
            }
        }
        /// <summary>
        /// make the dialog from the configuration table comment to have a valid comment for this rule
        /// </summary>
        /// <param name="_ruleInternalName">current rule name</param>
        /// <param name="_commentList">out list</param>
        public static void getRuleCommentList(string _ruleInternalName, out Dictionary<int, string> _commentList)
        {
            _commentList = new Dictionary<int, string>();
            //RulesTableName maps a rule internal name to the table holding its comments
            if (RulesTableName.ContainsKey(_ruleInternalName))
            {
                string strRuleTable;
                RulesTableName.TryGetValue(_ruleInternalName, out strRuleTable);
                // Rules without a comment table yield an empty list rather than a query.
                if (string.IsNullOrEmpty(strRuleTable) || strRuleTable == "-")
                    return;
                // The table name comes from the database and is concatenated into the SQL.
                string strCommand = "SELECT * FROM " + strRuleTable;
                using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString( eDSN.eAutoConnection)))
                {
                    OdbcCommand odbcComm = new OdbcCommand(strCommand, conn);
                    try
                    {
                        conn.Open();
                        OdbcDataReader reader = odbcComm.ExecuteReader();
                        while (reader.Read())
                        {
                            // Expects column 0 to be an integer key and column 1 text. A null text
                            // or duplicate key stops the read and keeps the entries read so far.
                            _commentList.Add(reader.GetInt32(0), reader.GetString(1));
                        }
                        reader.Close();
                    }
                    catch (Exception)
                    {
                        //note - readError(strFileExceptionName, ex) could not be used in this function due to a non-static member reference.
                    }
                }
            }
        }
        /// <summary>
        /// Represents a list of [key,value] that refers to a rule's internal name to it's table name that 
        /// holds the rules comments in the database.
        /// </summary>
        private static Dictionary<string, string> m_dicRulesTableName = null;

        /// <summary>
        /// Sentinel defaults: -2 and "#%#" mean "not yet loaded" for the lazy properties above.
        /// </summary>
        private static int m_nODBCNewValueStart = -2;
        private static string m_strODBCOwnerKey = "#%#";

        private static int m_nIsDeveloper = -2;
        private static int m_nRangeStart = -2;
        private static int m_nRangeEnd = -2;

        private static Dictionary<int, string> m_dicPrompts = null;
    }
}
