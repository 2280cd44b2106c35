/*
 * Gathers all condition item rows that share one Key into a group and copies or deletes them
 * together. loadDepends walks the whole AutoConnectionInputObjectCondItems table for non-deleted
 * rows with the group key. writeDepends picks one new destination group key and writes every item
 * under it. deleteDependsNotUsedByOther deletes each item along with its condition.
 */
using System.Collections;



namespace AutoConnectionConfig
{
    //summary for all the elements in InputObjectCondItems table
    internal class InputObjectCondItemsDeepCopySet
    {
        private ArrayList m_ItemsChild;

        public InputObjectCondItemsDeepCopySet()
        {
            m_ItemsChild = new ArrayList();
        }
        /// <summary>
        /// Rows already marked deleted are skipped; the loop stops once a child load yields 0.
        /// </summary>
        public int loadDepends(int nKey, ref dsAdvance source)
        {
            int ret =1;

            dsAdvance.AutoConnectionInputObjectCondItemsDataTable t;
            t = source.AutoConnectionInputObjectCondItems;
            if (t == null)
                ret = 0;

            for (int i = 0; i < t.Rows.Count && ret !=0 ; ++i)
            {
                dsAdvance.AutoConnectionInputObjectCondItemsRow row;
                row = (dsAdvance.AutoConnectionInputObjectCondItemsRow)t.Rows[i];

                if (row.RowState != System.Data.DataRowState.Deleted && row.Key == nKey)
                {
                    InputObjectCondItemsDeepCopy deepCopy;
                    deepCopy = new InputObjectCondItemsDeepCopy(row);

                    ret &= deepCopy.loadDepends(ref source);

                    m_ItemsChild.Add(deepCopy);
                }
            }

            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source)
        {
            int ret =1;

            // ret keeps only the last item's result, and stays 1 when the group is empty.
            foreach (InputObjectCondItemsDeepCopy deepCopy in m_ItemsChild)
                ret = deepCopy.deleteDependsNotUsedByOther(ref source);
            
            return ret;
        }

        public int writeDepends(ref dsAdvance dest)
        {
            int ret = -1;
            
            ret = findKeyForMyData(ref dest);
            if (-1 == ret)
            {
                // Groups are never matched to existing rows, so each write takes a fresh group
                // key; an empty group still gets a key but adds no rows.
                dest.AutoConnectionInputObjectCondItems.getNextAvailableKey(out ret);

                for (int i = 0; i < m_ItemsChild.Count; ++i)
                {
                    InputObjectCondItemsDeepCopy deepCopyChild;

                    deepCopyChild = (InputObjectCondItemsDeepCopy)m_ItemsChild[i];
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
