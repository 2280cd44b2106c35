Option Strict Off
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2

    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' returns true if the SIDE rail flange or its mirror on the web is at distance dist from refPoint
    ''' </summary>
    ''' <param name="thisCS">coord sys</param>
    ''' <param name="thisRail">the rail to check the web of</param>
    ''' <param name="refPoint">the ref point</param>
    ''' <param name="dist">dist of the rail web to the side rail flange</param>
    ''' <param name="EPS">the search error</param>
    ''' <returns>true if the web is at the right distance</returns>
    Private Function CheckRailFlange(ByVal thisCS As DSCGEOMCOMLib.CS3d, ByVal thisRail As AstSTEELAUTOMATIONLib.StraightBeam, ByVal refPoint As DSCGEOMCOMLib.Point3d, ByVal dist As Double, Optional ByVal EPS As Double = 3) As Boolean
        Dim myIntPt As New DSCGEOMCOMLib.Point3d
        Dim myAxis As ASBaseLibrary.Axis
        Dim ptOffset2 As New DSCGEOMCOMLib.Vector3d
        Dim firstPt2 As DSCGEOMCOMLib.Point3d
        Dim firstDist As Double
        Dim sndDist As Double

        firstPt2 = New DSCGEOMCOMLib.Point3d()
        'check the flange at the refpoint
        myAxis = New ASBaseLibrary.Axis(thisCS.YAxis, refPoint) ' y dirxn from the antisag pt is the rail orientation
        If Not myAxis.IntersectWithBeam(thisRail, myIntPt, 0, True, False) Then Return False
        ' dist from thisPt to rail
        firstDist = refPoint.DistanceTo(myIntPt)
        'check the second flange
        firstPt2.setFrom(refPoint)
        ' Second probe point is refPoint moved dist along the Z axis. Normalizing first makes the
        ' offset exactly dist long, e.g. dist 200 gives a point 200 away.
        ptOffset2.setFrom(thisCS.ZAxis)
        ptOffset2.Normalize()
        ptOffset2.Multiply(dist)
        firstPt2.Add(ptOffset2)
        myAxis = New ASBaseLibrary.Axis(thisCS.YAxis, firstPt2) ' y dirxn from the antisag pt is the rail orientation
        ' This call overwrites myIntPt, so firstDist must be taken before it.
        If Not myAxis.IntersectWithBeam(thisRail, myIntPt, 0, True, False) Then Return False
        ' dist from thisPt to rail
        sndDist = firstPt2.DistanceTo(myIntPt)
        'at EoB check that the diff is < EPS
        If Math.Abs(firstDist - sndDist) < EPS Then
            Return True
        End If
        Return False
    End Function

End Class
