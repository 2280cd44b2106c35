/*
 * Wraps one item description row and the model roles set it references, so the two are loaded,
 * deleted or copied together.
 */
using System.Data;

namespace AutoConnectionConfig
{
	internal class ItemsDescDeepCopy
	{
		private dsAdvance.AutoConnectionCategoriesItemsDescRow  m_MyRow;
		private ModelRolesSetDeepCopy  m_ModelRolesRow;

		public ItemsDescDeepCopy(dsAdvance.AutoConnectionCategoriesItemsDescRow row )
		{
			m_MyRow = row;
		}

		public int loadDepends ( ref dsAdvance source)
		{
			int result = 1;

			dsAdvance.AutoConnectionModelRolesRow foundRow = source.AutoConnectionModelRoles.FindByKey( m_MyRow.ModelRolesSet );
			// A description whose ModelRolesSet key has no model roles row fails with 0, and
			// m_ModelRolesRow stays null.
			if ( foundRow != null)
			{
				m_ModelRolesRow = new ModelRolesSetDeepCopy( foundRow);
				result = m_ModelRolesRow.loadDepends(ref source );
			}
			else
				result = 0;

			return result;
		}

		public int deleteDependsNotUsedByOther( ref dsAdvance source )
		{
			int result = 1;

            if (m_MyRow.RowState != DataRowState.Deleted)
            {
                bool hasDependencies = dbReaderUtility.hasDependencies(source.AutoConnectionCategoriesItemsDesc,
                     "ModelRolesSet", m_MyRow.ModelRolesSet, "Key", m_MyRow.Key, source.m_dsn);

                // The model roles set is removed only when hasDependencies reports no other use of
                // it; this row is deleted either way.
                if (!hasDependencies)
                {
                    result = m_ModelRolesRow.deleteDependsNotUsedByOther(ref source);
                }
                m_MyRow.Delete();
            }
			return result;
		}
        

		public int writeDepends( int nAtKey, ref dsAdvance dest)
		{
			// The model roles set is written first so the new row can reference its destination
			// key. The value returned is the source row's Key, not nAtKey.
			int nModelRolesSet = m_ModelRolesRow.writeDepends( ref dest );
			dest.AutoConnectionCategoriesItemsDesc.AddAutoConnectionCategoriesItemsDescRow(nAtKey, m_MyRow.SubKey, m_MyRow.RunName, m_MyRow.ConnectionZone, nModelRolesSet);
			return m_MyRow.Key;
		}

	}
}
