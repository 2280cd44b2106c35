-- Tables of the mezzanine floor rules (013). UK_SPT_MezzanineFloor: one row per floor beam section
-- (column 0 the section name, the rule's BeamProfile), read by column position:
--   2 section class, 3 thickness, 4 standard (key into UK_SPT_MezzFloorStandards_New), 5 hole offset
--   from the beam centre, 6 hole rows, 7 hole row centres, 8 standard vertical offset (oversail),
--   9 cleat hole gauge, 10 leg gauge line (1: the inset floor may adjust its cleat holes),
--   11 cleat thickness (0: the beam thickness), 12 beam offset (below 1: fraction of the width).
CREATE TABLE UK_SPT_MezzanineFloor (
    SectionName TEXT NOT NULL, TypeNameText TEXT, SectionClass TEXT, Thickness REAL, Standard TEXT,
    HoleOffset REAL, HoleRows INTEGER, HoleCentres REAL, StdVerticalOffset REAL,
    CleatGauge REAL, LegGaugeLine INTEGER, CleatThickness REAL, BeamOffsetFactor REAL
);
INSERT INTO UK_SPT_MezzanineFloor VALUES
    ('MINELIA C16032', 'MINELIA C', 'MINELIA C', 3.2, 'MIN_C160', 40, 2, 80, 20, 30, 1, 0, 0.5),
    ('MINELIA C20020', 'MINELIA C', 'MINELIA C', 2.0, 'MIN_C200', 50, 1, 0, 25, 35, 0, 0, 40);

-- Tie standard of a beam section: 1 key, 2 tie position on the web (Top/Bottom row), 3 tie section
-- class, 4 tie section, 5 manufacturer ("None": holes only, no ties), 6 rod projection beyond the
-- webs, 7 hole size, 8 hole shape (Round/Square), 9 odd tie may use the top holes (free only where
-- the ties take the bottom row), 10 standard rod lengths, ascending.
CREATE TABLE UK_SPT_MezzFloorStandards_New (
    ID INTEGER PRIMARY KEY, Standard TEXT, TiePosition TEXT, TieTypeNameText TEXT, TieSection TEXT,
    Manufacturer TEXT, Projection REAL, HoleDia REAL, HoleShape TEXT, OddTieTopHoles INTEGER, StdRodLengths TEXT
);
INSERT INTO UK_SPT_MezzFloorStandards_New VALUES
    (1, 'MIN_C160', 'Top', 'Threaded rod', 'M12', 'MINELIA', 25, 14, 'Round', 0, '600,700,900,1200'),
    (2, 'MIN_C200', 'Bottom', 'Threaded rod', 'M12', 'None', 25, 14, 'Square', 0, '');

-- Tie types offered on the TieType page: the 'Standard' row plus the manufacturer's rows.
-- 3 tie section, 4 manufacturer, 5 rod type ("Strut" ties are cut to the clear distance).
CREATE TABLE UK_CMB_AntiSagRodType_Mezz (
    ID INTEGER PRIMARY KEY, Description TEXT, TieTypeNameText TEXT, TieSection TEXT, ManufacturerStd TEXT, [Rod Type] TEXT
);
INSERT INTO UK_CMB_AntiSagRodType_Mezz VALUES
    (1, 'Standard', '', '', 'Standard', 'Standard'),
    (2, 'M12 threaded rod', 'Threaded rod', 'M12', 'MINELIA', 'Rod'),
    (3, 'M16 strut', 'Threaded rod', 'M16', 'MINELIA', 'Strut');

-- Templates of the three floor types: the rules' input values per beam section.
CREATE TABLE UK2_TPT_MezzFloorOverSail_New (
    Name TEXT NOT NULL, BeamProfile TEXT, VerticalOffsetType TEXT, VerticalOffset REAL, NoOfContSpans INTEGER,
    StartGap REAL, StartCentres REAL, CentersOfPairs REAL, CenBTWpairs REAL, IsEquispaced INTEGER, EndGap REAL,
    TiePositions TEXT, TieType TEXT, ThreadedRodLenType TEXT, OddTiePosition TEXT, PlacementOfOddTie TEXT, CreateTies INTEGER
);
INSERT INTO UK2_TPT_MezzFloorOverSail_New VALUES
    ('C16032', 'MINELIA C16032', 'Standard', 0, 1, 50, 500, 600, 600, 0, 0, 'MidSpan', 'Standard', 'Standard Length', 'Offset', 'Left', 1);
CREATE TABLE UK2_TPT_MezzFloorDirectFix_New AS SELECT * FROM UK2_TPT_MezzFloorOverSail_New;
CREATE TABLE UK2_TPT_MezzFloorInset_New AS SELECT * FROM UK2_TPT_MezzFloorOverSail_New;
ALTER TABLE UK2_TPT_MezzFloorInset_New ADD COLUMN AdjEqCleatHoles INTEGER DEFAULT 1;
