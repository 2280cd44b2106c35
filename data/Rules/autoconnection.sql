-- Auto-connection configuration (005_AutoConnectionConfig) in the program database (eDSN.kRulesDatabase,
-- eAutoConnection, eReplicate): the 17 configuration tables with one program profile per kind of building,
-- the rules that can be auto-connected (AutoConnectionRules; run names from HRLDefinition, Rules2nd for rule
-- joints), their comment tables, their parameter tables (AutoConnectionParamSetItems_<rule>) and the
-- developers' key ranges (DevelopersIDs). Keys below ODBC_NewKeyValueStart (Config) are the program's.
CREATE TABLE AutoConnectionProfiles ([Key] INTEGER PRIMARY KEY, RunName TEXT, Owner TEXT);
CREATE TABLE AutoConnectionCategories ([Key] INTEGER PRIMARY KEY, RunName TEXT, Items INTEGER, Profile INTEGER);
CREATE TABLE AutoConnectionCategoriesItems ([Key] INTEGER, SubKey INTEGER, RunName TEXT, Description INTEGER);
CREATE TABLE AutoConnectionCategoriesItemsDesc ([Key] INTEGER, SubKey INTEGER, RunName TEXT, ConnectionZone INTEGER, ModelRolesSet INTEGER);
CREATE TABLE AutoConnectionConfig ([Key] INTEGER PRIMARY KEY, RunName TEXT, Category INTEGER, InputSet INTEGER, InputSetConds INTEGER,
    RuleInternalName TEXT, ObjectsOrderForJoints INTEGER, OwnerText TEXT);
CREATE TABLE AutoConnectionGeomConditions ([Key] INTEGER PRIMARY KEY, RunName TEXT, CondType INTEGER, RelativePosition INTEGER,
    MainMemberConnection INTEGER, StartAngle INTEGER, EndAngle INTEGER, OwnerText TEXT);
CREATE TABLE AutoConnectionInputObjectCondItems ([Key] INTEGER, SubKey INTEGER, ObjectSubKey1 INTEGER, ObjectSubKey2 INTEGER, Condition INTEGER);
CREATE TABLE AutoConnectionInputObjectCondSet ([Key] INTEGER PRIMARY KEY, RunName TEXT, OwnerText TEXT, Items INTEGER);
CREATE TABLE AutoConnectionInputObjects ([Key] INTEGER PRIMARY KEY, RunName TEXT, ObjectType INTEGER, ObjectSpecific TEXT);
CREATE TABLE AutoConnectionInputSet ([Key] INTEGER PRIMARY KEY, RunName TEXT, OwnerText TEXT, Items INTEGER, Item1 INTEGER,
    Item2 INTEGER, Item3 INTEGER, Item4 INTEGER, Item5 INTEGER, Item6 INTEGER, Item7 INTEGER);
CREATE TABLE AutoConnectionModelRoles ([Key] INTEGER PRIMARY KEY, RunName TEXT, Items INTEGER);
CREATE TABLE AutoConnectionModelRolesItems ([Key] INTEGER, SubKey INTEGER, ModelRole TEXT);
CREATE TABLE AutoConnectionObjectsOrderForJoints ([Key] INTEGER PRIMARY KEY, RunName TEXT, ObjNr INTEGER, Obj1 INTEGER, Obj2 INTEGER, Obj3 INTEGER);
CREATE TABLE AutoConnectionRuleSettingsGeneral ([Key] INTEGER PRIMARY KEY, RuleInternalName TEXT, RuleParamKey INTEGER, OwnerText TEXT);
CREATE TABLE AutoConnectionRuleSettingsProfiles ([Key] INTEGER PRIMARY KEY, Profile INTEGER, RuleInternalName TEXT, RuleParamKey INTEGER, OwnerText TEXT);
CREATE TABLE AutoConnectionRuleSettingsCategories ([Key] INTEGER PRIMARY KEY, Category INTEGER, RuleInternalName TEXT, RuleParamKey INTEGER, OwnerText TEXT);
CREATE TABLE AutoConnectionRuleSettingsConfigurations ([Key] INTEGER PRIMARY KEY, Category INTEGER, InputSet INTEGER, InputSetConds INTEGER,
    RuleInternalName TEXT, RuleParamKey INTEGER, OwnerText TEXT);

CREATE TABLE AutoConnectionRules (RuleInternalName TEXT PRIMARY KEY, TableName TEXT);
CREATE TABLE IF NOT EXISTS HRLDefinition (InternalName TEXT PRIMARY KEY, RuleRunName TEXT);
CREATE TABLE IF NOT EXISTS Rules2nd (JointID TEXT PRIMARY KEY, JointName TEXT);
CREATE TABLE DevelopersIDs (CompanyText TEXT PRIMARY KEY, RangeStart INTEGER, RangeEnd INTEGER);

-- Comment tables: key, comment (the default settings a rule offers).
CREATE TABLE AutoConnectionComments_TrimmerConnection ([Key] INTEGER PRIMARY KEY, Comment TEXT);
CREATE TABLE AutoConnectionComments_MezzFloorDirect ([Key] INTEGER PRIMARY KEY, Comment TEXT);

-- Parameters of a configuration row as the rule's filer holds them (ParamType 1 int, 2 double, 3 string).
CREATE TABLE AutoConnectionParamSetItems_TrimmerConnection ([Key] INTEGER PRIMARY KEY, ConfigKey INTEGER, FilerVersion INTEGER,
    NameOnFiler TEXT, ParamType INTEGER, Value TEXT, Override INTEGER);
