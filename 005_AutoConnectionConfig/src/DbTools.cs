/*
 * Static helpers around the project database: registering a database through the COM Project
 * object, deriving the database path from a drawing path, and creating one auto connection table
 * by name. createTable looks up its statement in m_strSqlCreateAutoConnectionTables and runs it
 * over ODBC. It reports success or failure as a bool rather than throwing.
 */
using System;
using System.IO;

using DSCROOTSCOMLib;
using System.Data.Odbc;

namespace AutoConnectionConfig
{
    /// <summary>
    /// Helpers for the project database.
    /// </summary>
	public static class DbTools
	{
		/// <summary>
		/// Each call creates a new COM Project instance just for this registration.
		/// </summary>
		public static void registProject( string strDatabaseFullPathName )
		{
			Project proj = new ProjectClass();
            proj.registProject( strDatabaseFullPathName );
		}   

		public static string getProjectDatabasePath( string dwgFullPathName )
		{
			// The path must be rooted and the file must exist; relative or missing paths return
			// null.
			if ( Path.IsPathRooted( dwgFullPathName )
					&& File.Exists(dwgFullPathName) )
			{
				// Only the extension changes, so a drawing named plant.dwg maps to plant.mdb in
				// the same folder; whether the .mdb file exists is not checked.
				return Path.ChangeExtension(dwgFullPathName,".mdb");
			}
			else
				return null;
		}

        public static bool createTable(string _connectionString, string tableName)
        {
            const string leadin = "CREATE TABLE ";
            string sqlCreateACTable = null;
            // The trailing " (" makes the match exact on the table name. For
            // AutoConnectionCategories the pattern is "CREATE TABLE AutoConnectionCategories (",
            // which does not match the statement for AutoConnectionCategoriesItems even though the
            // names share a prefix. The comparison ignores case.
            string tableNamePattern = leadin + tableName + " (";
            foreach (string sqlCreate in m_strSqlCreateAutoConnectionTables)
            {
                if (sqlCreate.StartsWith(tableNamePattern, StringComparison.InvariantCultureIgnoreCase))
                {
                    sqlCreateACTable = sqlCreate;
                    break;
                }
            }
            // An unknown table name returns false without opening a connection.
            if (sqlCreateACTable == null)
            {
                return false;
            }

            try
            {
                using (OdbcConnection cn = new OdbcConnection(_connectionString))
                {
                    cn.Open();
                    using (OdbcCommand cmdCreateAutoConnectionCategories = new OdbcCommand(sqlCreateACTable, cn))
                        cmdCreateAutoConnectionCategories.ExecuteNonQuery();
                }
            }
            catch (SystemException)
            {
                // ODBC errors derive from SystemException, so a failed open or a rejected
                // statement ends here as false instead of an exception.
                return false;
            }
            return true;
        }

