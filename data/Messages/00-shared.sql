-- Prompts and messages of the host and the add-ins (eDSN.kERROR_MESSAGES and its aliases).
-- ErrorClass: GUI (dialog text) or UPS (user prompt strings); ErrorType: PRP (prompt).
CREATE TABLE ErrorMessages (
    ErrorNumber INTEGER NOT NULL,
    ErrorText   TEXT,
    ErrorClass  TEXT NOT NULL,
    ErrorType   TEXT NOT NULL
);

-- Prompts that several areas share.
INSERT INTO ErrorMessages VALUES
    (146, 'Case', 'UPS', 'PRP'),
    (147, 'Name', 'UPS', 'PRP'),
    (41200, 'Moment My', 'UPS', 'PRP'),
    (41201, 'Axial force', 'UPS', 'PRP'),
    (41202, 'Shear', 'UPS', 'PRP'),
    (88136, 'Torsors', 'UPS', 'PRP'),
    (88140, 'Settings', 'UPS', 'PRP');
