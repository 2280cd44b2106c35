-- Connection Manager (019_DotNetDialogs, eDSN.DSN_BOLTS_DETAILS): the joint categories and joints of the tree.
-- Category keys run 1..N in SortOrder (the dialog finds a joint's category by its position).
-- ToolbarIcon and BitmapID name the pictures <ImagesPath>JointBitmaps/<name>.gif (data/Images).
-- HRLJoint 1 = rule joint (run name from Rules2nd), else a .NET/VB joint (run name from HRLDefinition).
CREATE TABLE ConnectionCenter_Categories ([Key] INTEGER PRIMARY KEY, RunName TEXT, ToolbarIcon TEXT, BitmapID TEXT, SortOrder INTEGER);
CREATE TABLE ConnectionCenter_Joints (InternalName TEXT PRIMARY KEY, ConnectionCategory TEXT, ToolbarIcon TEXT, HRLJoint INTEGER,
    BitmapID TEXT, JointDescription TEXT, SortOrder INTEGER);
CREATE TABLE IF NOT EXISTS HRLDefinition (InternalName TEXT PRIMARY KEY, RuleRunName TEXT);
CREATE TABLE IF NOT EXISTS Rules2nd (JointID TEXT PRIMARY KEY, JointName TEXT);

INSERT INTO ConnectionCenter_Categories VALUES
    (1, 'Cold-rolled restraints', 'IconCategory', 'CatColdRolled', 1),
    (2, 'Trimmers', 'IconCategory', 'CatTrimmer', 2),
    (3, 'Mezzanine floors', 'IconCategory', 'CatMezzanine', 3);

INSERT INTO ConnectionCenter_Joints VALUES
    ('ZenreNiaRoofAntiSag', '1', 'IconJoint', 0, 'RoofAntiSag',
     'Anti-sag rods or struts between cold-rolled purlins of a roof slope, with diagonal braces at the eaves.', 1),
    ('ZenreNiaRoofApexTie', '1', 'IconJoint', 0, 'RoofApexTie',
     'Apex tie between the ridge purlins of the two roof slopes.', 2),
    ('ZenreNiaSideRailAntiSagNew', '1', 'IconJoint', 0, 'SideRailAntiSag',
     'Anti-sag struts between cold-rolled side rails, hung from the eaves beam.', 3),
    ('TrimmerConnection', '2', 'IconJoint', 0, 'Trimmer',
     'Cleated connection of a cold-rolled trimmer between two side rails or purlins.', 4),
    ('TrimmerConnectionDouble', '2', 'IconJoint', 0, 'TrimmerDouble',
     'Trimmer connection with a cleat on each side of the supporting member.', 5),
    ('MezzFloorDirect', '3', 'IconJoint', 0, 'MezzanineDirect',
     'Mezzanine floor joists fixed directly to the supporting beam.', 6),
    ('MezzFloorInset', '3', 'IconJoint', 0, 'MezzanineInset',
     'Mezzanine floor joists set in between the flanges of the supporting beam.', 7);

INSERT OR IGNORE INTO HRLDefinition VALUES
    ('ZenreNiaRoofAntiSag', 'Roof anti-sag system'),
    ('ZenreNiaRoofApexTie', 'Roof apex tie'),
    ('ZenreNiaSideRailAntiSagNew', 'Side rail anti-sag system'),
    ('TrimmerConnection', 'Trimmer connection'),
    ('TrimmerConnectionDouble', 'Double trimmer connection'),
    ('MezzFloorDirect', 'Mezzanine floor - direct'),
    ('MezzFloorInset', 'Mezzanine floor - inset');
