Option Strict Off
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary

Partial Public Class UltraVRatColumn
    Inherits VCRAtColumnBase1

End Class
