-- Cold-rolled sections of the two purlin makers of 007_DalleLor (Mivira, Jalvitix): purlins and side
-- rails (Zeta sections), eaves beams, and the makers' accessories (ties, struts, cleats, braces,
-- brackets), whose section names start with the maker's part prefix (MINELIA / TELROZA).
INSERT INTO ProfileMasterTable VALUES
    ('MIVIRA_Z', 'Mivira Zeta Sections', 'Profiles_MIVIRA_Z'),
    ('MIVIRA_EB', 'Mivira Eaves Beam', 'Profiles_MIVIRA_EB'),
    ('MIVIRA_ACC', 'Mivira Accessories', 'Profiles_MIVIRA_ACC'),
    ('JALVITIX_Z', 'Jalvitix Zeta Sections', 'Profiles_JALVITIX_Z'),
    ('JALVITIX_EB', 'Jalvitix Eaves Beam', 'Profiles_JALVITIX_EB'),
    ('JALVITIX_ACC', 'Jalvitix Accessories', 'Profiles_JALVITIX_ACC');
CREATE TABLE Profiles_MIVIRA_Z AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_MIVIRA_EB AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_MIVIRA_ACC AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_JALVITIX_Z AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_JALVITIX_EB AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_JALVITIX_ACC AS SELECT * FROM Profiles_HEA WHERE 0;
INSERT INTO Profiles_MIVIRA_Z VALUES ('MZ20216', 202, 75, 1.6, 1.6, 3, 603, 3.60e6, 0.42e6, 4.73, 35, NULL, NULL);
INSERT INTO Profiles_JALVITIX_Z VALUES ('JZ20216', 202, 75, 1.6, 1.6, 3, 603, 3.60e6, 0.42e6, 4.73, 35, NULL, NULL);
INSERT INTO Profiles_MIVIRA_EB VALUES ('MEB20220', 202, 110, 2.0, 2.0, 4, 890, 5.45e6, 1.07e6, 6.99, 30, NULL, NULL);
INSERT INTO Profiles_JALVITIX_EB VALUES ('JEB20220', 202, 110, 2.0, 2.0, 4, 890, 5.45e6, 1.07e6, 6.99, 30, NULL, NULL);
-- Accessories: struts (C 60x40x2), cleats (angle 60x60x3), diagonal braces and ties (flat 40x3),
-- sag bars and apex ties (round bar 12), fixing brackets (angle 50x50x3).
INSERT INTO Profiles_MIVIRA_ACC VALUES
    ('MINELIA RS60', 60, 40, 2, 2, 2, 300, 0.17e6, 0.05e6, 2.36, 20, NULL, NULL),
    ('MINELIA CL60', 60, 60, 3, 3, 3, 351, 0.12e6, 0.12e6, 2.76, 30, NULL, NULL),
    ('MINELIA DB40', 40, 3, 3, 3, 0, 120, 0.016e6, 0.0001e6, 0.94, NULL, NULL, NULL),
    ('MINELIA TIE12', 12, 12, 12, 12, 0, 113, 0.001e6, 0.001e6, 0.89, NULL, NULL, NULL),
    ('MINELIA FB50', 50, 50, 3, 3, 3, 291, 0.07e6, 0.07e6, 2.28, 25, NULL, NULL);
INSERT INTO Profiles_JALVITIX_ACC VALUES
    ('TELROZA RS60', 60, 40, 2, 2, 2, 300, 0.17e6, 0.05e6, 2.36, 20, NULL, NULL),
    ('TELROZA CL60', 60, 60, 3, 3, 3, 351, 0.12e6, 0.12e6, 2.76, 30, NULL, NULL),
    ('TELROZA DB40', 40, 3, 3, 3, 0, 120, 0.016e6, 0.0001e6, 0.94, NULL, NULL, NULL),
    ('TELROZA TIE12', 12, 12, 12, 12, 0, 113, 0.001e6, 0.001e6, 0.89, NULL, NULL, NULL),
    ('TELROZA FB50', 50, 50, 3, 3, 3, 291, 0.07e6, 0.07e6, 2.28, 25, NULL, NULL);
