-- Profile catalogue (eDSN.kPROFILES, ProfileMasterTable, eDSN_EUSection): ProfileMasterTable names the
-- table of each profile class; each table holds one row per section. Lengths in mm, areas in mm2,
-- moments of inertia in mm4. Angles: h is the longer leg, b the shorter, tf = tw the leg thickness.
-- W1..W3: DSTV gauge distances (angles: W1 single row, W2 and W3 double row; I sections and
-- channels: W1 flange gauge).
CREATE TABLE ProfileMasterTable (ClassName TEXT PRIMARY KEY, TypeNameText TEXT, TableName TEXT);

INSERT INTO ProfileMasterTable VALUES
    ('HEA', 'HEA', 'Profiles_HEA'),
    ('HEB', 'HEB', 'Profiles_HEB'),
    ('IPE', 'IPE', 'Profiles_IPE'),
    ('UPN', 'UPN', 'Profiles_UPN'),
    ('W', 'W', 'Profiles_W'),
    ('L', 'Angle equal', 'Profiles_L'),
    ('LU', 'Angle unequal', 'Profiles_LU'),
    ('SHS', 'SHS', 'Profiles_SHS'),
    ('RHS', 'RHS', 'Profiles_RHS'),
    ('CHS', 'CHS', 'Profiles_CHS'),
    ('CR_Z', 'Cold rolled Z', 'Profiles_CR_Z'),
    ('CR_C', 'Cold rolled C', 'Profiles_CR_C'),
    ('CR_EB', 'Cold rolled eaves beam', 'Profiles_CR_EB');

CREATE TABLE Profiles_HEA (SectionName TEXT PRIMARY KEY, [h = Height] REAL, [b = Width] REAL,
    [tw = Web thickness] REAL, [tf = Flange thickness] REAL, [r = Root radius] REAL,
    [A = Sectional Area] REAL, [Iy = y - Moment of inertia] REAL, [Iz = z - Moment of inertia] REAL,
    [G = Weight] REAL, W1 REAL, W2 REAL, W3 REAL);
CREATE TABLE Profiles_HEB AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_IPE AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_UPN AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_W AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_L AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_LU AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_SHS AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_RHS AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_CHS AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_CR_Z AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_CR_C AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_CR_EB AS SELECT * FROM Profiles_HEA WHERE 0;

INSERT INTO Profiles_HEA VALUES
    ('HEA200', 190, 200, 6.5, 10, 18, 5383, 36.92e6, 13.36e6, 42.3, 110, NULL, NULL),
    ('HEA300', 290, 300, 8.5, 14, 27, 11250, 182.6e6, 63.10e6, 88.3, 150, NULL, NULL);
INSERT INTO Profiles_HEB VALUES
    ('HEB200', 200, 200, 9, 15, 18, 7808, 56.96e6, 20.03e6, 61.3, 110, NULL, NULL),
    ('HEB300', 300, 300, 11, 19, 27, 14910, 251.7e6, 85.63e6, 117.0, 150, NULL, NULL);
INSERT INTO Profiles_IPE VALUES
    ('IPE200', 200, 100, 5.6, 8.5, 12, 2848, 19.43e6, 1.424e6, 22.4, 56, NULL, NULL),
    ('IPE300', 300, 150, 7.1, 10.7, 15, 5381, 83.56e6, 6.038e6, 42.2, 80, NULL, NULL),
    ('IPE400', 400, 180, 8.6, 13.5, 21, 8446, 231.3e6, 13.18e6, 66.3, 96, NULL, NULL);
INSERT INTO Profiles_UPN VALUES
    ('UPN200', 200, 75, 8.5, 11.5, 11.5, 3220, 19.10e6, 1.480e6, 25.3, 40, NULL, NULL);
INSERT INTO Profiles_W VALUES
    ('W12X26', 310.4, 164.6, 5.84, 9.65, 9.1, 4940, 85.1e6, 7.20e6, 38.7, 140, NULL, NULL),
    ('W16X31', 403.4, 140.3, 6.99, 11.2, 9.9, 5890, 156e6, 5.16e6, 46.1, 89, NULL, NULL),
    ('W14X90', 355.6, 368.8, 11.2, 18.0, 15.2, 17100, 416e6, 150e6, 134.0, 140, NULL, NULL);
INSERT INTO Profiles_L VALUES
    ('L80x80x8', 80, 80, 8, 8, 10, 1230, 0.723e6, 0.723e6, 9.63, 45, NULL, NULL),
    ('L100x100x10', 100, 100, 10, 10, 12, 1920, 1.770e6, 1.770e6, 15.1, 55, NULL, NULL),
    ('L150x150x15', 150, 150, 15, 15, 16, 4300, 8.980e6, 8.980e6, 33.8, 60, 57, 57);
INSERT INTO Profiles_LU VALUES
    ('L120x80x10', 120, 80, 10, 10, 11, 1910, 2.760e6, 0.986e6, 15.0, 50, NULL, NULL),
    ('L150x90x10', 150, 90, 10, 10, 12, 2320, 5.330e6, 1.460e6, 18.2, 60, NULL, NULL);
INSERT INTO Profiles_SHS VALUES
    ('SHS100x100x6.3', 100, 100, 6.3, 6.3, 9.45, 2320, 3.360e6, 3.360e6, 18.2, NULL, NULL, NULL);
INSERT INTO Profiles_RHS VALUES
    ('RHS200x100x8', 200, 100, 8, 8, 12, 4480, 22.30e6, 7.470e6, 35.1, NULL, NULL, NULL);
INSERT INTO Profiles_CHS VALUES
    ('CHS168.3x6.3', 168.3, 168.3, 6.3, 6.3, 0, 3210, 10.50e6, 10.50e6, 25.2, NULL, NULL, NULL);
INSERT INTO Profiles_CR_Z VALUES
    ('Z20216', 202, 64, 1.6, 1.6, 3, 596, 3.51e6, 0.47e6, 4.68, NULL, NULL, NULL),
    ('Z23220', 232, 74, 2.0, 2.0, 4, 845, 6.54e6, 0.80e6, 6.63, NULL, NULL, NULL);
INSERT INTO Profiles_CR_C VALUES
    ('C20216', 202, 64, 1.6, 1.6, 3, 596, 3.55e6, 0.33e6, 4.68, NULL, NULL, NULL),
    ('C20514', 204.8, 64, 1.4, 1.4, 2, 462, 2.82e6, 0.17e6, 3.63, NULL, NULL, NULL),
    ('C23220', 232, 74, 2.0, 2.0, 4, 845, 6.60e6, 0.55e6, 6.63, NULL, NULL, NULL);
INSERT INTO Profiles_CR_EB VALUES
    ('EB20220', 202, 108, 2.0, 2.0, 4, 880, 5.40e6, 1.05e6, 6.91, NULL, NULL, NULL),
    ('EB23225', 232, 122, 2.5, 2.5, 4, 1250, 8.90e6, 1.70e6, 9.81, NULL, NULL, NULL);
