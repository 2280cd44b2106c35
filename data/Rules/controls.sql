-- Combo tables of the rule pages that name their table in code (007 DiagonalBracesPage: tableName).
-- The combo control reads the first column as the key it stores, the second as the text it shows.
-- Type 1 fixings (the bracket runs across the rail) allow RigidFix and RailCleat; type 2 fixings allow
-- RailCleat, RigidFixPlate and RigidFixCleat (SideRailAntiSagType1.vb changes the fixing to match).
CREATE TABLE IF NOT EXISTS [UK_CMB_TopFixing] ([Key] TEXT PRIMARY KEY, [Prompt] TEXT);
INSERT INTO [UK_CMB_TopFixing] VALUES ('RigidFix', 'Rigid fix');
INSERT INTO [UK_CMB_TopFixing] VALUES ('RailCleat', 'Rail cleat');

CREATE TABLE IF NOT EXISTS [UK_CMB_TopFixing_2] ([Key] TEXT PRIMARY KEY, [Prompt] TEXT);
INSERT INTO [UK_CMB_TopFixing_2] VALUES ('RigidFixPlate', 'Rigid fix with plate');
INSERT INTO [UK_CMB_TopFixing_2] VALUES ('RigidFixCleat', 'Rigid fix with cleat');
INSERT INTO [UK_CMB_TopFixing_2] VALUES ('RailCleat', 'Rail cleat');
