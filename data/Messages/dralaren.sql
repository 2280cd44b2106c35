-- Prompts, captions and messages of the ZenreNia rules of 017_DralaRen.
INSERT INTO ErrorMessages VALUES
    (83943, 'ZenreNia roof restraint', 'UPS', 'PRP'),
    (83944, 'ZenreNia side rail restraint', 'UPS', 'PRP'),
    (83950, 'ZenreNia apex tie', 'UPS', 'PRP'),
    (83970, 'ZenreNia vertical rail at column', 'UPS', 'PRP'),
    (83971, 'Fixing method', 'UPS', 'PRP'),
    (83972, 'Fixing parameters', 'UPS', 'PRP'),
    (83591, 'The eaves hanger cleat is on the other hand.{0}Change the handing to turn it.', 'GUI', 'PRP'),
    (83593, 'No diagonal brace fits above rail {0}:', 'GUI', 'PRP');
