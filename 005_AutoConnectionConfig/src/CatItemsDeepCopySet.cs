/*
 * Collects every category item row that shares one set key, together with each row's description
 * set, and can then delete them or write copies of them into another dataset under a fresh key.
 * loadDepends must run first, because deleteDependsNotUsedByOther and writeDepends only walk the
 * rows and description sets it collected.
 */
using System.Collections;
using System.Data;

namespace AutoConnectionConfig
{
	internal class CatItemsDeepCopySet
	{
		/// <summary>
		/// Parallel to m_CatItemsDescSets: entry i of each list belongs to the same item row,
		/// because loadDepends adds both together or neither.
		/// </summary>
		private ArrayList m_MyRows;
		private ArrayList m_CatItemsDescSets;

		public CatItemsDeepCopySet()
		{
			m_MyRows = new ArrayList();
			m_CatItemsDescSets = new ArrayList();
		}

		public int loadDepends( ref dsAdvance source, int nAtKey )
		{
			int result = 0;	
			
			dsAdvance.AutoConnectionCategoriesItemsDataTable itemsTable= source.AutoConnectionCategoriesItems;
			if ( itemsTable != null)
			{
				result = 1;
				// A null items table leaves the result 0; otherwise the loop stops at the first
				// description set that fails to load, and that row is not kept.
				for ( int iItem=0; iItem < itemsTable.Rows.Count && 1 == result; ++iItem )
				{
					dsAdvance.AutoConnectionCategoriesItemsRow itemRow = (dsAdvance.AutoConnectionCategoriesItemsRow)itemsTable.Rows[iItem];

					if ( itemRow.RowState != DataRowState.Deleted
						&& itemRow.Key == nAtKey )
					{
						CatItemsDescDeepCopySet itemsDescSet =  new CatItemsDescDeepCopySet();
						result &= itemsDescSet.loadDepends(itemRow.Description, ref source  );

						if ( 1 == result)
						{
							m_MyRows.Add(itemRow);
							m_CatItemsDescSets.Add(itemsDescSet);
						}
					}
				}
			}

			return result;
		}

		public int deleteDependsNotUsedByOther( ref dsAdvance source )
		{
			int result = 1;
			foreach ( CatItemsDescDeepCopySet deepCopy in m_CatItemsDescSets )
			{
				// Description sets are deleted before the item rows that reference them.
				deepCopy.deleteDependsNotUsedByOther(ref source);
			}
			foreach ( dsAdvance.AutoConnectionCategoriesItemsRow row in m_MyRows)
			{
				if ( row.RowState != DataRowState.Deleted )
					row.Delete();

			}
			return result;
		}

		public int writeDepends( ref dsAdvance dest )
		{
			int nRes = findKeyForMyData(ref dest);
			// findKeyForMyData here returns -1, so every call takes a new key and writes all
			// collected rows under it.
			if ( -1 == nRes )
			{
				// Write new pod set
				dest.AutoConnectionCategoriesItems.getNextAvailableKey(out nRes);
				for ( int i=0; i < m_MyRows.Count; ++i)
				{
					dsAdvance.AutoConnectionCategoriesItemsRow itemRow= (dsAdvance.AutoConnectionCategoriesItemsRow)m_MyRows[i];
					CatItemsDescDeepCopySet itemDescSet = (CatItemsDescDeepCopySet)m_CatItemsDescSets[i];
					int nItemDesc =	itemDescSet.writeDepends(ref dest);
					// Each copied row keeps its SubKey and RunName but points at the newly written
					// description set key.
					dest.AutoConnectionCategoriesItems.AddAutoConnectionCategoriesItemsRow(nRes, itemRow.SubKey, itemRow.RunName, nItemDesc);
				}
			}


            return nRes;
		}

		public int findKeyForMyData(ref dsAdvance dest )
		{
			int nRes = -1;
			return nRes;
		}
	}


}