        /// <summary>
        /// Holds one CREATE TABLE statement per auto connection table, using long and TEXT(n)
        /// columns. Tables whose name ends in Items or ItemsDesc have no primary key, because
        /// several rows share one Key and differ by SubKey; the deep copy classes read a whole set
        /// by selecting every row with a given Key. Every other table declares Key as its primary
        /// key, and columns such as Categories.Items or Categories.Profile hold keys of those other
        /// tables.
        /// </summary>
        static string[] m_strSqlCreateAutoConnectionTables =
                     {   "CREATE TABLE AutoConnectionCategories ([Key] "
                        +"long CONSTRAINT [Key] PRIMARY KEY, [RunName]"
                        +" TEXT(64), [Items] long,[Profile] long)"
                        ,"CREATE TABLE AutoConnectionCategoriesItems "
                        +"([Key] long, [SubKey] long,[RunName] TEXT(64), [Description]"
                        +" long)"
                        ,
                        "CREATE TABLE AutoConnectionCategoriesItemsDesc "
                        +"([Key] long ,[SubKey] long,[RunName] TEXT(64),"
                        +"[ConnectionZone] long,[ModelRolesSet] long)"
                        ,
                        "CREATE TABLE AutoConnectionConfig ([Key] long "
                        +"CONSTRAINT [Key] PRIMARY KEY,[RunName] TEXT(64), [Category] long,"
                        +" [InputSet] long, [InputSetConds] long, "
                        +"[RuleInternalName] TEXT(64), "
                        +"[ObjectsOrderForJoints] long, [OwnerText] TEXT(15))"
                        ,
                        "CREATE TABLE AutoConnectionGeomConditions ([Key] "
                        +"long CONSTRAINT [Key] PRIMARY KEY, [RunName] TEXT(64), "
                        +"[CondType] long, [RelativePosition] long, "
                        +"[MainMemberConnection] long, [StartAngle] long, [EndAngle] "
                        +"long, [OwnerText] TEXT(15))"
                        ,
                        "CREATE TABLE AutoConnectionInputObjectCondItems "
                        +"([Key] long ,"
                        +"[SubKey] long,[ObjectSubKey1] long,[ObjectSubKey2] long,"
                        +"[Condition] long)"
                        ,
                        "CREATE TABLE AutoConnectionInputObjectCondSet "
                        +"([Key] long CONSTRAINT [Key] PRIMARY KEY,"
                        +"[RunName] TEXT(64),[OwnerText] TEXT(15),[Items] long)",
                        "CREATE TABLE AutoConnectionInputObjects ([Key] long "
                        +"CONSTRAINT [Key] PRIMARY KEY,[RunName] TEXT(64),"
                        +"[ObjectType] long,[ObjectSpecific] TEXT(64))"
                        ,
                        "CREATE TABLE AutoConnectionInputSet ([Key] long "
                        +"CONSTRAINT [Key] PRIMARY KEY,[RunName] TEXT(64),"
                        +"[OwnerText] TEXT(15),[Items] long,[Item1] long,"
                        +"[Item2] long,[Item3] long,[Item4] long,[Item5] long,"
                        +"[Item6] long,[Item7] long)"
                         ,
                         "CREATE TABLE AutoConnectionModelRoles ([Key] long "
                         +"CONSTRAINT [Key] PRIMARY KEY,[RunName] TEXT(64),[Items] long)"
                         ,
                         "CREATE TABLE AutoConnectionModelRolesItems ([Key] "
                         +"long,[SubKey] long,[ModelRole] TEXT(64))",
                         "CREATE TABLE AutoConnectionObjectsOrderForJoints ([Key] long "
                         +"CONSTRAINT [Key] PRIMARY KEY,[RunName] TEXT(64),"
                         +"[ObjNr] long,[Obj1] long,[Obj2] long,[Obj3] long)",
                        "CREATE TABLE AutoConnectionProfiles ([Key] long "
                        +"CONSTRAINT [Key] PRIMARY KEY,[RunName] "
                        +"TEXT(64),[Owner] TEXT(15))",
                        "CREATE TABLE AutoConnectionRuleSettingsGeneral "
                        +"([Key] long CONSTRAINT [Key] "
                        +"PRIMARY KEY,[RuleInternalName] TEXT(64),"
                        +"[RuleParamKey] long,[OwnerText] TEXT(15))"

,"CREATE TABLE AutoConnectionRuleSettingsProfiles ([Key] "
+"long CONSTRAINT [Key] PRIMARY KEY,[Profile] long,"
+"[RuleInternalName] TEXT(64),[RuleParamKey] "
+"long,[OwnerText] TEXT(15))"
,"CREATE TABLE AutoConnectionRuleSettingsCategories "
+"([Key] long CONSTRAINT [Key] PRIMARY "
+"KEY,[Category] long,[RuleInternalName] TEXT(64),"
+"[RuleParamKey] long,[OwnerText] TEXT(15))"

,"CREATE TABLE AutoConnectionRuleSettingsConfigurations "
+"([Key] long CONSTRAINT [Key] PRIMARY KEY,[Category] "
+"long,[InputSet] long,[InputSetConds] long,[RuleInternalName] "
+"TEXT(64),[RuleParamKey] long,[OwnerText] TEXT(15))"

                     }; 
    
	}
}
