-- Rows and tables of the cold-rolled restraint rules of 007_DalleLor (makers Mivira and Jalvitix). The
-- shared accessories tables are created in coldrolled.sql; the rules read them by column position
-- (column 0 is the row key, numeric here because the apex tie rule takes a key above 0 as found).
-- Lengths in mm, bolt diameters in mm.

-- Cold-rolled members the makers supply: section class (type name text), section, maker, depth,
-- thickness, number of gauge lines, gauge lines 1 and 2 (web holes), flange gauge, usable as side
-- rail / purlin / eaves beam (1 = yes), standard (key into the other tables; for an eaves beam the
-- key of its eaves tie row), beam type, strut beam type, diagonal brace and fixing bracket standard.
INSERT INTO UK_SPT_CR_Accessories VALUES
    ('101', 'Mivira Zeta Sections', 'MZ20216', 'Mivira', 202, 1.6, 2, 66, 70, 35, 1, 1, 0, 'MIV_Z200', 1, 1, 1),
    ('102', 'Mivira Eaves Beam', 'MEB20220', 'Mivira', 202, 2.0, 2, 66, 70, 30, 0, 0, 1, 'MIV_ET200', 1, 1, 1),
    ('103', 'Jalvitix Zeta Sections', 'JZ20216', 'Jalvitix', 202, 1.6, 2, 66, 70, 35, 1, 1, 0, 'JAL_Z200', 1, 1, 1),
    ('104', 'Jalvitix Eaves Beam', 'JEB20220', 'Jalvitix', 202, 2.0, 2, 66, 70, 30, 0, 0, 1, 'JAL_ET200', 1, 1, 1);

-- Standards: which strut, brace and tie rows a standard uses for a system (roof case, apex tie,
-- side rail) and cladding: depth, strut key, brace strut key, restraint hole reference, diagonal
-- brace levels rule, strut type, brace strut type, brace location factor.
INSERT INTO UK_SPT_CR_Accessories_Stds VALUES
    ('201', 'MIV_Z200', 'Roof_Std_No_Valley', 'Restrained', 200, 'MIV_RS', 'MIV_RS', 0.5, 'DB_1', 'RS', 'RS', 0.5, '', ''),
    ('202', 'MIV_Z200', 'Roof_Std_No_Valley', 'NonRestrained', 200, 'MIV_RS', 'MIV_RS', 0.5, 'DB_1_Top', 'RS', 'RS', 0.5, '', ''),
    ('203', 'MIV_Z200', 'Roof_Apex_Tie', 'Restrained', 200, 'MIV_AT', '', 0.5, '', 'RS', '', 0, '', ''),
    ('204', 'MIV_Z200', 'SideRail', 'Restrained', 200, 'MIV_RS', '', 0.5, 'DB_1', 'RS', '', 0.5, '', ''),
    ('205', 'JAL_Z200', 'Roof_Std_No_Valley', 'Restrained', 200, 'JAL_RS', 'JAL_RS', 0.5, 'DB_1', 'RS', 'RS', 0.5, '', ''),
    ('206', 'JAL_Z200', 'Roof_Std_No_Valley', 'NonRestrained', 200, 'JAL_RS', 'JAL_RS', 0.5, 'DB_1_Top', 'RS', 'RS', 0.5, '', ''),
    ('207', 'JAL_Z200', 'Roof_Apex_Tie', 'Restrained', 200, 'JAL_AT', '', 0.5, '', 'RS', '', 0, '', ''),
    ('208', 'JAL_Z200', 'SideRail', 'Restrained', 200, 'JAL_RS', '', 0.5, 'DB_1', 'RS', '', 0.5, '', ''),
    ('209', 'MIV_Z200', 'Roof_Cantilever', 'Restrained', 200, 'MIV_RS', 'MIV_RS', 0.5, '', 'RS', 'RS', 0.5, '', ''),
    ('210', 'JAL_Z200', 'Roof_Cantilever', 'Restrained', 200, 'JAL_RS', 'JAL_RS', 0.5, '', 'RS', 'RS', 0.5, '', '');

-- Struts and ties, keyed "<strut key>_<beam type>" (apex ties "<key>_<beam type x depth>"): section
-- key, cleat key, cleat rotation, cleat length / end gap, offset, hole shape, holes along and across,
-- hole pitch along, rotation reference, cleat reference axis, strut cleat reference axis, strut cleat
-- rotation, point reference factor, strut cleat offset, shortening at start, bolts along and across,
-- stagger factor, bolt diameter, offset text.
INSERT INTO UK_SPT_CR_Accessories_Struts VALUES
    ('MIV_RS_1', 'MIN_RS', 'MIN_CL', 0, 10, 0, 'Round', 1, 2, 0, 60, 0, 0, 0, 0.5, 0, 0, 1, 2, 1, 12, '', 0),
    ('MIV_AT_200', 'MIN_AT', 'MIN_CL', 0, 10, 0, 'Round', 1, 2, 70, 0, 0, 0, 0, 0.5, 0, 0, 1, 1, 1, 12, '', 0),
    ('JAL_RS_1', 'JAL_RS', 'JAL_CL', 0, 10, 0, 'Round', 1, 2, 0, 60, 0, 0, 0, 0.5, 0, 0, 1, 2, 1, 12, '', 0),
    ('JAL_AT_200', 'JAL_AT', 'JAL_CL', 0, 10, 0, 'Square', 1, 2, 70, 0, 0, 0, 0, 0.5, 0, 0, 1, 1, 1, 12, '', 0);

