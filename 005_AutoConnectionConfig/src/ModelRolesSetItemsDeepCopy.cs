


/*
 * Wraps one model role item row. Deleting marks it deleted unconditionally. Writing adds a copy
 * with the same SubKey and ModelRole under the group key supplied by the caller, without looking
 * for an existing row.
 */
namespace AutoConnectionConfig
{
    //summary for ModelRolesSetItems
    internal class ModelRolesSetItemsDeepCopy
    {
        private dsAdvance.AutoConnectionModelRolesItemsRow m_ModelRolesRow;
        public ModelRolesSetItemsDeepCopy(dsAdvance.AutoConnectionModelRolesItemsRow row)
        {
            m_ModelRolesRow = row;
        }

        public int loadDepends(ref dsAdvance source)
        {
            int ret = 1;
            return ret;
        }

        public int deleteDependsNotUsedByOther(ref dsAdvance source)
        {
            int ret = 1;
            if (m_ModelRolesRow.RowState != System.Data.DataRowState.Deleted)
                m_ModelRolesRow.Delete();

            return ret;
        }

        public int writeDepends(int nKey, ref dsAdvance dest)
        {
            // Returns nKey unchanged, so the caller keeps one key for the whole group.
            dest.AutoConnectionModelRolesItems.AddAutoConnectionModelRolesItemsRow(nKey, m_ModelRolesRow.SubKey, m_ModelRolesRow.ModelRole);
            return nKey;
        }
    }
}
