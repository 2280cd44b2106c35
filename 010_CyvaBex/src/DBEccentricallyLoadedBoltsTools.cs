/*
 * Reads eccentric-load bolt coefficients from an ODBC source in two steps. getRelatedTableName
 * classes the bolt layout and picks a coefficients table name from a master table.
 * getEccentricLoadCoeff then reads that table at a lower and an upper eccentricity, each through
 * readEccentricLoadCoeff, and interpolates between them. Each query opens its own connection, and
 * any failure gives an empty name or 0.0 instead of an exception.
 */
using System;
using System.Data.Odbc;
using DotNetRoots;

namespace CyvaBex
{
    internal class DBEccentricallyLoadedBoltsTools
    {
        /// <summary>
        /// Maps a column count, a column spacing class and a load angle class to the name of a
        /// coefficients table.
        /// </summary>
        private const string m_AISC_CoeffEccLoadedBoltsMasterTable = "AISC_CoeffEccLoadedBoltsMasterTable";

        public DBEccentricallyLoadedBoltsTools()
        {
        }

        /// <summary>
        /// Returns an empty string when the query fails or matches nothing; with several matching
        /// rows, the last one read wins.
        /// </summary>
        public string getRelatedTableName(int nColumns, double dfColSpacing, double dfLoadAngle)
        {
            string sTableName = "";
            double dfTmp = 0.0;

            // Two-column layouts wider than 76.2 are classed with a step of 139.7, all others with
            // 76.2; only dfTmp reaches the query.
            if ((nColumns == 2) && (dfColSpacing > 76.2) && (!Utils.Equals(dfColSpacing, 76.2)))
                dfTmp = Utils.roundValueUp(dfColSpacing, 139.7);
            else
                dfTmp = Utils.roundValueUp(dfColSpacing, 76.2);

            double dfAngle = Math.Abs(dfLoadAngle);
            // The sign is dropped, then the angle falls into one of three classes: below 15 gives
            // 0, below 45 gives 30, anything else 60; for example -20 becomes 20 and then 30.
            if (((dfAngle < 15) && (!Utils.Equals(dfAngle, 15))))
                dfAngle = 0.0;
            else if (((dfAngle < 45) && (!Utils.Equals(dfAngle, 45))))
                dfAngle = 30.0;
            else
                dfAngle = 60.0;

            if (nColumns == 4)
                dfColSpacing = 101.6;

            // Values go into the SQL text through Utils.doubleToString and are compared with '=',
            // so a row matches only when its stored value equals that text.
            string strQuery = "SELECT " + m_AISC_CoeffEccLoadedBoltsMasterTable + ".CoefficientsTableName " +
                              "FROM " + m_AISC_CoeffEccLoadedBoltsMasterTable + " " + 
                              "WHERE " + m_AISC_CoeffEccLoadedBoltsMasterTable + ".Columns = " + nColumns.ToString() + " AND " +
                              m_AISC_CoeffEccLoadedBoltsMasterTable + ".ColumnSpacing = " + Utils.doubleToString(dfTmp) + " AND " +
                              m_AISC_CoeffEccLoadedBoltsMasterTable + ".LoadAngle = " + Utils.doubleToString(dfAngle);

            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.eDSNEcclBoltsCoeff)))
            {
                OdbcCommand command = new OdbcCommand(strQuery, connection);

                try
                {
                    connection.Open();
                    OdbcDataReader reader = command.ExecuteReader();
                    while (reader.Read())
                    {
                        sTableName = reader.GetString(0);
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                }
            }
            return sTableName;
        }

        /// <summary>
        /// sTableName is normally the result of getRelatedTableName; it is pasted into the SQL as
        /// is.
        /// </summary>
        public double getEccentricLoadCoeff(string sTableName, int _nRows, double _dRowSpacing, double _dEccentricity)
        {
            double dfValue = 0.0;

            // Read the coefficients from the database using the excentricity
            double dfTempC = 0.0;
            double dfTempA = 0.0;
            double dfTempB = 0.0;

            // row spacing class
            double dfRowSpacing = 0.0;
            // Row spacing has two classes: up to and including 76.2 maps to 76.2, anything larger
            // maps to 152.4 (100 gives 152.4).
            if (_dRowSpacing < 76.2 || Utils.Equals(_dRowSpacing, 76.2))
                dfRowSpacing = 76.2;
            else
                dfRowSpacing = 152.4;

            // excentricity class
            double dfExcentricityHigh = 0.0;
            double dfExcentricityLow = 0.0;

            // Below 50.8 and from 914.4 up, both bounds are clamped to the same edge value, so the
            // coefficient is read there without interpolation; between them, the step widens from
            // 25.4 to 50.8 to 101.6 as eccentricity grows.
            if (_dEccentricity < 50.8)
            {
                dfExcentricityHigh = 50.8;
                dfExcentricityLow  = 50.8;
            }
            else if (_dEccentricity < 254.0)
            {
                dfExcentricityLow  = Utils.roundValueDown(_dEccentricity, 25.4);
                dfExcentricityHigh = Utils.roundValueUp(_dEccentricity, 25.4);
            }
            else if (_dEccentricity < 508.0)
            {
                dfExcentricityLow  = Utils.roundValueDown(_dEccentricity, 50.8);
                dfExcentricityHigh = Utils.roundValueUp(_dEccentricity, 50.8);
            }
            else if (_dEccentricity < 914.4)
            {
                dfExcentricityLow  = Utils.roundValueDown(_dEccentricity, 101.6);
                dfExcentricityHigh = Utils.roundValueUp(_dEccentricity, 101.6);
            }
            else
            {
                dfExcentricityHigh = 914.4;
                dfExcentricityLow = 914.4;
            }

            // Query
            string strTable = sTableName;
            string strQuery = "SELECT " + strTable + ".Coefficient FROM " + strTable + " WHERE " +
                              strTable + ".RowSpacing = " + Utils.doubleToString(dfRowSpacing) + " AND " + 
                              strTable + ".Eccentricity = " + Utils.doubleToString(dfExcentricityHigh) + " AND " +
                              strTable + ".Rows = " + _nRows;

            string strQueryMin = "SELECT " + strTable + ".Coefficient FROM " + strTable + " WHERE " +
                                 strTable + ".RowSpacing = " + Utils.doubleToString(dfRowSpacing) + " AND " + 
                                 strTable + ".Eccentricity = " + Utils.doubleToString(dfExcentricityLow) + " AND " +
                                 strTable + ".Rows = " + _nRows;

            // Reading the coefficient from the database
            dfTempB = readEccentricLoadCoeff(strQueryMin);
            // The lower bound is read into dfTempB and the upper into dfTempC, then interpolated
            // linearly; with bounds 101.6 and 127.0, coefficients 2.0 and 1.5 and eccentricity
            // 114.3, the result is 2.0 + (-0.5)(12.7/25.4) = 1.75. A failed read counts as 0.0 in
            // that sum.
            dfTempC = readEccentricLoadCoeff(strQuery);

            // Interpolating the coefficient
            if (!Utils.Equals(dfExcentricityLow, dfExcentricityHigh))
                dfValue = dfTempB + (dfTempC - dfTempB) * (_dEccentricity - dfExcentricityLow) / (dfExcentricityHigh - dfExcentricityLow);
            else
                dfValue = dfTempC;

            return dfValue;
        }

        /// <summary>
        /// Runs a single-column query and returns its last row as a double, or 0.0 when there is no
        /// row or the query throws.
        /// </summary>
        private double readEccentricLoadCoeff(string queryString)
        {
            double dfValue = 0.0;

            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.eDSNEcclBoltsCoeff)))
            {
                OdbcCommand command = new OdbcCommand(queryString, connection);
                try
                {
                    connection.Open();
                    OdbcDataReader reader = command.ExecuteReader();
                    while (reader.Read())
                    {
                        dfValue = reader.GetDouble(0);
                    }
                    reader.Close();
                }
                catch (Exception)
                {
                }
            }
            return dfValue;
        }
    }
}
