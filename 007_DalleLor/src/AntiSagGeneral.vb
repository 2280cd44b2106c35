' Declares shared enumerations: a Short-backed set of three button results, two manufacturer
' values and a design-system existence flag.
Imports ASBaseLibrary
Imports DSCODBCCOMLib
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Public Enum ASMessageBoxResults As Short
    Button1 = 1
    Button2 = 2
    Button3 = 3
End Enum
Public Enum eManufacturerAndType
    kMivira = 0
    kJalvitix
End Enum
Public Enum eDesignSystemExist
    kDSExist = 0
    kDSNotExist
End Enum
