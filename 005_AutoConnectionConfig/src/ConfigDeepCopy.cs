/*
 * Copies one auto-connection configuration row from one dsAdvance data set into another, together
 * with the input set, input object condition set, joint object order and rule parameters it refers
 * to; it can also delete the configuration from its source. The caller builds it on a source row
 * and calls loadDepends to build a tree of helper copies. It then calls writeDepends on the
 * destination or deleteDependsNotUsedByOther on the source. Each helper writes its children first,
 * because the parent row stores the destination keys they return. The three static lists are
 * shared by every instance and are written and emptied by writeDepends.
 */
using System.Collections;


namespace AutoConnectionConfig
{
	/// <summary>
	/// Summary description for ConfigDeepCopy.
	/// </summary>
	internal class ConfigDeepCopy
	{
        /// <summary>
        /// Source config row; its InputSet, InputSetConds and ObjectsOrderForJoints fields are keys
        /// into the other tables.
        /// </summary>
        private dsAdvance.AutoConnectionConfigRow m_MyRow;


        private InputSetDeepCopy m_MyInputSet;
        private InputObjectCondSetDeepCopy m_MyCondSet;
        private ObjectsOrderForJointsDeepCopy m_MyObjectsOrder;
        /// <summary>
        /// Shared by all instances; when non-null, writeDepends writes each entry to the
        /// destination and then clears the list.
        /// </summary>
        public static ArrayList m_InputSet = null;
        public static ArrayList m_CondSet = null;
        public static ArrayList m_ObjectsOrder = null;
        private ParamSetDeepCopy m_ParamSet;

		public ConfigDeepCopy(dsAdvance.AutoConnectionConfigRow Row)
		{
            m_MyRow = Row;
        }

        /// <summary>
        /// Results are combined with bitwise AND from a start of 1, so one child returning 0 makes
        /// the result 0 and skips the parameter set.
        /// </summary>
        public int loadDepends(ref dsAdvance source)
        {
            int ret = 1;

            dsAdvance.AutoConnectionInputSetRow inputSet = source.AutoConnectionInputSet.FindByKey(m_MyRow.InputSet);

            m_MyInputSet = new InputSetDeepCopy(inputSet);
            ret &= m_MyInputSet.loadDepends(ref source);

            dsAdvance.AutoConnectionInputObjectCondSetRow condSet = source.AutoConnectionInputObjectCondSet.FindByKey(m_MyRow.InputSetConds);
            m_MyCondSet = new InputObjectCondSetDeepCopy(condSet);
            ret &= m_MyCondSet.loadDepends(ref source);

            dsAdvance.AutoConnectionObjectsOrderForJointsRow objOrder = source.AutoConnectionObjectsOrderForJoints.FindByKey(m_MyRow.ObjectsOrderForJoints);
            m_MyObjectsOrder = new ObjectsOrderForJointsDeepCopy(objOrder);
            ret &= m_MyObjectsOrder.loadDepends(ref source);

            if (1 == ret)
            {
                // Parameter rows are found by rule name and this config's source Key, not by a key
                // stored in the row.
                m_ParamSet = new ParamSetDeepCopy(m_MyRow.RuleInternalName, m_MyRow.Key);
                ret &= m_ParamSet.loadDepends(ref source);
            }

            return ret;
        }


        /// <summary>
        /// The config row and its own parameter rows are deleted here; shared dependencies are
        /// handled by their own classes, which check category usage.
        /// </summary>
        public int deleteDependsNotUsedByOther(ref dsAdvance source, int categKey)
        {
            int ret = 1;

            if (m_ParamSet != null)
                m_ParamSet.deleteDependsNotUsedByOther(ref source);

            // Skips a row that is already marked deleted.
            if (m_MyRow.RowState != System.Data.DataRowState.Deleted)
                m_MyRow.Delete();

            return ret;
        }

        /// <summary>
        /// Returns the new destination config key; nParentCotegKey becomes the category of the new
        /// row.
        /// </summary>
        public int writeDepends(int nParentCotegKey, ref dsAdvance dest)
        {
            int ret = -1;

            if (m_InputSet != null)
            {
                foreach (InputSetDeepCopy pInputSetDC in m_InputSet)
                {
                    pInputSetDC.writeDepends(ref dest);
                }

                m_InputSet.Clear();
            }

            if (m_CondSet != null)
            {
                foreach (InputObjectCondSetDeepCopy pInObjCondSetDC in m_CondSet)
                {
                    pInObjCondSetDC.writeDepends(ref dest);
                }
                m_CondSet.Clear();
            }

            if (m_ObjectsOrder != null)
            {
                foreach (ObjectsOrderForJointsDeepCopy pObjOrderDC in m_ObjectsOrder)
                {
                    pObjOrderDC.writeDepends(ref dest);
                }
                m_ObjectsOrder.Clear();

            }


            // findKeyForMyData always returns -1, so a new config row is always added.
            ret = findKeyForMyData(ref dest);

            if (-1 == ret)
            {
                int destCondsKey;
                int destOrderKey;
                string writeUser;
                dest.AutoConnectionConfig.getNextAvailableKey(out ret);

                // Children are written before the config row because it stores their destination
                // keys; each of these three reuses a destination row with the same RunName if one
                // exists.
                int inputSetKey = m_MyInputSet.writeDepends(ref dest);
                destCondsKey = m_MyCondSet.writeDepends(ref dest);
                destOrderKey = m_MyObjectsOrder.writeDepends(ref dest);
                // Parameter rows are keyed to the new config key taken just above.
                m_ParamSet.writeDepends(ret, ref dest);

                writeUser = dbReaderUtility.ODBCOwnerKey;
                //Modified to write ODBC owner
                dest.AutoConnectionConfig.AddAutoConnectionConfigRow(ret, m_MyRow.RunName, nParentCotegKey, inputSetKey, destCondsKey, m_MyRow.RuleInternalName, destOrderKey, writeUser);

            }

            return ret;
        }

        /// <summary>
        /// Always -1: configurations are never matched to existing destination rows.
        /// </summary>
        public int findKeyForMyData(ref dsAdvance dest)
        {
            int ret = -1;
            return ret;
        }
	}
}
