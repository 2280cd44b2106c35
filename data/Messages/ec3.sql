-- Prompts of the Eurocode 3 joint design modules: the failed-verifications line of the report and the
-- settings page (bolt thread condition, report format).
INSERT INTO ErrorMessages VALUES
    (89199, 'Failed verifications', 'UPS', 'PRP'),
    (41172, 'Bolt thread condition', 'UPS', 'PRP'),
    (88150, 'Report format', 'UPS', 'PRP');
