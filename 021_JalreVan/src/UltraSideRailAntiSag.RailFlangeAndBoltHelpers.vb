' Geometric helpers for side-rail anti-sag connections that probe rails with axis-to-beam
' intersections, find fasteners at set offsets and measure cleat, sleeve and flange thickness.
' CheckRailFlange and GetFlangeWidth both cast rays along a coordinate system's Y axis and compare
' where they hit the beam. GetRailCleatThickness walks the objects connected to a bolt, taking
' thickness from a cleat plate or a cleat-class beam through GetFlangeWidth, and flags sleeves.
' GetNearestBolt and GetFlangeWidth measure positions in the local frame of the shared SystemCS,
' so results depend on that frame's orientation.
Option Strict Off
Option Explicit On
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports System.Math
Imports DSCGEOMCOMLib
Imports ValsaVel

Partial Public Class UltraSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

    ''' <summary>
    ''' Casts a ray along thisCS Y from refPoint, and another from refPoint shifted dist along
    ''' thisCS Z, then compares the two hit distances. It returns True when they differ by less than
    ''' EPS, so the rail face runs parallel to Z over that span, and False if either ray misses.
    ''' Example: dA = 40 and dB = 42 with EPS 3 gives True, while dB = 45 gives False.
    ''' </summary>
    Private Function CheckRailFlange(ByVal thisCS As CS3d, ByVal thisRail As StraightBeam, ByVal refPoint As Point3d, ByVal dist As Double, Optional ByVal EPS As Double = 3) As Boolean

        Dim dA As Double
        Dim dB As Double

        Dim tempRefPoint As New Point3d
        Dim thisAxis As Axis
        Dim pPoint As Point3d
        Dim tVector As New Vector3d

        pPoint = New Point3d
        thisAxis = New Axis(thisCS.YAxis, refPoint)

        ' tempRefPoint receives the hit point and is reused for the second probe.
        If Not thisAxis.IntersectWithBeam(thisRail, tempRefPoint) Then Return False

        dA = refPoint.DistanceTo(tempRefPoint)

        'Get Point
        pPoint.setFrom(refPoint)
        tVector.setFrom(thisCS.ZAxis)
        ' Normalizing first makes the shift exactly dist model units, whatever the stored axis
        ' length.
        tVector.Normalize()
        tVector.Multiply(dist)
        pPoint.Add(tVector)

        thisAxis = New Axis(thisCS.YAxis, pPoint)
        If Not thisAxis.IntersectWithBeam(thisRail, tempRefPoint) Then Return False

        dB = pPoint.DistanceTo(tempRefPoint)

        If Abs(dA - dB) < EPS Then
            CheckRailFlange = True
        Else
            CheckRailFlange = False
        End If

    End Function

    ''' <summary>
    ''' Returns False for a Nothing bolt. The distance test is strict, so a bolt exactly nDist away
    ''' does not count as near. No return type is declared, so the result is an Object.
    ''' </summary>
    Private Function IsBoltsNearBy(ByVal thisBolt As Bolt, ByVal toPoint As Point3d, ByVal nDist As Double)

        If thisBolt Is Nothing Then
            IsBoltsNearBy = False
            Exit Function
        End If

        If toPoint.DistanceTo(thisBolt.cs.Origin) < nDist Then
            IsBoltsNearBy = True
            Exit Function
        End If

        IsBoltsNearBy = False

    End Function

    Private Function GetRailCleatThickness(ByVal cBolt As Bolt, ByVal basePoint As Point3d, ByRef basePointInSideTheCleat As Boolean, ByRef hasSleeve As Boolean, ByRef sleeveThick As Double) As Double

        ' Outputs are reset first, so a bolt with no cleat or sleeve leaves False, False and 0. If
        ' several cleats are connected, the last one in the array sets rThick and the modeler.
        hasSleeve = False
        sleeveThick = 0
        basePointInSideTheCleat = False

        Dim thisBeam As StraightBeam
        Dim thisModeler As IAstModeler = Nothing
        Dim thisArray As AstObjectsArr
        Dim thisObj As IAstObject
        Dim CleatPlate As Plate
        Dim rThick As Double = 0
        thisArray = ThisJoint.CreateObjectsArray

        thisArray = cBolt.GetConnectedObjects
        Dim btmfaceRef As Point3d

        Dim sectionClass As New String("")
        btmfaceRef = New Point3d
        Dim vec As New Vector3d

        ' The probe start sits 99 units below basePoint along SystemCS Y, so GetFlangeWidth's
        ' upward ray begins outside the cleat.
        btmfaceRef.setFrom(basePoint)
        vec.setFrom(SystemCS.YAxis)
        vec.Normalize()
        vec.Multiply(-99)
        btmfaceRef.Add(vec)

        For Each thisObj In thisArray

            If thisObj.IsKindOf(eClassType.STRAIGHTBEAM_TYPE) Then
                thisBeam = thisObj
                thisBeam.getProfType.getSectionClass("", "", sectionClass)
                ' Section classes must match exactly. Any other class is ignored.
                If sectionClass = "Ultra Purlin Cleat" Then
                    thisModeler = thisBeam.getAstModeler
                    rThick = GetFlangeWidth(thisBeam, btmfaceRef)
                ElseIf sectionClass = "UltraBeam Section Sleeve" Or sectionClass = "UltraZed Sleeve Section" Then
                    sleeveThick = thisBeam.getProfType.getGeometricalData(eProfCommonData.eFlangeThickness)
                    hasSleeve = True
                End If

            ElseIf thisObj.IsKindOf(eClassType.PLATE_TYPE) Then
                CleatPlate = thisObj
                rThick = CleatPlate.Thickness
                thisModeler = CleatPlate.getAstModeler
            End If

        Next

        'Chk basepoint in side the cleat
        If Not thisModeler Is Nothing Then
            ' The containment test uses the axis-aligned world extents of the last cleat found and
            ' is inclusive on every face.
            If Not thisModeler.IsNull Then


                Dim lMaxPoint As New Point3d
                Dim lMinPoint As New Point3d
                Dim gempetryExtents As New Extents

                gempetryExtents = thisModeler.GeomExtens

                lMinPoint = gempetryExtents.MinPoint
                lMaxPoint = gempetryExtents.MaxPoint

                If (lMinPoint.x <= basePoint.x And lMaxPoint.x >= basePoint.x) Then
                    If (lMinPoint.y <= basePoint.y And lMaxPoint.y >= basePoint.y) Then
                        If (lMinPoint.z <= basePoint.z And lMaxPoint.z >= basePoint.z) Then
                            basePointInSideTheCleat = True
                        End If
                    End If
                End If
            End If
        End If

        GetRailCleatThickness = rThick

    End Function


    ''' <summary>
    ''' Finds the first hit going +Y from BtmRefPoint, then restarts 999 units above that hit and
    ''' shoots back down to find the far face. It returns the difference of the two hits' local y.
    ''' Example: hits at local y 10 and 16 give 6. A miss on either ray throws CancelRuleException,
    ''' which stops the rule.
    ''' </summary>
    Private Function GetFlangeWidth(ByVal CRmember As StraightBeam, ByVal BtmRefPoint As Point3d) As Double

        Dim thisAxis As New Axis
        Dim pos As Point3d
        Dim dirVec As Vector3d
        Dim ret As Boolean

        thisAxis.Direction.setFrom(SystemCS.YAxis)
        thisAxis.Origin.setFrom(BtmRefPoint)

        ret = False
        pos = New Point3d

        ret = thisAxis.IntersectWithBeam(CRmember, pos)
        If ret = False Then
            Throw New CancelRuleException
        End If

        Dim btmPos As New Point3d

        btmPos.setFrom(pos)

        dirVec = New Vector3d
        dirVec.setFrom(SystemCS.YAxis)
        dirVec.Normalize()
        dirVec.Multiply(999)
        ' pos is both the first hit and the new ray origin, so the second intersection overwrites
        ' it.
        pos.Add(dirVec)

        dirVec.Multiply(-1)

        thisAxis.Direction.setFrom(dirVec)
        thisAxis.Origin.setFrom(pos)

        ret = thisAxis.IntersectWithBeam(CRmember, pos)
        If ret = False Then
            Throw New CancelRuleException
        End If

        ' Both points go into SystemCS local coordinates, so the width is measured along its Y
        ' axis.
        btmPos.TransformBy(SystemCS.Matrix3d.Inverse)
        pos.TransformBy(SystemCS.Matrix3d.Inverse)


        GetFlangeWidth = pos.y - btmPos.y

    End Function


    ''' <summary>
    ''' Returns the first fastener in connected-object order that matches the offset test, not one
    ''' ranked by distance. A Nothing result means no match was found.
    ''' </summary>
    Private Function GetNearestBolt(ByVal tbeam As StraightBeam, _
                                    ByVal AtDistance As Double, _
                                    Optional ByVal refPoint As Point3d = Nothing, _
                                    Optional ByVal ForEavesBeam As Boolean = False, _
                                    Optional ByVal sbeam As StraightBeam = Nothing, _
                                    Optional ByRef RetBolt2 As Bolt = Nothing, _
                                    Optional ByVal IsRight As Boolean = False) As Bolt

        Dim ResultBolt2 As Bolt = Nothing
        Dim thisAstObjArr As AstObjectsArr
        Dim thisBolt As Bolt
        Dim tempObj As IAstObject

        Dim thisCS As CS3d
        Dim tP As New Point3d

        thisAstObjArr = ThisJoint.CreateObjectsArray

        thisAstObjArr = tbeam.GetConnectedObjects

        'Get Nearest bolt from Beam CS origin
        Dim bCS As CS3d

        ' bCS keeps SystemCS axes but moves its origin to refPoint when one is given, so the x
        ' offsets are measured from that point.
        bCS = New CS3d
        bCS.setFrom(SystemCS)

        If Not refPoint Is Nothing Then
            bCS.Origin = refPoint
        End If

        thisCS = New CS3d

        For Each tempObj In thisAstObjArr

            ' Nails and anchors are treated as bolts too.
            If tempObj.IsKindOf(eClassType.BOLT_TYPE) OrElse _
                           tempObj.IsKindOf(eClassType.NAIL_TYPE) OrElse _
                           tempObj.IsKindOf(eClassType.ANCHOR_TYPE) Then

                thisBolt = tempObj
                tP = thisBolt.cs.Origin

                ' Fasteners whose normal is not parallel to Y, within tolerance 1, are skipped.
                If thisBolt.normal.IsParallelTo(bCS.YAxis, 1) = False Then
                Else

                    tP.TransformBy(bCS.Matrix3d.Inverse)

                    If ForEavesBeam Then

                        'For EAVES of Roof
                        If System.Math.Abs(tP.x + 0) < 1 AndAlso thisBolt.MidPoints.Count = 2 Then
                            If Abs(thisBolt.MidPoints.Item(0).DistanceTo(thisBolt.MidPoints.Item(1)) - (2 * AtDistance)) < 1 Then
                                ResultBolt2 = thisBolt
                                Exit For
                            End If
                        Else
                            ' Off the origin line, the fastener's distance from the origin must be
                            ' within 1 of AtDistance on either side.
                            If Abs(Abs(tP.x) - AtDistance) < 1 AndAlso thisBolt.MidPoints.Count = 2 Then
                                ResultBolt2 = thisBolt
                                Exit For
                            End If
                        End If

                    Else

                        'For WALL of Building
                        If IsRight Then
                            ' For the right-hand wall side the bolt must lie at x ≈ -AtDistance,
                            ' and otherwise at x ≈ +AtDistance.
                            If Abs(tP.x + AtDistance) < 1 Then
                                ResultBolt2 = thisBolt
                                Exit For
                            End If
                        Else
                            If Abs(tP.x - AtDistance) < 1 Then
                                ResultBolt2 = thisBolt
                                Exit For
                            End If
                        End If

                    End If

                End If

            End If

        Next

        ' Only at the eaves is the second beam searched, reporting through RetBolt2. A bolt whose
        ' Id equals the first result is skipped, so RetBolt2 is a different bolt. RetBolt2 is left
        ' unchanged when nothing matches.
        If Not sbeam Is Nothing Then
            If ForEavesBeam Then
                thisAstObjArr = sbeam.GetConnectedObjects

                For Each tempObj In thisAstObjArr

                    If tempObj.IsKindOf(eClassType.BOLT_TYPE) OrElse _
                                   tempObj.IsKindOf(eClassType.NAIL_TYPE) OrElse _
                                   tempObj.IsKindOf(eClassType.ANCHOR_TYPE) Then

                        thisBolt = tempObj
                        tP = CType(thisBolt.cs.Origin, Point3d)

                        If thisBolt.normal.IsParallelTo(bCS.YAxis, 1) = False Then
                        Else

                            tP.TransformBy(bCS.Matrix3d.Inverse)

                            'For EAVES of Roof
                            If Abs(Abs(tP.x) - AtDistance) < 1 AndAlso thisBolt.MidPoints.Count = 2 Then
                                If ResultBolt2 Is Nothing Then
                                    RetBolt2 = thisBolt
                                    Exit For
                                Else
                                    If ResultBolt2.Id = thisBolt.Id Then
                                    Else
                                        RetBolt2 = thisBolt
                                        Exit For
                                    End If
                                End If
                            End If


                        End If

                    End If

                Next

            End If
        End If

        GetNearestBolt = ResultBolt2

    End Function

End Class