-- Accessory sections by key: section name and section class.
INSERT INTO UK_SPT_CR_Accessories_Sections VALUES
    ('MIN_RS', 'MINELIA RS60', 'Mivira Accessories'),
    ('MIN_CL', 'MINELIA CL60', 'Mivira Accessories'),
    ('MIN_DB', 'MINELIA DB40', 'Mivira Accessories'),
    ('MIN_AT', 'MINELIA TIE12', 'Mivira Accessories'),
    ('MIN_ET', 'MINELIA DB40', 'Mivira Accessories'),
    ('MIN_FB', 'MINELIA FB50', 'Mivira Accessories'),
    ('JAL_RS', 'TELROZA RS60', 'Jalvitix Accessories'),
    ('JAL_CL', 'TELROZA CL60', 'Jalvitix Accessories'),
    ('JAL_DB', 'TELROZA DB40', 'Jalvitix Accessories'),
    ('JAL_AT', 'TELROZA TIE12', 'Jalvitix Accessories'),
    ('JAL_ET', 'TELROZA DB40', 'Jalvitix Accessories'),
    ('JAL_FB', 'TELROZA FB50', 'Jalvitix Accessories');

-- Diagonal braces, keyed "DB_Roof_<standard>" / "DB_Side_<standard>": section key, cleat key, offset
-- Z, shortening at start and end, setting out X and Y of the cleat, support offsets X and Y, bolt
-- diameter, double brace section key, rail cleat offset Z.
INSERT INTO UK_SPT_CR_Accessories_DiagBrace VALUES
    ('DB_Roof_MIV_Z200', 'MIN_DB', 'MIN_CL', 20, 25, -25, 35, 100, 0, 0, 12, 'MIN_DB', 10),
    ('DB_Side_MIV_Z200', 'MIN_DB', 'MIN_CL', 20, 25, -25, 35, 100, 0, 0, 12, 'MIN_DB', 10),
    ('DB_Roof_JAL_Z200', 'JAL_DB', 'JAL_CL', 20, 25, -25, 35, 100, 0, 0, 12, 'JAL_DB', 10),
    ('DB_Side_JAL_Z200', 'JAL_DB', 'JAL_CL', 20, 25, -25, 35, 100, 0, 0, 12, 'JAL_DB', 10);

-- Span standard: for a standard, pitch band (degrees, lower bound excluded) and bay span band, the
-- rule of the restraint rows: 0 none, 1 mid span, 2 third span, 3 keep. Rows of one standard follow
-- each other (the rule walks them by key + 1) and end at the next standard's row.
CREATE TABLE UK_SPT_CR_Accessories_SpanStd (
    Id INTEGER PRIMARY KEY, Standard TEXT, PitchFrom REAL, PitchTo REAL, SpanFrom REAL, SpanTo REAL, SpanRule INTEGER);
INSERT INTO UK_SPT_CR_Accessories_SpanStd VALUES
    ('201', 'MIV_Z200', 0, 15, 0, 4500, 1),
    ('202', 'MIV_Z200', 0, 15, 4500, 12000, 2),
    ('203', 'MIV_Z200', 15, 90, 0, 12000, 1),
    ('204', 'JAL_Z200', 0, 15, 0, 5500, 1),
    ('205', 'JAL_Z200', 0, 15, 5500, 12000, 2),
    ('206', 'JAL_Z200', 15, 90, 0, 12000, 1),
    (207, 'END', 0, 0, 0, 0, 0);

-- Eaves tie sections, keyed "ET_Roof_<standard>": tie with fixing brackets, tie with restraint
-- bracket, fixing bracket (section keys).
CREATE TABLE UK_SPT_CR_Accessories_ET_Sections (EavesTieKey TEXT PRIMARY KEY, TieFBKey TEXT, TieRBKey TEXT, FixingBracketKey TEXT);
INSERT INTO UK_SPT_CR_Accessories_ET_Sections VALUES
    ('ET_Roof_MIV_Z200', 'MIN_ET', 'MIN_ET', 'MIN_FB'),
    ('ET_Roof_JAL_Z200', 'JAL_ET', 'JAL_ET', 'JAL_FB');

