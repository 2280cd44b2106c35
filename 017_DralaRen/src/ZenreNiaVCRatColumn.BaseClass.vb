Imports VB = Microsoft.VisualBasic

Imports System.Math


Partial Public Class ZenreNiaVCRatColumn
    Inherits ASBaseLibrary.VCRAtColumnBase1

End Class
