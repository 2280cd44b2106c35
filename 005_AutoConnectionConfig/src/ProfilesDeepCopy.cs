/*
 * Wraps one profile row, which references no other rows, and copies it into a destination dataset
 * by name.
 */
using System.Data;

namespace AutoConnectionConfig
{
	internal class ProfilesDeepCopy
	{
		private dsAdvance.AutoConnectionProfilesRow m_MyRow;

		public ProfilesDeepCopy( dsAdvance.AutoConnectionProfilesRow Row )
		{
			m_MyRow = Row;
		}

		public int loadDepends( ref dsAdvance source )
		{
			// No dependencies
			return 1;
		}

		public int writeDepends(ref dsAdvance dest, string RunName)
		{
			int result = -1;
			// A null name keeps the source profile's name. A profile already in the destination
			// under that name is reused, so its key is returned and nothing is added.
			if ( RunName == null )
				RunName = m_MyRow.RunName;

			result = findKeyForMyData(ref dest, RunName);
			if ( -1 == result)  //not found
			{
				dest.AutoConnectionProfiles.getNextAvailableKey(out result);
				// New profiles take their owner from dbReaderUtility.ODBCOwnerKey, not from the
				// source row's Owner.
				string sOwner = dbReaderUtility.ODBCOwnerKey;
				dest.AutoConnectionProfiles.AddAutoConnectionProfilesRow( result, RunName, sOwner);
			}
			return result;
		}
		
		public int findKeyForMyData(ref dsAdvance dest, string strRunNameToFind)
		{
			int Key =-1;
			dsAdvance.AutoConnectionProfilesDataTable Table = dest.AutoConnectionProfiles;
			if ( Table == null)
				return Key;

			
			for ( int i=0; i < Table.Rows.Count; ++i )
			{
				dsAdvance.AutoConnectionProfilesRow row = (dsAdvance.AutoConnectionProfilesRow)Table.Rows[i];

				if ( row.RowState != DataRowState.Deleted
					&& row.RunName == strRunNameToFind )
				{
					Key = row.Key;
					break;
				}
			}
			return Key;
		}
	}
}
