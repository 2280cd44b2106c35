// The typed DataSet dsAdvance: one DataTable per auto-connection table of the program, user and project
// databases (the column order is the order of the Add...Row arguments; typed members only for the columns the
// code reads or writes), and its ODBC table adapters.
using System;
using System.Collections;
using System.Data;
using System.Data.Odbc;

namespace AutoConnectionConfig
{
    public partial class dsAdvance : DataSet
    {
        public dsAdvance()
        {
            DataSetName = "dsAdvance";
            Tables.Add(m_tableAutoConnectionProfiles = new AutoConnectionProfilesDataTable());
            Tables.Add(m_tableAutoConnectionCategories = new AutoConnectionCategoriesDataTable());
            Tables.Add(m_tableAutoConnectionCategoriesItems = new AutoConnectionCategoriesItemsDataTable());
            Tables.Add(m_tableAutoConnectionCategoriesItemsDesc = new AutoConnectionCategoriesItemsDescDataTable());
            Tables.Add(m_tableAutoConnectionConfig = new AutoConnectionConfigDataTable());
            Tables.Add(m_tableAutoConnectionGeomConditions = new AutoConnectionGeomConditionsDataTable());
            Tables.Add(m_tableAutoConnectionInputObjectCondItems = new AutoConnectionInputObjectCondItemsDataTable());
            Tables.Add(m_tableAutoConnectionInputObjectCondSet = new AutoConnectionInputObjectCondSetDataTable());
            Tables.Add(m_tableAutoConnectionInputObjects = new AutoConnectionInputObjectsDataTable());
            Tables.Add(m_tableAutoConnectionInputSet = new AutoConnectionInputSetDataTable());
            Tables.Add(m_tableAutoConnectionModelRoles = new AutoConnectionModelRolesDataTable());
            Tables.Add(m_tableAutoConnectionModelRolesItems = new AutoConnectionModelRolesItemsDataTable());
            Tables.Add(m_tableAutoConnectionObjectsOrderForJoints = new AutoConnectionObjectsOrderForJointsDataTable());
            Tables.Add(m_tableAutoConnectionRuleSettingsGeneral = new AutoConnectionRuleSettingsGeneralDataTable());
            Tables.Add(m_tableAutoConnectionRuleSettingsProfiles = new AutoConnectionRuleSettingsProfilesDataTable());
            Tables.Add(m_tableAutoConnectionRuleSettingsCategories = new AutoConnectionRuleSettingsCategoriesDataTable());
            Tables.Add(m_tableAutoConnectionRuleSettingsConfigurations = new AutoConnectionRuleSettingsConfigurationsDataTable());
        }

        private AutoConnectionProfilesDataTable m_tableAutoConnectionProfiles;
        public AutoConnectionProfilesDataTable AutoConnectionProfiles { get { return m_tableAutoConnectionProfiles; } }

        private AutoConnectionCategoriesDataTable m_tableAutoConnectionCategories;
        public AutoConnectionCategoriesDataTable AutoConnectionCategories { get { return m_tableAutoConnectionCategories; } }

        private AutoConnectionCategoriesItemsDataTable m_tableAutoConnectionCategoriesItems;
        public AutoConnectionCategoriesItemsDataTable AutoConnectionCategoriesItems { get { return m_tableAutoConnectionCategoriesItems; } }

        private AutoConnectionCategoriesItemsDescDataTable m_tableAutoConnectionCategoriesItemsDesc;
        public AutoConnectionCategoriesItemsDescDataTable AutoConnectionCategoriesItemsDesc { get { return m_tableAutoConnectionCategoriesItemsDesc; } }

        private AutoConnectionConfigDataTable m_tableAutoConnectionConfig;
        public AutoConnectionConfigDataTable AutoConnectionConfig { get { return m_tableAutoConnectionConfig; } }

        private AutoConnectionGeomConditionsDataTable m_tableAutoConnectionGeomConditions;
        public AutoConnectionGeomConditionsDataTable AutoConnectionGeomConditions { get { return m_tableAutoConnectionGeomConditions; } }

        private AutoConnectionInputObjectCondItemsDataTable m_tableAutoConnectionInputObjectCondItems;
        public AutoConnectionInputObjectCondItemsDataTable AutoConnectionInputObjectCondItems { get { return m_tableAutoConnectionInputObjectCondItems; } }

        private AutoConnectionInputObjectCondSetDataTable m_tableAutoConnectionInputObjectCondSet;
        public AutoConnectionInputObjectCondSetDataTable AutoConnectionInputObjectCondSet { get { return m_tableAutoConnectionInputObjectCondSet; } }

        private AutoConnectionInputObjectsDataTable m_tableAutoConnectionInputObjects;
        public AutoConnectionInputObjectsDataTable AutoConnectionInputObjects { get { return m_tableAutoConnectionInputObjects; } }

        private AutoConnectionInputSetDataTable m_tableAutoConnectionInputSet;
        public AutoConnectionInputSetDataTable AutoConnectionInputSet { get { return m_tableAutoConnectionInputSet; } }