CREATE TABLE AutoConnectionParamSetItems_TrimmerConnectionDouble AS SELECT * FROM AutoConnectionParamSetItems_TrimmerConnection WHERE 0;
CREATE TABLE AutoConnectionParamSetItems_ZenreNiaRoofApexTie AS SELECT * FROM AutoConnectionParamSetItems_TrimmerConnection WHERE 0;
CREATE TABLE AutoConnectionParamSetItems_MezzFloorDirect AS SELECT * FROM AutoConnectionParamSetItems_TrimmerConnection WHERE 0;

INSERT INTO AutoConnectionRules VALUES
    ('TrimmerConnection', 'AutoConnectionComments_TrimmerConnection'),
    ('TrimmerConnectionDouble', NULL),
    ('ZenreNiaRoofApexTie', NULL),
    ('MezzFloorDirect', 'AutoConnectionComments_MezzFloorDirect');
INSERT OR IGNORE INTO HRLDefinition VALUES
    ('TrimmerConnection', 'Trimmer connection'),
    ('TrimmerConnectionDouble', 'Double trimmer connection'),
    ('ZenreNiaRoofApexTie', 'Roof apex tie'),
    ('MezzFloorDirect', 'Mezzanine floor - direct');
INSERT INTO DevelopersIDs VALUES ('RulesTeam', 50000, 59999);

INSERT INTO AutoConnectionComments_TrimmerConnection VALUES (1, 'Single cleat, 2 x M12'), (2, 'Single cleat, 2 x M16');
INSERT INTO AutoConnectionComments_MezzFloorDirect VALUES (1, 'Joists bolted to the top flange'), (2, 'Joists with fin plates');

INSERT INTO AutoConnectionProfiles VALUES (1, 'Cold-rolled building', 'RulesTeam'), (2, 'Mezzanine floor', 'RulesTeam');
INSERT INTO AutoConnectionCategories VALUES (1, 'Purlin trimmers', 1, 1), (2, 'Roof apex', 2, 1), (3, 'Floor joists', 3, 2);
INSERT INTO AutoConnectionCategoriesItems VALUES (1, 1, 'Trimmer to purlin', 1), (2, 1, 'Apex purlins', 2), (3, 1, 'Joist to beam', 3);
INSERT INTO AutoConnectionCategoriesItemsDesc VALUES (1, 1, 'Purlin web', 1, 1), (2, 1, 'Ridge', 2, 1), (3, 1, 'Beam flange', 1, 2);
INSERT INTO AutoConnectionModelRoles VALUES (1, 'Roof members', 2), (2, 'Floor members', 2);
INSERT INTO AutoConnectionModelRolesItems VALUES (1, 1, 'Purlin'), (1, 2, 'Trimmer'), (2, 1, 'Beam'), (2, 2, 'Joist');
INSERT INTO AutoConnectionInputObjects VALUES (1, 'Purlin', 1, 'Purlin'), (2, 'Trimmer', 1, 'Trimmer'), (3, 'Beam', 1, 'Beam'), (4, 'Joist', 1, 'Joist');
INSERT INTO AutoConnectionInputSet VALUES
    (1, 'Trimmer between purlins', 'RulesTeam', 3, 2, 1, 1, 0, 0, 0, 0),
    (2, 'Purlins at the ridge', 'RulesTeam', 2, 1, 1, 0, 0, 0, 0, 0),
    (3, 'Joist on beam', 'RulesTeam', 2, 4, 3, 0, 0, 0, 0, 0);
INSERT INTO AutoConnectionGeomConditions VALUES
    (1, 'End on web, 80..100 deg', 1, 1, 1, 80, 100, 'RulesTeam'),
    (2, 'Ends meet, 120..180 deg', 2, 2, 0, 120, 180, 'RulesTeam');
INSERT INTO AutoConnectionInputObjectCondSet VALUES (1, 'Perpendicular', 'RulesTeam', 1), (2, 'Ridge', 'RulesTeam', 2);
INSERT INTO AutoConnectionInputObjectCondItems VALUES (1, 1, 1, 2, 1), (2, 1, 1, 2, 2);
INSERT INTO AutoConnectionObjectsOrderForJoints VALUES (1, 'Main, secondary', 2, 1, 2, 0), (2, 'Secondary, main', 2, 2, 1, 0);
INSERT INTO AutoConnectionConfig VALUES
    (1, 'Trimmer', 1, 1, 1, 'TrimmerConnection', 1, 'RulesTeam'),
    (2, 'Double trimmer', 1, 1, 1, 'TrimmerConnectionDouble', 1, 'RulesTeam'),
    (3, 'Apex tie', 2, 2, 2, 'ZenreNiaRoofApexTie', 1, 'RulesTeam'),
    (4, 'Joist direct', 3, 3, 1, 'MezzFloorDirect', 1, 'RulesTeam');
INSERT INTO AutoConnectionParamSetItems_TrimmerConnection VALUES
    (1, 1, 1, 'CleatThickness', 2, '6', 1),
    (2, 1, 1, 'BoltDiameter', 1, '12', 1),
    (3, 1, 1, 'CleatMaterial', 3, 'S275', 0);
INSERT INTO AutoConnectionRuleSettingsGeneral VALUES (1, 'TrimmerConnection', 1, 'RulesTeam');
INSERT INTO AutoConnectionRuleSettingsProfiles VALUES (1, 1, 'TrimmerConnection', 1, 'RulesTeam'), (2, 2, 'MezzFloorDirect', 1, 'RulesTeam');
INSERT INTO AutoConnectionRuleSettingsCategories VALUES (1, 1, 'TrimmerConnection', 2, 'RulesTeam');
INSERT INTO AutoConnectionRuleSettingsConfigurations VALUES (1, 1, 1, 1, 'TrimmerConnection', 2, 'RulesTeam');
