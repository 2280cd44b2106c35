


/*
 * Copies one geometric condition row into a destination data set, reusing a destination row with
 * the same RunName, and deletes the source row when no condition item is reported as still
 * depending on it. It is a leaf, so loadDepends has nothing to gather;
 * InputObjectCondItemsDeepCopy creates and drives it.
 */
namespace AutoConnectionConfig
{
	/// <summary>
	/// Summary description for GeomConditions.
	/// </summary>
	internal class GeomConditionsDeepCopy
	{
        private dsAdvance.AutoConnectionGeomConditionsRow m_MyRow;

        public GeomConditionsDeepCopy(dsAdvance.AutoConnectionGeomConditionsRow Row)
        {
            m_MyRow = Row;
        }

        public int loadDepends(ref dsAdvance source)
        {
            int ret = 1;
            return ret;
        }

        /// <summary>
        /// inputObjectCondItemKey is the key of the condition item being removed; the row is
        /// deleted only when dbReaderUtility.hasDependencies reports no dependency through the
        /// Condition column for this row and that item key.
        /// </summary>
        public int deleteDependsNotUsedByOther(ref dsAdvance source, int inputObjectCondItemKey)
        {
            int ret = 1;
            if (m_MyRow.RowState != System.Data.DataRowState.Deleted)
            {
                bool found = false;
                found = dbReaderUtility.hasDependencies(source.AutoConnectionInputObjectCondItems, "Condition", m_MyRow.Key, "Key", inputObjectCondItemKey, source.m_dsn);
                if (!found)
                {
                    m_MyRow.Delete();
                }
            }
            return ret;
        }

        public int writeDepends(ref dsAdvance dest)
        {
            int ret=-1;

            // A match by RunName returns that row's key, so items that share one named condition
            // point at a single destination row.
            ret = findKeyForMyData(ref dest);
            if (-1 == ret)
            {
                dest.AutoConnectionGeomConditions.getNextAvailableKey(out ret);
                string writeUser;
                writeUser = dbReaderUtility.ODBCOwnerKey;
                //Modified to write ODBC owner
                dest.AutoConnectionGeomConditions.AddAutoConnectionGeomConditionsRow(ret, m_MyRow.RunName, m_MyRow.CondType, m_MyRow.RelativePosition, m_MyRow.MainMemberConnection, m_MyRow.StartAngle, m_MyRow.EndAngle, writeUser);
            }

            return ret;
        }

        /// <summary>
        /// Returns the key of the first non-deleted row whose RunName equals the source row's, or
        /// -1 when the table is null or nothing matches.
        /// </summary>
        public int findKeyForMyData(ref dsAdvance dest)
        {
            int ret=-1;

            dsAdvance.AutoConnectionGeomConditionsDataTable t;
            t = dest.AutoConnectionGeomConditions;
            if (t == null)
                return ret;

            for (int i = 0; i < t.Rows.Count; ++i)
            {
                dsAdvance.AutoConnectionGeomConditionsRow row;
                row = (dsAdvance.AutoConnectionGeomConditionsRow)t.Rows[i];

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