        private AutoConnectionModelRolesDataTable m_tableAutoConnectionModelRoles;
        public AutoConnectionModelRolesDataTable AutoConnectionModelRoles { get { return m_tableAutoConnectionModelRoles; } }

        private AutoConnectionModelRolesItemsDataTable m_tableAutoConnectionModelRolesItems;
        public AutoConnectionModelRolesItemsDataTable AutoConnectionModelRolesItems { get { return m_tableAutoConnectionModelRolesItems; } }

        private AutoConnectionObjectsOrderForJointsDataTable m_tableAutoConnectionObjectsOrderForJoints;
        public AutoConnectionObjectsOrderForJointsDataTable AutoConnectionObjectsOrderForJoints { get { return m_tableAutoConnectionObjectsOrderForJoints; } }

        private AutoConnectionRuleSettingsGeneralDataTable m_tableAutoConnectionRuleSettingsGeneral;
        public AutoConnectionRuleSettingsGeneralDataTable AutoConnectionRuleSettingsGeneral { get { return m_tableAutoConnectionRuleSettingsGeneral; } }

        private AutoConnectionRuleSettingsProfilesDataTable m_tableAutoConnectionRuleSettingsProfiles;
        public AutoConnectionRuleSettingsProfilesDataTable AutoConnectionRuleSettingsProfiles { get { return m_tableAutoConnectionRuleSettingsProfiles; } }

        private AutoConnectionRuleSettingsCategoriesDataTable m_tableAutoConnectionRuleSettingsCategories;
        public AutoConnectionRuleSettingsCategoriesDataTable AutoConnectionRuleSettingsCategories { get { return m_tableAutoConnectionRuleSettingsCategories; } }

        private AutoConnectionRuleSettingsConfigurationsDataTable m_tableAutoConnectionRuleSettingsConfigurations;
        public AutoConnectionRuleSettingsConfigurationsDataTable AutoConnectionRuleSettingsConfigurations { get { return m_tableAutoConnectionRuleSettingsConfigurations; } }

        /// <summary>
        /// The typed tables' common part: the columns, the rows in order, and the next free key.
        /// </summary>
        public abstract class AutoConnectionTableBase : DataTable, IEnumerable
        {
            protected AutoConnectionTableBase(string tableName, bool keyIsPrimary, params object[] columns)
                : base(tableName)
            {
                for (int i = 0; i < columns.Length; i += 2)
                    Columns.Add((string)columns[i], (Type)columns[i + 1]);
                if (keyIsPrimary)
                    PrimaryKey = new DataColumn[] { Columns[0] };
            }

            public IEnumerator GetEnumerator()
            {
                return Rows.GetEnumerator();
            }

            protected DataRow AddRow(params object[] values)
            {
                DataRow row = NewRow();
                row.ItemArray = values;
                Rows.Add(row);
                return row;
            }

            /// <summary>
            /// The first key above every key in the table (deleted rows included) and not below the
            /// start of new keys: the developer's range start on a developer's machine, else
            /// Default_INT ODBC_NewKeyValueStart.
            /// </summary>
            public void getNextAvailableKey(out int nKey)
            {
                nKey = dbReaderUtility.isDeveloper ? dbReaderUtility.RangeStart : dbReaderUtility.ODBCNewValueStart;
                foreach (DataRow row in Rows)
                {
                    object key = row[0, row.RowState == DataRowState.Deleted ? DataRowVersion.Original : DataRowVersion.Current];
                    if (key != DBNull.Value && (int)key >= nKey)
                        nKey = (int)key + 1;
                }
            }
        }

        public partial class AutoConnectionProfilesDataTable : AutoConnectionTableBase
        {
            public AutoConnectionProfilesDataTable()
                : base("AutoConnectionProfiles", true, "Key", typeof(int), "RunName", typeof(string), "Owner", typeof(string))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionProfilesRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionProfilesRow(builder);
            }

            public AutoConnectionProfilesRow AddAutoConnectionProfilesRow(int Key, string RunName, string Owner)
            {
                return (AutoConnectionProfilesRow)AddRow(Key, RunName, Owner);
            }

