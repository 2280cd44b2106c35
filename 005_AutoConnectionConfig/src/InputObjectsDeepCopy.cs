


/*
 * Copies one input object row (RunName, ObjectType, ObjectSpecific) into a destination data set,
 * reusing any destination row with the same RunName. It has no dependencies, so loadDepends and
 * deleteDependsNotUsedByOther only return 1. InputSetDeepCopy creates one for each input set slot
 * it loads.
 */
namespace AutoConnectionConfig
{
	/// <summary>
	/// Summary description for InputObjectsDeepCopy.
	/// </summary>

	internal class InputObjectsDeepCopy
	{
        private dsAdvance.AutoConnectionInputObjectsRow m_MyRow;

        public InputObjectsDeepCopy(dsAdvance.AutoConnectionInputObjectsRow Row)
        {
            m_MyRow = Row;
        }

        public int loadDepends(ref dsAdvance source)
        {
            int ret=1;

            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source)
        {
            int ret = 1;


            return ret;
        }

        /// <summary>
        /// Returns the destination key, existing or new, which the input set stores in its item
        /// slot.
        /// </summary>
        public int writeDepends(ref dsAdvance dest)
        {
            int ret=-1;

            ret = findKeyForMyData(ref dest);
            if (-1 == ret)
            {
                dest.AutoConnectionInputObjects.getNextAvailableKey(out ret);
                dest.AutoConnectionInputObjects.AddAutoConnectionInputObjectsRow(ret, m_MyRow.RunName, m_MyRow.ObjectType, m_MyRow.ObjectSpecific);
            }

            return ret;
        }

        /// <summary>
        /// Matches by RunName among non-deleted rows; returns -1 if the table is null or nothing
        /// matches.
        /// </summary>
        public int findKeyForMyData(ref dsAdvance dest)
        {
            int ret=-1;

            dsAdvance.AutoConnectionInputObjectsDataTable t;
            t = dest.AutoConnectionInputObjects;
            if (t == null)
                return ret;

            for (int i = 0; i < t.Rows.Count; ++i)
            {
                dsAdvance.AutoConnectionInputObjectsRow row;
                row = (dsAdvance.AutoConnectionInputObjectsRow)t.Rows[i];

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
