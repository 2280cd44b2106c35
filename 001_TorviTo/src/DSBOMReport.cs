/*
 * Caches the rows of the TemplateMapping table over ODBC in a static array, filled on the first
 * lookup, and answers lookups by kernel name. FindMappingValue takes the first row whose Kernel
 * matches case-insensitively, splits its Values text on "<Key>" markers, strips tags and line
 * breaks, and returns the piece chosen by level.
 */
using System;
using System.Data.Odbc;
using DotNetRoots;
using System.Windows.Forms;

namespace TorviTo
{
    /// <summary>
    /// Read-only holder for one TemplateMapping row; values are set only by the constructor.
    /// </summary>
    public class TemplateMappingItem
    {
        private string m_RunName;
        private string m_Kernel;
        private string m_Values;

        public TemplateMappingItem(string _RunName, string _Kernel, string _Values)
        {
            m_RunName = _RunName;
            m_Kernel = _Kernel;
            m_Values = _Values;
        }

        public string RunName
        {
            get
            {
                return m_RunName;
            }
        }

        public string Kernel
        {
            get
            {
                return m_Kernel;
            }
        }

        public string Values
        {
            get
            {
                return m_Values;
            }
        }
    }

    public static class TemplateMapping
    {
        /// <summary>
        /// Stays null until Init runs, which FindMappingValue triggers on its first call.
        /// </summary>
        private static TemplateMappingItem[] m_MappingItems;

        public static string FindMappingValue(string _strKernel, int level)
        {
            string strResult = "";
            string strReturn = "";
            if (m_MappingItems == null)
            {
                Init();
            }
            // With no matching kernel, strResult stays "", the split gives the single element "",
            // and every level returns "".
            foreach (TemplateMappingItem item in m_MappingItems)
            {
                if (string.Compare(item.Kernel, _strKernel, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    strResult = item.Values;
                    break;
                }
            }

            // "<Mapping><Key>A</Key><Key>B</Key></Mapping>" splits into "<Mapping>", "A</Key>" and
            // "B</Key></Mapping>", which clean to "", "A" and "B"; the text before the first key
            // takes index 0, so level 0 gives "A" and level 1 gives "B".
            string[] strVal = strResult.Split(new string[] { "<Key>" }, StringSplitOptions.None);
            //Clear values
            for (int i = 0; i < strVal.Length; i++)
            {
                strVal[i] = strVal[i].Replace("<Mapping>", "");
                strVal[i] = strVal[i].Replace("</Mapping>", "");
                strVal[i] = strVal[i].Replace("<Key>", "");
                strVal[i] = strVal[i].Replace("</Key>", "");
                strVal[i] = strVal[i].Replace("\n", "");
                strVal[i] = strVal[i].Replace("\r", "");
                strVal[i] = strVal[i].Replace("\a", "");
            }
            if (level + 1 < strVal.Length)
            {
                strReturn = strVal[level + 1];
            }
            return strReturn;
        }

        private static void Init()
        {
            using(OdbcConnection conn = 
                new OdbcConnection(DataSources.getDBConnectionString(DSCROOTSCOMLib.eDSN.ADVANTAGESOFT)))
            {
                conn.Open();
                string strSQL = "SELECT RunName,Kernel,Values FROM TemplateMapping";
                OdbcCommand cmdData = new OdbcCommand(strSQL, conn);
                OdbcDataReader reader = cmdData.ExecuteReader();
                // The array starts empty and grows by one per row, so an empty table leaves zero
                // items.
                m_MappingItems = new TemplateMappingItem[0];
                int i = 0;
                while (reader.Read())
                {
                    Array.Resize(ref m_MappingItems, i + 1);
                    // Columns are read by position, so they must stay in the SELECT order.
                    m_MappingItems[i] = new TemplateMappingItem(reader[0].ToString(), reader[1].ToString(), reader[2].ToString());
                    i++;
                }
                reader.Close();
            }
        }
    }
}
