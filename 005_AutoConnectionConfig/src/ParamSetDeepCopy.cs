/*
 * Collects the parameter rows that belong to one configuration, then copies or deletes them. Rows
 * come from a table picked by rule internal name through getRuleParamSetItemsTable, and are
 * selected where their ConfigKey equals the source config key. Unlike the other helpers, it keeps
 * the rows themselves rather than wrapper objects.
 */
using System.Collections;

namespace AutoConnectionConfig
{
	/// <summary>
	/// Summary description for ParamSet
	/// </summary>
	internal class ParamSetDeepCopy
	{
        private int m_nSourceConfigKey;
        private string m_strRuleInternalName;
        /// <summary>
        /// Holds source AutoConnectionParamSetItemsRow objects directly.
        /// </summary>
        private ArrayList m_ItemsChild;

        public ParamSetDeepCopy(string strRuleIntName, int nConfigKey)
        {
            m_strRuleInternalName = strRuleIntName;
            m_nSourceConfigKey = nConfigKey;
            m_ItemsChild = new ArrayList();
			
        }

        public int loadDepends(ref dsAdvance source)
        {
            int ret = 1;

            dsAdvance.AutoConnectionParamSetItemsDataTable t;
            // When no table exists for the rule, nothing is collected and the result is still 1.
            t = source.getRuleParamSetItemsTable(m_strRuleInternalName);
            if (t != null)
            {
                ret =1;
                for (int i = 0; i < t.Rows.Count; ++i)
                {
                    dsAdvance.AutoConnectionParamSetItemsRow row;
                    row = (dsAdvance.AutoConnectionParamSetItemsRow)t.Rows[i];
                    if (row.RowState != System.Data.DataRowState.Deleted && row.ConfigKey== m_nSourceConfigKey)
                        m_ItemsChild.Add(row);

                }
            }


            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source)
        {
            int ret = 1;

            foreach (dsAdvance.AutoConnectionParamSetItemsRow row in m_ItemsChild)
            {
                if (row.RowState != System.Data.DataRowState.Deleted)
                    row.Delete();

            }
            return ret;
        }

        /// <summary>
        /// nNewKey is the new destination config key; each copied row gets it as ConfigKey and
        /// keeps FilerVersion, NameOnFiler, ParamType, Value and Override. Nothing is written when
        /// the destination has no table for the rule, and nNewKey is returned either way.
        /// </summary>
        public int writeDepends(int nNewKey, ref dsAdvance dest)
        {
            dsAdvance.AutoConnectionParamSetItemsDataTable t;
            t = dest.getRuleParamSetItemsTable(m_strRuleInternalName);
            if (t != null)
            {
                int nNew = 22000;
                // Row keys are taken from the next free key in the destination rule table.
                t.getNextAvailableKey(out nNew);
                for (int i = 0; i < m_ItemsChild.Count; ++i)
                {
                    dsAdvance.AutoConnectionParamSetItemsRow row;
                    row = (dsAdvance.AutoConnectionParamSetItemsRow)m_ItemsChild[i];
                    nNew += i;					
                    t.AddAutoConnectionParamSetItemsRow(nNew, nNewKey, row.FilerVersion, row.NameOnFiler, row.ParamType, row.Value, row.Override);

                }

            }
            return nNewKey;
        }
    }
}
