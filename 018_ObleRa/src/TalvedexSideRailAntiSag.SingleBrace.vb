' Builds one diagonal side-rail brace between a bottom and a top rail point, with optional packing
' plates and the bolts that tie it to each rail. The start and end points are first offset along
' X, and the brace angle is checked. A packing plate may then be added at the bottom rail and
' another at the top rail, and each plate also shifts the matching brace end sideways. The brace
' is then created on the final points, trimmed at both ends and bolted: always at the bottom, and
' at the top only in the quarter-mid case. Flags set while adding plates decide whether each bolt
' is countersunk through a plate or plain.
Option Explicit On

Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports System.Math


Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "Create Anti-sag"
    ''' <summary>
    ''' Returns False, and gives the brace a placeholder class and section, when the brace angle is
    ''' outside the allowed range or IsTest is set (neither is checked for eaves); otherwise True.
    ''' The sign of multiFactor picks the side: it sets the direction of both X offsets, the role
    ''' name and which left or right fixing settings are read.
    ''' </summary>
    Private Function CreateSingleTalvedexBrace(ByVal multiFactor As Double, ByVal settingOut As Double, ByVal BottomPoint As Point3d, ByVal TopPoint As Point3d, ByVal strutType As String, ByVal IsQuarterMid As Boolean, ByVal bottomRail As StraightBeam, ByVal topRail As StraightBeam, ByVal forEaves As Boolean, ByVal IsTest As Boolean) As Boolean
        Dim spp As StraightBeam = Nothing
        Dim spcp As StraightBeam = Nothing
        Dim CSD As Boolean = True
        ' Sideways offset applied to a brace end when a packing plate is placed there; the plate
        ' itself sits at half of it.
        Dim val As Double = 6
        ' Working copy of the system axes; only further copies of it are rotated, so TempC1 stays
        ' the unrotated reference for every later placement.
        Dim TempC1 As New CS3d
        TempC1.setFrom(SystemCS)

        ' The two sides get distinct role names: the non-negative side appends m_RowCount twice.
        If multiFactor < 0 Then
            m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(DiagonalBraceRoleName & "#2" & m_RailCount & m_RowCount, CType(203, eClassType), False)
            RoofAntiSagBase1.EnableBeamAttributes(m_DiagonalBraceRole)
        Else
            m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(DiagonalBraceRoleName & "#2" & m_RailCount & m_RowCount & m_RowCount, CType(203, eClassType), False)
            RoofAntiSagBase1.EnableBeamAttributes(m_DiagonalBraceRole)
        End If
        Dim braceRole As Role = m_DiagonalBraceRole

        ' Start point is BottomPoint moved along X by HolesPitch_X times multiFactor, e.g. pitch
        ' 50 and factor -1 moves it 50 toward -X.
        Dim bPoint As New Vector3d
        bPoint.setFrom(TempC1.XAxis)
        bPoint.Normalize()
        bPoint.Multiply(m_StrutData.HolesPitch_X * multiFactor)

        Dim PointStart As New Point3d
        PointStart.setFrom(BottomPoint)
        PointStart.Add(bPoint)

        '------for this sag position----'
        bPoint.Normalize()
        ' After Normalize, bPoint is a unit vector carrying the sign of multiFactor, so each
        ' length below lands on the same side as the start offset. In the quarter-mid case the end
        ' goes settingOut minus one pitch out, e.g. settingOut 300, pitch 50 and factor 1 give a
        ' start at +50 and an end at +250.
        If (IsQuarterMid = True) Then
            bPoint.Multiply(settingOut - m_StrutData.HolesPitch_X)
        Else
            If multiFactor < 0 Then
                ' Standard cleats subtract half a pitch, non-standard ones subtract the configured
                ' bolt X position for this side, and firewall cleats subtract a fixed 67.
                If (SideDiagonalBraceTopFixingLeft = "RailCleatStandard") Then
                    'this is the Standard position of the rail-cleat
                    'at this case we want the diagonal-brace to intersect the rail-cleat
                    bPoint.Multiply(settingOut - m_StrutData.HolesPitch_X / 2)
                ElseIf (SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard") Then
                    bPoint.Multiply(settingOut - SideDiagonalBraceBoltPositionXLeft)
                ElseIf (SideDiagonalBraceTopFixingLeft = "RailCleatFirewall") Then
                    bPoint.Multiply(settingOut - 67)
                End If

            Else
                If (SideDiagonalBraceTopFixingRight = "RailCleatStandard") Then
                    'this is the Standard position of the rail-cleat
                    'at this case we want the diagonal-brace to intersect the rail-cleat
                    bPoint.Multiply(settingOut - m_StrutData.HolesPitch_X / 2)
                ElseIf (SideDiagonalBraceTopFixingRight = "RailCleatNonStandard") Then
                    bPoint.Multiply(settingOut - SideDiagonalBraceBoltPositionXRight)
                ElseIf (SideDiagonalBraceTopFixingRight = "RailCleatFirewall") Then
                    bPoint.Multiply(settingOut - 67)
                End If
            End If

        End If

        Dim PointEnd As New Point3d
        PointEnd.setFrom(TopPoint)
        PointEnd.Add(bPoint)

        Dim Angle As Double = 0
        Dim sc As String = m_DiagonalBrace.ClassName
        Dim sn As String = m_DiagonalBrace.SectionName
        If (forEaves) = False Then
            ' Angle between the brace and the X axis in degrees, folded into 0 to 90 (e.g. 120
            ' becomes 60) so both lean directions are compared with the same limits.
            bPoint = PointEnd.Subtract(PointStart)
            Angle = bPoint.GetAngle(SystemCS.XAxis)
            Angle = Angle * 180 / PI
            If Angle > 90 Then
                Angle = 180 - Angle
            End If

            ' Out-of-range or test braces are still built, but with the placeholder class and
            ' section, and the function reports False.
            If Angle < MinAngleOfDiagonalBrace OrElse Angle > MaxAngleOfDiagonalBrace Then
                CSD = False
                sc = "Talvedex Purlin Cleat"
                sn = "MET-Unavailable"
            ElseIf IsTest = True Then
                CSD = False
                sc = "Talvedex Purlin Cleat"
                sn = "MET-Unavailable"
            End If

        End If

        Dim tempCS As New CS3d
        Dim b As Boolean = False
        Dim tmpBol As Boolean = False
        ' Bolt role shared by the countersunk bolts that pass through a packing plate; plain bolts
        ' use m_BoltsRole instead.
        Dim Brole As AstSTEELAUTOMATIONLib.Role = ConstructionHelpers.ConstructRole("Bolt#99", CType(406, eClassType), False)
        RoofAntiSagBase1.EnableBoltAttributes(Brole)
        Dim TempP As New Point3d
        Dim Temp_Point As New Point3d
        'Brace DB-
        If (m_RailCount = 0) AndAlso (IsCSection) Then
            ' Bottom packing plate, only on the first rail of a C section whose web is flush at
            ' the bottom. If CheckRailFlange returns True the plate is skipped, tmpBol stays False
            ' and the bottom bolt is the plain one.
            If (SideRailFlushWeb = "Both") OrElse (SideRailFlushWeb = "Bottom") Then
                If (CheckRailFlange(TempC1, bottomRail, TopPoint, RailData.Height - (RailData.GaugeLine1 + m_DiagonalBrace.OffsetZ), 3) = True) Then
                    GoTo Here
                End If

                ' Moving PointStart by val along Y shifts the brace start itself, so the brace and
                ' its bottom bolt are both placed off the plate.
                bPoint.setFrom(TempC1.YAxis)
                bPoint.Normalize()
                bPoint.Multiply(val)
                PointStart.Add(bPoint)

                TempP.setFrom(PointStart)
                Temp_Point.setFrom(PointStart)

                ' Plate ends: with gauge G2 both first drop G2/2 along -Z, then move (G2+60)/2
                ' apart, e.g. G2=100 gives ends at -130 and +30 from PointStart, a plate G2+60
                ' long centred at -G2/2.
                bPoint.setFrom(SystemCS.ZAxis)
                bPoint.Normalize()
                bPoint.Multiply(RailData.GaugeLine2 / -2)
                TempP.Add(bPoint)
                Temp_Point.Add(bPoint)

                bPoint.Normalize()
                bPoint.Multiply((RailData.GaugeLine2 + 60) / 2)

                TempP.Add(bPoint)

                'second plate
                bPoint.Multiply(-1)
                Temp_Point.Add(bPoint)

                ' Half of val back along Y puts the plate midway between the rail and the shifted
                ' brace start.
                bPoint.setFrom(TempC1.YAxis)
                bPoint.Normalize()
                bPoint.Multiply(val / -2)
                TempP.Add(bPoint)
                Temp_Point.Add(bPoint)

                tempCS.setFrom(TempC1)
                tempCS.RotateCSAroundY(PI / 2)
                tempCS.RotateCSAroundX(PI / 2)

                m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#10" & m_RailCount & m_RowCount, CType(203, eClassType), False)
                RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)
                ' The plate uses the strut's ridge cleat class and section; spp is later connected
                ' by the bottom bolt, so it must exist whenever tmpBol is True.
                spp = ThisJoint.CreateStraightBeam(m_StrutData.RidgeCleatClassName, m_StrutData.RidgeCleatSectionName, m_PackingPlateRole, TempP, Temp_Point, tempCS)
                spp.Material = PackingPlateMaterial
                spp.Coating = PackingPlateCoating
                spp.Denotation = PackingPlateName
                spp.Note = PackingPlateOthers
                If PackingPlateCommodity <> "" Then
                    spp.ItemNumber = PackingPlateCommodity
                End If
                ResultObjects.Add(spp)
                tmpBol = True
            End If
        End If

