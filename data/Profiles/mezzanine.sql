-- Sections of the mezzanine floor rules (013): the cold-rolled floor beams and the tie rods.
INSERT INTO ProfileMasterTable VALUES
    ('MIN_C', 'MINELIA C', 'Profiles_MIN_C'),
    ('ROD', 'Threaded rod', 'Profiles_ROD');
CREATE TABLE Profiles_MIN_C AS SELECT * FROM Profiles_HEA WHERE 0;
CREATE TABLE Profiles_ROD AS SELECT * FROM Profiles_HEA WHERE 0;
INSERT INTO Profiles_MIN_C VALUES
    ('MINELIA C16032', 160, 65, 3.2, 3.2, 4, 905, 3.41e6, 0.39e6, 7.10, NULL, NULL, NULL),
    ('MINELIA C20020', 200, 75, 2.0, 2.0, 4, 710, 4.30e6, 0.45e6, 5.57, NULL, NULL, NULL);
INSERT INTO Profiles_ROD VALUES
    ('M12', 12, 12, 6, 6, 0, 84.3, 0.0010e6, 0.0010e6, 0.66, NULL, NULL, NULL),
    ('M16', 16, 16, 8, 8, 0, 157, 0.0032e6, 0.0032e6, 1.23, NULL, NULL, NULL);
