-- Prompts of the mezzanine floor rules (013): corner picks, sheet titles, page captions, page errors.
INSERT INTO ErrorMessages VALUES
    (83031, 'First corner of the floor', 'UPS', 'PRP'),
    (83032, 'Opposite corner of the floor', 'UPS', 'PRP'),
    (83216, 'Floor', 'UPS', 'PRP'),
    (83217, 'Tie set out', 'UPS', 'PRP'),
    (83218, 'Tie type', 'UPS', 'PRP'),
    (83401, 'Parameters', 'UPS', 'PRP'),
    (83225, 'Mezzanine floor, direct fix', 'UPS', 'PRP'),
    (83246, 'Mezzanine floor, inset', 'UPS', 'PRP'),
    (83247, 'Mezzanine floor, oversail', 'UPS', 'PRP'),
    (83242, 'The floor beam section is not in the mezzanine floor table.', 'UPS', 'PRP'),
    (83243, 'The section has no leg gauge line for equal cleat holes.', 'UPS', 'PRP'),
    (83244, 'The tie standard does not allow the odd tie in the top holes.', 'UPS', 'PRP'),
    (83245, 'The saved tie type is not offered for this standard.', 'UPS', 'PRP');
