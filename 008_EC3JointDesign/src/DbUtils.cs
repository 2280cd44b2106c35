using System;
using System.Collections.Generic;
using System.Data.Odbc;
using DotNetRoots;

namespace EC3JointDesign
{
    /// <summary>
    /// Static class to hide implementation details of database access
    /// </summary>
    static class DbUtils
    {
        /// <summary>
        /// Cache of all resource rows, filled on the first access and kept for the life of the process.
        /// </summary>
        private static Dictionary<string, string> m_dicResources = null;

        /// <summary>
        /// This Dictionary contains all resource strings (table JointDesignResources)
        /// </summary>
        public static Dictionary<string, string> Resource
        {
            get
            {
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
            m_dicResources = new Dictionary<string, string>();

            string queryString = @"SELECT * FROM JointDesignResources";

            // Resources are read from the same data source as the Eurocode 3 design tables.
            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.eDSN_SteelUnits)))
            {
                OdbcCommand command = new OdbcCommand(queryString, connection);
                try
                {
                    connection.Open();
                    OdbcDataReader reader = command.ExecuteReader();

                    while (reader.Read())
                    {
                        if (reader.IsDBNull(0) || reader.IsDBNull(1))
                            continue;
                        m_dicResources.Add(reader.GetString(0), reader.GetString(1));
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Returns null when the key is absent.
        /// </summary>
        public static string getResourceValue(string sResourceKey)
        {
            string sResourceValue = null;
            Resource.TryGetValue(sResourceKey, out sResourceValue);

            return sResourceValue;
        }

        /// <summary>
        /// Returns the string value of a specified UPS setting ("UPS PRP &lt;key&gt;" when there is none).
        /// </summary>
        /// <param name="nKey">Indicates which UPS setting to read.</param>
        /// <returns>String Value.</returns>
        public static string getUPSPrompt(long nKey)
        {
            string sValue = "UPS PRP " + nKey.ToString();

            string queryString = "SELECT ErrorMessages.ErrorText FROM ErrorMessages WHERE ErrorMessages.ErrorNumber = ? " +
                                 "AND ErrorMessages.ErrorClass = 'UPS' AND ErrorMessages.ErrorType = 'PRP'";

            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.eDSNMessages)))
            {
                OdbcCommand command = new OdbcCommand(queryString, connection);
                command.Parameters.AddWithValue("ErrorNumber", nKey);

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
    }
}
