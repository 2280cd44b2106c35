' Builds a column's top hat as a chain of straight beam segments laid end to end along the system
' Y axis, then bolts each side rail, or the eaves beam, to the segment that crosses it. The start
' point comes from casting a line along Y onto the first left side rail at the setting-out
' position. Segments after the first are joined to the one before with a sleeve. A running total
' of segment lengths is then compared with m_RelativeRailDistances to choose the segment for each
' rail, and each rail gets two bolt groups, one for the left rail and one for the right.
Option Explicit On

Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib


Partial Public Class ZenreNiaVCRatColumn
    Inherits VCRAtColumnBase1

    ''' <summary>
    ''' settingOut shifts the whole top hat along the system X axis. tophatData supplies the
    ''' section, hole pitch and bolt diameter. CancelRuleException is thrown when the first left
    ''' rail cannot be hit.
    ''' </summary>
    Private Sub CreateZenreNiaTopHat(ByVal settingOut As Double, ByVal tophatData As ColdRolledStrut)
        Dim leftsidepoint As Point3d
        Dim point1 As Point3d
        Dim point2 As Point3d
        Dim intersectpoint As Point3d
        Dim railpos As Integer
        Dim totalLength As Double
        Dim railnumber As Integer
        Dim leftRailCount As Integer = NumberOfLeftRails
        Dim leftbeamperp As Axis
        Dim findresult As Boolean
        Dim objarr As AstObjectsArr
        Dim objarr1 As AstObjectsArr
        Dim topsidepoint As Point3d
        Dim extruderCS1 As CS3d
        '---original CS
        Dim extruderCS As New CS3d
        Dim tempvect As Vector3d

        ' The working CS is a copy of m_SystemCS whose origin is moved settingOut along X. Its
        ' axes are not changed, so later Y and Z steps point the same way in both systems.
        extruderCS.setFrom(m_SystemCS)
        tempvect = New Vector3d
        point1 = New Point3d

        tempvect.setFrom(extruderCS.XAxis)
        tempvect.Normalize()
        tempvect.Multiply(settingOut)
        point1.setFrom(extruderCS.Origin)
        point1.Add(tempvect)
        extruderCS.Origin = point1

        leftsidepoint = New Point3d
        ' The probe starts far back on -Y, 3 below half the rail height, so that an axis running
        ' along +Y from it reaches the first left rail.
        leftsidepoint.Create(0, -99999, m_RailData.Height / 2 - 3)
        leftsidepoint.TransformBy(extruderCS.Matrix3d)

        leftbeamperp = New Axis
        leftbeamperp.Direction.setFrom(extruderCS.YAxis)
        leftbeamperp.Origin.setFrom(leftsidepoint)
        findresult = False

        'get intersectpoint between tophatleft side and left beam
        intersectpoint = New Point3d
        ' If there is no hit, the whole rule is cancelled rather than placing a top hat with no
        ' anchor.
        findresult = leftbeamperp.IntersectWithBeam(m_LeftSideRails.Item(0), intersectpoint, eBodyContext.kNormal, True, False)
        If findresult = False Then
            Throw New CancelRuleException
        End If
        leftsidepoint.setFrom(intersectpoint)
        'get sidepoint param (bottom)
        tempvect.setFrom(extruderCS.ZAxis)
        tempvect.Normalize()
        tempvect.Multiply(3)
        leftsidepoint.Add(tempvect)
        tempvect.setFrom(extruderCS.YAxis)
        tempvect.Normalize()
        tempvect.Multiply(-TopHatLowerProjection)
        leftsidepoint.Add(tempvect)
        topsidepoint = New Point3d

        point2 = New Point3d
        point2.setFrom(leftsidepoint)
        Dim tophatarr As AstObjectsArr = ThisJoint.CreateObjectsArray
        extruderCS1 = New CS3d

        ' Each segment begins where the previous one ended. For lengths 3000 and 2500, segment 0
        ' spans 0 to 3000 and segment 1 spans 3000 to 5500 from the start point.
        For railpos = m_TopHatLengths.GetLowerBound(0) To m_TopHatLengths.GetUpperBound(0)
            topsidepoint.setFrom(point2)
            tempvect.setFrom(extruderCS.YAxis)
            tempvect.Normalize()
            tempvect.Multiply(m_TopHatLengths(railpos))
            point2.Add(tempvect)
            extruderCS1.setFrom(extruderCS)

            '---rotate the cs z-90's deg
            extruderCS1.RotateCSAroundZ(Math.PI / 2)
            extruderCS1.RotateCSAroundX(-Math.PI / 2)

            ' Appending the position makes each role name unique. For example, railpos 1 gives
            ' TopHatRoleName & "#21" and TopHatSleeveRoleName & "#31".
            m_TopHatRole = ConstructionHelpers.ConstructRole _
               (TopHatRoleName & "#2" & railpos, eClassType.StraightBeamClass, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_TopHatRole)

            m_TopHatSleeveRole = ConstructionHelpers.ConstructRole _
               (TopHatSleeveRoleName & "#3" & railpos, eClassType.StraightBeamClass, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_TopHatSleeveRole)

            Dim tophat As StraightBeam
            tophat = ThisJoint.CreateStraightBeam(tophatData.ClassName,
                                            tophatData.SectionName, m_TopHatRole, topsidepoint, point2, extruderCS1)

            tophat.SetBeamRefAxis(eProfRefAxis.eAuxYZAxis)
            tophat.Material = TopHatMaterial
            tophat.Coating = TopHatCoating
            tophat.Denotation = TopHatName
            tophat.Note = TopHatOthers
            If TopHatCommodity <> "" Then
                tophat.ItemNumber = TopHatCommodity
            End If
            tophat.IsMainPart = True
            tophat.MainPartPrefix = TopHatPrefix
            tophat.Assembly = LotOrPhase

            m_ResultObjects.Add(tophat)
            tophatarr.Add(tophat)
            ' tophatarr is filled in the same order as the loop, so the previous segment is at
            ' railpos - 1.
            If railpos > m_TopHatLengths.GetLowerBound(0) Then
                CreateZenreNiaTopHatSleeve(tophatarr.Item(railpos - 1), tophat, tophatData)
            End If
        Next

        'replace with addition of tophat length
        Dim optrail(m_TopHatLengths.GetUpperBound(0)) As Double
        railnumber = 0
        ' optrail holds the running end distance of each segment. Lengths 3000 and 2500 give 3000
        ' and 5500.
        For railpos = m_TopHatLengths.GetLowerBound(0) To m_TopHatLengths.GetUpperBound(0)
            For railnumber = 0 To railpos
                optrail(railpos) = optrail(railpos) + m_TopHatLengths(railnumber)
            Next
        Next

        ' Each branch below normalises tempvect before scaling it, which clears the length left
        ' from the previous rail.
        tempvect.setFrom(m_SystemCS.YAxis)

        extruderCS1.setFrom(m_SystemCS)

        ' For leftRailCount 4 the loop visits rails 0 to 3. With an eaves beam it adds pass 4 for
        ' that beam.
        totalLength = leftRailCount - 1
        If IsEavesBeam Then
            totalLength = leftRailCount
        End If

        For railnumber = 0 To totalLength
            point1.setFrom(leftsidepoint)

            objarr = ThisJoint.CreateObjectsArray()
            objarr1 = ThisJoint.CreateObjectsArray()

            Dim railthickness As Double
            railthickness = 0
            Dim tempv As Vector3d
            Dim temppoint As Point3d
            temppoint = New Point3d
            tempv = New Vector3d
            ' For the first rail, the flange is measured at a probe 3 below the start point.
            ' Adding half the flange plus TopHatLowerProjection undoes the earlier step back and
            ' lands at the rail's mid-flange.
            If railnumber < 1 Then
                temppoint.setFrom(leftsidepoint)
                tempv.setFrom(m_SystemCS.ZAxis)
                tempv.Normalize()
                tempv.Multiply(-3)
                temppoint.Add(tempv)
                railthickness = GetFlangeWidth(m_LeftSideRails.Item(railnumber), temppoint)
                tempvect.Normalize()

                tempvect.Multiply(railthickness / 2 + TopHatLowerProjection)
                point1.Add(tempvect)
                extruderCS1.Origin = point1
                objarr.Add(m_LeftSideRails.Item(railnumber))
                objarr1.Add(m_RightSideRails.Item(railnumber))
                objarr.Add(tophatarr.Item(0))
                objarr1.Add(tophatarr.Item(0))

            ElseIf railnumber = leftRailCount AndAlso IsEavesBeam Then
                'calculate height for eaves beam
                tempvect.Normalize()
                ' The eaves beam position is the last rail distance, less the upper projection,
                ' less the beam height that is not taken up by its two gauge lines. It is bolted
                ' to the last segment.
                tempvect.Multiply(m_RelativeRailDistances(railnumber - 1) - TopHatUpperProjection - (m_EavesBraceData.EavesBeamHeight - m_EavesBraceData.EavesBeamGaugeLine1 - m_EavesBraceData.EavesBeamGaugeLine2))
                point1.Add(tempvect)
                extruderCS1.Origin = point1
                objarr = ThisJoint.CreateObjectsArray()
                objarr1 = ThisJoint.CreateObjectsArray()
                objarr.Add(m_LeftEavesBeam)
                objarr1.Add(m_RightEavesBeam)
                objarr.Add(tophatarr.Item(tophatarr.Count - 1))
                objarr1.Add(tophatarr.Item(tophatarr.Count - 1))
            ElseIf railnumber = leftRailCount - 1 AndAlso Not IsEavesBeam Then
                temppoint.setFrom(leftsidepoint)
                tempv.setFrom(m_SystemCS.ZAxis)
                tempv.Normalize()
                tempv.Multiply(-3)
                temppoint.Add(tempv)
                railthickness = GetFlangeWidth(m_LeftSideRails.Item(railnumber), temppoint)

                tempvect.Normalize()
                tempvect.Multiply(m_RelativeRailDistances(railnumber - 1) - TopHatUpperProjection - railthickness / 2)
                point1.Add(tempvect)
                extruderCS1.Origin = point1
                objarr.Add(m_LeftSideRails.Item(railnumber))
                objarr1.Add(m_RightSideRails.Item(railnumber))
                objarr.Add(tophatarr.Item(tophatarr.Count - 1))
                objarr1.Add(tophatarr.Item(tophatarr.Count - 1))
            Else
                ' A middle rail is bolted to the first segment whose end lies past the rail. A
                ' distance of 3200 with totals 3000 and 5500 picks segment 1. If no total is
                ' larger, only the rail goes in the list.
                tempvect.Normalize()
                tempvect.Multiply(m_RelativeRailDistances(railnumber - 1))
                point1.Add(tempvect)
                extruderCS1.Origin = point1
                objarr.Add(m_LeftSideRails.Item(railnumber))
                objarr1.Add(m_RightSideRails.Item(railnumber))

                For railpos = 0 To optrail.GetUpperBound(0)
                    If m_RelativeRailDistances(railnumber - 1) < optrail(railpos) Then
                        objarr.Add(tophatarr.Item(railpos))
                        objarr1.Add(tophatarr.Item(railpos))
                        Exit For
                    End If
                Next

            End If
            ' The two bolt groups sit half a pitch either side of point1 along X. With a pitch of
            ' 100, the origin moves to -50 here, then by +100 to +50.
            Dim boltvector As New Vector3d
            boltvector.Create(tophatData.HolesPitch_X / -2, 0, 0)
            extruderCS1.TranslateCS(boltvector)
            '-----------------------------------------------------------------------------

            Dim boltobject As Bolt
            Dim boltobject2 As Bolt
            ' The first group joins the left rail or eaves beam to its segment.
            boltobject = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade,
                                                           BoltsType, tophatData.HolesPitch_X, 0, 1, 1, tophatData.BoltDiameter, extruderCS1)
            boltobject.AssemblyLocation = eAssembleLocation.eAL_Default

            boltobject.BoltSet = BoltsAssembly
            boltobject.SetHoleTolerance(2, True)
            boltobject.Connect(objarr, eAssembleLocation.eAL_Default)
            m_ResultObjects.Add(boltobject)
            boltvector.Multiply(-2)
            extruderCS1.TranslateCS(boltvector)

            ' The second group, one pitch further along X, joins the right-side member to the same
            ' segment.
            boltobject2 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade,
                                                         BoltsType, tophatData.HolesPitch_X, 0, 1, 1, tophatData.BoltDiameter, extruderCS1)
            boltobject2.AssemblyLocation = eAssembleLocation.eAL_Default

            boltobject2.BoltSet = BoltsAssembly
            boltobject2.SetHoleTolerance(2, True)
            boltobject2.Connect(objarr1, eAssembleLocation.eAL_Default)
            m_ResultObjects.Add(boltobject2)
        Next

    End Sub

End Class
