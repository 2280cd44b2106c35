using System.Collections;
using System.Data;

namespace AutoConnectionConfig
{
	internal class CatItemsDescDeepCopySet
	{
		private ArrayList m_ItemsChild;

		public CatItemsDescDeepCopySet()
		{
			m_ItemsChild = new ArrayList();
		}

		/// <summary>
		/// Loads every description row whose Key equals nKey. The loop stops at the first failure.
		/// </summary>
		public int loadDepends( int nKey, ref dsAdvance source )
		{
			int nResult = 1;
			dsAdvance.AutoConnectionCategoriesItemsDescDataTable itemsTable = source.AutoConnectionCategoriesItemsDesc;
			if ( itemsTable == null)
				nResult = 0;
			for ( int i=0; i < itemsTable.Rows.Count && nResult != 0; ++i )
			{
				dsAdvance.AutoConnectionCategoriesItemsDescRow itemrow = (dsAdvance.AutoConnectionCategoriesItemsDescRow)itemsTable.Rows[i];

				if ( itemrow.RowState != DataRowState.Deleted
					&& itemrow.Key == nKey )
				{
					ItemsDescDeepCopy itemDeepCopy = new ItemsDescDeepCopy( itemrow );
					nResult &= itemDeepCopy.loadDepends ( ref source );
					m_ItemsChild.Add(itemDeepCopy);
				}
			}

			return nResult;
		}

		public int deleteDependsNotUsedByOther( ref dsAdvance source )
		{
			//About using data members rather then keep it local
			//Its for possibility if we used a FLAG to flag those items &
			//that we are goign to be deleted on 'save' or sth...((

			int result = 1;
			foreach ( ItemsDescDeepCopy deepCopy in m_ItemsChild)
			{
				result = deepCopy.deleteDependsNotUsedByOther(ref source);
			}
			return result;
		}

		public int writeDepends( ref dsAdvance dest )
		{
			// This always returns -1, so each write creates a new description set.
			int nKey = findKeyForMyData( ref dest );
			if ( -1 == nKey )
			{
				// Write new pod set
				dest.AutoConnectionCategoriesItemsDesc.getNextAvailableKey( out nKey );
				for ( int i=0; i < m_ItemsChild.Count; ++i)
				{
					ItemsDescDeepCopy itemDeepCopy = (ItemsDescDeepCopy)m_ItemsChild[i];
					// All descriptions are written under the one new key, nKey.
					itemDeepCopy.writeDepends( nKey, ref dest );
				}
			}

			
			return nKey;
		}

		public int findKeyForMyData(ref dsAdvance dest )
		{
			int Key = -1;
			return Key;
		}
	}

}
