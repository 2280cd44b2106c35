-- Bolt sets of the bolt catalogue (eDSN.eDSN_EC3StdConnAccess): bolts (head across flats and height),
-- the parts of each set (nut, washer: standard, diameter, material, position under the head) and the nuts
-- and washers (outer width and height). Lengths in mm (ISO 4014 with ISO 4032 and ISO 7089; the
-- preloadable set DIN 6914 / 6915 / 6916, standard "6914", which the moment joints use).
CREATE TABLE IF NOT EXISTS SetBolts (Standard TEXT, Material TEXT, Diameter REAL, AussendurchmesserKopf REAL, HoeheKopf REAL);
INSERT INTO SetBolts VALUES
    ('ISO 4014', '8.8', 12, 18, 7.5),
    ('ISO 4014', '8.8', 16, 24, 10),
    ('ISO 4014', '8.8', 20, 30, 12.5),
    ('ISO 4014', '8.8', 24, 36, 15),
    ('ISO 4014', '10.9', 20, 30, 12.5),
    ('6914', '8.8', 16, 27, 10),
    ('6914', '8.8', 20, 32, 13),
    ('6914', '8.8', 24, 41, 15),
    ('6914', '10.9', 16, 27, 10),
    ('6914', '10.9', 20, 32, 13),
    ('6914', '10.9', 24, 41, 15);

-- SetOfBolts: the catalogue of bolt sets by standard, set, material and diameter (the bolt picker and
-- the presize searches choose from it, rows in ascending diameter) with the parts of each set.
CREATE TABLE IF NOT EXISTS SetOfBolts (Standard TEXT, [Set] TEXT, Material TEXT, Diameter REAL,
    DIN1 TEXT, [Diameter1 (mm)] REAL, Material1 TEXT, Position1 INTEGER,
    DIN2 TEXT, [Diameter2 (mm)] REAL, Material2 TEXT, Position2 INTEGER,
    DIN3 TEXT, [Diameter3 (mm)] REAL, Material3 TEXT, Position3 INTEGER,
    DIN4 TEXT, [Diameter4 (mm)] REAL, Material4 TEXT, Position4 INTEGER);
INSERT INTO SetOfBolts VALUES
    ('ISO 4014', 'Set1', '8.8', 12, 'ISO 4032', 12, '8', 1, 'ISO 7089', 13, '200HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('ISO 4014', 'Set1', '8.8', 16, 'ISO 4032', 16, '8', 1, 'ISO 7089', 17, '200HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('ISO 4014', 'Set1', '8.8', 20, 'ISO 4032', 20, '8', 1, 'ISO 7089', 21, '200HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('ISO 4014', 'Set1', '8.8', 24, 'ISO 4032', 24, '8', 1, 'ISO 7089', 25, '200HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('ISO 4014', 'Set1', '10.9', 20, 'ISO 4032', 20, '10', 1, 'ISO 7089', 21, '300HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('6914', 'Set1', '8.8', 16, '6915', 16, '10', 1, '6916', 17, 'HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('6914', 'Set1', '8.8', 20, '6915', 20, '10', 1, '6916', 21, 'HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('6914', 'Set1', '8.8', 24, '6915', 24, '10', 1, '6916', 25, 'HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('6914', 'Set1', '10.9', 16, '6915', 16, '10', 1, '6916', 17, 'HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('6914', 'Set1', '10.9', 20, '6915', 20, '10', 1, '6916', 21, 'HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('6914', 'Set1', '10.9', 24, '6915', 24, '10', 1, '6916', 25, 'HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('SET', 'Standard', '8.8', 12, 'ISO 4032', 12, '8', 1, 'ISO 7089', 13, '200HV', 2, '', 0, '', 0, '', 0, '', 0),
    ('SET', 'Standard', '8.8', 16, 'ISO 4032', 16, '8', 1, 'ISO 7089', 17, '200HV', 2, '', 0, '', 0, '', 0, '', 0);

CREATE TABLE IF NOT EXISTS SetNutsBolts (Standard TEXT, Material TEXT, Diameter REAL, Aussendurchmesser REAL, Hoehe REAL);
INSERT INTO SetNutsBolts VALUES
    ('ISO 4032', '8', 12, 18, 10.8),
    ('ISO 4032', '8', 16, 24, 14.8),
    ('ISO 4032', '8', 20, 30, 18),
    ('ISO 4032', '8', 24, 36, 21.5),
    ('ISO 4032', '10', 20, 30, 18),
    ('ISO 7089', '200HV', 13, 24, 2.5),
    ('ISO 7089', '200HV', 17, 30, 3),
    ('ISO 7089', '200HV', 21, 37, 3),
    ('ISO 7089', '200HV', 25, 44, 4),
    ('ISO 7089', '300HV', 21, 37, 3),
    ('6915', '10', 16, 27, 13),
    ('6915', '10', 20, 32, 16),
    ('6915', '10', 24, 41, 20),
    ('6916', 'HV', 17, 30, 4),
    ('6916', 'HV', 21, 37, 4),
    ('6916', 'HV', 25, 44, 4);
