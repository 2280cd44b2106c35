using System.Data.Odbc;
using System;

namespace EC3JointDesign
{
    class Material
    {
        private double m_dfTensileStrength; // The tensile strength 
        private double m_dfYieldingStress;  // The yield strength
        private double m_dfElasticityModulus; // The modulus of elasticity
        private string m_sMaterialName; // The material name
        private string m_sMaterialRunName; //The material run name

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="sMaterialName"></param>
        public Material(string sMaterialName)
        {
            m_sMaterialName = sMaterialName;
            m_sMaterialRunName = sMaterialName;
            m_dfTensileStrength = 0.0;
            m_dfYieldingStress = 0.0;
            m_dfElasticityModulus = 0.0;
            // Strengths stay at 0.0 and the run name stays equal to the key when no row matches. A
            // lookup that fails, or a matched row with an empty value, throws to the caller.
            setMaterialData();
        }

        /// <summary>
        /// Gets material data from the database 
        /// All strengths are divided by 1000. because the material database, records the material properties in N/mm2
        /// SteelBIM however, uses KN/mm2
        /// </summary>
        private void setMaterialData()
        {
            string tblMaterial = "Material";

            string strCmd =
               "SELECT " 
               + tblMaterial + ".Fu, " 
               + tblMaterial + ".Fy, " 
               + tblMaterial + ".E, " 
               + tblMaterial + ".RunName FROM " 
               + tblMaterial + 
               " WHERE " + tblMaterial + ".Key = ?";

            // Strength values come back in N/mm2 and are multiplied by 0.001 to give kN/mm2, so
            // 355 N/mm2 becomes 0.355.
            using (OdbcConnection connection = new OdbcConnection(DotNetRoots.DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.DSN_MATERIALS)))
            {
                OdbcCommand command;
                try
                {
                    command = new OdbcCommand(strCmd, connection);
                    // The key is bound as a parameter instead of being concatenated into the SQL;
                    // a null name is sent as DBNull.
                    command.Parameters.AddWithValue("@Key", (object)m_sMaterialName ?? DBNull.Value);
                    connection.Open();
                    OdbcDataReader reader = command.ExecuteReader();
                    // If several rows match the key, the last one read wins.
                    while (reader.Read())
                    {
                        m_dfTensileStrength = reader.GetDouble(0) * 0.001;
                        m_dfYieldingStress = reader.GetDouble(1) * 0.001;
                        m_dfElasticityModulus = reader.GetDouble(2) * 0.001;
                        m_sMaterialRunName = reader.GetString(3);
                    }
                    reader.Close();
                }
                catch (Exception) { throw; }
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
