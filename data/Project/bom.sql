-- Report data of the bill-of-materials program (001/016): the project-level templates, model extracts and reports
CREATE TABLE ReportCategories ([Key] INTEGER PRIMARY KEY, RunName TEXT);
CREATE TABLE ReportTypes ([Key] INTEGER PRIMARY KEY, RunName TEXT, Category INTEGER);
CREATE TABLE ReportTemplates ([Key] INTEGER PRIMARY KEY, RunName TEXT, Type INTEGER, Data INTEGER, ReportHeader INTEGER,
    PageHeader INTEGER, ReportFooter INTEGER, PageFooter INTEGER, Xml INTEGER, Deutsch TEXT);
CREATE TABLE XmlData ([Key] INTEGER PRIMARY KEY, Xml TEXT);
CREATE TABLE TemplateMapping (RunName TEXT, Kernel TEXT, [Values] TEXT);
INSERT INTO ReportCategories VALUES (1, 'Bill of materials'), (2, 'DSTV');
INSERT INTO ReportTypes VALUES (1, 'Parts list', 1), (2, 'Structured list', 1), (3, 'Summary list', 1), (4, 'DSTV list', 2);

CREATE TABLE ModelSelectionApplications ([Key] INTEGER PRIMARY KEY, RunName TEXT);
CREATE TABLE ModelExtracts ([Key] INTEGER PRIMARY KEY, Runname TEXT, FileName TEXT, SelectionApplication INTEGER, Date TEXT);
CREATE TABLE Reports ([Key] INTEGER PRIMARY KEY, ReportTemplate INTEGER);
INSERT INTO ModelSelectionApplications VALUES (1, 'Whole model'), (2, 'Selection');
INSERT INTO ModelExtracts VALUES (1, 'Whole model', 'Hall1.xml', 1, '2026-12-01 10:00'), (2, 'Selection', 'Hall1Selection.xml', 2, '2026-12-02 09:30');
