-- The ZenreNia rules of 017 DralaRen (roof restraint, apex tie, side-rail restraint, vertical rail
-- at a column): their standards, struts, braces and apex ties for the ZenreNia sections of
-- coldrolled.sql, and the inputs their template rows give. Lengths in mm.

-- Standards (see coldrolled.sql for the columns): the side-rail systems of the C rail standard, the
-- vertical rail at a column, the apex ties of the Z purlin standard, and its roof systems by roof
-- condition, cladding and sag bar code (1 Springfix, 2 threaded; the first is in coldrolled.sql).
INSERT INTO UK_SPT_CR_Accessories_Stds VALUES
    ('101', 'ZenreNia_C200', 'Side_Sagbar', '', '', 'ZenreNia_C200_SS', 'ZenreNia_C200_SR', '', '', 'SS', 'SR', 0, '', ''),
    ('102', 'ZenreNia_C200', 'Side_Strut', '', '', 'ZenreNia_C200_SR', 'ZenreNia_C200_SR', '', '', 'SR', 'SR', 0, '', ''),
    ('103', 'ZenreNia_C200', 'side_VCR', '', '', 'ZenreNia_C200_SV', 'ZenreNia_C200_SR', '', '', 'SV', 'SR', 0, '', ''),
    ('104', 'ZenreNia_C200', 'side_WCP', '', '', 'ZenreNia_C200_SW', 'ZenreNia_C200_SR', '', '', 'SW', 'SR', 0, '', ''),
    ('105', 'ZenreNia_C200', 'side_CSection', '', '2', 'ZenreNia_C200_SC', 'ZenreNia_C200_SR', '', '', 'SC', 'SR', 0, '', ''),
    ('106', 'ZenreNia_C200', 'side_Rigidfixstrut', '', '', 'ZenreNia_C200_RF', 'ZenreNia_C200_SR', '', '', 'ST', 'SR', 0, '', ''),
    ('107', 'ZenreNia_C200', 'Side_Tophat', '', '1', 'ZenreNia_C200_TH1', '', '', '', 'ST', '', 0, '', ''),
    ('108', 'ZenreNia_C200', 'Side_Tophat', '', '2', 'ZenreNia_C200_TH2', '', '', '', 'ST', '', 0, '', ''),
    ('109', 'ZenreNia_Z200', 'Roof_Apex_Tie', 'Restrained', '', 'ZenreNia_Apex200', '', '', '', 'AR', '', 0, '', ''),
    ('110', 'ZenreNia_Z200', 'Roof_Apex_Tie', 'NonRestrained', '', 'ZenreNia_Apex200', '', '', '', 'AN', '', 0, '', ''),
    ('111', 'ZenreNia_Z200', 'Roof_Standard', 'Restrained', '2', 'ZenreNia_Z200_RS', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'RS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('112', 'ZenreNia_Z200', 'Roof_Standard', 'NonRestrained', '1', 'ZenreNia_Z200_NR', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'NS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('113', 'ZenreNia_Z200', 'Roof_Standard', 'NonRestrained', '2', 'ZenreNia_Z200_NR', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'NS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('114', 'ZenreNia_Z200', 'Roof_MonoPitch', 'Restrained', '2', 'ZenreNia_Z200_RS', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'RS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('115', 'ZenreNia_Z200', 'Roof_MonoPitch', 'NonRestrained', '2', 'ZenreNia_Z200_NR', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'NS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('116', 'ZenreNia_Z200', 'Roof_Tiled', 'NonRestrained', '2', 'ZenreNia_Z200_NR', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'NS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('117', 'ZenreNia_Z200', 'Roof_Cantilever', 'Restrained', '2', 'ZenreNia_Z200_RS', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'RS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('118', 'ZenreNia_Z200', 'Roof_Cantilever', 'NonRestrained', '2', 'ZenreNia_Z200_NR', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'NS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('119', 'ZenreNia_Z200', 'Roof_Standard', 'RigidFixStrut', '1', 'ZenreNia_Z200_NR', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'NS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('120', 'ZenreNia_Z200', 'Roof_Standard', 'RigidFixStrut', '2', 'ZenreNia_Z200_NR', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'NS', 'NR', 0, 'ZenreNia_Z200_NR', ''),
    ('121', 'ZenreNia_Z200', 'Roof_MonoPitch', 'RigidFixStrut', '2', 'ZenreNia_Z200_NR', 'ZenreNia_Z200_NR', 'Top', 'Z200', 'NS', 'NR', 0, 'ZenreNia_Z200_NR', '');

-- The top hat sleeve: a C as wide as the C20216 top hat, 1.4 thick (the rules set it 1.4 out from the
-- top hat) and two thicknesses deeper, so that it sits round the top hat with its web on the top hat's.
INSERT INTO UK_SPT_CR_Accessories_Sections VALUES ('SRS_C205', 'C20514', 'Cold rolled C');

-- Struts of the side-rail systems: sag bar tube, angle strut, vertical cold-rolled rail (VCR),
-- wide-face channel post (WCP), C section post, rigid-fix strut, top hats (wide and narrow face)
-- and the eaves hanger ("SE_" and the rail standard). A top hat's rotation column is the pitch of the
-- joint bolts across its sleeve, one bolt into each top hat, and its offset that of the angled bolts
-- through the sleeve's sides, one pair into each top hat.
INSERT INTO UK_SPT_CR_Accessories_Struts VALUES
    ('ZenreNia_C200_SS', 'SRS_C200', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 1, 0, 120, 0, 0, 0, 0.5, 35, '', 1, 1, '', 12, 0, 0.5),
    ('ZenreNia_C200_SR', 'CLEAT_L80', 'CLEAT_L80', 0, 10, 0, 'Round', 1, 2, 70, 120, 0, 0, 0, 0.5, 35, '', 1, 2, '', 12, 0, 0),
    ('ZenreNia_C200_SV', 'SRS_C200', 'CLEAT_L100', 90, 10, 0, 'Round', 2, 2, 100, 150, 0, 0, 0, 0.5, 40, 'CLEAT_L100', 2, 2, 'CLEAT_L100', 12, 0, 0),
    ('ZenreNia_C200_SW', 'SRS_C200', 'CLEAT_L100', 0, 10, 0, 'Round', 2, 2, 100, 150, 0, 0, 0, 0.5, 40, 'CLEAT_L100', 2, 2, '', 12, 0, 0),
    ('ZenreNia_C200_SC', 'SRS_C200', 'CLEAT_L100', 0, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0.5, 40, 'CLEAT_L100', 1, 2, '', 12, 0, 0),
    ('ZenreNia_C200_RF', 'SRS_C200', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0.5, 40, '', 1, 2, '', 12, 0, 0),
    ('ZenreNia_C200_TH1', 'SRS_C200', 'SRS_C205', 90, 5, 90, 'Round', 1, 2, 70, 300, 0, 0, 0, 0.5, 0, '', 1, 2, '', 12, 0, 0),
    ('ZenreNia_C200_TH2', 'SRS_C200', 'SRS_C205', 90, 5, 90, 'Round', 1, 2, 70, 300, 0, 0, 0, 0.5, 0, '', 1, 2, '', 12, 0, 0),
    ('SE_ZenreNia_C200', 'CLEAT_L80', 'CLEAT_L100', 0, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0.5, 40, '', 1, 2, 'CLEAT_L100', 12, 0, 0);

-- Diagonal braces of the side rails (wire and tube, standard and heavy).
INSERT INTO UK_SPT_CR_Accessories_DiagBrace VALUES
    ('DB_Side_Std_ZenreNia_C200', 'CLEAT_L80', 'CLEAT_L80', 0, 10, 10, 70, 0, 100, 50, 12, '', 40),
    ('DB_Side_Hea_ZenreNia_C200', 'CLEAT_L100', 'CLEAT_L100', 0, 10, 10, 70, 0, 100, 50, 16, '', 40),
    ('DB_Side_StdTube_ZenreNia_C200', 'SRS_C200', 'CLEAT_L80', 0, 10, 10, 70, 0, 100, 50, 12, '', 40),
    ('DB_Side_HeaTube_ZenreNia_C200', 'SRS_C200', 'CLEAT_L100', 0, 10, 10, 70, 0, 100, 50, 16, '', 40);

-- Apex ties of the Z purlin standard: restrained (welded tie) and not restrained (cleats, rigid tie).
INSERT INTO UK_SPT_CR_Accessories_EavesBrace VALUES
    ('ZN_APEX200_R', 'ZenreNia_Apex200', 'Restrained', 'TIE_L120', 25, 50, 12, 30, 12, 70, 35,
     'CLEAT_L80', 8, 150, 70, 12, 35, 40, 'CLEAT_L80', 8, 150, 12, 35, 40, 'STIFF_L80', 180, 10, '', 0, 0),
    ('ZN_APEX200_N', 'ZenreNia_Apex200', 'NonRestrained', 'TIE_L120', 25, 50, 12, 30, 12, 70, 35,
     'CLEAT_L100', 10, 170, 70, 12, 35, 40, 'CLEAT_L100', 10, 170, 12, 35, 40, 'STIFF_L80', 180, 10, '', 0, 0);

-- The angles a diagonal brace may make with the rails or purlins (degrees), as 018's copy has them.
ALTER TABLE UK2_DFT_ZenreNiaCRAccessories ADD COLUMN MinAngleOfDiagonalBrace REAL;
ALTER TABLE UK2_DFT_ZenreNiaCRAccessories ADD COLUMN MaxAngleOfDiagonalBrace REAL;
UPDATE UK2_DFT_ZenreNiaCRAccessories SET MinAngleOfDiagonalBrace = 27.5, MaxAngleOfDiagonalBrace = 47.5 WHERE Name = 'Default';

-- The inputs the template rows give the side-rail and vertical-rail rules.
ALTER TABLE UK2_TPT_ZenreNiaSideAntiSag ADD COLUMN SideRailRestraintType TEXT;
ALTER TABLE UK2_TPT_ZenreNiaSideAntiSag ADD COLUMN SideRailCladdingType TEXT;
ALTER TABLE UK2_TPT_ZenreNiaSideAntiSag ADD COLUMN SideRailFlushWeb TEXT;
ALTER TABLE UK2_TPT_ZenreNiaSideAntiSag ADD COLUMN VerticalRailFixingFace TEXT;
ALTER TABLE UK2_TPT_ZenreNiaSideAntiSag ADD COLUMN DiagonalBraceProfile TEXT;
ALTER TABLE UK2_TPT_ZenreNiaSideAntiSag ADD COLUMN DiagonalBraceType TEXT;
UPDATE UK2_TPT_ZenreNiaSideAntiSag SET SideRailRestraintType = 'Sagbar', SideRailCladdingType = 'Metal', SideRailFlushWeb = 'None',
    VerticalRailFixingFace = 'Wide', DiagonalBraceProfile = 'Wire', DiagonalBraceType = 'Standard' WHERE Rail = 'CR_C#C20216';

ALTER TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn ADD COLUMN VerticalRailatColumnFixingFace TEXT;
ALTER TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn ADD COLUMN VerticalRailatColumnFixingMethod TEXT;
ALTER TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn ADD COLUMN VerticalRailatColumnPlateThickness REAL;
ALTER TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn ADD COLUMN VerticalRailatColumnPlateWidth REAL;
ALTER TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn ADD COLUMN VerticalRailatColumnPlateEndDistance REAL;
ALTER TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn ADD COLUMN VerticalRailatColumnGap REAL;
ALTER TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn ADD COLUMN VerticalRailatColumnEndDistance REAL;
ALTER TABLE UK2_TPT_ZenreNiaCRVerticalRailatColumn ADD COLUMN FinPlateWeldSize REAL;
INSERT INTO UK2_TPT_ZenreNiaCRVerticalRailatColumn VALUES ('C20216', 'CR_C#C20216', 'Wide', 'FinPlate', 8, 100, 30, 10, 40, 6);
