/*
 * Gathers static lookups against ODBC data sources: a lazily cached map of resource strings,
 * prompt text looked up by number, and presize values chosen by beam height. Each lookup builds
 * its SQL as text, opens its own connection and swallows any exception. On failure or no rows, it
 * returns whatever default was set first.
 */
using System;
using System.Collections.Generic;
using System.Data.Odbc;
using System.Text;
using System.Windows.Forms;
using DotNetRoots;


namespace CyvaBex
{
    /// <summary>
    /// Static class to hide implementation details of database access
    /// </summary>
    static class DbUtils
    {
        /// <summary>
        /// Stays null until the first read of Resource. After that it is never reloaded, even if
        /// the load failed and left it empty or partial.
        /// </summary>
        private static Dictionary<string, string> m_dicResources = null;

        /// <summary>
        /// This Dictionary contains all resource strings (table JointDesignResources)
        /// </summary>
        public static Dictionary<string, string> Resource
        {
            get
            {
                // The first access triggers the database read; every later access returns the same
                // dictionary.
                if (m_dicResources == null)
                    readResourceValue();

                return m_dicResources;
            }
        }
        /// <summary>
        /// Read all rows from JointDesignResources into m_dicResources
        /// </summary>
        private static void readResourceValue()
        {
            // The dictionary is created before querying, so a failed connection still leaves a
            // non-null, empty cache, and that cache is what later calls see.
            m_dicResources = new Dictionary<string, string>();

            string sTableName = @"JointDesignResources";
            string queryString = @"SELECT * FROM " + sTableName;

            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.eDSNEcclBoltsCoeff)))
            {
                OdbcCommand command = new OdbcCommand(queryString, connection);
                try
                {
                    connection.Open();
                    OdbcDataReader reader = command.ExecuteReader();

                    while (reader.Read())
                    {
                        // Rows whose key or value is NULL are skipped; only the first two columns
                        // are used.
                        if (reader.IsDBNull(0) || reader.IsDBNull(1))
                            continue;
                        // A duplicate key makes Add throw; the empty catch then ends the loop,
                        // keeping only the rows read before it.
                        m_dicResources.Add(reader.GetString(0), reader.GetString(1));
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                }
            }
        }

        public static string getResourceValue(string sResourceKey)
        {
            string sResourceValue = null;
            // Returns null for a missing key; a null key makes TryGetValue throw, and nothing here
            // catches it.
            Resource.TryGetValue(sResourceKey, out sResourceValue);

            return sResourceValue;
        }

        /// <summary>
        /// Returns the string value of a specified UPS setting.
        /// </summary>
        /// <param name="nKey">Indicates which UPS setting to read.</param>
        /// <returns>String Value.</returns>
        public static string getUPSPrompt(long nKey)
        {
            // If no row matches or the query fails, this text, for example "UPS PRP 96677", is
            // returned instead.
            string sValue = "UPS PRP " + nKey.ToString();

            string sTableName = "ErrorMessages";
            // SELECT ErrorMessages.ErrorText FROM ErrorMessages WHERE ErrorMessages.ErrorNumber = 54320 AND ErrorMessages.ErrorClass = 'UPS' AND ErrorMessages.ErrorType = 'PRP'
            string queryString = "SELECT " + sTableName + ".ErrorText FROM " + sTableName + " WHERE " +
                                 sTableName + ".ErrorNumber = " + nKey + " AND " +
                                 sTableName + ".ErrorClass = 'UPS' AND " +
                                 sTableName + ".ErrorType = 'PRP'";

            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.eDSNMessages)))
            {
                OdbcCommand command = new OdbcCommand(queryString, connection);

                try
                {
                    connection.Open();
                    OdbcDataReader reader = command.ExecuteReader();
                    while (reader.Read())
                    {
                        sValue = reader.GetString(0);
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                }
            }
            return sValue;
        }

        public static bool getGeneralPresizeValues(double dfBeamHeight, 
                                                   out double dfGeneralBoltDiam, out int nGeneralNoRows, out double dfTopOfSteelToFirstHole)
        {
            dfGeneralBoltDiam = 0;
            nGeneralNoRows = 0;
            dfTopOfSteelToFirstHole = 0;

            bool bRetVal = false;

            string sTableName = "AISC_SettingsForStructuralMembers";
            // Selects every settings row deep enough for the beam; the height goes into the SQL
            // through Utils.doubleToString.
            string queryString = "SELECT " + sTableName + ".BoltDiameter, " + sTableName + ".NumberOfRows, " + sTableName + ".TopOfSteelToFirstHole " +
                                 "FROM " + sTableName + " " +
                                 "WHERE " + sTableName + ".NominalDepth >= " + Utils.doubleToString(dfBeamHeight);


            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.eDSNEcclBoltsCoeff)))
            {
                OdbcCommand command = new OdbcCommand(queryString, connection);

                try
                {
                    connection.Open();
                    OdbcDataReader reader = command.ExecuteReader();
                    // Only the first returned row is used, in whatever order the source yields it,
                    // since the query sets none; true is returned only if such a row was read.
                    while (reader.Read())
                    {
                        dfGeneralBoltDiam = reader.GetDouble(0);
                        nGeneralNoRows = reader.GetInt32(1);
                        dfTopOfSteelToFirstHole = reader.GetDouble(2);
                        bRetVal = true;
                        break;
                    }

                    reader.Close();
                }
                catch (Exception)
                {
                }
            }
            return bRetVal;
        }
    }
}
