''' <summary>
''' Three Integer-backed floor kinds, 0 to 2; unset variables default to kMezzOverSail.
''' </summary>
Public Enum eMezzanineFloorTypes As Integer
    kMezzOverSail = 0
    kMezzDirect = 1
    kMezzInset = 2
End Enum
