-- Joint design report (003): the language id of the RTF report, read as UPS prompt 22912.
INSERT INTO ErrorMessages (ErrorNumber, ErrorText, ErrorClass, ErrorType) VALUES (22912, '1033', 'UPS', 'PRP');