Here:
        'Brace DB+
        If (IsQuarterMid = True) AndAlso (m_RailCount = (NumberOfRails - 2)) AndAlso (IsCSection) Then
            ' Top packing plate mirrors the bottom one, for the quarter-mid brace on the
            ' second-to-last rail when the web is flush at the top. Eaves beams with an eaves
            ' hanger strut skip it, as does a True from CheckRailFlange against the top rail.
            If (SideRailFlushWeb = "Both") OrElse (SideRailFlushWeb = "Top") Then
                If (IsEavesBeam) AndAlso (EavesHangerStrut = True) Then
                    GoTo There
                End If
                If (CheckRailFlange(TempC1, topRail, BottomPoint, RailData.Height - (RailData.GaugeLine1 + m_DiagonalBrace.OffsetZ), 3) = True) Then

                    GoTo There
                End If

                ' PointEnd moves the opposite way along Y (-val), and the plate is pulled back by
                ' +val/2, mirroring the bottom offsets.
                bPoint.setFrom(TempC1.YAxis)
                bPoint.Normalize()
                bPoint.Multiply(-val)
                PointEnd.Add(bPoint)

                TempP.setFrom(PointEnd)
                Temp_Point.setFrom(PointEnd)

                bPoint.setFrom(SystemCS.ZAxis)
                bPoint.Normalize()
                bPoint.Multiply(RailData.GaugeLine2 / -2)
                TempP.Add(bPoint)
                Temp_Point.Add(bPoint)

                bPoint.Normalize()
                bPoint.Multiply((RailData.GaugeLine2 + 60) / 2)

                TempP.Add(bPoint)

                'second plate
                bPoint.Multiply(-1)
                Temp_Point.Add(bPoint)

                bPoint.setFrom(TempC1.YAxis)
                bPoint.Normalize()
                bPoint.Multiply(val / 2)
                TempP.Add(bPoint)
                Temp_Point.Add(bPoint)

                tempCS.setFrom(TempC1)
                tempCS.RotateCSAroundY(PI / 2)
                tempCS.RotateCSAroundX(PI / 2)

                ' Appending m_RowCount twice keeps this plate's role name apart from the bottom
                ' plate's.
                m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#10" & m_RailCount & m_RowCount & m_RowCount, CType(203, eClassType), False)
                RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)
                spcp = ThisJoint.CreateStraightBeam(m_StrutData.RidgeCleatClassName, m_StrutData.RidgeCleatSectionName, m_PackingPlateRole, TempP, Temp_Point, tempCS)
                spcp.Material = PackingPlateMaterial
                spcp.Coating = PackingPlateCoating
                spcp.Denotation = PackingPlateName
                spcp.Note = PackingPlateOthers
                If PackingPlateCommodity <> "" Then
                    spcp.ItemNumber = PackingPlateCommodity
                End If
                ResultObjects.Add(spcp)
                b = True
            End If
        End If

