-- Report data of the bill-of-materials program (001/016): the tokens of the template fields and the steel-object names.
CREATE TABLE TemplateField ([Key] INTEGER PRIMARY KEY, RunName TEXT, DataField TEXT, DStV INTEGER, Kernel TEXT,
    SummaryRunning INTEGER, SummaryType INTEGER, SummaryFunc INTEGER, OutputFormatTable TEXT,
    Beam INTEGER, Plate INTEGER, Bolt INTEGER, ExampleBeam TEXT, ExamplePlate TEXT, ExampleBolt TEXT);
CREATE TABLE TemplateField_BomSpecific ([Key] INTEGER PRIMARY KEY, RunName TEXT, DataField TEXT);
CREATE TABLE TemplateFieldHeader ([Key] INTEGER PRIMARY KEY, RunName TEXT, DataField TEXT, DStV INTEGER, Kernel TEXT,
    SummaryRunning INTEGER, SummaryType INTEGER, SummaryFunc INTEGER, OutputFormatTable TEXT, Example TEXT);
CREATE TABLE TemplateFieldPicture ([Key] INTEGER PRIMARY KEY, RunName TEXT, DataField TEXT, Example TEXT);
CREATE TABLE TemplateReportObjects ([Key] INTEGER PRIMARY KEY, RunName TEXT);
INSERT INTO TemplateField VALUES (1, 'User text', NULL, 0, NULL, NULL, NULL, NULL, NULL, 0, 0, 0, NULL, NULL, NULL),
    (2, 'Name', 'IName', 1, '%IName', 0, 0, 0, NULL, 1, 1, 1, 'HEA200', 'PL 20x300', 'M20'),
    (3, 'Position', 'INum', 1, '%INum', 0, 0, 0, NULL, 1, 1, 0, 'C1', 'p10', NULL),
    (4, 'Quantity', 'IQuantity', 1, '%IQuantity', 0, 0, 0, NULL, 1, 1, 1, '2', '2', '8'),
    (5, 'Material', 'IMaterial', 1, '%IMaterial', 0, 0, 0, NULL, 1, 1, 1, 'S355JR', 'S355JR', '10.9'),
    (6, 'Length', 'ILength', 1, '%ILength', 0, 0, 0, NULL, 1, 1, 1, '4000', '300', '60'),
    (7, 'Weight', 'IWeight', 1, '%IWeight', 0, 2, 0, 'FormatWeight', 1, 1, 1, '169.2', '14.1', '0.4'),
    (8, 'Total weight', 'IGlobalWeight', 1, '%IGlobalWeight', 0, 2, 0, 'FormatWeight', 0, 0, 0, NULL, NULL, NULL),
    (9, 'Paint area', 'IPaint', 0, '%IPaint', 0, 0, 0, NULL, 0, 0, 0, NULL, NULL, NULL),
    (10, 'Main part', '../MName', 0, '%MName', 0, 0, 0, NULL, 0, 0, 0, NULL, NULL, NULL),
    (11, 'Assembly', '../../../MAssembly', 0, '%MAssembly', 0, 0, 0, NULL, 0, 0, 0, NULL, NULL, NULL),
    (12, 'Category', '../MGroup', 0, '%MGroup', 0, 0, 0, NULL, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO TemplateField_BomSpecific VALUES (1, 'Used object ids', 'UpdReqUsedIds');
INSERT INTO TemplateFieldHeader VALUES (1, 'User text', NULL, 0, NULL, NULL, NULL, NULL, NULL, NULL), (2, 'Project', '/report/header/Name', 1, '%Name', 0, 0, 0, NULL, 'Hall 1'),
    (3, 'Order number', '/report/header/Number', 1, '%Number', 0, 0, 0, NULL, 'P-2031'), (4, 'File', '/report/header/File', 0, '%File', 0, 0, 0, NULL, NULL),
    (5, 'Total weight', '/report/header/Weight', 0, '%Weight', 0, 0, 0, NULL, NULL), (6, 'Page', 'Page', 0, NULL, 0, 4, 0, NULL, NULL);
INSERT INTO TemplateFieldPicture VALUES (1, 'Saw cut web', 'SawCutWeb', NULL), (2, 'Saw cut flange', 'SawCutFlange', NULL);
INSERT INTO TemplateReportObjects VALUES
    (1, 'Beams'),
    (2, 'Bent beams'),
    (3, 'Plates'),
    (4, 'Bolts'),
    (5, 'Site bolts'),
    (6, 'Exploded bolts'),
    (7, 'Connectors'),
    (8, 'Special parts'),
    (9, 'Beam packages'),
    (10, 'Plate packages'),
    (11, 'Bolt packages'),
    (12, 'Article packages'),
    (13, 'Included in package'),
    (14, 'Mapping bolts'),
    (15, 'Additional parts'),
    (16, 'Compound beams'),
    (17, 'Issued drawings'),
    (18, 'Drawings not issued'),
    (19, 'Single parts'),
    (20, 'Main parts'),
    (21, 'Overviews'),
    (22, 'Gratings'),
    (23, 'Beams with saw cuts'),
    (24, 'Beams with holes'),
    (25, 'Tie bolts on site'),
    (26, 'Folded plates');
