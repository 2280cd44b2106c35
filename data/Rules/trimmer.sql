-- Tables of the trimmer connection rules (022), read by column position.
-- UK_SPT_ColdRolled_Profiles: 1 section class, 2 section name, 4 thickness, 7 key of the section's
-- row in UK_SPT_ColdRolled_Profiles_Data and in the trimmer tables, 8 cold-rolled member (1) or not.
CREATE TABLE UK_SPT_ColdRolled_Profiles (
    ID INTEGER PRIMARY KEY, SectionClass TEXT, SectionName TEXT, Manufacturer TEXT, Thickness REAL,
    Depth REAL, FlangeWidth REAL, DataKey TEXT, ColdRolled INTEGER
);
INSERT INTO UK_SPT_ColdRolled_Profiles VALUES
    (1, 'CR_Z', 'Z20216', 'Standard', 1.6, 202, 64, 'Z202', 1),
    (2, 'CR_Z', 'Z23220', 'Standard', 2.0, 232, 74, 'Z232', 1),
    (3, 'CR_C', 'C20216', 'Standard', 1.6, 202, 64, 'C202', 1),
    (4, 'CR_C', 'C23220', 'Standard', 2.0, 232, 74, 'C232', 1),
    (5, 'L', 'L80x80x8', 'Standard', 8, 80, 80, 'L80', 0),
    (6, 'L', 'L100x100x10', 'Standard', 10, 100, 100, 'L100', 0),
    (7, 'HIS', 'HIS WCP', 'HIS', 1.6, 202, 64, 'WCP', 1),
    (8, 'HIS', 'HIS FE', 'HIS', 1.6, 160, 50, 'FE', 0);

-- Section data: 1 height (cleats: their leg), 4 and 5 lower and upper web gauge lines from the
-- bottom, 10 flange gauge line, 13 hole diameter.
CREATE TABLE UK_SPT_ColdRolled_Profiles_Data (
    DataKey TEXT NOT NULL, Height REAL, Flange REAL, Lip REAL, WebGauge1 REAL, WebGauge2 REAL,
    WebGauge3 REAL, HoleCentres REAL, FlangeGauge1 REAL, FlangeGauge2 REAL, FlangeGauge REAL,
    Radius REAL, Slot REAL, HoleDia REAL
);
INSERT INTO UK_SPT_ColdRolled_Profiles_Data VALUES
    ('Z202', 202, 64, 18, 46, 156, 0, 110, 0, 0, 32, 3, 0, 14),
    ('Z232', 232, 74, 20, 46, 186, 0, 140, 0, 0, 37, 4, 0, 14),
    ('C202', 202, 64, 18, 46, 156, 0, 110, 0, 0, 32, 3, 0, 14),
    ('C232', 232, 74, 20, 46, 186, 0, 140, 0, 0, 37, 4, 0, 14),
    ('L80', 80, 80, 0, 40, 45, 0, 0, 0, 0, 45, 10, 0, 14),
    ('L100', 100, 100, 0, 50, 55, 0, 0, 0, 0, 55, 12, 0, 18),
    ('WCP', 202, 64, 18, 46, 156, 0, 110, 0, 0, 32, 3, 0, 14),
    ('FE', 160, 50, 0, 30, 130, 0, 0, 0, 0, 25, 3, 0, 14);

-- Cleats per secondary section and length of the secondary ("Long": clear of the main member's
-- face): 3 cleat section, 4 and 5 end distances top and bottom, 6 and 7 bolt diameters in the web
-- and the flange, 8 and 9 bolts on the main and on the secondary member.
CREATE TABLE UK_SPT_TrimmerConn_Cleats (
    ID INTEGER PRIMARY KEY, DataKey TEXT, CleatLength TEXT, CleatSection TEXT, EndDistTop REAL,
    EndDistBottom REAL, BoltDiaWeb REAL, BoltDiaFlange REAL, BoltOnMain INTEGER, BoltOnSecondary INTEGER
);
INSERT INTO UK_SPT_TrimmerConn_Cleats VALUES
    (1, 'C202', 'Long', 'L80x80x8', 30, 30, 12, 12, 1, 1),
    (2, 'C202', 'Short', 'L80x80x8', 30, 30, 12, 12, 1, 1),
    (3, 'C232', 'Long', 'L100x100x10', 35, 35, 16, 16, 1, 1),
    (4, 'C232', 'Short', 'L100x100x10', 35, 35, 16, 16, 1, 1),
    (5, 'Z202', 'Long', 'L80x80x8', 30, 30, 12, 12, 1, 1),
    (6, 'Z202', 'Short', 'L80x80x8', 30, 30, 12, 12, 1, 1),
    (7, 'WCP', 'Long', 'HIS FE', 30, 30, 12, 12, 1, 1),
    (8, 'WCP', 'Short', 'HIS FE', 30, 30, 12, 12, 1, 1);

