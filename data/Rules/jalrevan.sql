-- Rows of the LorbeViaUltra cold-rolled rules of 021_JalreVan (roof anti-sag, roof apex tie, side-rail
-- anti-sag, vertical rail at column) for the Ultra sections of coldrolled.sql (Z20216 purlin, standard
-- Ultra_BM200; C20216 rail, Ultra_BM200C; EB20220 eaves beam, Ultra_EB200). Column order as described
-- in coldrolled.sql. Lengths in mm.

-- The defaults of the rules (row "Default"): the roof and apex tie rules read UK2_DFT_SSLCRAccessories,
-- the vertical rail at column rule UK2_DFT_ZENLATROAccessories.
DROP TABLE UK2_DFT_SSLCRAccessories;
CREATE TABLE UK2_DFT_SSLCRAccessories (Name TEXT NOT NULL, BoltsType TEXT, BoltsGrade TEXT,
    RoofCondition TEXT, RoofCladdingType TEXT, CladdingFixing TEXT, EavesBraceSystemType TEXT,
    EavesBraceType TEXT, EavesBraceTopType TEXT, SagbarTypeAdjacentToSRS TEXT, DiagonalBraceConnection TEXT,
    CladdingType TEXT, SideRailStrutType TEXT, SideRailCladdingFixingType TEXT, SideRailCladdingWt TEXT,
    VerticalRailFixingFace TEXT, VerticalRailPCRSection TEXT, MinAngleOfDiagonalBrace REAL, MaxAngleOfDiagonalBrace REAL);
INSERT INTO UK2_DFT_SSLCRAccessories VALUES
    ('Default', 'SET', '8.8', 'DuoPitch', 'Restraining', 'ScrewFix', 'Standard', 'Standard', 'Standard', 'Tubularstrut', 'Purlincleat', 'Restraining',
     'HDS', 'ScrewFix', 'To0.12', 'Narrow', 'PCR_C200', 20, 70);
DROP TABLE UK2_DFT_ZENLATROAccessories;
CREATE TABLE UK2_DFT_ZENLATROAccessories (Name TEXT NOT NULL, BoltsType TEXT, BoltsGrade TEXT,
    VerticalRailatColumnFixingFace TEXT, VerticalRailatColumnFixingMethod TEXT, VerticalRailPCRSection TEXT,
    VerticalRailatColumnPlateThickness REAL, VerticalRailatColumnPlateWidth REAL, VerticalRailatColumnPlateEndDistance REAL,
    VerticalRailatColumnGap REAL, VerticalRailatColumnEndDistance REAL, FinPlateWeldSize REAL);
INSERT INTO UK2_DFT_ZENLATROAccessories VALUES
    ('Default', 'SET', '8.8', 'Narrow', 'FinPlate', 'PCR_C200', 8, 100, 40, 10, 50, 6);

-- A LorbeViaUltra rail outside the Ultra_BM range (the vertical rail at column rule refuses it).
INSERT INTO UK_SPT_CR_Accessories VALUES
    ('2101', 'Cold rolled C', 'C23220', 'LorbeViaUltra', 232, 2.0, 2, 81, 70, 32, 1, 1, 0, 'Ultra_SB230C', 2, 'HDS', '');

