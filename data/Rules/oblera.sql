-- Tables of the Talvedex rules of 018_ObleRa. The lattice beam's defaults (row "Default": the
-- lacing sections, the attributes of lacings, set-out lines and welds) and its template (one row per
-- pair of chord sections; the joined class#@§@#section of the lacings).
CREATE TABLE UK1_DFT_TalvedexLatticeBeam (Name TEXT NOT NULL,
    LacingProfileClassName TEXT, LacingProfileSectionName TEXT,
    AdditionalLacingProfileClassName TEXT, AdditionalLacingProfileSectionName TEXT,
    LacingMaterial TEXT, LacingCoating TEXT, LacingName TEXT, LacingCommodity TEXT,
    LacingLeftModelRoleName TEXT, LacingMiddleModelRoleName TEXT, LacingRightModelRoleName TEXT, LacingOthers TEXT,
    SetOutMemberMaterial TEXT, SetOutMemberCoating TEXT, SetOutMemberName TEXT, SetOutMemberCommodity TEXT,
    SetOutMemberTopModelRoleName TEXT, SetOutMemberBottomModelRoleName TEXT, SetOutMemberOthers TEXT,
    WeldLocation TEXT);
INSERT INTO UK1_DFT_TalvedexLatticeBeam VALUES ('Default', 'SHS', 'SHS60x60x4', 'SHS', 'SHS50x50x4',
    'S355', 'Galvanised', 'Lacing', '', 'Lacing_Left', 'Lacing_Middle', 'Lacing_Right', '',
    'S355', '', 'Set-out line', '', 'SetOut_Top', 'SetOut_Bottom', '', 'Shop');
CREATE TABLE UK1_TPT_TalvedexLatticeBeam (Name TEXT NOT NULL, BottomChord TEXT, TopChord TEXT,
    LacingProfile TEXT, AdditionalLacingProfile TEXT);
INSERT INTO UK1_TPT_TalvedexLatticeBeam VALUES ('SHS100', 'SHS#SHS100x100x6.3', 'SHS#SHS100x100x6.3',
    'SHS#@§@#SHS60x60x4', 'SHS#@§@#SHS50x50x4');

-- Accessories of the Talvedex purlins and side rails (their rows of UK_SPT_CR_Accessories are
-- in coldrolled.sql): the sections, the struts, the standards of each system and the braces.
INSERT INTO UK_SPT_CR_Accessories_Sections VALUES
    ('TX_ROUNDLOK16', 'MET RoundLok 16', 'Talvedex Accessories'),
    ('TX_SA60', 'MET SA60', 'Talvedex Accessories'),
    ('TX_DB50', 'MET DB50', 'Talvedex Accessories'),
    ('TX_EBC170', 'MET EBC170', 'Talvedex Accessories');
INSERT INTO UK_SPT_CR_Accessories_Struts VALUES
    ('Talvedex_Z200_SB', 'TX_ROUNDLOK16', 'CLEAT_L80', 0, 10, 0, 'Round', 1, 1, 0, 120, 0, 0, 0, 0, 40, 'TX_EBC170', 1, 1, '', 16, 0, 0.5),
    ('Talvedex_Z200_SA', 'TX_SA60', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0, 40, 'CLEAT_L100', 1, 2, '', 12, 0, 0);
INSERT INTO UK_SPT_CR_Accessories_Stds VALUES
    ('TX1', 'Talvedex_Z200', 'Roof_Standard', 'Restrained', '1', 'Talvedex_Z200_SB', 'Talvedex_Z200_SA', 'Top', 'Z200', 'SB', 'SA', 0, 'Talvedex_Z200_SA', '');
INSERT INTO UK_SPT_CR_Accessories_DiagBrace VALUES
    ('DB_Roof_Std_Talvedex_Z200', 'TX_DB50', 'CLEAT_L80', 0, 10, 10, 70, 0, 100, 50, 12, '', 40);
INSERT INTO UK_SPT_CR_Accessories_Struts VALUES
    ('Talvedex_Z200_AR', 'TX_ROUNDLOK16', 'CLEAT_L80', 0, 10, 0, 'Round', 1, 1, 0, 120, 0, 0, 0, 0, 40, 'TX_EBC170', 1, 1, '', 16, 0, 0.5),
    ('Talvedex_Z200_AN', 'TX_SA60', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0, 40, 'CLEAT_L80', 1, 2, '', 12, 0, 0);
INSERT INTO UK_SPT_CR_Accessories_Stds VALUES
    ('TX2', 'Talvedex_Z200', 'Roof_Apex_Tie', 'Restrained', '', 'Talvedex_Z200_AR', '', '', '', 'AR', '', 0, '', ''),
    ('TX3', 'Talvedex_Z200', 'Roof_Apex_Tie', 'NonRestrained', '', 'Talvedex_Z200_AN', '', '', '', 'AN', '', 0, '', '');
INSERT INTO UK_SPT_CR_Accessories_Struts VALUES
    ('Talvedex_Z200_RCR', 'SRS_C200', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0, 40, 'CLEAT_L80', 1, 2, 'CLEAT_L80', 12, 0, 0);
INSERT INTO UK_SPT_CR_Accessories_Stds VALUES
    ('TX4', 'Talvedex_Z200', 'Side_RCR', '', '', 'Talvedex_Z200_RCR', '', '', '', 'RCR', '', 0, '', ''),
    ('TX5', 'Talvedex_C200', 'Side_RCR', '', '', 'Talvedex_Z200_RCR', '', '', '', 'RCR', '', 0, '', '');
INSERT INTO UK_SPT_CR_Accessories_DiagBrace VALUES
    ('DB_Side_Std_Talvedex_Z200', 'TX_DB50', 'CLEAT_L80', 0, 10, 10, 70, 0, 100, 50, 12, '', 40),
    ('DB_Side_Std_Talvedex_C200', 'TX_DB50', 'CLEAT_L80', 0, 10, 10, 70, 0, 100, 50, 12, '', 40);

-- The restraint of the Talvedex side rails by their section.
ALTER TABLE UK2_TPT_TalvedexSideAntiSag ADD COLUMN SideRailRestraintType TEXT;
INSERT INTO UK2_TPT_TalvedexSideAntiSag VALUES ('Z20216', 'CR_Z#Z20216', 'Standard', 'RCR'), ('C20216', 'CR_C#C20216', 'Standard', 'RCR');

-- The defaults of the Talvedex rules (the table is in coldrolled.sql): material, coating and model
-- role of each kind of part.
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN SRSMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN SRSCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN SRSModelRoleName TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN PJRMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN PJRCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN PJRModelRoleName TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN HCSMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN HCSCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN HCSModelRoleName TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN RCRMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN RCRCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN RCRModelRoleName TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN EavesStiffenerCleatMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN EavesStiffenerCleatCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN EavesStiffenerCleatModelRoleName TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN EavesBraceCleatMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN EavesBraceCleatCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN EavesBraceCleatModelRoleName TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN PackingPlateMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN PackingPlateCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN PackingPlateModelRoleName TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN StrutEndCleatMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN StrutEndCleatCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN StrutEndCleatModelRoleName TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN DiagonalBraceMaterial TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN DiagonalBraceCoating TEXT;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN DiagonalBraceModelRoleName TEXT;
UPDATE UK2_DFT_TalvedexCRAccessories SET
    SRSMaterial = 'S390GD',
    SRSCoating = 'Galvanised',
    SRSModelRoleName = 'Cold_Rolled_Strut',
    PJRMaterial = 'S390GD',
    PJRCoating = 'Galvanised',
    PJRModelRoleName = 'Cold_Rolled_Strut',
    HCSMaterial = 'S390GD',
    HCSCoating = 'Galvanised',
    HCSModelRoleName = 'Cold_Rolled_Strut',
    RCRMaterial = 'S390GD',
    RCRCoating = 'Galvanised',
    RCRModelRoleName = 'Cold_Rolled_Strut',
    EavesStiffenerCleatMaterial = 'S390GD',
    EavesStiffenerCleatCoating = 'Galvanised',
    EavesStiffenerCleatModelRoleName = 'Cold_Rolled_Acc',
    EavesBraceCleatMaterial = 'S390GD',
    EavesBraceCleatCoating = 'Galvanised',
    EavesBraceCleatModelRoleName = 'Cold_Rolled_Acc',
    PackingPlateMaterial = 'S390GD',
    PackingPlateCoating = 'Galvanised',
    PackingPlateModelRoleName = 'Cold_Rolled_Acc',
    StrutEndCleatMaterial = 'S390GD',
    StrutEndCleatCoating = 'Galvanised',
    StrutEndCleatModelRoleName = 'Cold_Rolled_Acc',
    DiagonalBraceMaterial = 'S390GD',
    DiagonalBraceCoating = 'Galvanised',
    DiagonalBraceModelRoleName = 'Cold_Rolled_Diag_Tie'
WHERE Name = 'Default';
-- The angles a diagonal brace may make with the rails or purlins (degrees).
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN MinAngleOfDiagonalBrace REAL;
ALTER TABLE UK2_DFT_TalvedexCRAccessories ADD COLUMN MaxAngleOfDiagonalBrace REAL;
UPDATE UK2_DFT_TalvedexCRAccessories SET MinAngleOfDiagonalBrace = 27.5, MaxAngleOfDiagonalBrace = 47.5 WHERE Name = 'Default';