-- Connection standard per secondary section: 1 and 2 countersunk bolts in the main and the secondary
-- member, 3 packing plate section ("none": a flat plate), 4 its thickness, 7 end distance of the
-- secondary, 8 and 9 packing plate end distances.
CREATE TABLE UK_SPT_TrimmerConn_Standard (
    DataKey TEXT NOT NULL, CskMain INTEGER, CskSecondary INTEGER, PlateName TEXT, PlateThickness REAL,
    PlateWidth REAL, PlateLength REAL, EndDist REAL, PlateEndDistTop REAL, PlateEndDistBottom REAL
);
INSERT INTO UK_SPT_TrimmerConn_Standard VALUES
    ('C202', 1, 1, 'none', 3, 60, 0, 30, 30, 30),
    ('C232', 1, 1, 'none', 3, 70, 0, 35, 35, 35),
    ('Z202', 1, 1, 'none', 3, 60, 0, 30, 30, 30),
    ('WCP', 0, 0, 'none', 3, 60, 0, 30, 30, 30);

-- Template rows of the cold-rolled members used here, one per size pair of the tables above (the
-- tables are in asbase.sql).
INSERT INTO UK2_TPT_TrimmerConnection_Single (Name, MainMember, SecondaryMember, SecEndSetout, Clearance, EndDist,
    UseCSKBoltMain, UseCSKBoltSec, UseRCR, AutoFormDirection, BoltArrangement, StandardCleat, TrimmerCleatClass,
    TrimmerCleatSize, SwapCleatSide, SwapCleatOrient, FixingBoltCentres, BackMarkMain, BackMarkSecondary,
    EdgeDistanceTop, EdgeDistanceBottom, OffsetCleat)
    VALUES ('Z20216_C20216', 'CR_Z#Z20216', 'CR_C#C20216', 'Enddiststd', 10, 30, 0, 0, 0, 'AutoformOut', 'TypeP',
    1, 'Angle equal', 'L80x80x8', 0, 0, 50, 45, 45, 30, 30, 0),
    ('Z23220_C23220', 'CR_Z#Z23220', 'CR_C#C23220', 'Enddiststd', 10, 35, 0, 0, 0, 'AutoformOut', 'TypeP',
    1, 'Angle equal', 'L100x100x10', 0, 0, 50, 55, 55, 35, 35, 0);
INSERT INTO UK2_TPT_TrimmerConnection_Double (Name, MainMember, SecondaryMember1, SecondaryMember2, SecEndSetout,
    Clearance, EndDist, SecEndSetout2, Clearance2, EndDist2, StandardCleat, TrimmerCleatClass, TrimmerCleatSize, AutoFormDirection)
    VALUES ('Z20216_C20216_C20216', 'Z20216', 'C20216', 'C20216', 'Enddiststd', 10, 30,
    'Enddiststd', 10, 30, 1, 'Angle equal', 'L80x80x8', 'AutoformOut'),
    ('Z23220_C23220_C23220', 'Z23220', 'C23220', 'C23220', 'Enddiststd', 10, 35,
    'Enddiststd', 10, 35, 1, 'Angle equal', 'L100x100x10', 'AutoformOut');
INSERT INTO UK2_TPT_TrimmerConnection_BaseCleat (Name, MainMember, SecEndSetout, Clearance, EndDist_Base, StandardCleat,
    TrimmerBaseCleatClass, TrimmerBaseCleatSize, FixingBoltType, FixingBoltGrade, FixingBoltDiameter, FixingBoltLength, AutoFormDirection)
    VALUES ('C20216', 'CR_C#C20216', 'Enddiststd', 10, 30, 1, 'Angle equal', 'L80x80x8', 'Standard', '8.8', 12, 30, 'AutoformOut'),
    ('C23220', 'CR_C#C23220', 'Enddiststd', 10, 35, 1, 'Angle equal', 'L100x100x10', 'Standard', '8.8', 16, 40, 'AutoformOut');