-- Standards of the Ultra systems (UK_SPT_CR_Accessories_Stds): the roof's strut types, the apex ties by
-- cladding for slopes of 3 to 20 degrees, the side rails' lightest strut family for a screw-fixed wall
-- (rails up to 1.8 m apart, light cladding) by row limit (1: bays up to 6.1 m, 2: up to 7.5 m, 3: over)
-- and then one row per family, and the vertical rails by fixing face or PCR section.
INSERT INTO UK_SPT_CR_Accessories_Stds VALUES
    ('JV1', 'Ultra_BM200', 'ROOF_SRS', '', '', 'Ultra_BM200_SRS', 'Ultra_BM200_SRS', '', '', '', '', 0, 'Ultra_BM200_TS', ''),
    ('JV2', 'Ultra_BM200', 'ROOF_HDSRS', '', '', 'Ultra_BM200_HDS', 'Ultra_BM200_HDS', '', '', '', '', 0, 'Ultra_BM200_TS', ''),
    ('JV3', 'Ultra_BM200', 'ROOF_PURLINTIE', '', '', 'Ultra_BM200_PT', 'Ultra_BM200_SRS', '', '', '', '', 0, 'Ultra_BM200_TS', ''),
    ('JV4', 'Ultra_BM200', 'ROOF_TUBULAR', '', '', 'Ultra_BM200_TS', 'Ultra_BM200_TS', '', '', '', '', 0, '', ''),
    ('JV5', 'Ultra_BM200', 'ROOF_THREADED', '', '', 'Ultra_BM200_TR', 'Ultra_BM200_TR', '', '', '', '', 0, '', ''),
    ('JV6', 'Ultra_BM200', 'Roof_Apex_Tie', 'Restraining', '2', 'Ultra_APEX_TS', '', '', '', 'APEX_TS', '', 0, '', ''),
    ('JV7', 'Ultra_BM200', 'Roof_Apex_Tie', 'NonRestraining', '2', 'Ultra_APEX_AS', '', '', '', 'APEX_AS', '', 0, '', ''),
    ('JV8', 'Ultra_BM200C', 'Side_ScrewFix', 'CEN_1.8', '1', 'Ultra_BM200C_TS', 'Ultra_BM200C_TS', '1', '', 'Side_Tubular', 'Side_Tubular', 0, '', ''),
    ('JV14', 'Ultra_BM200C', 'Side_ScrewFix', 'CEN_1.8', '1', 'Ultra_BM200C_TS', 'Ultra_BM200C_TS', '2', '', 'Side_Tubular', 'Side_Tubular', 0, '', ''),
    ('JV15', 'Ultra_BM200C', 'Side_ScrewFix', 'CEN_1.8', '1', 'Ultra_BM200C_HDS', 'Ultra_BM200C_HDS', '3', '', 'Side_HDS', 'Side_HDS', 0, '', ''),
    ('JV9', 'Ultra_BM200C', 'Side_ScrewFix', 'Side_Tubular', '1', 'Ultra_BM200C_TS', 'Ultra_BM200C_TS', '1', '', 'Side_Tubular', 'Side_Tubular', 0, '', ''),
    ('JV10', 'Ultra_BM200C', 'Side_ScrewFix', 'Side_HDS', '1', 'Ultra_BM200C_HDS', 'Ultra_BM200C_HDS', '1', '', 'Side_HDS', 'Side_HDS', 0, '', ''),
    ('JV11', 'Ultra_BM200C', 'Side_VR', 'None', '1', 'Ultra_BM200C_VR', 'Ultra_BM200C_VR', '', '', 'Side_VR', '', 0, '', ''),
    ('JV12', 'Ultra_BM200C', 'Side_VR', 'None', '2', 'Ultra_BM200C_VR', 'Ultra_BM200C_VR', '', '', 'Side_VR', '', 0, '', ''),
    ('JV13', 'Ultra_BM200C', 'Side_VR', 'PCR_C200', '', 'Ultra_BM200C_PCR', '', '', '', 'Side_VR_PCR', '', 0, '', '');

-- Sections of the rod struts beside the diagonal braces: threaded rod and tube.
INSERT INTO UK_SPT_CR_Accessories_Sections VALUES
    ('ULT_ROD12', 'M12', 'Threaded rod'),
    ('ULT_TUBE', 'CHS168.3x6.3', 'CHS');