There:

        ' The brace is created only after both plate blocks because they may have moved PointStart
        ' and PointEnd.
        Dim Brace As StraightBeam = ThisJoint.CreateStraightBeam(sc, sn, braceRole, PointStart, PointEnd, TempC1)
        Brace.Material = DiagonalBraceMaterial
        Brace.Coating = DiagonalBraceCoating
        Brace.Denotation = DiagonalBraceName
        Brace.Note = DiagonalBraceOthers
        If DiagonalBraceCommodity <> "" Then
            Brace.ItemNumber = DiagonalBraceCommodity
        End If
        Brace.IsMainPart = True
        Brace.MainPartPrefix = DiagonalBracePrefix
        Brace.Assembly = LotOrPhase
        ResultObjects.Add(Brace)

        'DB-  and Cr3-
        Dim DbMinusCutPlane As New plane
        Dim DbMinusCutPoint As New Point3d
        ' Start cut plane lies ShortenAtStart along the brace from PointStart, with its normal
        ' pointing toward the end, and is attached to beam end 1.
        bPoint.setFrom(PointEnd.Subtract(PointStart))
        bPoint.Normalize()
        bPoint.Multiply(m_DiagonalBrace.ShortenAtStart)
        DbMinusCutPoint.setFrom(PointStart)
        DbMinusCutPoint.Add(bPoint)
        DbMinusCutPlane.CreateFromPointAndNormal(DbMinusCutPoint, bPoint)
        Dim beamShortening1 As BeamShortening = Brace.addBeamShortening(CType(1, eBeamEnd), DbMinusCutPlane)
        ResultObjects.Add(beamShortening1)

        'DB+ and Cr1-
        bPoint.setFrom(PointEnd.Subtract(PointStart))
        ' End cut plane lies ShortenAtEnd back from PointEnd, with its normal pointing toward the
        ' start, and is attached to beam end 2.
        bPoint.Normalize()
        bPoint.Multiply(m_DiagonalBrace.ShortenAtEnd * -1)
        DbMinusCutPoint.setFrom(PointEnd)
        DbMinusCutPoint.Add(bPoint)
        DbMinusCutPlane.CreateFromPointAndNormal(DbMinusCutPoint, bPoint)
        Dim beamShortening2 As BeamShortening = Brace.addBeamShortening(CType(2, eBeamEnd), DbMinusCutPlane)
        ResultObjects.Add(beamShortening2)

        ' A top bolt is made only for quarter-mid braces; otherwise the brace is tied only at the
        ' bottom rail.
        If (IsQuarterMid = True) Then
            DbMinusCutPoint.setFrom(PointEnd)
            tempCS.setFrom(TempC1)
            tempCS.Origin = DbMinusCutPoint
            ' Bolt axes at PointEnd turn -PI/2 about X, opposite to the bottom bolt's +PI/2.
            tempCS.RotateCSAroundX(-PI / 2)
            If b Then
                ' With a top plate the bolt moves G2/2 along local Y and is countersunk with the
                ' shared plate role, joining brace, top rail and plate; GaugeLine2 and the counts
                ' 1 and 2 go where the plain bolt passes 0, 0, 1, 1.
                bPoint.Create(0, RailData.GaugeLine2 / 2, 0)
                tempCS.TranslateCS(bPoint)
                Dim bb1 As Bolt = ThisJoint.CreateBoltInfinitMid(Brole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, m_DiagonalBrace.BoltsDiameter, tempCS)
                bb1.AssemblyLocation = CType(0, eAssembleLocation)
                bb1.BoltSet = BoltsAssembly
                bb1.SetHoleTolerance(2, True)
                bb1.BindingLengthAddition = 6
                Dim obArr As AstObjectsArr = ThisJoint.CreateObjectsArray
                obArr.Add(Brace)
                obArr.Add(topRail)
                obArr.Add(spcp)
                bb1.Connect(obArr, CType(0, eAssembleLocation))
                ResultObjects.Add(bb1)
                Dim HoleDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
                ' Rail hole is type 6 with head diameter 2d and sunk depth (2d - d - 2)/2 = (d -
                ' 2)/2, e.g. d=12 gives 24 and 5.
                HoleDef.HoleType = CType(6, eHoleType)
                HoleDef.HoleTolerance = 2
                HoleDef.HoleHeadDiameter = m_DiagonalBrace.BoltsDiameter * 2
                HoleDef.HoleSunkDepth = (m_DiagonalBrace.BoltsDiameter * 2 - m_DiagonalBrace.BoltsDiameter - 2) / 2
                HoleDef.HoleAlpha_e = 90
                bb1.ChangeHole(topRail, HoleDef)
                HoleDef.HoleType = CType(1, eHoleType)
                ' Plate hole becomes type 1 with tolerance 32 - d, e.g. 20 for d=12, so diameter
                ' plus tolerance always sums to 32.
                HoleDef.HoleTolerance = 32 - m_DiagonalBrace.BoltsDiameter
                bb1.ChangeHole(spcp, HoleDef)
            Else
                ' Without a top plate, a plain bolt of BoltsType joins just the brace and the top
                ' rail.
                Dim bb1 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, tempCS)
                bb1.AssemblyLocation = CType(0, eAssembleLocation)
                bb1.BoltSet = BoltsAssembly
                bb1.SetHoleTolerance(2, True)
                bb1.BindingLengthAddition = 6
                Dim obArr As AstObjectsArr = ThisJoint.CreateObjectsArray
                obArr.Add(Brace)
                obArr.Add(topRail)
                bb1.Connect(obArr, CType(0, eAssembleLocation))
                ResultObjects.Add(bb1)
            End If
        End If

        ' The bottom bolt is always placed at PointStart, including any plate shift, with axes
        ' turned +PI/2 about X.
        DbMinusCutPoint.setFrom(PointStart)
        tempCS.setFrom(TempC1)
        tempCS.Origin = DbMinusCutPoint
        tempCS.RotateCSAroundX(PI / 2)
        ' tmpBol is True only if the bottom plate was made, so spp is set in this branch.
        If (tmpBol = True) Then
            'change the location of the bolt to the right place at the bottom web
            bPoint.Create(0, RailData.GaugeLine2 / -2, 0)
            tempCS.TranslateCS(bPoint)
            ' Countersunk bolt joining brace, bottom rail and plate, built with the same arguments
            ' as the top plate bolt.
            Dim bb As Bolt = ThisJoint.CreateBoltInfinitMid(Brole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, m_DiagonalBrace.BoltsDiameter, tempCS)
            bb.AssemblyLocation = CType(0, eAssembleLocation)
            bb.BoltSet = BoltsAssembly
            bb.SetHoleTolerance(2, True)
            bb.BindingLengthAddition = 6
            Dim obArr As AstObjectsArr = ThisJoint.CreateObjectsArray
            obArr.Add(Brace)
            obArr.Add(bottomRail)
            obArr.Add(spp)
            bb.Connect(obArr, CType(0, eAssembleLocation))
            ResultObjects.Add(bb)
            Dim HoleDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter

            ' Same hole rules as the top bolt: countersunk in the rail, enlarged in the plate.
            HoleDef.HoleType = CType(6, eHoleType)
            HoleDef.HoleTolerance = 2
            HoleDef.HoleHeadDiameter = m_DiagonalBrace.BoltsDiameter * 2
            HoleDef.HoleSunkDepth = (m_DiagonalBrace.BoltsDiameter * 2 - m_DiagonalBrace.BoltsDiameter - 2) / 2
            HoleDef.HoleAlpha_e = 90
            bb.ChangeHole(bottomRail, HoleDef)
            HoleDef.HoleType = CType(1, eHoleType)
            HoleDef.HoleTolerance = 32 - m_DiagonalBrace.BoltsDiameter
            bb.ChangeHole(spp, HoleDef)

        Else
            ' Without a bottom plate, a plain bolt of BoltsType joins just the brace and the
            ' bottom rail.
            Dim bb As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, tempCS)
            bb.AssemblyLocation = CType(0, eAssembleLocation)
            bb.BoltSet = BoltsAssembly
            bb.SetHoleTolerance(2, True)
            bb.BindingLengthAddition = 6
            Dim obArr As AstObjectsArr = ThisJoint.CreateObjectsArray
            obArr.Add(Brace)
            obArr.Add(bottomRail)
            bb.Connect(obArr, CType(0, eAssembleLocation))
            ResultObjects.Add(bb)
        End If

        ' CSD is set False only by the angle or test check; plate and bolt creation never change
        ' it.
        Return CSD
    End Function
#End Region

End Class
