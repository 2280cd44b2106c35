-- Section classes that the rule pages offer in their profile pickers (AppendAcceptedClass: 018 lattice
-- beam pages, 022 cleat pages), each read from a section table of 00-shared.sql.
INSERT INTO ProfileMasterTable VALUES
    ('SHS_EN10219', 'Sections_square_cold BS EN10219-2 1997', 'Profiles_SHS'),
    ('RHS_EN10219', 'Sections_rectangular_cold BS EN10219-2 1997', 'Profiles_RHS'),
    ('L_DIN', 'Angle_eq nach DIN', 'Profiles_L'),
    ('LU_DIN', 'Angle_uneq nach DIN', 'Profiles_LU');
