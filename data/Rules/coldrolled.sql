-- Accessories of the cold-rolled purlin and side-rail systems, read by the cold-rolled rule bases
-- of ASBaseLibrary (RoofAntiSagBase1, SideAntiSagBase2, VCRAtColumnBase1, RoofApexTieBase1) and by
-- the rules built on them. The rules read these tables by column number (column 0 is the row key),
-- so the column order is part of the format. Lengths in mm.

-- One row per section of a manufacturer: group (the profile class's type name text), section,
-- manufacturer, height, thickness, number of gauge lines, first gauge line from the top of the web,
-- distance to the second gauge line, flange gauge, whether it serves as side rail / purlin / eaves
-- beam (1), the manufacturer's standard, the number of accessories, the strut type and the standard
-- of the diagonal brace fixing brackets. The keys are numbers: the rules take a key below 0 as not found.
CREATE TABLE UK_SPT_CR_Accessories (
    [Key] TEXT PRIMARY KEY, SectionGroup TEXT, SectionName TEXT, Manufacturer TEXT,
    Height REAL, Thickness REAL, GaugeLines INTEGER, GaugeLine1 REAL, GaugeLine2 REAL, FlangeGauge REAL,
    IsSideRail INTEGER, IsPurlin INTEGER, IsEavesBeam INTEGER, StandardName TEXT,
    BeamType INTEGER, StrutBeamType TEXT, DBFBStandard TEXT);
INSERT INTO UK_SPT_CR_Accessories VALUES
    ('1', 'Cold rolled Z', 'Z20216', 'ZenreNia', 202, 1.6, 2, 66, 70, 30, 1, 1, 0, 'ZenreNia_Z200', 2, 'SRS', ''),
    ('2', 'Cold rolled Z', 'Z23220', 'ZenreNia', 232, 2.0, 2, 81, 70, 32, 1, 1, 0, 'ZenreNia_Z230', 2, 'SRS', ''),
    ('3', 'Cold rolled C', 'C20216', 'ZenreNia', 202, 1.6, 2, 66, 70, 30, 1, 1, 0, 'ZenreNia_C200', 2, 'SRS', ''),
    ('4', 'Cold rolled eaves beam', 'EB20220', 'ZenreNia', 202, 2.0, 2, 66, 70, 60, 0, 0, 1, 'ZenreNia_EB200', 2, 'SRS', ''),
    ('5', 'Cold rolled Z', 'Z20216', 'Talvedex', 202, 1.6, 2, 66, 70, 30, 1, 1, 0, 'Talvedex_Z200', 2, 'RCR', ''),
    ('6', 'Cold rolled C', 'C20216', 'Talvedex', 202, 1.6, 2, 66, 70, 30, 1, 1, 0, 'Talvedex_C200', 2, 'RCR', ''),
    ('7', 'Cold rolled eaves beam', 'EB20220', 'Talvedex', 202, 2.0, 2, 66, 70, 40, 0, 0, 1, 'Talvedex_EB200', 2, 'RCR', ''),
    ('8', 'Cold rolled Z', 'Z20216', 'LorbeViaUltra', 202, 1.6, 2, 66, 70, 30, 1, 1, 0, 'Ultra_BM200', 2, 'HDS', ''),
    ('9', 'Cold rolled C', 'C20216', 'LorbeViaUltra', 202, 1.6, 2, 66, 70, 30, 1, 1, 0, 'Ultra_BM200C', 2, 'HDS', ''),
    ('10', 'Cold rolled eaves beam', 'EB20220', 'LorbeViaUltra', 202, 2.0, 2, 66, 70, 40, 0, 0, 1, 'Ultra_EB200', 2, 'HDS', '');

-- The sections of struts, cleats, ties and stiffeners: section name and class (type name text).
CREATE TABLE UK_SPT_CR_Accessories_Sections ([Key] TEXT PRIMARY KEY, SectionName TEXT, ClassName TEXT);
INSERT INTO UK_SPT_CR_Accessories_Sections VALUES
    ('SRS_C200', 'C20216', 'Cold rolled C'),
    ('CLEAT_L80', 'L80x80x8', 'Angle equal'),
    ('CLEAT_L100', 'L100x100x10', 'Angle equal'),
    ('TIE_L120', 'L120x80x10', 'Angle unequal'),
    ('STIFF_L80', 'L80x80x8', 'Angle equal');

-- Struts by key (the standards table names them): strut and cleat section keys, strut rotation,
-- end gap, offset, hole shape, holes across x and y, hole pitch along, cleat length, cleat
-- rotation, cleat reference axis, cleat rotation of its system, point reference of the strut,
-- cleat offset, ridge cleat section key, bolts across x and y, dropped cleat section key, bolt
-- diameter, bolt system rotation, sag bar position factor.
CREATE TABLE UK_SPT_CR_Accessories_Struts (
    [Key] TEXT PRIMARY KEY, StrutSection TEXT, CleatSection TEXT, CSRotation REAL, EndGap REAL, Offset REAL,
    HoleType TEXT, HolesX INTEGER, HolesY INTEGER, HolesPitchX REAL, CleatLength REAL, CleatRotation REAL,
    CleatRefAxis INTEGER, CleatCSRotation REAL, PointRefFactor REAL, CleatOffset REAL, RidgeCleatSection TEXT,
    BoltsX INTEGER, BoltsY INTEGER, DroppedCleatSection TEXT, BoltDiameter REAL, BoltCSRotation REAL, SagBarPositionFac REAL);
INSERT INTO UK_SPT_CR_Accessories_Struts VALUES
    ('ZenreNia_Z200_RS', 'SRS_C200', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0, 40, 'CLEAT_L100', 1, 2, 'CLEAT_L100', 12, 0, 0),
    ('ZenreNia_Z200_NR', 'SRS_C200', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0, 40, '', 1, 2, '', 12, 0, 0.5),
    ('Ultra_BM200_HDS', 'SRS_C200', 'CLEAT_L100', 90, 12, 0, 'Round', 1, 2, 70, 170, 0, 0, 0, 0, 45, 'CLEAT_L100', 1, 2, '', 12, 0, 0);

-- Eaves braces by the eaves beam's standard and the brace type: tie section key, tie offset,
-- setting-out, web bolt diameter, web bend distance, flange bolt diameter, flange hole pitch and
-- distance, bottom cleat (section key, thickness, length, hole pitch, bolt diameter, end distance,
-- point offset), top cleat (the same but the pitch), stiffener (section key, length, bottom gap),
-- packing plate (section key, end distance, hole diameter).
CREATE TABLE UK_SPT_CR_Accessories_EavesBrace (
    [Key] TEXT PRIMARY KEY, EavesBraceKEY TEXT, BraceType TEXT, TieSection TEXT, TieOffset REAL, SetoutDistance REAL,
    WebBoltsDiameter REAL, WebBendDistance REAL, FlangeBoltsDiameter REAL, FlangeHolePitch REAL, FlangeHoleDist REAL,
    BottomCleatSection TEXT, BottomCleatThickness REAL, BottomCleatLength REAL, BottomHolesPitch REAL,
    BottomBoltsDiameter REAL, BottomEndDistance REAL, BottomPointOffset REAL,
    TopCleatSection TEXT, TopCleatThickness REAL, TopCleatLength REAL, TopBoltsDiameter REAL, TopEndDistance REAL, TopPointOffset REAL,
    StiffenerSection TEXT, StiffenerLength REAL, StiffenerBottomGap REAL,
    PackingPlateSection TEXT, PackingPlateEndDist REAL, PackingPlateHoleDia REAL);
INSERT INTO UK_SPT_CR_Accessories_EavesBrace VALUES
    ('ZN_EB200_S1', 'ZenreNia_EB200', 'Standard_1', 'TIE_L120', 25, 50, 12, 30, 12, 70, 35,
     'CLEAT_L80', 8, 150, 70, 12, 35, 40, 'CLEAT_L80', 8, 150, 12, 35, 40, 'STIFF_L80', 180, 10, '', 0, 0),
    ('ZN_EB200_S2', 'ZenreNia_EB200', 'Standard_2', 'TIE_L120', 25, 60, 12, 30, 12, 70, 35,
     'CLEAT_L100', 10, 170, 70, 12, 35, 40, 'CLEAT_L100', 10, 170, 12, 35, 40, 'STIFF_L80', 180, 10, '', 0, 0),
    ('TX_EB200_S', 'Talvedex_EB200', 'Standard', 'TIE_L120', 25, 50, 12, 30, 12, 70, 35,
     'CLEAT_L80', 8, 150, 70, 12, 35, 40, 'CLEAT_L80', 8, 150, 12, 35, 40, 'STIFF_L80', 180, 10, 'CLEAT_L80', 30, 14);

-- Standards of the systems: standard, system, cladding, sag bar code, then the strut key, the
-- diagonal brace strut key, hole reference, diagonal brace key, strut type code, diagonal brace
-- strut type, brace offset, adjacent strut key and brace levels.
CREATE TABLE UK_SPT_CR_Accessories_Stds (
    [Key] TEXT PRIMARY KEY, StandardName TEXT, SystemName TEXT, Cladding TEXT, SagBarCode TEXT,
    StrutKey TEXT, DBStrutKey TEXT, HoleRef TEXT, DiagBraceKey TEXT, StrutTypeCode TEXT, DBStrutType TEXT,
    BraceOffset REAL, AdjacentStrutKey TEXT, BraceLevels TEXT);
INSERT INTO UK_SPT_CR_Accessories_Stds VALUES
    ('1', 'ZenreNia_Z200', 'Roof_Standard', 'Restrained', '1', 'ZenreNia_Z200_RS', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'RS', 'NR', 0, 'ZenreNia_Z200_NR', '');

-- Diagonal braces by key: section key, cleat key, offset z, shortening at start and end, hole
-- pitch x and y, support offset x and y, bolt diameter, double section key, cleat offset.
CREATE TABLE UK_SPT_CR_Accessories_DiagBrace (
    [Key] TEXT PRIMARY KEY, BraceSection TEXT, CleatSection TEXT, OffsetZ REAL, ShortenAtStart REAL, ShortenAtEnd REAL,
    HolesPitchX REAL, HolesPitchY REAL, SupportOffsetX REAL, SupportOffsetY REAL, BoltsDiameter REAL,
    DoubleSection TEXT, CleatOffset REAL);
INSERT INTO UK_SPT_CR_Accessories_DiagBrace VALUES
    ('DB_Roof_Std_ZenreNia_Z200', 'SRS_C200', 'CLEAT_L80', 0, 10, 10, 70, 0, 100, 50, 12, '', 40);

-- Defaults of the manufacturers' rules (row "Default"; columns name not-saved joint properties)
-- and their templates (one row per rail or purlin profile key; the other columns are inputs).
CREATE TABLE UK2_DFT_ZenreNiaCRAccessories (Name TEXT NOT NULL, BoltsType TEXT, BoltsGrade TEXT);
INSERT INTO UK2_DFT_ZenreNiaCRAccessories VALUES ('Default', 'SET', '8.8');
CREATE TABLE UK2_DFT_TalvedexCRAccessories AS SELECT * FROM UK2_DFT_ZenreNiaCRAccessories;
CREATE TABLE UK2_DFT_SSLCRAccessories AS SELECT * FROM UK2_DFT_ZenreNiaCRAccessories;
CREATE TABLE UK2_DFT_ZENLATROAccessories AS SELECT * FROM UK2_DFT_ZenreNiaCRAccessories;

CREATE TABLE UK2_TPT_ZenreNiaRoofAntiSag (Name TEXT NOT NULL, Purlin TEXT, RoofSystemType TEXT);
INSERT INTO UK2_TPT_ZenreNiaRoofAntiSag VALUES ('Z23220', 'CR_Z#Z23220', 'ThirdSpan');
CREATE TABLE UK2_TPT_TalvedexRoofAntiSag AS SELECT * FROM UK2_TPT_ZenreNiaRoofAntiSag WHERE 0;
CREATE TABLE UK2_TPT_PRIRORARoofAntiSag AS SELECT * FROM UK2_TPT_ZenreNiaRoofAntiSag WHERE 0;
CREATE TABLE UK2_TPT_PRIRORARoofApexTie (Name TEXT NOT NULL, Purlin TEXT);
CREATE TABLE UK2_TPT_ZenreNiaSideAntiSag (Name TEXT NOT NULL, Rail TEXT, SideRailSystemType TEXT);
INSERT INTO UK2_TPT_ZenreNiaSideAntiSag VALUES ('C20216', 'CR_C#C20216', 'Standard');
CREATE TABLE UK2_TPT_TalvedexSideAntiSag AS SELECT * FROM UK2_TPT_ZenreNiaSideAntiSag WHERE 0;
CREATE TABLE UK2_TPT_PRIRORASideAntiSag AS SELECT * FROM UK2_TPT_ZenreNiaSideAntiSag WHERE 0;
CREATE TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn (Name TEXT NOT NULL, Rail TEXT);
CREATE TABLE UK2_TPT_ZENLATROVerticalRailatColumn (Name TEXT NOT NULL, Rail TEXT);
