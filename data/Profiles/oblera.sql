-- Sections of the Talvedex rules of 018_ObleRa: the set-out lines a lattice beam's node lines are
-- drawn with (a section of 0.1 mm, 'MET Setout0.1'), and the hollow sections of its lacings.
INSERT INTO ProfileMasterTable VALUES ('TALVEDEX_SETOUT', 'Talvedex Set-out Lines', 'Profiles_TALVEDEX_SETOUT');
CREATE TABLE Profiles_TALVEDEX_SETOUT AS SELECT * FROM Profiles_HEA WHERE 0;
INSERT INTO Profiles_TALVEDEX_SETOUT VALUES ('MET Setout0.1', 0.1, 0.1, 0.1, 0.1, 0, 0.01, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO Profiles_SHS VALUES
    ('SHS60x60x4', 60, 60, 4, 4, 6, 855, 0.423e6, 0.423e6, 6.71, NULL, NULL, NULL),
    ('SHS50x50x4', 50, 50, 4, 4, 6, 695, 0.232e6, 0.232e6, 5.45, NULL, NULL, NULL);
-- Talvedex accessories: RoundLok sag bars and apex ties (round bar 16), angle struts (60x60x3),
-- diagonal braces (flat 50x5) and eaves brace cleats (angle 70x70x4).
INSERT INTO ProfileMasterTable VALUES ('TALVEDEX_ACC', 'Talvedex Accessories', 'Profiles_TALVEDEX_ACC');
CREATE TABLE Profiles_TALVEDEX_ACC AS SELECT * FROM Profiles_HEA WHERE 0;
INSERT INTO Profiles_TALVEDEX_ACC VALUES
    ('MET RoundLok 16', 16, 16, 16, 16, 0, 201, 0.0032e6, 0.0032e6, 1.58, NULL, NULL, NULL),
    ('MET SA60', 60, 60, 3, 3, 3, 351, 0.12e6, 0.12e6, 2.76, 30, NULL, NULL),
    ('MET DB50', 50, 5, 5, 5, 0, 250, 0.052e6, 0.0005e6, 1.96, NULL, NULL, NULL),
    ('MET EBC170', 70, 70, 4, 4, 4, 540, 0.25e6, 0.25e6, 4.24, 35, NULL, NULL);
