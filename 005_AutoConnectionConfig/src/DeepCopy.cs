using System;
using System.Collections;
using System.Data;

namespace AutoConnectionConfig
{
    /// <summary>
    /// This is a higher level class for all further down classes
    /// and holds records and information related to this and
    /// the dependency records and information related to File(BDB)
    /// </summary>
	internal class DeepCopy
	{
		CategoryDeepCopy m_CategRow;
		CategoryDeepCopy[] m_Categories;

		/// <summary>
		/// Fills the shared static lists in ConfigDeepCopy from the source. Every DeepCopy built
		/// replaces those lists, so the last one built is what later writes use.
		/// </summary>
		public DeepCopy( ref dsAdvance source )
		{
			m_Categories = new CategoryDeepCopy[0];


            // This isn't actually that deep, here, in DeepCopy, it decides which records to copy.
            //This is why there are 2*2 loops below ( both load and write).
            // In other words, DeepCopy just decides what to load.


            ConfigDeepCopy.m_InputSet = new ArrayList();
            // Rows marked as deleted are skipped here, because their fields cannot be read through
            // the row.
            foreach (dsAdvance.AutoConnectionInputSetRow setRow in source.AutoConnectionInputSet.Rows)
            {
                if (setRow.RowState != DataRowState.Deleted)
                {
                    InputSetDeepCopy deepCopy = new InputSetDeepCopy(setRow);
                    deepCopy.loadDepends(ref source);
                    ConfigDeepCopy.m_InputSet.Add(deepCopy);
                }
            }
            ConfigDeepCopy.m_CondSet = new ArrayList();
            foreach (dsAdvance.AutoConnectionInputObjectCondSetRow setRow in source.AutoConnectionInputObjectCondSet.Rows)
            {
                if (setRow.RowState != DataRowState.Deleted)
                {
                    InputObjectCondSetDeepCopy deepCopy = new InputObjectCondSetDeepCopy(setRow);
                    deepCopy.loadDepends(ref source);
                    ConfigDeepCopy.m_CondSet.Add(deepCopy);
                }
            }

            ConfigDeepCopy.m_ObjectsOrder= new ArrayList();
            foreach (dsAdvance.AutoConnectionObjectsOrderForJointsRow setRow in source.AutoConnectionObjectsOrderForJoints.Rows)
            {
                if (setRow.RowState != DataRowState.Deleted)
                {
                    ObjectsOrderForJointsDeepCopy deepCopy = new ObjectsOrderForJointsDeepCopy(setRow);
                    deepCopy.loadDepends(ref source);
                    ConfigDeepCopy.m_ObjectsOrder.Add(deepCopy);
                }
            }

		}


        /// <summary>
        /// Short for load category dependencies
        /// This is called when category was chosen to be
        /// edited from current project and moved to 
        /// temporary dataset (Part of creating copy!)
        /// </summary>
		public int loadCategDepends( int nCategKey, ref dsAdvance source )
		{
			// find category row
			dsAdvance.AutoConnectionCategoriesRow foundCategRow = source.AutoConnectionCategories.FindByKey(nCategKey);

            // create new procedure for category
			m_CategRow	= new CategoryDeepCopy(foundCategRow);

			// load procedure dependencies
			int res =  m_CategRow.loadDepends(ref source);
			// The result is 1 when every dependency loaded and 0 when one is missing. FindByKey
			// returns null for an unknown key, so the CategoryDeepCopy would then hold a null row.
			return res;
		}


		/// <summary>
		/// short for write category dependencies
        /// this throws category in the paste slot.
		/// </summary>
		public int writeCategDepends(ref dsAdvance dest, string CategRunName)
		{
			int nCategKey = -1;

			// Passing null as the profile name makes the profile be written under its own run
			// name. The returned value is the new category key.
			return m_CategRow.writeDepends( ref dest, CategRunName, null, out nCategKey );
		}

		public int deleteCategDependsNotUsedByOther( ref dsAdvance dest )
		{
			return m_CategRow.deleteDependsNotUsedByOther(ref dest);
		}
	

		/// <summary>
        /// short for load profile depend. And called 
        /// when a profile is chosen to be edited and
        /// moved to temporary dataset that holds 
        /// copy.
		/// </summary>
		public int loadProfileDepends( int profileKey, ref dsAdvance source )
		{
			// The results are combined with bitwise AND, so a single failure of 0 makes the whole
			// result 0. If no category uses the profile, the result stays 1.
			int res = 1;
			foreach ( dsAdvance.AutoConnectionCategoriesRow row in source.AutoConnectionCategories )
			{
				if ( row.RowState != DataRowState.Deleted
					&& row.Profile == profileKey )
				{
					// The array grows by one element for each match, and its order follows the
					// order of the source rows.
					Array.Resize(ref m_Categories, m_Categories.Length+1 );
					CategoryDeepCopy categDC = new CategoryDeepCopy(row);
					res &= categDC.loadDepends(ref source);
					m_Categories[m_Categories.Length-1] = categDC;
				}
			}
			return res;
		}


		/// <summary>
		/// short for write profile depends.
		/// </summary>
		public int writeProfileDepends(ref dsAdvance dest, string ProfileRunName)
		{
			int nProfileKey = -1;
			
			foreach ( CategoryDeepCopy categDC in m_Categories)
			{
        
				categDC.writeDepends( ref dest, null, ProfileRunName, out nProfileKey);
			}
			// The result is the profile key from the last category written, or -1 if no category
			// uses this profile.
			return nProfileKey;
		}

		public int deleteProfileDependsNotUsedByOther( ref dsAdvance dest )
		{
			int result = 1;
			foreach ( CategoryDeepCopy categDC in m_Categories)
			{
				// Each category overwrites the result, so only the last category's result is
				// returned.
				result = categDC.deleteDependsNotUsedByOther(ref dest);
			}
			return result;
		}

	}

}
