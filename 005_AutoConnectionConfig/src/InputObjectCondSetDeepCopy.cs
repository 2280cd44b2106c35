


/*
 * Copies one input object condition set row with its group of condition items, or deletes both
 * from the source when no other configuration uses the set. The row's Items field is the group key
 * handed to InputObjectCondItemsDeepCopySet. ConfigDeepCopy builds it and drives load, write and
 * delete.
 */
namespace AutoConnectionConfig
{
    //summary for InputObjectCondSet
    internal class InputObjectCondSetDeepCopy
    {
        private dsAdvance.AutoConnectionInputObjectCondSetRow m_MyRow;
        private InputObjectCondItemsDeepCopySet m_ItemsSet;

        public InputObjectCondSetDeepCopy(dsAdvance.AutoConnectionInputObjectCondSetRow Row)
        {
            m_MyRow = Row;
            m_ItemsSet = new InputObjectCondItemsDeepCopySet();
        }

        public int loadDepends(ref dsAdvance source)
        {
            int ret = 1;

            ret &= m_ItemsSet.loadDepends(m_MyRow.Items, ref source);

            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source, int categKey)
        {
            int ret = 1;

            if (m_MyRow.RowState != System.Data.DataRowState.Deleted)
            {
                // check if this InObjCondSet is used by some other Category !
                bool found = false;
                // Asks whether AutoConnectionConfig rows refer to this set through InputSetConds,
                // given the category being removed and the source data source name; items and row
                // are deleted only when none is reported.
                found = dbReaderUtility.hasDependencies(source.AutoConnectionConfig, "InputSetConds", m_MyRow.Key, "Category", categKey, source.m_dsn);

                if (!found)
                {
                    // Items are deleted first, then the set row.
                    ret = m_ItemsSet.deleteDependsNotUsedByOther(ref source);
                    m_MyRow.Delete();
                }
            }

            return ret;
        }

        public int writeDepends(ref dsAdvance dest)
        {
            int ret=-1;

            // A destination set with the same RunName is reused as is, and its items are not
            // written again.
            ret = findKeyForMyData(ref dest);
            if (-1 == ret)
            {
                dest.AutoConnectionInputObjectCondSet.getNextAvailableKey(out ret);

                // The items get a new group key, which the set row stores as its Items value.
                int nKey = m_ItemsSet.writeDepends(ref dest);

                string writeUser;
                writeUser = dbReaderUtility.ODBCOwnerKey;
                //Modified to write ODBC owner
                dest.AutoConnectionInputObjectCondSet.AddAutoConnectionInputObjectCondSetRow(ret, m_MyRow.RunName, writeUser, nKey);

            }
            return ret;
        }

        /// <summary>
        /// Returns the first non-deleted row key with an equal RunName, or -1 when the table is
        /// null or nothing matches.
        /// </summary>
        public int findKeyForMyData(ref dsAdvance dest)
        {
            int ret=-1;

            dsAdvance.AutoConnectionInputObjectCondSetDataTable t;
            t = dest.AutoConnectionInputObjectCondSet;
            if (t == null)
                return ret;

            for (int i = 0; i < t.Rows.Count; ++i)
            {
                dsAdvance.AutoConnectionInputObjectCondSetRow row;
                row = (dsAdvance.AutoConnectionInputObjectCondSetRow)t.Rows[i];

                if (row.RowState != System.Data.DataRowState.Deleted && row.RunName == m_MyRow.RunName)
                {
                    ret = row.Key;
                    break;
                }
            }

            return ret;
        }
    }
}
