' Measures and checks rail flanges by casting rays against a straight beam. GetFlangeWidth casts a
' ray along the SystemCS Y axis to find one hit point, then casts back toward it from 999 units
' further along. It returns the Y distance between the two hits, measured in the SystemCS frame,
' and throws CancelRuleException if either ray misses. CheckRailFlange casts thisCS Y-axis rays
' from two points and reports whether their hit distances agree.
Imports ASBaseLibrary

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "Private Functions"

    Private Function GetFlangeWidth(ByVal CRmember As AstSTEELAUTOMATIONLib.StraightBeam, ByVal BtmRefPoint As DSCGEOMCOMLib.Point3d) As Double
        Dim bIntersects As Boolean

        Dim rayT As New Axis
        rayT.Direction.setFrom(SystemCS.YAxis)
        rayT.Origin.setFrom(BtmRefPoint)

        bIntersects = False
        Dim Linepoint As New DSCGEOMCOMLib.Point3d
        bIntersects = rayT.IntersectWithBeam(CRmember, Linepoint)

        If (Not bIntersects) Then
            Throw New CancelRuleException()
        End If

        Dim TopRefPoint As New DSCGEOMCOMLib.Point3d
        TopRefPoint.setFrom(Linepoint)

        Dim MoveVector As New DSCGEOMCOMLib.Vector3d
        MoveVector.setFrom(SystemCS.YAxis)
        MoveVector.Normalize()
        ' The 999-unit offset puts the return ray's origin beyond the beam along Y, so it hits the
        ' opposite side from the first hit.
        MoveVector.Multiply(999)
        Linepoint.Add(MoveVector)

        MoveVector.Multiply(-1)

        rayT.Direction.setFrom(MoveVector)
        rayT.Origin.setFrom(Linepoint)

        bIntersects = rayT.IntersectWithBeam(CRmember, Linepoint)
        If (Not bIntersects) Then
            Throw New CancelRuleException()
        End If

        ' Mapping both points into the SystemCS frame makes the result a plain y difference. For
        ' example, local y values of 10 and 160 give a width of 150.
        TopRefPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        Linepoint.TransformBy(SystemCS.Matrix3d.Inverse)

        GetFlangeWidth = Linepoint.y - TopRefPoint.y
    End Function

    Private Function CheckRailFlange(ByVal thisCS As DSCGEOMCOMLib.CS3d, ByVal thisRail As AstSTEELAUTOMATIONLib.StraightBeam,
    ByVal refPoint As DSCGEOMCOMLib.Point3d, ByVal dist As Double, Optional ByVal EPS As Double = 3.0) As Boolean

        'kontrola linii na pierwszej półce albo drugiej
        Dim pTmp As New DSCGEOMCOMLib.Point3d
        Dim rayT As Axis

        Dim moveVector As New DSCGEOMCOMLib.Vector3d
        Dim linePoint As New DSCGEOMCOMLib.Point3d

        Dim yDist1 As Double
        yDist1 = 0
        Dim yDist2 As Double
        yDist2 = 0

        rayT = New Axis(thisCS.YAxis, refPoint)
        ' A miss on either ray returns False instead of throwing.
        If (Not rayT.IntersectWithBeam(CType(thisRail, AstSTEELAUTOMATIONLib.IBeam), pTmp)) Then
            CheckRailFlange = False
            Exit Function
        End If
        yDist1 = refPoint.DistanceTo(pTmp)

        linePoint.setFrom(refPoint)
        moveVector.setFrom(thisCS.ZAxis)
        moveVector.Normalize()
        moveVector.Multiply(dist)
        linePoint.Add(moveVector)
        rayT = New Axis(thisCS.YAxis, linePoint)
        If (Not rayT.IntersectWithBeam(CType(thisRail, AstSTEELAUTOMATIONLib.IBeam), pTmp)) Then
            CheckRailFlange = False
            Exit Function
        End If
        yDist2 = linePoint.DistanceTo(pTmp)

        ' For example, distances of 12 and 14 with the default EPS of 3 give True, while 12 and 16
        ' give False.
        If System.Math.Abs(yDist1 - yDist2) < EPS Then
            CheckRailFlange = True
        Else
            CheckRailFlange = False
        End If
    End Function

#End Region
End Class
