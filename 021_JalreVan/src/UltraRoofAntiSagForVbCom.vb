' Extends the UltraRoofAntiSag class with a test of whether a bolt lies within a given distance of
' a point.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports JalreVan.Utilities

Partial Public Class UltraRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1
#Region "From Purlin Tie BP"
    Private Function IsBoltsNearBy(ByVal thisBolt As Bolt, ByVal toPoint As Point3d, ByVal nDist As Double)

        If thisBolt Is Nothing Then Return False

        ' The comparison is strict, so a bolt exactly nDist from the point counts as not near.
        If toPoint.DistanceTo(thisBolt.cs.Origin) < nDist Then Return True

        Return False

    End Function

#End Region
End Class