-- Struts (UK_SPT_CR_Accessories_Struts).
INSERT INTO UK_SPT_CR_Accessories_Struts VALUES
    ('Ultra_BM200_SRS', 'SRS_C200', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0, 40, 'CLEAT_L100', 1, 2, '', 12, 0, 0),
    ('Ultra_BM200_PT', 'SRS_C200', 'CLEAT_L80', 90, 10, 0, 'Round', 1, 2, 70, 150, 0, 0, 0, 0, 40, '', 1, 2, '', 12, 0, 0),
    ('Ultra_BM200_TS', 'ULT_TUBE', 'CLEAT_L80', 0, 10, 0, 'Round', 1, 1, 0, 100, 0, 0, 0, 0, 40, '', 1, 1, '', 12, 0, 0.5),
    ('Ultra_BM200C_HDS', 'SRS_C200', 'CLEAT_L100', 90, 12, 0, 'Round', 1, 2, 70, 170, 0, 0, 0, 0, 45, '', 1, 2, '', 12, 0, 0),
    ('Ultra_BM200C_TS', 'SRS_C200', 'CLEAT_L80', 0, 10, 0, 'Round', 1, 1, 0, 100, 0, 0, 0, 0, 40, '', 1, 1, '', 12, 0, 0.5),
    ('Ultra_BM200C_VR', 'SRS_C200', 'CLEAT_L100', 0, 10, 0, 'Round', 1, 2, 70, 170, 20, 0, 20, 0, 45, '', 1, 2, 'CLEAT_L100', 12, 0, 0),
    ('Ultra_BM200C_PCR', 'SRS_C200', 'CLEAT_L100', 0, 10, 0, 'Round', 1, 2, 70, 170, 20, 0, 20, 0, 45, '', 1, 2, 'CLEAT_L100', 12, 0, 0),
    ('Ultra_BM200_TR', 'ULT_ROD12', 'CLEAT_L80', 0, 10, 0, 'Round', 1, 1, 0, 100, 0, 0, 0, 0, 40, '', 1, 1, '', 12, 0, 0.5);

-- Diagonal braces of the roof, standard and heavy (UK_SPT_CR_Accessories_DiagBrace).
INSERT INTO UK_SPT_CR_Accessories_DiagBrace VALUES
    ('DB_Roof_Std_Ultra_BM200', 'SRS_C200', 'CLEAT_L80', 0, 10, 10, 70, 0, 100, 50, 12, 'SRS_C200', 40),
    ('DB_Side_TS_Ultra_BM200C', 'SRS_C200', 'CLEAT_L80', 0, 10, 10, 70, 0, 100, 50, 12, 'SRS_C200', 40),
    ('DB_Side_HDS_Ultra_BM200C', 'SRS_C200', 'CLEAT_L100', 0, 10, 10, 70, 0, 100, 50, 12, 'SRS_C200', 45),
    ('DB_Roof_Hea_Ultra_BM200', 'SRS_C200', 'CLEAT_L100', 0, 10, 10, 70, 0, 100, 50, 16, 'SRS_C200', 45);

-- Eaves braces of the Ultra eaves beam (UK_SPT_CR_Accessories_EavesBrace).
INSERT INTO UK_SPT_CR_Accessories_EavesBrace VALUES
    ('JV_EB200_S1', 'Ultra_EB200', 'Standard_1', 'TIE_L120', 25, 50, 12, 30, 12, 70, 35,
     'CLEAT_L80', 8, 150, 70, 12, 35, 40, 'CLEAT_L80', 8, 150, 12, 35, 40, 'STIFF_L80', 180, 10, '', 0, 0),
    ('JV_EB200_S2', 'Ultra_EB200', 'Standard_2', 'TIE_L120', 25, 60, 16, 30, 16, 70, 35,
     'CLEAT_L100', 10, 170, 70, 16, 35, 40, 'CLEAT_L100', 10, 170, 16, 35, 40, 'STIFF_L80', 180, 10, '', 0, 0),
    ('JV_EB200_DT', 'Ultra_EB200', 'DroppedEavesTie', 'TIE_L120', 25, 50, 12, 30, 12, 70, 35,
     'CLEAT_L80', 8, 150, 70, 12, 35, 40, 'CLEAT_L80', 8, 150, 12, 35, 40, 'STIFF_L80', 180, 10, '', 0, 0),
    ('JV_APEX_TS', 'Ultra_APEX_TS', 'NA', 'SRS_C200', 25, 50, 12, 30, 12, 70, 35,
     'CLEAT_L80', 8, 150, 70, 12, 35, 40, 'CLEAT_L80', 8, 150, 12, 35, 40, '', 0, 0, '', 0, 0),
    ('JV_APEX_AS', 'Ultra_APEX_AS', 'NA', 'CLEAT_L80', 25, 50, 12, 30, 12, 70, 35,
     'CLEAT_L80', 8, 150, 70, 12, 35, 40, 'CLEAT_L80', 8, 150, 12, 35, 40, '', 0, 0, '', 0, 0);
