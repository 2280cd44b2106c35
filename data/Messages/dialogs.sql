-- Connection Manager (019_DotNetDialogs): the caption and button texts (DotNetDialogs.CN_STRING).
INSERT INTO ErrorMessages VALUES
    (35200, 'Connection Manager', 'GUI', 'PRP'),
    (35201, 'Use', 'GUI', 'PRP'),
    (35202, 'Cancel', 'GUI', 'PRP'),
    (35203, 'Help', 'GUI', 'PRP');
