using System.Collections.Generic;
using System.Data;
using DSCROOTSCOMLib;

namespace AutoConnectionConfig
{
    public partial class dsAdvance
    {
        /// <summary>
        /// The data source the set was loaded from; dependencies are looked up there.
        /// </summary>
        public eDSN m_dsn;

        /// <summary>
        /// The program database can be changed only on a developer's machine.
        /// </summary>
        public bool ReadOnly
        {
            get { return m_dsn == eDSN.kRulesDatabase && !dbReaderUtility.isDeveloper; }
        }

        /// <summary>
        /// The parameter table of a rule ("AutoConnectionParamSetItems_" + rule), null when the set
        /// has none.
        /// </summary>
        public AutoConnectionParamSetItemsDataTable getRuleParamSetItemsTable(string ruleInternalName)
        {
            return Tables["AutoConnectionParamSetItems_" + ruleInternalName] as AutoConnectionParamSetItemsDataTable;
        }

        public partial class AutoConnectionParamSetItemsDataTable
        {
            /// <summary>
            /// The parameter of a configuration row by its name on the filer, null when there is none.
            /// </summary>
            public DataRow getRow(int nConfigKey, string strNameOnFiler)
            {
                foreach (AutoConnectionParamSetItemsRow row in Rows)
                {
                    if (row.RowState != DataRowState.Deleted && row.ConfigKey == nConfigKey && row.NameOnFiler == strNameOnFiler)
                        return row;
                }
                return null;
            }
        }
    }
}

namespace AutoConnectionConfig.dsAdvanceTableAdapters
{
    public partial class AutoConnectionParamSetItemsTableAdapter
    {
        /// <summary>
        /// Fills the parameter table of every rule, adding the tables the set does not have yet.
        /// </summary>
        public void fillParamSetItemsTableArray(dsAdvance dataSet)
        {
            foreach (KeyValuePair<string, string> rule in dbReaderUtility.Rules)
            {
                dsAdvance.AutoConnectionParamSetItemsDataTable table = dataSet.getRuleParamSetItemsTable(rule.Key);
                if (table == null)
                {
                    table = new dsAdvance.AutoConnectionParamSetItemsDataTable("AutoConnectionParamSetItems_" + rule.Key);
                    dataSet.Tables.Add(table);
                }
                FillTable(table);
            }
        }

        /// <summary>
        /// Writes the changes of every rule's parameter table.
        /// </summary>
        public void updateParamSetItemsTableArray(dsAdvance dataSet)
        {
            foreach (DataTable table in dataSet.Tables)
            {
                if (table is dsAdvance.AutoConnectionParamSetItemsDataTable)
                    UpdateTable(table);
            }
        }
    }
}