            public AutoConnectionProfilesRow FindByKey(int Key)
            {
                return (AutoConnectionProfilesRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionProfilesRow : DataRow
        {
            internal AutoConnectionProfilesRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }
        }

        public partial class AutoConnectionCategoriesDataTable : AutoConnectionTableBase
        {
            public AutoConnectionCategoriesDataTable()
                : base("AutoConnectionCategories", true, "Key", typeof(int), "RunName", typeof(string), "Items", typeof(int), "Profile", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionCategoriesRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionCategoriesRow(builder);
            }

            public AutoConnectionCategoriesRow AddAutoConnectionCategoriesRow(int Key, string RunName, int Items, int Profile)
            {
                return (AutoConnectionCategoriesRow)AddRow(Key, RunName, Items, Profile);
            }

            public AutoConnectionCategoriesRow FindByKey(int Key)
            {
                return (AutoConnectionCategoriesRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionCategoriesRow : DataRow
        {
            internal AutoConnectionCategoriesRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int Items
            {
                get { return (int)this["Items"]; }
                set { this["Items"] = value; }
            }

            public int Profile
            {
                get { return (int)this["Profile"]; }
                set { this["Profile"] = value; }
            }
        }

        public partial class AutoConnectionCategoriesItemsDataTable : AutoConnectionTableBase
        {
            public AutoConnectionCategoriesItemsDataTable()
                : base("AutoConnectionCategoriesItems", false, "Key", typeof(int), "SubKey", typeof(int), "RunName", typeof(string), "Description", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionCategoriesItemsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionCategoriesItemsRow(builder);
            }

            public AutoConnectionCategoriesItemsRow AddAutoConnectionCategoriesItemsRow(int Key, int SubKey, string RunName, int Description)
            {
                return (AutoConnectionCategoriesItemsRow)AddRow(Key, SubKey, RunName, Description);
            }
        }

        public partial class AutoConnectionCategoriesItemsRow : DataRow
        {
            internal AutoConnectionCategoriesItemsRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public int SubKey
            {
                get { return (int)this["SubKey"]; }
                set { this["SubKey"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int Description
            {
                get { return (int)this["Description"]; }
                set { this["Description"] = value; }
            }
        }

        public partial class AutoConnectionCategoriesItemsDescDataTable : AutoConnectionTableBase
        {
            public AutoConnectionCategoriesItemsDescDataTable()
                : base("AutoConnectionCategoriesItemsDesc", false, "Key", typeof(int), "SubKey", typeof(int), "RunName", typeof(string), "ConnectionZone", typeof(int), "ModelRolesSet", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionCategoriesItemsDescRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionCategoriesItemsDescRow(builder);
            }

            public AutoConnectionCategoriesItemsDescRow AddAutoConnectionCategoriesItemsDescRow(int Key, int SubKey, string RunName, int ConnectionZone, int ModelRolesSet)
            {
                return (AutoConnectionCategoriesItemsDescRow)AddRow(Key, SubKey, RunName, ConnectionZone, ModelRolesSet);
            }
        }

        public partial class AutoConnectionCategoriesItemsDescRow : DataRow
        {
            internal AutoConnectionCategoriesItemsDescRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public int SubKey
            {
                get { return (int)this["SubKey"]; }
                set { this["SubKey"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int ConnectionZone
            {
                get { return (int)this["ConnectionZone"]; }
                set { this["ConnectionZone"] = value; }
            }

            public int ModelRolesSet
            {
                get { return (int)this["ModelRolesSet"]; }
                set { this["ModelRolesSet"] = value; }
            }
        }

        public partial class AutoConnectionConfigDataTable : AutoConnectionTableBase
        {
            public AutoConnectionConfigDataTable()
                : base("AutoConnectionConfig", true, "Key", typeof(int), "RunName", typeof(string), "Category", typeof(int), "InputSet", typeof(int), "InputSetConds", typeof(int), "RuleInternalName", typeof(string), "ObjectsOrderForJoints", typeof(int), "OwnerText", typeof(string))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionConfigRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionConfigRow(builder);
            }

            public AutoConnectionConfigRow AddAutoConnectionConfigRow(int Key, string RunName, int Category, int InputSet, int InputSetConds, string RuleInternalName, int ObjectsOrderForJoints, string OwnerText)
            {
                return (AutoConnectionConfigRow)AddRow(Key, RunName, Category, InputSet, InputSetConds, RuleInternalName, ObjectsOrderForJoints, OwnerText);
            }

            public AutoConnectionConfigRow FindByKey(int Key)
            {
                return (AutoConnectionConfigRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionConfigRow : DataRow
        {
            internal AutoConnectionConfigRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int Category
            {
                get { return (int)this["Category"]; }
                set { this["Category"] = value; }
            }

            public int InputSet
            {
                get { return (int)this["InputSet"]; }
                set { this["InputSet"] = value; }
            }

            public int InputSetConds
            {
                get { return (int)this["InputSetConds"]; }
                set { this["InputSetConds"] = value; }
            }

            public string RuleInternalName
            {
                get { return (string)this["RuleInternalName"]; }
                set { this["RuleInternalName"] = value; }
            }

            public int ObjectsOrderForJoints
            {
                get { return (int)this["ObjectsOrderForJoints"]; }
                set { this["ObjectsOrderForJoints"] = value; }
            }
        }

        public partial class AutoConnectionGeomConditionsDataTable : AutoConnectionTableBase
        {
            public AutoConnectionGeomConditionsDataTable()
                : base("AutoConnectionGeomConditions", true, "Key", typeof(int), "RunName", typeof(string), "CondType", typeof(int), "RelativePosition", typeof(int), "MainMemberConnection", typeof(int), "StartAngle", typeof(int), "EndAngle", typeof(int), "OwnerText", typeof(string))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionGeomConditionsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionGeomConditionsRow(builder);
            }

            public AutoConnectionGeomConditionsRow AddAutoConnectionGeomConditionsRow(int Key, string RunName, int CondType, int RelativePosition, int MainMemberConnection, int StartAngle, int EndAngle, string OwnerText)
            {
                return (AutoConnectionGeomConditionsRow)AddRow(Key, RunName, CondType, RelativePosition, MainMemberConnection, StartAngle, EndAngle, OwnerText);
            }

            public AutoConnectionGeomConditionsRow FindByKey(int Key)
            {
                return (AutoConnectionGeomConditionsRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionGeomConditionsRow : DataRow
        {
            internal AutoConnectionGeomConditionsRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int CondType
            {
                get { return (int)this["CondType"]; }
                set { this["CondType"] = value; }
            }

            public int RelativePosition
            {
                get { return (int)this["RelativePosition"]; }
                set { this["RelativePosition"] = value; }
            }

            public int MainMemberConnection
            {
                get { return (int)this["MainMemberConnection"]; }
                set { this["MainMemberConnection"] = value; }
            }

            public int StartAngle
            {
                get { return (int)this["StartAngle"]; }
                set { this["StartAngle"] = value; }
            }

            public int EndAngle
            {
                get { return (int)this["EndAngle"]; }
                set { this["EndAngle"] = value; }
            }
        }

        public partial class AutoConnectionInputObjectCondItemsDataTable : AutoConnectionTableBase
        {
            public AutoConnectionInputObjectCondItemsDataTable()
                : base("AutoConnectionInputObjectCondItems", false, "Key", typeof(int), "SubKey", typeof(int), "ObjectSubKey1", typeof(int), "ObjectSubKey2", typeof(int), "Condition", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionInputObjectCondItemsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionInputObjectCondItemsRow(builder);
            }

            public AutoConnectionInputObjectCondItemsRow AddAutoConnectionInputObjectCondItemsRow(int Key, int SubKey, int ObjectSubKey1, int ObjectSubKey2, int Condition)
            {
                return (AutoConnectionInputObjectCondItemsRow)AddRow(Key, SubKey, ObjectSubKey1, ObjectSubKey2, Condition);
            }
        }

        public partial class AutoConnectionInputObjectCondItemsRow : DataRow
        {
            internal AutoConnectionInputObjectCondItemsRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public int SubKey
            {
                get { return (int)this["SubKey"]; }
                set { this["SubKey"] = value; }
            }

            public int ObjectSubKey1
            {
                get { return (int)this["ObjectSubKey1"]; }
                set { this["ObjectSubKey1"] = value; }
            }

            public int ObjectSubKey2
            {
                get { return (int)this["ObjectSubKey2"]; }
                set { this["ObjectSubKey2"] = value; }
            }

            public int Condition
            {
                get { return (int)this["Condition"]; }
                set { this["Condition"] = value; }
            }
        }

        public partial class AutoConnectionInputObjectCondSetDataTable : AutoConnectionTableBase
        {
            public AutoConnectionInputObjectCondSetDataTable()
                : base("AutoConnectionInputObjectCondSet", true, "Key", typeof(int), "RunName", typeof(string), "OwnerText", typeof(string), "Items", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionInputObjectCondSetRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionInputObjectCondSetRow(builder);
            }

            public AutoConnectionInputObjectCondSetRow AddAutoConnectionInputObjectCondSetRow(int Key, string RunName, string OwnerText, int Items)
            {
                return (AutoConnectionInputObjectCondSetRow)AddRow(Key, RunName, OwnerText, Items);
            }

            public AutoConnectionInputObjectCondSetRow FindByKey(int Key)
            {
                return (AutoConnectionInputObjectCondSetRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionInputObjectCondSetRow : DataRow
        {
            internal AutoConnectionInputObjectCondSetRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int Items
            {
                get { return (int)this["Items"]; }
                set { this["Items"] = value; }
            }
        }

        public partial class AutoConnectionInputObjectsDataTable : AutoConnectionTableBase
        {
            public AutoConnectionInputObjectsDataTable()
                : base("AutoConnectionInputObjects", true, "Key", typeof(int), "RunName", typeof(string), "ObjectType", typeof(int), "ObjectSpecific", typeof(string))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionInputObjectsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionInputObjectsRow(builder);
            }

            public AutoConnectionInputObjectsRow AddAutoConnectionInputObjectsRow(int Key, string RunName, int ObjectType, string ObjectSpecific)
            {
                return (AutoConnectionInputObjectsRow)AddRow(Key, RunName, ObjectType, ObjectSpecific);
            }

            public AutoConnectionInputObjectsRow FindByKey(int Key)
            {
                return (AutoConnectionInputObjectsRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionInputObjectsRow : DataRow
        {
            internal AutoConnectionInputObjectsRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int ObjectType
            {
                get { return (int)this["ObjectType"]; }
                set { this["ObjectType"] = value; }
            }

            public string ObjectSpecific
            {
                get { return (string)this["ObjectSpecific"]; }
                set { this["ObjectSpecific"] = value; }
            }
        }

        public partial class AutoConnectionInputSetDataTable : AutoConnectionTableBase
        {
            public AutoConnectionInputSetDataTable()
                : base("AutoConnectionInputSet", true, "Key", typeof(int), "RunName", typeof(string), "OwnerText", typeof(string), "Items", typeof(int), "Item1", typeof(int), "Item2", typeof(int), "Item3", typeof(int), "Item4", typeof(int), "Item5", typeof(int), "Item6", typeof(int), "Item7", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionInputSetRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionInputSetRow(builder);
            }

            public AutoConnectionInputSetRow AddAutoConnectionInputSetRow(int Key, string RunName, string OwnerText, int Items, int Item1, int Item2, int Item3, int Item4, int Item5, int Item6, int Item7)
            {
                return (AutoConnectionInputSetRow)AddRow(Key, RunName, OwnerText, Items, Item1, Item2, Item3, Item4, Item5, Item6, Item7);
            }

            public AutoConnectionInputSetRow FindByKey(int Key)
            {
                return (AutoConnectionInputSetRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionInputSetRow : DataRow
        {
            internal AutoConnectionInputSetRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int Items
            {
                get { return (int)this["Items"]; }
                set { this["Items"] = value; }
            }

            public int Item1
            {
                get { return (int)this["Item1"]; }
                set { this["Item1"] = value; }
            }

            public int Item2
            {
                get { return (int)this["Item2"]; }
                set { this["Item2"] = value; }
            }

            public int Item3
            {
                get { return (int)this["Item3"]; }
                set { this["Item3"] = value; }
            }

            public int Item4
            {
                get { return (int)this["Item4"]; }
                set { this["Item4"] = value; }
            }

            public int Item5
            {
                get { return (int)this["Item5"]; }
                set { this["Item5"] = value; }
            }

            public int Item6
            {
                get { return (int)this["Item6"]; }
                set { this["Item6"] = value; }
            }

            public int Item7
            {
                get { return (int)this["Item7"]; }
                set { this["Item7"] = value; }
            }
        }

        public partial class AutoConnectionModelRolesDataTable : AutoConnectionTableBase
        {
            public AutoConnectionModelRolesDataTable()
                : base("AutoConnectionModelRoles", true, "Key", typeof(int), "RunName", typeof(string), "Items", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionModelRolesRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionModelRolesRow(builder);
            }

            public AutoConnectionModelRolesRow AddAutoConnectionModelRolesRow(int Key, string RunName, int Items)
            {
                return (AutoConnectionModelRolesRow)AddRow(Key, RunName, Items);
            }

            public AutoConnectionModelRolesRow FindByKey(int Key)
            {
                return (AutoConnectionModelRolesRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionModelRolesRow : DataRow
        {
            internal AutoConnectionModelRolesRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int Items
            {
                get { return (int)this["Items"]; }
                set { this["Items"] = value; }
            }
        }

        public partial class AutoConnectionModelRolesItemsDataTable : AutoConnectionTableBase
        {
            public AutoConnectionModelRolesItemsDataTable()
                : base("AutoConnectionModelRolesItems", false, "Key", typeof(int), "SubKey", typeof(int), "ModelRole", typeof(string))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionModelRolesItemsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionModelRolesItemsRow(builder);
            }

            public AutoConnectionModelRolesItemsRow AddAutoConnectionModelRolesItemsRow(int Key, int SubKey, string ModelRole)
            {
                return (AutoConnectionModelRolesItemsRow)AddRow(Key, SubKey, ModelRole);
            }
        }

        public partial class AutoConnectionModelRolesItemsRow : DataRow
        {
            internal AutoConnectionModelRolesItemsRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public int SubKey
            {
                get { return (int)this["SubKey"]; }
                set { this["SubKey"] = value; }
            }

            public string ModelRole
            {
                get { return (string)this["ModelRole"]; }
                set { this["ModelRole"] = value; }
            }
        }

        public partial class AutoConnectionObjectsOrderForJointsDataTable : AutoConnectionTableBase
        {
            public AutoConnectionObjectsOrderForJointsDataTable()
                : base("AutoConnectionObjectsOrderForJoints", true, "Key", typeof(int), "RunName", typeof(string), "Obj1", typeof(int), "Obj2", typeof(int), "Obj3", typeof(int), "ObjNr", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionObjectsOrderForJointsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionObjectsOrderForJointsRow(builder);
            }

            public AutoConnectionObjectsOrderForJointsRow AddAutoConnectionObjectsOrderForJointsRow(int Key, string RunName, int Obj1, int Obj2, int Obj3, int ObjNr)
            {
                return (AutoConnectionObjectsOrderForJointsRow)AddRow(Key, RunName, Obj1, Obj2, Obj3, ObjNr);
            }

            public AutoConnectionObjectsOrderForJointsRow FindByKey(int Key)
            {
                return (AutoConnectionObjectsOrderForJointsRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionObjectsOrderForJointsRow : DataRow
        {
            internal AutoConnectionObjectsOrderForJointsRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RunName
            {
                get { return (string)this["RunName"]; }
                set { this["RunName"] = value; }
            }

            public int Obj1
            {
                get { return (int)this["Obj1"]; }
                set { this["Obj1"] = value; }
            }

            public int Obj2
            {
                get { return (int)this["Obj2"]; }
                set { this["Obj2"] = value; }
            }

            public int Obj3
            {
                get { return (int)this["Obj3"]; }
                set { this["Obj3"] = value; }
            }

            public int ObjNr
            {
                get { return (int)this["ObjNr"]; }
                set { this["ObjNr"] = value; }
            }
        }

        public partial class AutoConnectionRuleSettingsGeneralDataTable : AutoConnectionTableBase
        {
            public AutoConnectionRuleSettingsGeneralDataTable()
                : base("AutoConnectionRuleSettingsGeneral", true, "Key", typeof(int), "RuleInternalName", typeof(string), "RuleParamKey", typeof(int), "OwnerText", typeof(string))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionRuleSettingsGeneralRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionRuleSettingsGeneralRow(builder);
            }

            public AutoConnectionRuleSettingsGeneralRow AddAutoConnectionRuleSettingsGeneralRow(int Key, string RuleInternalName, int RuleParamKey, string OwnerText)
            {
                return (AutoConnectionRuleSettingsGeneralRow)AddRow(Key, RuleInternalName, RuleParamKey, OwnerText);
            }

            public AutoConnectionRuleSettingsGeneralRow FindByKey(int Key)
            {
                return (AutoConnectionRuleSettingsGeneralRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionRuleSettingsGeneralRow : DataRow
        {
            internal AutoConnectionRuleSettingsGeneralRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RuleInternalName
            {
                get { return (string)this["RuleInternalName"]; }
                set { this["RuleInternalName"] = value; }
            }

            public int RuleParamKey
            {
                get { return (int)this["RuleParamKey"]; }
                set { this["RuleParamKey"] = value; }
            }

            public bool IsRuleInternalNameNull()
            {
                return IsNull("RuleInternalName");
            }

            public bool IsRuleParamKeyNull()
            {
                return IsNull("RuleParamKey");
            }
        }

        public partial class AutoConnectionRuleSettingsProfilesDataTable : AutoConnectionTableBase
        {
            public AutoConnectionRuleSettingsProfilesDataTable()
                : base("AutoConnectionRuleSettingsProfiles", true, "Key", typeof(int), "Profile", typeof(int), "RuleInternalName", typeof(string), "RuleParamKey", typeof(int), "OwnerText", typeof(string))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionRuleSettingsProfilesRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionRuleSettingsProfilesRow(builder);
            }

            public AutoConnectionRuleSettingsProfilesRow AddAutoConnectionRuleSettingsProfilesRow(int Key, int Profile, string RuleInternalName, int RuleParamKey, string OwnerText)
            {
                return (AutoConnectionRuleSettingsProfilesRow)AddRow(Key, Profile, RuleInternalName, RuleParamKey, OwnerText);
            }

            public AutoConnectionRuleSettingsProfilesRow FindByKey(int Key)
            {
                return (AutoConnectionRuleSettingsProfilesRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionRuleSettingsProfilesRow : DataRow
        {
            internal AutoConnectionRuleSettingsProfilesRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public int Profile
            {
                get { return (int)this["Profile"]; }
                set { this["Profile"] = value; }
            }

            public string RuleInternalName
            {
                get { return (string)this["RuleInternalName"]; }
                set { this["RuleInternalName"] = value; }
            }

            public int RuleParamKey
            {
                get { return (int)this["RuleParamKey"]; }
                set { this["RuleParamKey"] = value; }
            }

            public bool IsRuleInternalNameNull()
            {
                return IsNull("RuleInternalName");
            }

            public bool IsRuleParamKeyNull()
            {
                return IsNull("RuleParamKey");
            }
        }

        public partial class AutoConnectionRuleSettingsCategoriesDataTable : AutoConnectionTableBase
        {
            public AutoConnectionRuleSettingsCategoriesDataTable()
                : base("AutoConnectionRuleSettingsCategories", true, "Key", typeof(int), "Category", typeof(int), "RuleInternalName", typeof(string), "RuleParamKey", typeof(int), "OwnerText", typeof(string))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionRuleSettingsCategoriesRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionRuleSettingsCategoriesRow(builder);
            }

            public AutoConnectionRuleSettingsCategoriesRow AddAutoConnectionRuleSettingsCategoriesRow(int Key, int Category, string RuleInternalName, int RuleParamKey, string OwnerText)
            {
                return (AutoConnectionRuleSettingsCategoriesRow)AddRow(Key, Category, RuleInternalName, RuleParamKey, OwnerText);
            }

            public AutoConnectionRuleSettingsCategoriesRow FindByKey(int Key)
            {
                return (AutoConnectionRuleSettingsCategoriesRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionRuleSettingsCategoriesRow : DataRow
        {
            internal AutoConnectionRuleSettingsCategoriesRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public int Category
            {
                get { return (int)this["Category"]; }
                set { this["Category"] = value; }
            }

            public string RuleInternalName
            {
                get { return (string)this["RuleInternalName"]; }
                set { this["RuleInternalName"] = value; }
            }

            public int RuleParamKey
            {
                get { return (int)this["RuleParamKey"]; }
                set { this["RuleParamKey"] = value; }
            }

            public bool IsRuleParamKeyNull()
            {
                return IsNull("RuleParamKey");
            }
        }

        public partial class AutoConnectionRuleSettingsConfigurationsDataTable : AutoConnectionTableBase
        {
            public AutoConnectionRuleSettingsConfigurationsDataTable()
                : base("AutoConnectionRuleSettingsConfigurations", true, "Key", typeof(int), "RuleInternalName", typeof(string), "RuleParamKey", typeof(int), "OwnerText", typeof(string), "Category", typeof(int), "InputSet", typeof(int), "InputSetConds", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionRuleSettingsConfigurationsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionRuleSettingsConfigurationsRow(builder);
            }

            public AutoConnectionRuleSettingsConfigurationsRow AddAutoConnectionRuleSettingsConfigurationsRow(int Key, string RuleInternalName, int RuleParamKey, string OwnerText, int Category, int InputSet, int InputSetConds)
            {
                return (AutoConnectionRuleSettingsConfigurationsRow)AddRow(Key, RuleInternalName, RuleParamKey, OwnerText, Category, InputSet, InputSetConds);
            }

            public AutoConnectionRuleSettingsConfigurationsRow FindByKey(int Key)
            {
                return (AutoConnectionRuleSettingsConfigurationsRow)Rows.Find(Key);
            }
        }

        public partial class AutoConnectionRuleSettingsConfigurationsRow : DataRow
        {
            internal AutoConnectionRuleSettingsConfigurationsRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int Key
            {
                get { return (int)this["Key"]; }
                set { this["Key"] = value; }
            }

            public string RuleInternalName
            {
                get { return (string)this["RuleInternalName"]; }
                set { this["RuleInternalName"] = value; }
            }

            public int RuleParamKey
            {
                get { return (int)this["RuleParamKey"]; }
                set { this["RuleParamKey"] = value; }
            }

            public int Category
            {
                get { return (int)this["Category"]; }
                set { this["Category"] = value; }
            }

            public int InputSet
            {
                get { return (int)this["InputSet"]; }
                set { this["InputSet"] = value; }
            }

            public int InputSetConds
            {
                get { return (int)this["InputSetConds"]; }
                set { this["InputSetConds"] = value; }
            }

            public bool IsRuleParamKeyNull()
            {
                return IsNull("RuleParamKey");
            }
        }

        public partial class AutoConnectionParamSetItemsDataTable : AutoConnectionTableBase
        {
            public AutoConnectionParamSetItemsDataTable(string tableName)
                : base(tableName, true, "Key", typeof(int), "ConfigKey", typeof(int), "FilerVersion", typeof(int), "NameOnFiler", typeof(string), "ParamType", typeof(int), "Value", typeof(string), "Override", typeof(int))
            {
            }

            protected override Type GetRowType()
            {
                return typeof(AutoConnectionParamSetItemsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new AutoConnectionParamSetItemsRow(builder);
            }

            public AutoConnectionParamSetItemsRow AddAutoConnectionParamSetItemsRow(int Key, int ConfigKey, int FilerVersion, string NameOnFiler, int ParamType, string Value, int Override)
            {
                return (AutoConnectionParamSetItemsRow)AddRow(Key, ConfigKey, FilerVersion, NameOnFiler, ParamType, Value, Override);
            }
        }

        public partial class AutoConnectionParamSetItemsRow : DataRow
        {
            internal AutoConnectionParamSetItemsRow(DataRowBuilder builder)
                : base(builder)
            {
            }

            public int ConfigKey
            {
                get { return (int)this["ConfigKey"]; }
                set { this["ConfigKey"] = value; }
            }

            public int FilerVersion
            {
                get { return (int)this["FilerVersion"]; }
                set { this["FilerVersion"] = value; }
            }

            public string NameOnFiler
            {
                get { return (string)this["NameOnFiler"]; }
                set { this["NameOnFiler"] = value; }
            }

            public int ParamType
            {
                get { return (int)this["ParamType"]; }
                set { this["ParamType"] = value; }
            }

            public string Value
            {
                get { return (string)this["Value"]; }
                set { this["Value"] = value; }
            }

            public int Override
            {
                get { return (int)this["Override"]; }
                set { this["Override"] = value; }
            }
        }
    }
}

namespace AutoConnectionConfig.dsAdvanceTableAdapters
{
    /// <summary>
    /// The adapters' common part: reads a table's columns by name and writes its changes back, a row
    /// being found by Key (by Key and SubKey in the tables that have no primary key).
    /// </summary>
    public abstract class AutoConnectionTableAdapterBase : System.ComponentModel.Component
    {
        private OdbcConnection m_connection;
        private bool m_clearBeforeFill = true;

        public OdbcConnection Connection
        {
            get { return m_connection; }
            set { m_connection = value; }
        }

        public bool ClearBeforeFill
        {
            get { return m_clearBeforeFill; }
            set { m_clearBeforeFill = value; }
        }

        protected int FillTable(DataTable dataTable)
        {
            if (m_clearBeforeFill)
                dataTable.Clear();
            OdbcDataAdapter adapter = new OdbcDataAdapter("SELECT " + ColumnList(dataTable, "", ", ") + " FROM [" + dataTable.TableName + "]", m_connection);
            return adapter.Fill(dataTable);
        }

        protected int UpdateTable(DataTable dataTable)
        {
            string table = "[" + dataTable.TableName + "]";
            string where = dataTable.PrimaryKey.Length == 1 ? " WHERE [Key] = ?" : " WHERE [Key] = ? AND [SubKey] = ?";
            OdbcDataAdapter adapter = new OdbcDataAdapter();
            adapter.InsertCommand = Command("INSERT INTO " + table + " (" + ColumnList(dataTable, "", ", ")
                + ") VALUES (" + ColumnList(dataTable, "?", ", ") + ")", dataTable, DataRowVersion.Current, dataTable.Columns.Count, 0);
            adapter.UpdateCommand = Command("UPDATE " + table + " SET " + ColumnList(dataTable, " = ?", ", ") + where,
                dataTable, DataRowVersion.Current, dataTable.Columns.Count, 0);
            adapter.DeleteCommand = Command("DELETE FROM " + table + where, dataTable, DataRowVersion.Original, 0, 0);
            // Update and Delete end with the row's original Key (and SubKey).
            foreach (OdbcCommand command in new OdbcCommand[] { adapter.UpdateCommand, adapter.DeleteCommand })
                for (int i = 0; i < (dataTable.PrimaryKey.Length == 1 ? 1 : 2); i++)
                    AddParameter(command, dataTable.Columns[i], DataRowVersion.Original);
            return adapter.Update(dataTable);
        }

        private OdbcCommand Command(string sql, DataTable dataTable, DataRowVersion version, int count, int first)
        {
            OdbcCommand command = new OdbcCommand(sql, m_connection);
            for (int i = first; i < count; i++)
                AddParameter(command, dataTable.Columns[i], version);
            return command;
        }

        private static void AddParameter(OdbcCommand command, DataColumn column, DataRowVersion version)
        {
            OdbcParameter parameter = command.Parameters.Add("@" + column.ColumnName,
                column.DataType == typeof(int) ? OdbcType.Int : OdbcType.NVarChar);
            parameter.SourceColumn = column.ColumnName;
            parameter.SourceVersion = version;
        }

        /// <summary>"[A]&lt;suffix&gt;, [B]&lt;suffix&gt;..."; with the suffix "?" the placeholders alone.</summary>
        private static string ColumnList(DataTable dataTable, string suffix, string separator)
        {
            string list = "";
            foreach (DataColumn column in dataTable.Columns)
                list += (list.Length == 0 ? "" : separator) + (suffix == "?" ? "?" : "[" + column.ColumnName + "]" + suffix);
            return list;
        }
    }

    public partial class AutoConnectionProfilesTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionProfilesDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionProfilesDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionCategoriesTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionCategoriesDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionCategoriesDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionCategoriesItemsTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionCategoriesItemsDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionCategoriesItemsDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionCategoriesItemsDescTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionCategoriesItemsDescDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionCategoriesItemsDescDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionConfigTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionConfigDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionConfigDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionGeomConditionsTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionGeomConditionsDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionGeomConditionsDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionInputObjectCondItemsTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionInputObjectCondItemsDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionInputObjectCondItemsDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionInputObjectCondSetTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionInputObjectCondSetDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionInputObjectCondSetDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionInputObjectsTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionInputObjectsDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionInputObjectsDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionInputSetTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionInputSetDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionInputSetDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionModelRolesTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionModelRolesDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionModelRolesDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionModelRolesItemsTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionModelRolesItemsDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionModelRolesItemsDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionObjectsOrderForJointsTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionObjectsOrderForJointsDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionObjectsOrderForJointsDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionRuleSettingsGeneralTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionRuleSettingsGeneralDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionRuleSettingsGeneralDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionRuleSettingsProfilesTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionRuleSettingsProfilesDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionRuleSettingsProfilesDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionRuleSettingsCategoriesTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionRuleSettingsCategoriesDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionRuleSettingsCategoriesDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionRuleSettingsConfigurationsTableAdapter : AutoConnectionTableAdapterBase
    {
        public int Fill(dsAdvance.AutoConnectionRuleSettingsConfigurationsDataTable dataTable)
        {
            return FillTable(dataTable);
        }

        public int Update(dsAdvance.AutoConnectionRuleSettingsConfigurationsDataTable dataTable)
        {
            return UpdateTable(dataTable);
        }
    }

    public partial class AutoConnectionParamSetItemsTableAdapter : AutoConnectionTableAdapterBase
    {
    }
}
