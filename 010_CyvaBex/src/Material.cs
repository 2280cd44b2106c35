/*
 * Loads the strength and stiffness values of one named material from the Material table through
 * ODBC. The constructor runs the query at once, so the read-only properties return loaded values
 * after construction, or zero if no row matched.
 */
using System;
using System.Text;

namespace CyvaBex
{
    class Material
    {
        double m_dfTensileStrength;
        double m_dfYieldingStress;
        double m_dfElasticityModulus;
        string m_sMaterialName;
		string m_sMaterialRunName;
        public Material( string sMaterialName)
        {
            m_sMaterialName = sMaterialName;
			// If no row is found, the run name stays the same as the material name.
			m_sMaterialRunName = sMaterialName;
            m_dfTensileStrength = 0;
            m_dfYieldingStress  = 0;
            m_dfElasticityModulus = 0;
            setMaterialData();
        }

        void setMaterialData()
        {
            string sTable = "Material";
            // The "?" placeholder is positional under ODBC, so the "@Key" name given below has no
            // effect on binding.
            string sQuery = "SELECT " +
                              sTable + ".Fu, " +
                              sTable + ".Fy, " +
                              sTable + ".E, " +
							  sTable + ".RunName "+
                            " FROM " + sTable +
                            " WHERE " + sTable + ".Key = ?";

            System.Data.Odbc.OdbcConnection conn;
            conn = new System.Data.Odbc.OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.kDSN_Section));
            try
            {
                System.Data.Odbc.OdbcCommand command = new System.Data.Odbc.OdbcCommand(sQuery, conn);
                // A null material name is sent as DBNull.
                command.Parameters.AddWithValue("@Key", (object)m_sMaterialName ?? DBNull.Value);
                try
                {
                    conn.Open();
                    System.Data.Odbc.OdbcDataReader dataReader = command.ExecuteReader();

            // If more than one row matches, the last row read wins.
            while ( dataReader.Read() )
            {
                // Each stored value is scaled by 0.001, so a stored 355000 becomes 355.
                m_dfTensileStrength   = dataReader.GetDouble(0)*0.001;
                m_dfYieldingStress    = dataReader.GetDouble(1)*0.001;
                m_dfElasticityModulus = dataReader.GetDouble(2)*0.001;
						m_sMaterialRunName		= dataReader.GetString(3); 
            }
            dataReader.Close();
                }
                catch ( System.Exception )
                {
                    // Rethrows unchanged; the finally block still disposes the connection.
                    throw;
                }
            }
            finally
            {
                if (conn != null) ((IDisposable)conn).Dispose();
            }
        }
		public double Fy
		{
			get
			{
				return m_dfYieldingStress;
			}
		}
        public double Fu
        {
            get
            {
                return m_dfTensileStrength;
            }
        }
        public double E
        {
            get
            {
                return m_dfElasticityModulus;
            }
        }
        public string MaterialName
        {
            get
            {
                return m_sMaterialName;
            }
        }
    	public string MaterialRunName
    	{
    		get
    		{
					return m_sMaterialRunName;
    		}
    	} 
	}
}
