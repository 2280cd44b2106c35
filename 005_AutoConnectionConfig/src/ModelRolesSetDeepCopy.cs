/*
 * Wraps one model roles row with its item set, which is loaded through the row's Items key.
 * Writing reuses a destination row with the same run name, and deleting removes the items and then
 * the row.
 */
using System.Data;

namespace AutoConnectionConfig
{
	internal class ModelRolesSetDeepCopy
	{
		private dsAdvance.AutoConnectionModelRolesRow  m_MyRow;
		private ModelRolesSetItemsDeepCopySet  m_ModelRolesSet;

		public ModelRolesSetDeepCopy(dsAdvance.AutoConnectionModelRolesRow row )
		{
			m_ModelRolesSet = new ModelRolesSetItemsDeepCopySet( );
			m_MyRow = row;
		}

		public int loadDepends ( ref dsAdvance source)
		{
			int result = 1;
			result = m_ModelRolesSet.loadDepends( m_MyRow.Items, ref source );
			return result;
		}

		public int deleteDependsNotUsedByOther( ref dsAdvance source )
		{
            int result = 1;
            // A row that is already deleted is skipped, so repeated calls on the same row do
            // nothing.
            if (m_MyRow.RowState != DataRowState.Deleted)
            {
                result = m_ModelRolesSet.deleteDependsNotUsedByOther(ref source);
                m_MyRow.Delete();
            }
			return result;
		}

		public int writeDepends( ref dsAdvance dest)
		{
			int nRes = findKeyForMyData(ref dest);
			// When a match exists, its key is returned as is and neither the row nor its items are
			// written again. For example, a destination row with the same run name and Key 7 makes
			// this return 7.
			if ( -1 == nRes)	//didnt find match data to write, create new
			{
				nRes=-1;
				dest.AutoConnectionModelRoles.getNextAvailableKey(out nRes);
				int nModeRolesSet = m_ModelRolesSet.writeDepends( ref dest );
                dest.AutoConnectionModelRoles.AddAutoConnectionModelRolesRow(nRes, m_MyRow.RunName, nModeRolesSet);
            }
			return nRes;
		}


		/// <summary>
		/// Returns the key of a row in the destination with the same
		/// run name, or -1 if there is none.
		/// </summary>
		public int findKeyForMyData(ref dsAdvance dest )
		{
			int nRes = -1;
			dsAdvance.AutoConnectionModelRolesDataTable Table = dest.AutoConnectionModelRoles;
			if ( Table == null)
				return nRes;

			// Only the first non-deleted match counts, compared with case-sensitive string
			// equality.
			for ( int i=0; i < Table.Rows.Count; ++i )
			{
				dsAdvance.AutoConnectionModelRolesRow row = (dsAdvance.AutoConnectionModelRolesRow)Table.Rows[i];
				if ( row.RowState != DataRowState.Deleted
					&& row.RunName == m_MyRow.RunName )
				{
					nRes = row.Key;
					break;
				}
			}
			return nRes;
		}


	}

}
