using System;
using System.Collections.Generic;
using System.Text;
using System.Data.Odbc;
using System.Data;

using AstSTEELAUTOMATIONLib;
using DotNetRoots;

namespace DotNetDialogs
{
    /// <summary>
    /// One joint entry for the rule window. InternalName holds the full prefixed creation command,
    /// not the bare InternalName column.
    /// </summary>
    internal class JointData
    {
        private string m_sRunName;
        private string m_sInternalName;
        private string m_sToolbarBitmap;

        public JointData(string sRunName, string sInternalName, string sToolbarBitmap)
        {
            m_sRunName       = sRunName;
            m_sInternalName  = sInternalName;
            m_sToolbarBitmap = sToolbarBitmap;
        }

        public string RunName
        {
            get { return m_sRunName; }
            set { m_sRunName = value; }
        }

        public string InternalName
        {
            get { return m_sInternalName; }
            set { m_sInternalName = value; }
        }

        public string ToolbarBitmap
        {
            get { return m_sToolbarBitmap; }
            set { m_sToolbarBitmap = value; }
        }
    };

    /// <summary>
    /// One category entry, holding its RunName and ToolbarIcon.
    /// </summary>
    internal class CategoryData
    {
        private string m_sRunName;
        private string m_sToolbarBitmap;

        public CategoryData(string sRunName, string sToolbarBitmap)
        {
            m_sRunName = sRunName;
            m_sToolbarBitmap = sToolbarBitmap;
        }

        public string RunName
        {
            get { return m_sRunName; }
            set { m_sRunName = value; }
        }

        public string ToolbarBitmap
        {
            get { return m_sToolbarBitmap; }
            set { m_sToolbarBitmap = value; }
        }
    };

    /// <summary>
    /// Each query opens its own connection to the bolts-details DSN. The using block disposes it on
    /// every path, including the early return from catch.
    /// </summary>
    internal static class ConnectionManagerDBReader
    {
        private static Dictionary<int, CategoryData> m_dicCategoryList;
        /// <summary>
        /// Loaded on first access only. Init assigns the dictionary before querying, so a failed
        /// load is never retried and keeps whatever rows were added.
        /// </summary>
        public static Dictionary<int, CategoryData> CategoryList
        {
            get
            {
                if (m_dicCategoryList == null)
                {
                    InitCategoryList();
                }
                return m_dicCategoryList;
            }
        }

        private static Dictionary<string, JointData> m_dicJointList;
        /// <summary>
        /// Loaded on first access only. A failed load is never retried, and the dictionary keeps
        /// the joints added before the failure.
        /// </summary>
        public static Dictionary<string, JointData> JointList
        {
            get
            {
                if (m_dicJointList == null)
                {
                    InitJointList();
                }
                return m_dicJointList;
            }
        }

        /// <summary>
        /// The command must start with one of the two prefixes stripped below. A null or shorter
        /// string throws here, outside the try.
        /// </summary>
        public static bool ReadJointDisplayedData(string sRuleFullCommand,
            out string sBitmapID, out string sDescription)
        {
            if (sRuleFullCommand.StartsWith("_AstM4CrConByVb"))
            {   // remove "_AstM4CrConByVb "
                // "_AstM4CrConByVb " is 16 characters, so only the bare InternalName remains.
                sRuleFullCommand = sRuleFullCommand.Substring(16);
            }
            else
            {   // remove "_AstM4CrConByRule 1 "
                // Any other command is assumed to carry the 20-character "_AstM4CrConByRule 1 "
                // prefix.
                sRuleFullCommand = sRuleFullCommand.Substring(20);
            }

            string sSqlCommand = 
                "SELECT " +
                "ConnectionCenter_Joints.BitmapID, " +
                "ConnectionCenter_Joints.JointDescription " +
                "FROM ConnectionCenter_Joints " +
                "WHERE ConnectionCenter_Joints.InternalName = ? ;";

            // These are set before the try, so callers get empty strings even when false is
            // returned.
            sBitmapID = "";
            sDescription = "";

            using (OdbcConnection odbcConnection = new OdbcConnection(DataSources.getDBConnectionString(
                DSCROOTSCOMLib.eDSN.DSN_BOLTS_DETAILS)))
            {
                OdbcCommand odbcCommand = new OdbcCommand(sSqlCommand, odbcConnection);
                // ODBC binds parameters to "?" by position; the "@" name is not used for matching.
                odbcCommand.Parameters.AddWithValue("@InternalName", sRuleFullCommand);

                try
                {
                    //Open the database
                    odbcConnection.Open();

                    //We use the ExecuteReader method of the commands object to return a datareader object
                    // which contains the records of the query          
                    OdbcDataReader odbcReader = odbcCommand.ExecuteReader();

                    // BitmapID Has to be NOT NULL [not a StandardJoint]
                    if (odbcReader.Read() && !odbcReader.IsDBNull(0))
                    {
                        // Only the first row is read. A NULL JointDescription makes GetString
                        // throw, and the method then returns false.
                        sBitmapID    = odbcReader.GetString(0);
                        sDescription = odbcReader.GetString(1);
                    }

                    //Close the Recordset
                    odbcReader.Close();

                    //odbcConnection was just a local variable -- no need to explicitly close it
                }
                catch (Exception)
                {
                    // backout and return failure
                    return false;
                }
            }

            // This also returns true when no row matches or BitmapID is NULL, with both outputs
            // left empty.
            return true;
        }

