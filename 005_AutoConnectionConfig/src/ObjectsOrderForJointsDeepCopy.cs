


/*
 * Copies one object-order-for-joints row (Obj1 to Obj3 and ObjNr) into a destination data set,
 * reusing any row with the same RunName. It deletes the source row when no other configuration
 * refers to it. It has no children, so loadDepends only returns 1.
 */
namespace AutoConnectionConfig
{
	/// <summary>
	/// Summary description for ObjectOrderForJointsDeepCopy
	/// </summary>
	internal class ObjectsOrderForJointsDeepCopy
	{
        private dsAdvance.AutoConnectionObjectsOrderForJointsRow m_MyRow;

        public ObjectsOrderForJointsDeepCopy(dsAdvance.AutoConnectionObjectsOrderForJointsRow Row)
        {
            m_MyRow = Row;
        }

        public int loadDepends(ref dsAdvance source)
        {
            int ret=1;

            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source,int categKey)
        {
            int ret = 1;
            // if this item is used somewhere else - don't delete it !
            if (m_MyRow.RowState != System.Data.DataRowState.Deleted)
            {
                bool found = false;
                // Checks AutoConnectionConfig rows for references through ObjectsOrderForJoints,
                // given the category key and the source data source name.
                found = dbReaderUtility.hasDependencies(source.AutoConnectionConfig, "ObjectsOrderForJoints", m_MyRow.Key, "Category", categKey, source.m_dsn);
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

            // Returns the matched or new key, which ConfigDeepCopy stores in the new config row.
            ret = findKeyForMyData(ref dest);
            if (-1 == ret)
            {
                dest.AutoConnectionObjectsOrderForJoints.getNextAvailableKey(out ret);
                dest.AutoConnectionObjectsOrderForJoints.AddAutoConnectionObjectsOrderForJointsRow(ret, m_MyRow.RunName, m_MyRow.Obj1, m_MyRow.Obj2, m_MyRow.Obj3, m_MyRow.ObjNr);

            }

            return ret;
        }

        /// <summary>
        /// Returns the first non-deleted row key with the same RunName, or -1 when the table is
        /// null or nothing matches.
        /// </summary>
        public int findKeyForMyData(ref dsAdvance dest)
        {
            int ret=-1;

            dsAdvance.AutoConnectionObjectsOrderForJointsDataTable t;
            t = dest.AutoConnectionObjectsOrderForJoints;
            if (t == null)
                return ret;

            for (int i = 0; i < t.Rows.Count; ++i)
            {
                dsAdvance.AutoConnectionObjectsOrderForJointsRow row;
                row = (dsAdvance.AutoConnectionObjectsOrderForJointsRow)t.Rows[i];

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
