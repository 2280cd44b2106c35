/*
 * Copies one input set row, which refers to up to seven input objects through Item1 to Item7,
 * together with those objects. It also deletes the set from the source when no other configuration
 * uses it. loadDepends reads the first Items slots and wraps each object row. writeDepends writes
 * each object first and stores the destination keys in the new set row, with -1 in empty slots. A
 * destination set with the same RunName is reused instead of being written.
 */
using System;
using System.Collections;



namespace AutoConnectionConfig
{
	/// <summary>
	/// Summary description for InputSet
	/// </summary>
	internal class InputSetDeepCopy
	{
        /// <summary>
        /// Holds up to seven input objects; the order in the list matches Item1..Item7.
        /// </summary>
        private dsAdvance.AutoConnectionInputSetRow m_MyRow;
        /// <summary>
        /// Filled in slot order by loadDepends; writeDepends reads it back by index.
        /// </summary>
        private ArrayList m_InputObjects;

        public InputSetDeepCopy(dsAdvance.AutoConnectionInputSetRow row)
        {
            m_InputObjects = new ArrayList();
            m_MyRow = row;
        }
        /// <summary>
        /// Visits the first Items slots only, up to seven. If Items is above 7, key stays -1 for the
        /// later slots.
        /// </summary>
        public int loadDepends(ref dsAdvance source)
        {
		    int ret=1;
            // Also stops early once a child load makes ret differ from 1.
            for (int i=0; i<m_MyRow.Items && 1 == ret; ++i)
            {
                int key=-1;
                if (i == 0)
                    key = m_MyRow.Item1;
                else if (1 == i)
                    key = m_MyRow.Item2;
                else if (2 == i)
                    key = m_MyRow.Item3;
                else if (3 == i)
                    key = m_MyRow.Item4;
                else if (4 == i)
                    key = m_MyRow.Item5;
                else if (5 == i)
                    key = m_MyRow.Item6;
                else if (6 == i)
                    key = m_MyRow.Item7;

                // When the source has no AutoConnectionInputObjects table, no object is added for
                // any slot.
                dsAdvance.AutoConnectionInputObjectsDataTable t;
                t = source.AutoConnectionInputObjects;
                if (t != null)
                {
                    dsAdvance.AutoConnectionInputObjectsRow row;
                    row = t.FindByKey(key);

                    InputObjectsDeepCopy eltDeepCopy;
                    eltDeepCopy = new InputObjectsDeepCopy(row);

                    ret &= eltDeepCopy.loadDepends(ref source);

                    m_InputObjects.Add(eltDeepCopy);
                }
            }
            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source, int categKey)
        {
            int ret = 1;

            if (m_MyRow.RowState != System.Data.DataRowState.Deleted)
            {
                bool found = false;
                // Looks for AutoConnectionConfig rows that refer to this set through InputSet,
                // given the category key; the set is deleted only when none is reported, and its
                // input objects are left in place.
                found = dbReaderUtility.hasDependencies(source.AutoConnectionConfig, "InputSet", m_MyRow.Key, "Category", categKey, source.m_dsn);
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

            ret = findKeyForMyData(ref dest);
            if (-1 == ret)
            {
                // Example: with Items = 3 and three loaded objects, the array becomes k1, k2, k3
                // followed by four -1 entries.
                int[] itemIndex = new int[]{-1,-1,-1,-1,-1,-1,-1};
                for (int i = 0; i < 7; ++i)
                {
                    if (i < m_InputObjects.Count)
                    {
                        InputObjectsDeepCopy eltDC = (InputObjectsDeepCopy)m_InputObjects[i];
                        int ind = eltDC.writeDepends(ref dest);
                        itemIndex[i] = ind;
                    }
                    else
                        itemIndex[i] = -1;

                }

                // The set's key is taken after the objects are written; the Items count is copied
                // unchanged from the source row.
                dest.AutoConnectionInputSet.getNextAvailableKey(out ret);
                string writeUser;
                writeUser = dbReaderUtility.ODBCOwnerKey;
                //Modified to write ODBC owner
                dest.AutoConnectionInputSet.AddAutoConnectionInputSetRow(ret, m_MyRow.RunName, writeUser, m_MyRow.Items, itemIndex[0], itemIndex[1], itemIndex[2], itemIndex[3], itemIndex[4], itemIndex[5], itemIndex[6]);
            }

            return ret;
        }

        /// <summary>
        /// Returns the key of the first non-deleted row with the same RunName, or -1.
        /// </summary>
        public int findKeyForMyData(ref dsAdvance dest)
        {
            int ret=-1;

            dsAdvance.AutoConnectionInputSetDataTable t;
            t = dest.AutoConnectionInputSet;
            if (t == null)
                return ret;

            for (int i = 0; i < t.Rows.Count; ++i)
            {
                dsAdvance.AutoConnectionInputSetRow row;
                row = (dsAdvance.AutoConnectionInputSetRow)t.Rows[i];

                if (row.RowState != System.Data.DataRowState.Deleted && row.RunName == m_MyRow.RunName )
                {
                    ret = row.Key;
                    break;
                }
            }

            return ret;

        }
    }
}