        public static bool ReadCategoryBitmap(string sCategoryRunName,
            out string sBitmapID)
        {
            string sSqlCommand = 
                "SELECT " +
                "ConnectionCenter_Categories.BitmapID " +
                "FROM ConnectionCenter_Categories " +
                "WHERE ConnectionCenter_Categories.RunName = ? ;";

            sBitmapID = "";

            using (OdbcConnection odbcConnection = new OdbcConnection(DataSources.getDBConnectionString(
                DSCROOTSCOMLib.eDSN.DSN_BOLTS_DETAILS)))
            {
                OdbcCommand odbcCommand = new OdbcCommand(sSqlCommand, odbcConnection);
                // A null run name is sent as "", so it matches only categories whose RunName is
                // empty.
                odbcCommand.Parameters.AddWithValue("@RunName", sCategoryRunName ?? "");

                try
                {
                    //Open the database
                    odbcConnection.Open();

                    //We use the ExecuteReader method of the commands object to return a datareader object
                    // which contains the records of the query          
                    OdbcDataReader odbcReader = odbcCommand.ExecuteReader();

                    // Only the first matching row is used.
                    if (odbcReader.Read())
                    {
                        if (!odbcReader.IsDBNull(0))
                        {
                            sBitmapID = odbcReader.GetString(0);
                        }
                    }

                    //Close the Recordset
                    odbcReader.Close();

                    //odbcConnection was just a local variable -- no need to explicitly close it
                }
                catch (Exception)
                {
                    // backout and return failure
                    return false;
                }
            }

            return true;
        }

        private static bool InitCategoryList()
        {
            string sSqlCommand = 
                "SELECT " +
                "ConnectionCenter_Categories.Key, " +
                "ConnectionCenter_Categories.RunName, " +
                "ConnectionCenter_Categories.ToolbarIcon " +
                "FROM ConnectionCenter_Categories " +
                "ORDER BY ConnectionCenter_Categories.SortOrder;";

            // The dictionary is assigned before the query, so the CategoryList getter will not
            // call this again even after a failure.
            m_dicCategoryList = new Dictionary<int, CategoryData>();

            using (OdbcConnection odbcConnection = new OdbcConnection(DataSources.getDBConnectionString(
                DSCROOTSCOMLib.eDSN.DSN_BOLTS_DETAILS)))
            {
                OdbcCommand odbcCommand = new OdbcCommand(sSqlCommand, odbcConnection);

                try
                {
                    //Open the database
                    odbcConnection.Open();

                    //We use the ExecuteReader method of the commands object to return a datareader object
                    // which contains the records of the query          
                    OdbcDataReader odbcReader = odbcCommand.ExecuteReader();
                    while (odbcReader.Read())
                    {
                        // Key, RunName, ToolbarIcon Must not be NULL
                        if (!odbcReader.IsDBNull(0) && !odbcReader.IsDBNull(1) &&
                            !odbcReader.IsDBNull(2))
                        {
                            // A duplicate Key makes Add throw. The catch then returns false and
                            // keeps the categories added so far.
                            m_dicCategoryList.Add(odbcReader.GetInt32(0),
                                new CategoryData(odbcReader.GetString(1),
                                odbcReader.GetString(2)));
                        }
                    }

                    //Close the Recordset
                    odbcReader.Close();

                    //odbcConnection was just a local variable -- no need to explicitly close it
                }
                catch (Exception)
                {
                    // backout and return failure
                    return false;
                }
            }

            return true;
        }

