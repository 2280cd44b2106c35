/*
 * Groups all model role item rows that share one Key, then copies or deletes them together.
 * loadDepends scans AutoConnectionModelRolesItems for non-deleted rows with that key. writeDepends
 * allocates one new destination key and writes each item under it. deleteDependsNotUsedByOther
 * deletes every item.
 */
using System.Collections;



namespace AutoConnectionConfig
{
    //summary for all the elements in ModelRolesSetItems table
    internal class ModelRolesSetItemsDeepCopySet
    {
        private ArrayList m_ItemsChild;

        public ModelRolesSetItemsDeepCopySet()
        {
            m_ItemsChild = new ArrayList();
        }
        public int loadDepends(int nKey, ref dsAdvance source)
        {
            int ret = 1;

            dsAdvance.AutoConnectionModelRolesItemsDataTable t;
            t = source.AutoConnectionModelRolesItems;
            if (t == null)
                ret = 0;

            // The loop ends early if a child load returns 0.
            for (int i = 0; i < t.Rows.Count && ret !=0 ; ++i)
            {
                dsAdvance.AutoConnectionModelRolesItemsRow row;
                row = (dsAdvance.AutoConnectionModelRolesItemsRow)t.Rows[i];

                if (row.RowState != System.Data.DataRowState.Deleted && row.Key == nKey)
                {
                    ModelRolesSetItemsDeepCopy deepCopy;
                    deepCopy = new ModelRolesSetItemsDeepCopy(row);

                    ret &= deepCopy.loadDepends(ref source);

                    m_ItemsChild.Add(deepCopy);
                }
            }

            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source)
        {
            int ret =1;

            // Child results are ignored; this always returns 1.
            foreach (ModelRolesSetItemsDeepCopy deepCopy in m_ItemsChild)
                deepCopy.deleteDependsNotUsedByOther(ref source);
            
            return ret;
        }

        public int writeDepends(ref dsAdvance dest)
        {
            // findKeyForMyData always returns -1, so a fresh group key is taken on every write,
            // even for an empty group.
            int ret = findKeyForMyData(ref dest);

            if (-1 == ret)
            {
                dest.AutoConnectionModelRolesItems.getNextAvailableKey(out ret);

                for (int i = 0; i < m_ItemsChild.Count; ++i)
                {
                    ModelRolesSetItemsDeepCopy deepCopyChild = (ModelRolesSetItemsDeepCopy)m_ItemsChild[i];
                    deepCopyChild.writeDepends(ret, ref dest);
                }
            }

            return ret;
        }

        public int findKeyForMyData(ref dsAdvance dest)
        {
            int ret = -1;
            // this element is always new
            return ret;
        }
    }
}
