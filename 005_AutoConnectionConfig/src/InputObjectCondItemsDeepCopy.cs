


/*
 * Copies a single condition item row, which pairs object sub-keys with a geometric condition,
 * together with that condition. loadDepends resolves the Condition key to a
 * GeomConditionsDeepCopy. writeDepends writes that condition first and stores its destination key
 * in the new item row.
 */
namespace AutoConnectionConfig
{
    //summary for InputObjectCondItems
    internal class InputObjectCondItemsDeepCopy
    {
        private dsAdvance.AutoConnectionInputObjectCondItemsRow m_MyRow;
        private GeomConditionsDeepCopy m_GeomCond;

        public InputObjectCondItemsDeepCopy(dsAdvance.AutoConnectionInputObjectCondItemsRow Row)
        {
            m_MyRow = Row;
        }

        public int loadDepends(ref dsAdvance source)
        {
            int ret =1;


            dsAdvance.AutoConnectionGeomConditionsDataTable t;
            t = source.AutoConnectionGeomConditions;
            if (t != null)
            {
                dsAdvance.AutoConnectionGeomConditionsRow row;
                // Condition holds the key of the geometric condition row.
                row = t.FindByKey(m_MyRow.Condition);

                GeomConditionsDeepCopy geom;
                geom = new GeomConditionsDeepCopy(row);

                ret &= geom.loadDepends(ref source);

                m_GeomCond = geom;
            }

            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source)
        {
            int ret = 1;
            if (m_MyRow.RowState != System.Data.DataRowState.Deleted)
            {
                // order is important - the most downstream should do deleteDependsNotUsedByOther first
                ret = m_GeomCond.deleteDependsNotUsedByOther(ref source, m_MyRow.Key);
                // The item row is deleted after its condition was checked against this item's key;
                // the result is the condition's, or 1 when the row was already deleted.
                m_MyRow.Delete();
            }
            
            return ret;
        }

        /// <summary>
        /// nAtKey is the group key chosen by InputObjectCondItemsDeepCopySet; every item of one
        /// group is written under it and keeps its source SubKey to stay distinct.
        /// </summary>
        public int writeDepends(int nAtKey, ref dsAdvance dest)
        {
            int ret = -1;

            ret = findKeyForMyData(ref dest);
            if (-1 == ret)
            {
                ret = nAtKey;
                // Written before the item row because the row stores the condition's destination
                // key.
                int destGeomCondKey = m_GeomCond.writeDepends(ref dest);
                dest.AutoConnectionInputObjectCondItems.AddAutoConnectionInputObjectCondItemsRow(ret, m_MyRow.SubKey, m_MyRow.ObjectSubKey1, m_MyRow.ObjectSubKey2, destGeomCondKey);
            }

            return ret;
        }

        public int findKeyForMyData(ref dsAdvance dest)
        {
            // this element is always new
            return -1;
        }
    }
}