-- Eaves tie set-outs at the eaves beam, keyed by the eaves beam's standard: restraint bracket
-- (special part), its weight, holes across, web bend distance, cleat vertical gap, cleat set-out,
-- cleat thickness, tie position X/Y/Z, fixing cleat hole distance, tie end distance, bolt diameters
-- (eaves beam, tie, purlin), bracket commodity.
CREATE TABLE UK_SPT_CR_Accessories_EavesTies (
    EavesTieKey TEXT PRIMARY KEY, BracketSection TEXT, BracketWeight REAL, HolesAcross INTEGER, WebBendDistance REAL,
    CleatVerticalGap REAL, CleatSetout REAL, CleatThickness REAL, TiePositionX REAL, TiePositionY REAL,
    TiePositionZ REAL, FixingCleatHoleDistance REAL, TieEndDistance REAL, EBBoltDiameter REAL, ETBoltDiameter REAL,
    PurlinBoltDiameter REAL, BracketCommodity TEXT);
INSERT INTO UK_SPT_CR_Accessories_EavesTies VALUES
    ('MIV_ET200', 'MINELIA ERB200', 0.85, 2, 5, 10, 40, 3, 30, 40, 0, 35, 25, 12, 12, 12, 'MIN-ERB200'),
    ('JAL_ET200', 'TELROZA ERB200', 0.85, 2, 5, 10, 40, 3, 30, 40, 0, 35, 25, 12, 12, 12, 'TEL-ERB200');

-- Side rail diagonal brace and fixing bracket set-outs, keyed "SR_RC_DBFB_<standard>_<n>": fixing
-- bracket offset from the rail, reference holes, offset from them, orientation at the column, brace
-- offset from the bracket, brace orientation at the column.
CREATE TABLE UK_SPT_CR_Acc_DBandFB_SR (
    DBFBKey TEXT PRIMARY KEY, FBOffsetFromRail REAL, FBReferenceHoles INTEGER, FBOffsetFromHoles REAL,
    FBOrientation INTEGER, DBOffsetFromFB REAL, DBOrientation INTEGER);
INSERT INTO UK_SPT_CR_Acc_DBandFB_SR VALUES
    ('SR_RC_DBFB_MIV_Z200_1', 50, 1, 35, 1, 20, 1),
    ('SR_RC_DBFB_JAL_Z200_1', 50, 1, 35, 1, 20, 1);

-- Defaults of the makers' not-saved properties (apex tie finish).
CREATE TABLE UK2_DFT_MiviraCRAccessories (Name TEXT NOT NULL, ApexTieMaterial TEXT, ApexTieCoating TEXT,
    ApexTieName TEXT, ApexTieCommodity TEXT, ApexTiePrefix TEXT);
INSERT INTO UK2_DFT_MiviraCRAccessories VALUES ('Default', 'S390GD', 'Galvanised', 'Apex tie', 'MIN-AT', 'AT');
CREATE TABLE UK2_DFT_JalvitixCRAccessories AS SELECT * FROM UK2_DFT_MiviraCRAccessories WHERE 0;
INSERT INTO UK2_DFT_JalvitixCRAccessories VALUES ('Default', 'S350GD', 'Galvanised', 'Apex tie', 'TEL-AT', 'AT');

-- Templates: the selected members' profile keys pick the row that gives the inputs.
CREATE TABLE UK2_TPT_MiviraRoofAntiSag (Name TEXT NOT NULL, FirstRafter TEXT, SecondRafter TEXT, Purlin TEXT,
    RoofCondition TEXT, CladdingType TEXT);
INSERT INTO UK2_TPT_MiviraRoofAntiSag VALUES ('MZ20216 on IPE300', 'IPE#IPE300', 'IPE#IPE300', 'MIVIRA_Z#MZ20216', 'Standard', 'Restrained');
CREATE TABLE UK2_TPT_JalvitixRoofAntiSag AS SELECT * FROM UK2_TPT_MiviraRoofAntiSag WHERE 0;
INSERT INTO UK2_TPT_JalvitixRoofAntiSag VALUES ('JZ20216 on IPE300', 'IPE#IPE300', 'IPE#IPE300', 'JALVITIX_Z#JZ20216', 'Standard', 'Restrained');
CREATE TABLE UK2_TPT_MiviraSideRailAntiSag (Name TEXT NOT NULL, FirstCol TEXT, SecondCol TEXT, Rail TEXT, CladdingType TEXT);
INSERT INTO UK2_TPT_MiviraSideRailAntiSag VALUES ('MZ20216 on HEA200', 'HEA#HEA200', 'HEA#HEA200', 'MIVIRA_Z#MZ20216', 'Restrained');
CREATE TABLE UK2_TPT_JalvitixSideRailAntiSag AS SELECT * FROM UK2_TPT_MiviraSideRailAntiSag WHERE 0;
INSERT INTO UK2_TPT_JalvitixSideRailAntiSag VALUES ('JZ20216 on HEA200', 'HEA#HEA200', 'HEA#HEA200', 'JALVITIX_Z#JZ20216', 'Restrained');
