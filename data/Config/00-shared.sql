-- Configuration defaults of the host (eDSN.kCONFIG and its aliases): one value per key.
-- Lengths in mm; C0_MinEdgeDistanceHoles and C0_MinIntermedDistanceHoles are multiples of the
-- hole diameter; C0_JointDesignReportFormat 0 = RTF, 1 = HTML.
CREATE TABLE Default_DBL ([Key] TEXT PRIMARY KEY, [Value] REAL);
CREATE TABLE Default_INT ([Key] TEXT PRIMARY KEY, [Value] INTEGER);
CREATE TABLE Default_STR ([Key] TEXT PRIMARY KEY, [Value] TEXT);

INSERT INTO Default_DBL VALUES
    ('C0_MinEdgeDistanceHoles', 1.5),
    ('C0_MinIntermedDistanceHoles', 3.0),
    ('C0_Pattern_Diameter', 20),
    ('C0_Pattern_Dx', 70),
    ('C0_Pattern_Wx', 70),
    ('C0_Pattern_Wy', 70),
    ('C0_StiffenerChamferValueI', 15),
    ('C0_StiffenerFlangeGap', 5),
    ('C203_FitDistFlangeOuter', 10),
    ('C203_FitDistFlangeSide', 10),
    ('C300_Thickness', 10),
    ('C401_Diameter', 20),
    ('C401_HoleTolerance', 2),
    ('C800_Thickness', 6);

INSERT INTO Default_INT VALUES
    ('C0_JointDesignReportFormat', 0),
    ('C0_BOMSuppressLastZeros', 1),
    ('ODBC_NewKeyValueStart', 100000);

INSERT INTO Default_STR VALUES
    ('C0_HyperSectionW', 'L#@§@#L100x100x10'),
    ('C200_Material', 'S355'),
    ('C300_Material', 'S235'),
    ('C401_Garnitur', 'Set1'),
    ('C401_Material', '8.8'),
    ('C401_Norm', 'ISO 4014'),
    ('ODBC_OwnerKey', 'USR'),
    ('C40_MainpartMarkSeparator', '-'),
    ('C300_TypeExtern', 'PL'),
    ('C0_DSTVDrawingNo', '');
