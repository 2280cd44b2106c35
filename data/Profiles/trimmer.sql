-- Sections of the trimmer connection rules (022): a proprietary wall channel and its formed end.
INSERT INTO ProfileMasterTable VALUES ('HIS', 'HIS', 'Profiles_HIS');
CREATE TABLE Profiles_HIS AS SELECT * FROM Profiles_HEA WHERE 0;
INSERT INTO Profiles_HIS VALUES
    ('HIS WCP', 202, 64, 1.6, 1.6, 3, 590, 3.50e6, 0.32e6, 4.63, NULL, NULL, NULL),
    ('HIS FE', 160, 50, 1.6, 1.6, 3, 420, 1.60e6, 0.12e6, 3.30, NULL, NULL, NULL);
