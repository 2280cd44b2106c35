/*
 * Copies one category together with its profile, its item set and every configuration row that
 * names it, or deletes that whole tree. loadDepends must run before writeDepends or
 * deleteDependsNotUsedByOther, since both walk the objects it builds. Results are 1 for success
 * and 0 for failure, combined with bitwise AND.
 */
using System.Collections;
using System.Data;

namespace AutoConnectionConfig
{
	internal class CategoryDeepCopy
	{
		private dsAdvance.AutoConnectionCategoriesRow m_MyRow;
		private ProfilesDeepCopy m_ProfileRow;
		private CatItemsDeepCopySet m_CatItemsSet;
        private ArrayList m_ItemsConfig;

		public CategoryDeepCopy( dsAdvance.AutoConnectionCategoriesRow Row )
		{
			m_MyRow = Row;
            m_ItemsConfig = new ArrayList();
		}

		public int loadDepends( ref dsAdvance source )
		{
			int result = 1;

			//Lookup profile row
			dsAdvance.AutoConnectionProfilesRow foundRow;
			foundRow = source.AutoConnectionProfiles.FindByKey(m_MyRow.Profile);

			// A missing profile gives 0, and the &= below keeps it 0. The item set still loads,
			// but the configuration loop is skipped because it runs only while result is 1.
			if ( foundRow == null )
				result = 0;
			else
			{
				m_ProfileRow = new ProfilesDeepCopy(foundRow);
				result = m_ProfileRow.loadDepends(ref source);
			}

			//Look up categories' set row
			m_CatItemsSet = new CatItemsDeepCopySet();
			result &= m_CatItemsSet.loadDepends( ref source, m_MyRow.Items );

            // load depends for all configuration for this profile
			dsAdvance.AutoConnectionConfigDataTable Table = source.AutoConnectionConfig;
			if ( Table !=null )
			{
				for ( int i=0; i < Table.Rows.Count && 1== result; ++i )
				{
					dsAdvance.AutoConnectionConfigRow row = (dsAdvance.AutoConnectionConfigRow)Table.Rows[i];
					if ( row.RowState != DataRowState.Deleted 
						&& row.Category == m_MyRow.Key )
					{
						ConfigDeepCopy itemConfig = new ConfigDeepCopy(row);
						result &= itemConfig.loadDepends(ref source);

                        m_ItemsConfig.Add(itemConfig);
					}
				}
			}

			return result;
		}

		public int deleteDependsNotUsedByOther( ref dsAdvance source )
		{
			int result = 1;
            // Configurations are deleted first, then the item set, and the category row last.
            foreach (ConfigDeepCopy itemConfig in m_ItemsConfig)
            {
                result = itemConfig.deleteDependsNotUsedByOther( ref source, m_MyRow.Key );
            }
			result = m_CatItemsSet.deleteDependsNotUsedByOther( ref source );
			if ( m_MyRow.RowState != DataRowState.Deleted )
				m_MyRow.Delete();
			return result;
		}

		public int writeDepends( ref dsAdvance dest, string categRunName, string profileRunName, out int nProfileKey)
		{
			string sRunName = m_MyRow.RunName;
			if ( categRunName != null)
				sRunName = categRunName;

			// The profile is written first because the new category row needs its key. A null
			// profileRunName keeps the source profile's name, and an existing destination profile
			// with that name is reused.
			nProfileKey = m_ProfileRow.writeDepends(ref dest, profileRunName);
			int nCatItemsSet = m_CatItemsSet.writeDepends(ref dest);
			
			int	nNewRecKey = -1;
			dest.AutoConnectionCategories.getNextAvailableKey( out nNewRecKey );
			dest.AutoConnectionCategories.AddAutoConnectionCategoriesRow(nNewRecKey, sRunName, nCatItemsSet, nProfileKey);

            // write all configuration depends for this category
            for (int i = 0; i < m_ItemsConfig.Count; ++i )
            {
                ConfigDeepCopy itemConfig = (ConfigDeepCopy)m_ItemsConfig[i];

                itemConfig.writeDepends(nNewRecKey, ref dest);
            } 
			return nNewRecKey;
		}
	}
}