        private static bool InitJointList()
        {
            string sSqlCommand = 
                "SELECT " +
                "ConnectionCenter_Joints.InternalName, " +
                "ConnectionCenter_Joints.ConnectionCategory, " +
                "ConnectionCenter_Joints.ToolbarIcon, " +
                "ConnectionCenter_Joints.HRLJoint " +
                "FROM ConnectionCenter_Joints " +
                "ORDER BY ConnectionCenter_Joints.SortOrder;";

            // Assigned before the query, so JointList will not reload after a failure.
            m_dicJointList = new Dictionary<string, JointData>();

            using (OdbcConnection odbcConnection = new OdbcConnection(DataSources.getDBConnectionString(
                DSCROOTSCOMLib.eDSN.DSN_BOLTS_DETAILS)))
            {
                OdbcCommand odbcCommand = new OdbcCommand(sSqlCommand, odbcConnection);

                try
                {
                    //Open the database
                    odbcConnection.Open();

                    //We use the ExecuteReader method of the commands object to return a datareader object
                    // which contains the records of the query          
                    OdbcDataReader odbcReader = odbcCommand.ExecuteReader();
                    // The index counts only the joints actually added, in SortOrder.
                    int nIdx = 0;
                    while (odbcReader.Read())
                    {
                        // InternalName, ConnectionCategory, ToolbarIcon, and HRLJoint must not be NULL
                        if (!odbcReader.IsDBNull(0) && !odbcReader.IsDBNull(1) &&
                            !odbcReader.IsDBNull(2) && !odbcReader.IsDBNull(3))
                        {
                            string sInternalName = "_AstM4CrConByVb ";
                            string sRuleRunName = "";
                            // Only an HRLJoint value of 1 selects the rule command. Any other
                            // value keeps the VB command.
                            if (odbcReader.GetInt32(3) == 1)
                            {   // HRLJoint property is set to true
                                sInternalName = "_AstM4CrConByRule 1 ";
                            }
                            sInternalName += odbcReader.GetString(0); // InternalName
                            // If the lookup fails or finds nothing, sRuleRunName stays "" and the
                            // joint is skipped below.
                            getJointRuleRunName(sInternalName, out sRuleRunName);

                            if (sInternalName != "" && sRuleRunName != "")
                            {
                                // The key is category + "#" + a global index, for example "A#0",
                                // "A#1", "B#2". The index keeps keys unique when categories
                                // repeat.
                                m_dicJointList.Add(
                                    // ConnectionCategory
                                    odbcReader.GetString(1) + "#" + nIdx.ToString(),
                                    new JointData(sRuleRunName,
                                        sInternalName,
                                        odbcReader.GetString(2))); // ToolbarIcon
                                nIdx++;
                            }
                        }
                    }

                    //Close the Recordset
                    odbcReader.Close();

                    //odbcConnection was just a local variable -- no need to explicitly close it
                }
                catch (Exception)
                {
                    // backout and return failure
                    return false;
                }
            }

            return true;
        }

        // Get Joint Rule RunName for RuleWindow list. Hard coded joints are not displayed.
        private static bool getJointRuleRunName(string sJointCommand, out string sRuleRunName)
        {
            sRuleRunName = "";
            string sSqlCommand = "";
            string sParameterValue = "";

            // The prefix decides which table supplies the run name: HRLDefinition for VB joints,
            // Rules2nd for rule joints.
            if (sJointCommand.StartsWith("_AstM4CrConByVb"))
            {   // remove "_AstM4CrConByVb "
                sSqlCommand = 
                    "SELECT HRLDefinition.RuleRunName " +
                    "FROM HRLDefinition " +
                    "WHERE HRLDefinition.InternalName = ?;";
                sParameterValue = sJointCommand.Substring(16);
            }
            else
            {   // remove "_AstM4CrConByRule 1 "
                sSqlCommand = 
                    "SELECT Rules2nd.JointName " +
                    "FROM Rules2nd " +
                    "WHERE Rules2nd.JointID = ?;";
                sParameterValue = sJointCommand.Substring(20);
            }

            using (OdbcConnection odbcConnection = new OdbcConnection(DataSources.getDBConnectionString(
                DSCROOTSCOMLib.eDSN.DSN_BOLTS_DETAILS)))
            {
                OdbcCommand odbcCommand = new OdbcCommand(sSqlCommand, odbcConnection);
                odbcCommand.Parameters.AddWithValue("@Name", sParameterValue);

                try
                {
                    //Open the database
                    odbcConnection.Open();

                    //We use the ExecuteReader method of the commands object to return a datareader object
                    // which contains the records of the query          
                    OdbcDataReader odbcReader = odbcCommand.ExecuteReader();

                    // If several rows match, the last non-NULL value wins.
                    while (odbcReader.Read())
                    {
                        if (!odbcReader.IsDBNull(0))
                        {
                            sRuleRunName = odbcReader.GetString(0);
                        }
                    }

                    //Close the Recordset
                    odbcReader.Close();

                    //odbcConnection was just a local variable -- no need to explicitly close it
                }
                catch (Exception)
                {
                    // backout and return failure
                    return false;
                }
            }

            return true;
        }
    }
}
