' Builds one eaves or ridge brace inside a roof anti-sag joint. The brace has a bottom cleat
' bolted to the web of the eaves (or ridge eaves) beam, a brace member rising to the first or last
' purlin, a top cleat bolted to that purlin, and one weld joining the brace and both cleats. A
' local frame derived from the beam and the set-out position drives every placement, and the same
' point, vector and frame variables are reassigned from step to step, so each later position
' depends on the order of the earlier steps. When a cleat already exists on the beam web, its bolt
' and possibly the cleat itself are reused instead of new parts being created. Created parts are
' appended to ResultObjects, and a failed ray intersection or a missing cleat bolt aborts with
' CancelRuleException.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports DSCPROFILESACCESSCOMLib

Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "GENERATE BRACES"

    ''' <summary>
    ''' SettingOut is the distance along SystemCS X at which the brace is placed. IsRidge selects
    ''' RidgeEavesBeam and the last purlin instead of EavesBeam and the first purlin, and reverses
    ''' several offsets. A non-null existingCleat marks a strut already found on the web. strutType
    ''' "SA" and "SB" change the top cleat length and whether an existing purlin bolt is reused.
    ''' eBrace supplies the dimensions and is only read here.
    ''' </summary>
    Private Sub CreateTalvedexEavesBrace(ByVal SettingOut As Double, ByRef eBrace As EavesBrace, Optional ByVal IsRidge As Boolean = False, Optional ByVal IsHotRolled As Boolean = False, Optional ByVal existingCleat As StraightBeam = Nothing, Optional ByVal strutType As String = "")

        Dim x As Point3d = New Point3d
        Dim y As Point3d = New Point3d

        Dim ResultBolts As AstObjectsArr
        Dim boltID As String
        ' Beam whose web receives the bottom cleat; beamCS and every bottom-end offset below are
        ' derived from it.
        Dim m_EavesBeam As StraightBeam

        'EAVES , RIDGE
        If IsRidge = True Then
            m_EavesBeam = Me.RidgeEavesBeam
        Else
            m_EavesBeam = Me.EavesBeam
        End If

        Dim bStrutFoundAtWeb As Boolean = False
        Dim equalCleats As Boolean = False



        Dim outStraightBeamCleat As StraightBeam

        Dim refrenceCS As CS3d = New CS3d
        refrenceCS.setFrom(m_EavesBeam.getSysCSStart())

        ' An existing cleat whose start X axis is not parallel to the beam's X axis sets
        ' equalCleats, which later makes that cleat serve as the bottom cleat instead of a new one
        ' being created.
        If Not existingCleat Is Nothing Then
            bStrutFoundAtWeb = True
            If Not existingCleat.getSysCSStart().XAxis.IsParallelWith(refrenceCS.XAxis) Then
                equalCleats = True
            End If
        End If

        Dim pointPointerCS3 As Point3d
        Dim vectorP As Vector3d
        Dim CS As CS3d
        ' CS is SystemCS with its origin moved SettingOut along its own X axis and its axes
        ' unchanged; for example SettingOut 1500 shifts the origin 1500 along X. It is reused for
        ' the purlin ray and the weld.
        CS = New CS3d
        CS.setFrom(Me.SystemCS)
        vectorP = New Vector3d
        pointPointerCS3 = New Point3d
        vectorP.setFrom(CS.XAxis)
        vectorP.Normalize()
        vectorP.Multiply(SettingOut)
        pointPointerCS3.setFrom(CS.Origin)
        pointPointerCS3.Add(vectorP)
        CS.Origin = pointPointerCS3
        Dim webPlane As Plane
        webPlane = New Plane
        Dim beamCS As CS3d
        beamCS = New CS3d
        ' The beam's start frame gets its origin moved to the set-out point and its X and Y
        ' replaced by CS axes projected onto the plane normal to the beam's original Z. Z is then
        ' rebuilt as X cross Y, keeping the frame right-handed.
        beamCS = m_EavesBeam.getSysCSStart()
        pointPointerCS3.setFrom(CS.Origin)
        beamCS.Origin = pointPointerCS3
        vectorP.setFrom(CS.XAxis)
        webPlane.CreateFromPointAndNormal(CS.Origin, beamCS.ZAxis)
        vectorP.Project(webPlane)
        vectorP.Normalize()
        beamCS.XAxis = vectorP

        vectorP.setFrom(CS.YAxis)
        vectorP.Project(webPlane)
        vectorP.Normalize()
        beamCS.YAxis = vectorP

        vectorP = beamCS.XAxis.CrossProduct(beamCS.YAxis)
        vectorP.Normalize()
        beamCS.ZAxis = vectorP
        'CS CORECTION
        m_EavesBeam.getRefAxisWCS(eProfRefAxis.REFAXIS_BOTTOM_MID, pointPointerCS3, vectorP)
        webPlane.CreateFromPointAndNormal(CS.Origin, CS.XAxis)
        pointPointerCS3.orthoProject(webPlane)
        beamCS.Origin = pointPointerCS3
        If IsRidge Then
            beamCS.RotateCSAroundZ(Math.PI)
        End If
        'INNER POINTS COMPUTING
        Dim PackBoltPoint1 As Point3d = New Point3d
        Dim PackBoltPoint2 As Point3d = New Point3d

        ' minHight is the extra stand-off between the web face and the bottom cleat: the packing
        ' plate height, the gap taken by an existing cleat, or zero.
        Dim minHight As Double
        minHight = 0
        Dim ThisStrutObjectsArr As AstObjectsArr
        ThisStrutObjectsArr = ThisJoint.CreateObjectsArray()

        Dim PBoltX As StraightBeam
        If IsHotRolled = False AndAlso bStrutFoundAtWeb = False AndAlso EavesBeamCSKbolt Then
            'PACKPLATE CODE
            PackBoltPoint1.setFrom(beamCS.Origin)
            vectorP.setFrom(beamCS.YAxis)
            vectorP.Normalize()
            vectorP.Multiply(eBrace.EavesBeamThickness)
            PackBoltPoint1.Add(vectorP)
            vectorP.setFrom(beamCS.ZAxis)
            vectorP.Normalize()
            vectorP.Multiply(eBrace.EavesBeamGaugeLine1 - eBrace.PackingPlateEndDist)
            PackBoltPoint1.Add(vectorP)

            PackBoltPoint2.setFrom(PackBoltPoint1)
            vectorP.setFrom(beamCS.ZAxis)
            vectorP.Normalize()
            vectorP.Multiply(eBrace.EavesBeamGaugeLine2 + 2 * eBrace.PackingPlateEndDist)
            PackBoltPoint2.Add(vectorP)

            Dim packingPlateCS As CS3d = New CS3d
            packingPlateCS.setFrom(beamCS)
            packingPlateCS.RotateCSAroundX(Math.PI / 2)
            Dim packingPlateRole As Role

            packingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#20", eClassType.Tube, False)
            RoofAntiSagBase1.EnableBeamAttributes(packingPlateRole)
            PBoltX = ThisJoint.CreateStraightBeam(eBrace.PpClassName, eBrace.PpSectionName, packingPlateRole, PackBoltPoint1, PackBoltPoint2, packingPlateCS)
            PBoltX.refAxis = CType(1, eProfRefAxis)

            PBoltX.Material = PackingPlateMaterial
            PBoltX.Coating = PackingPlateCoating
            PBoltX.Denotation = PackingPlateName
            PBoltX.Note = PackingPlateOthers
            If PackingPlateCommodity <> "" Then
                PBoltX.ItemNumber = PackingPlateCommodity
            End If
            ResultObjects.Add(PBoltX)
            ' The plate height pushes the bottom cleat away from the web by the same amount in the
            ' offsets below.
            minHight = PBoltX.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROF_Height)
        Else
            ' The existing cleat's start point is expressed in beamCS local coordinates; its
            ' distance along Y minus the web thickness is the stand-off, for example |-25| - 2 =
            ' 23.
            If bStrutFoundAtWeb = True Then
                PackBoltPoint1 = existingCleat.StartPoint
                PackBoltPoint1.TransformBy(beamCS.Matrix3d.Inverse())
                minHight = PackBoltPoint1.y
                minHight = Math.Abs(minHight)
                minHight = minHight - eBrace.EavesBeamThickness
            End If

        End If

        ' Parts to be clamped by the web bolt: the beam first, then the new bottom cleat and the
        ' packing plate when they are created.
        ThisStrutObjectsArr.Add(m_EavesBeam)

        Dim EavesBeamFace As New Axis
        Dim bracePosition As Point3d = New Point3d
        Dim foundIntersect As Boolean = False


        refrenceCS.setFrom(beamCS)

        ' For hot-rolled beams, a ray starts far out on beamCS +Y at half the profile height and
        ' points back along -Y, so its first hit is on the beam face. That hit becomes the bolt
        ' and cleat position.
        If IsHotRolled = True Then
            refrenceCS.RotateCSAroundX(Math.PI)
            pointPointerCS3.Create(0, 99999, m_EavesBeam.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROF_Height) / 2)
            pointPointerCS3.TransformBy(beamCS.Matrix3d)
            EavesBeamFace.Direction.setFrom(beamCS.YAxis)
            EavesBeamFace.Direction.Multiply(-1)
            EavesBeamFace.Origin.setFrom(pointPointerCS3)
            foundIntersect = EavesBeamFace.IntersectWithBeam(m_EavesBeam, bracePosition, eBodyContext.BODY_GLOBAL, True, False)

            If foundIntersect = False Then
                Throw New CancelRuleException
            Else
                refrenceCS.Origin = bracePosition
            End If
        Else
            ' For cold-rolled beams, the bolt group centre lies midway between the gauge lines;
            ' with GaugeLine1 40 and GaugeLine2 70 it is 75 along beamCS Z.
            vectorP.setFrom(beamCS.ZAxis)
            vectorP.Normalize()
            vectorP.Multiply(eBrace.EavesBeamGaugeLine1 + (eBrace.EavesBeamGaugeLine2 / 2))
            pointPointerCS3.setFrom(beamCS.Origin)
            pointPointerCS3.Add(vectorP)
            refrenceCS.Origin = pointPointerCS3
        End If

        'STRUT CLEAT WEB BOLT SECTION
        If EavesBeamCSKbolt AndAlso IsHotRolled = False Then
            boltID = "CSK"
        Else
            boltID = BoltType
        End If

        m_EavesStiffBoltsRole.Attribute(eAttributeCodes.BOLT_ATTRIBUTE_DO_NOT_SPLIT) = 0
        ' A quarter turn about X orients the bolt frame. Hot-rolled beams pass a fixed 86 and the
        ' eaves bolt role; cold-rolled beams pass GaugeLine2 and the stiffener bolt role, matching
        ' the centre computed at GaugeLine1 + GaugeLine2 / 2.
        refrenceCS.RotateCSAroundX(Math.PI / 2)
        Dim stiffBolt As Bolt
        If bStrutFoundAtWeb = False Then
            If IsHotRolled = True Then
                stiffBolt = Me.ThisJoint.CreateBoltInfinitMid(m_EavesBoltsRole, BoltGrade, boltID, 0, 86, 1, 2, eBrace.WebBoltsDiameter, refrenceCS)
            Else
                stiffBolt = Me.ThisJoint.CreateBoltInfinitMid(m_EavesStiffBoltsRole, BoltGrade, boltID, 0, eBrace.EavesBeamGaugeLine2, 1, 2, eBrace.WebBoltsDiameter, refrenceCS)
            End If
            stiffBolt.AssemblyLocation = eAssembleLocation.ASS_LOCATION_AUTOMATIC
            stiffBolt.BoltSet = BoltAssembly
            stiffBolt.SetHoleTolerance(2, True)
            ResultObjects.Add(stiffBolt)
        Else
            ' A strut already on the web supplies its bolt through GetCleatWebBolt; without one
            ' the user is warned and the rule is cancelled. outStraightBeamCleat is set only in
            ' the non-equal case, the only case where it is read.
            If equalCleats = False Then
                stiffBolt = GetCleatWebBolt(existingCleat)
                If stiffBolt Is Nothing Then
                    MsgBox(DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, Me.ApplicationTitle)
                    Throw New CancelRuleException
                End If
                outStraightBeamCleat = existingCleat
            Else
                stiffBolt = GetCleatWebBolt(existingCleat)
                If stiffBolt Is Nothing Then
                    MsgBox(DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, Me.ApplicationTitle)
                    Throw New CancelRuleException
                End If
            End If
        End If
        ' When a new cleat is placed beside a non-equal existing cleat, it is pushed out by that
        ' cleat's base dimension; otherwise the set-out is zero.
        Dim currentStrutSetOut As Double = 0
        refrenceCS.setFrom(beamCS)
        If IsHotRolled = True Then
            refrenceCS.Origin = bracePosition
        Else
            If bStrutFoundAtWeb = True AndAlso equalCleats = False Then
                currentStrutSetOut = outStraightBeamCleat.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROF_Base)
            Else
                currentStrutSetOut = 0
            End If
            ' The cold-rolled cleat centre is the beam origin plus Y times (thickness + minHight +
            ' set-out), plus Z at mid-gauge. For thickness 2, plate height 3 and set-out 0, that
            ' is 5 along Y and 75 along Z. Hot-rolled beams use the face hit instead.
            vectorP.setFrom(refrenceCS.YAxis)
            vectorP.Normalize()
            vectorP.Multiply(eBrace.EavesBeamThickness + minHight + currentStrutSetOut)

            pointPointerCS3.setFrom(refrenceCS.Origin)
            pointPointerCS3.Add(vectorP)
            refrenceCS.Origin = pointPointerCS3
            vectorP.setFrom(refrenceCS.ZAxis)
            vectorP.Normalize()
            vectorP.Multiply(eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
            pointPointerCS3.setFrom(refrenceCS.Origin)
            pointPointerCS3.Add(vectorP)
            refrenceCS.Origin = pointPointerCS3
        End If
        ' x and y are the bottom cleat ends, half of BottomCleatLength on either side of the
        ' centre along beamCS Z; a length of 120 gives ±60.
        x.setFrom(refrenceCS.Origin)
        y.setFrom(refrenceCS.Origin)
        vectorP.setFrom(beamCS.ZAxis)
        vectorP.Normalize()
        vectorP.Multiply(eBrace.BottomCleatLength / 2)

        x.Add(vectorP)
        vectorP.Multiply(-1)
        y.Add(vectorP)


        vectorP.setFrom(beamCS.XAxis)
        vectorP.Normalize()

        ' The role name includes the purlin and row counters; the role is stored in the member for
        ' other code of the class.
        m_EavesBraceCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#4" & m_PurlinCount & m_RowCount, eClassType.Tube, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)

        Dim bottomCleat As StraightBeam = Nothing

        ' Ridge ends move along the half-turned X by +(SetoutDistance + BottomCleatThickness). The
        ' eaves branch moves by the negative amount along the unturned X, so both end up on the
        ' same side relative to SystemCS X.
        If IsRidge = True Then
            vectorP.Multiply(eBrace.SetoutDistance + eBrace.BottomCleatThickness)
            x.Add(vectorP)
            y.Add(vectorP)

            If bStrutFoundAtWeb = True AndAlso equalCleats = False Then

                ' The frame is turned a quarter turn about Y only for creating the ridge cleat,
                ' and is turned back immediately afterwards.
                refrenceCS.RotateCSAroundY(-Math.PI / 2)
                bottomCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, x, y, refrenceCS)
                refrenceCS.RotateCSAroundY(Math.PI / 2)
                bottomCleat.refAxis = eProfRefAxis.REFAXIS_BOTTOM_MID
                bottomCleat.Material = EavesBraceCleatMaterial
                bottomCleat.Coating = EavesBraceCleatCoating
                bottomCleat.Denotation = EavesBraceCleatName
                bottomCleat.Note = EavesBraceCleatOthers
                If EavesBraceCleatCommodity <> "" Then
                    bottomCleat.ItemNumber = EavesBraceCleatCommodity
                End If
                ResultObjects.Add(bottomCleat)
                ThisStrutObjectsArr.Add(bottomCleat)
                If IsHotRolled = False AndAlso bStrutFoundAtWeb = False AndAlso EavesBeamCSKbolt Then
                    ThisStrutObjectsArr.Add(PBoltX)
                End If
                ' The web bolt is connected to the beam, the new cleat and the packing plate when
                ' one was made.
                stiffBolt.Connect(ThisStrutObjectsArr, eAssembleLocation.ASS_LOCATION_AUTOMATIC)
            Else
                If bStrutFoundAtWeb = False Then
                    refrenceCS.RotateCSAroundY(-Math.PI / 2)
                    bottomCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, x, y, refrenceCS)
                    refrenceCS.RotateCSAroundY(Math.PI / 2)
                    bottomCleat.refAxis = eProfRefAxis.REFAXIS_BOTTOM_MID
                    bottomCleat.Material = EavesBraceCleatMaterial
                    bottomCleat.Coating = EavesBraceCleatCoating
                    bottomCleat.Denotation = EavesBraceCleatName
                    bottomCleat.Note = EavesBraceCleatOthers
                    If EavesBraceCleatCommodity <> "" Then
                        bottomCleat.ItemNumber = EavesBraceCleatCommodity
                    End If
                    ResultObjects.Add(bottomCleat)
                    ThisStrutObjectsArr.Add(bottomCleat)
                    If IsHotRolled = False AndAlso bStrutFoundAtWeb = False AndAlso EavesBeamCSKbolt Then
                        ThisStrutObjectsArr.Add(PBoltX)
                    End If
                    stiffBolt.Connect(ThisStrutObjectsArr, eAssembleLocation.ASS_LOCATION_AUTOMATIC)
                Else
                    ' A ridge strut that already has an equal cleat reuses it as the bottom cleat,
                    ' and no bolt connection is added.
                    bottomCleat = existingCleat
                End If
            End If
        Else
            If equalCleats = False Then

                vectorP.Multiply(-1 * (eBrace.SetoutDistance + eBrace.BottomCleatThickness))
                x.Add(vectorP)
                y.Add(vectorP)
                ' Eaves cleats are created with their ends in reverse order (y to x) and without
                ' the extra frame turn used at the ridge.
                bottomCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, y, x, refrenceCS)
                bottomCleat.refAxis = eProfRefAxis.REFAXIS_BOTTOM_MID
                bottomCleat.Material = EavesBraceCleatMaterial
                bottomCleat.Coating = EavesBraceCleatCoating
                bottomCleat.Denotation = EavesBraceCleatName
                bottomCleat.Note = EavesBraceCleatOthers
                If EavesBraceCleatCommodity <> "" Then
                    bottomCleat.ItemNumber = EavesBraceCleatCommodity
                End If
                ResultObjects.Add(bottomCleat)
                ThisStrutObjectsArr.Add(bottomCleat)
                If IsHotRolled = False AndAlso bStrutFoundAtWeb = False AndAlso EavesBeamCSKbolt Then
                    ThisStrutObjectsArr.Add(PBoltX)
                End If
                stiffBolt.Connect(ThisStrutObjectsArr, eAssembleLocation.ASS_LOCATION_AUTOMATIC)
            Else
                If equalCleats = True Then
                    bottomCleat = existingCleat
                End If
            End If
        End If

        ' Countersunk holes go only in the eaves beam: tolerance 2, head diameter twice the bolt
        ' diameter (12 gives 24), sunk depth 7 and angle 90.
        If EavesBeamCSKbolt AndAlso IsHotRolled = False AndAlso bStrutFoundAtWeb = False Then
            Dim stiffBoltHolePar As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()
            stiffBoltHolePar.HoleType = eHoleType.HOLETYPE_COUNTERSUNK_HOLE

            stiffBoltHolePar.HoleTolerance = 2

            stiffBoltHolePar.HoleHeadDiameter = eBrace.WebBoltsDiameter * 2
            stiffBoltHolePar.HoleSunkDepth = 7
            stiffBoltHolePar.HoleAlpha_e = 90

            stiffBolt.ChangeHole(m_EavesBeam, stiffBoltHolePar)
        End If

        If IsHotRolled = False AndAlso bStrutFoundAtWeb = False AndAlso EavesBeamCSKbolt Then
            Dim PackBoltHolePar As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()
            PackBoltHolePar.HoleType = eHoleType.HOLETYPE_OVAL
            ' The plate gets oval holes whose tolerance is the plate hole diameter minus the bolt
            ' diameter; 18 and 12 give 6.
            PackBoltHolePar.HoleTolerance = eBrace.PackingPlateHoleDia - eBrace.WebBoltsDiameter
            stiffBolt.ChangeHole(PBoltX, PackBoltHolePar)
        End If

        ' A ray starts at CS local (0, 999999, GaugeLine1 + GaugeLine2 / 2), in the set-out plane
        ' at purlin mid-gauge, and points along -SystemCS Y. Its hit on the first (eaves) or last
        ' (ridge) purlin replaces bracePosition as the top reference point.
        EavesBeamFace.Direction.setFrom(Me.SystemCS.YAxis)


        pointPointerCS3.Create(0, 999999, Me.PurlinData.GaugeLine1 + Me.PurlinData.GaugeLine2 / 2)
        EavesBeamFace.Direction.Multiply(-1)
        pointPointerCS3.TransformBy(CS.Matrix3d)
        EavesBeamFace.Origin.setFrom(pointPointerCS3)

        If IsRidge = True Then
            foundIntersect = EavesBeamFace.IntersectWithBeam(Me.Purlins(Me.Purlins.Count - 1), bracePosition, eBodyContext.BODY_GLOBAL, True, False)
        Else
            foundIntersect = EavesBeamFace.IntersectWithBeam(Me.Purlins(0), bracePosition, eBodyContext.BODY_GLOBAL, True, False)
        End If
        If foundIntersect = False Then
            Throw New CancelRuleException
        End If

        ' The brace's top end is the purlin hit moved SetoutDistance back along beamCS X. The sign
        ' is reversed for ridges to offset the half-turned frame, matching the cleat shift.
        y.setFrom(bracePosition)
        vectorP.setFrom(beamCS.XAxis)
        vectorP.Normalize()
        vectorP.Multiply(eBrace.SetoutDistance * -1)
        If IsRidge = True Then
            vectorP.Multiply(-1)
        End If
        y.Add(vectorP)

        vectorP.setFrom(Me.SystemCS.YAxis)
        vectorP.Normalize()
        If IsRidge = True Then
            vectorP.Multiply(-1)
        End If

        ' This plane holds the brace's lower end. Hot-rolled beams place it BottomPointOffset off
        ' the face hit. Cold-rolled beams place it at thickness + offset + set-out + minHight
        ' above the beam origin. Its normal is beamCS Y.
        vectorP.setFrom(beamCS.YAxis)
        vectorP.Normalize()
        If IsHotRolled = True Then
            vectorP.Multiply(eBrace.BottomPointOffset)
            pointPointerCS3.setFrom(refrenceCS.Origin)
        Else
            vectorP.Multiply(eBrace.EavesBeamThickness + eBrace.BottomPointOffset + currentStrutSetOut + minHight)
            pointPointerCS3.setFrom(beamCS.Origin)
        End If
        pointPointerCS3.Add(vectorP)
        webPlane.CreateFromPointAndNormal(pointPointerCS3, vectorP)


        ' The lower end is the top end projected onto that plane along SystemCS Y, so both ends
        ' share the same position across that axis.
        x.setFrom(y)
        x.Project(webPlane, Me.SystemCS.YAxis)

        ' The tie's profile orientation is a quarter turn about Z, then a turn about X. Eaves use
        ' a quarter turn. Ridges use a half turn, except RoundLok sag bars without a diagonal
        ' brace at index NumberOfPurlins - 2, which use a negative quarter turn.
        refrenceCS.setFrom(beamCS)
        refrenceCS.RotateCSAroundZ(Math.PI / 2)
        m_EavesBraceRole = ConstructionHelpers.ConstructRole(EavesBraceRoleName & "#3" & m_PurlinCount & m_RowCount, eClassType.Tube, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceRole)
        Dim RA_role As Role = m_EavesBraceRole
        If IsRidge Then
            If SagbarType = "RoundLok" AndAlso m_IsDiagonalBrace(NumberOfPurlins - 2, m_NumberOfRows) = False Then
                refrenceCS.RotateCSAroundX(-Math.PI / 2)
            Else
                refrenceCS.RotateCSAroundX(Math.PI)
            End If
        Else
            refrenceCS.RotateCSAroundX(Math.PI / 2)
        End If

        Dim EavesBrace As StraightBeam
        ' The brace runs from the lower point to the purlin point, so BEAM_END_END below is the
        ' purlin end.
        EavesBrace = ThisJoint.CreateStraightBeam(eBrace.TieClassName, eBrace.TieSectionName, RA_role, x, y, refrenceCS)
        EavesBrace.refAxis = eProfRefAxis.REFAXIS_BOTTOM_MID

        EavesBrace.Material = EavesBraceMaterial
        EavesBrace.Coating = EavesBraceCoating
        EavesBrace.Denotation = EavesBraceName
        EavesBrace.Note = EavesBraceOthers
        If EavesBraceCommodity <> "" Then
            EavesBrace.ItemNumber = EavesBraceCommodity
        End If

        ' The brace is the main part of its own assembly, using the configured prefix and lot or
        ' phase.
        EavesBrace.IsMainPart = True
        EavesBrace.MainPartPrefix = EavesBracePrefix
        EavesBrace.Assembly = LotOrPhase
        ResultObjects.Add(EavesBrace)


        '--------------------------------------- EAVES BEAM END CUT
        Dim ubeamEndPlane As Plane
        ubeamEndPlane = New Plane
        ' The end cut plane lies TopPointOffset back from the purlin point along the brace axis,
        ' plus the purlin thickness at eaves; offset 10 and thickness 2 give 12. Its normal points
        ' back toward the lower end. y now holds the trimmed end.
        vectorP = y.Subtract(x)
        vectorP.Normalize()
        If IsRidge = True Then
            vectorP.Multiply(-eBrace.TopPointOffset)
        Else
            vectorP.Multiply(-eBrace.TopPointOffset + -Me.PurlinData.Thickness)
        End If
        y.Add(vectorP)
        ubeamEndPlane.CreateFromPointAndNormal(y, vectorP)
        Dim endShortening As BeamShortening
        endShortening = EavesBrace.addBeamShortening(eBeamEnd.BEAM_END_END, ubeamEndPlane)
        ResultObjects.Add(endShortening)

        '---------------------------------------COMPUTE FB CLEAT/ESTABLISH BOLT LOCATIONS
        Dim bridgePoint As Point3d
        bridgePoint = New Point3d
        ' The trimmed brace end is kept as the weld location before y is reused for the top cleat.
        bridgePoint.setFrom(y)
        ' The top cleat centre is the purlin hit, lowered by the purlin thickness along -SystemCS
        ' Y only for cold-rolled eaves (zeroed for ridge or hot-rolled), then moved back along
        ' SystemCS X by SetoutDistance + TopCleatThickness.
        x.setFrom(bracePosition)

        vectorP.setFrom(Me.SystemCS.YAxis)
        vectorP.Normalize()
        vectorP.Multiply(-Me.PurlinData.Thickness)
        If IsRidge = True OrElse IsHotRolled = True Then
            vectorP.Multiply(0)
        End If

        x.Add(vectorP)
        vectorP.setFrom(Me.SystemCS.XAxis)

        vectorP.Normalize()
        vectorP.Multiply((eBrace.SetoutDistance + eBrace.TopCleatThickness) * -1)

        x.Add(vectorP)
        y.setFrom(x)
        vectorP.setFrom(Me.SystemCS.ZAxis)
        vectorP.Normalize()
        ' Half the cleat length is applied along SystemCS Z, reversed for ridges.
        vectorP.Multiply(m_DBStrutData.Cleat.Lenght / 2)
        Dim BondDirection As Boolean = False
        Dim restrictedPoint As Boolean = False
        ' A full-length top cleat is required at ridges with a diagonal brace at index
        ' NumberOfPurlins - 2 or no sag bars. It is required at eaves with no sag bars, purlins
        ' over 300 high, or a diagonal brace at index 0.
        If IsRidge = True Then
            vectorP.Multiply(-1)
            If m_IsDiagonalBrace(NumberOfPurlins - 2, m_NumberOfRows) = True Then
                BondDirection = True
            ElseIf SagbarType = "None" Then
                BondDirection = True
            End If
        Else
            If SagbarType = "None" Then
                BondDirection = True
            ElseIf Me.PurlinData.Height > 300 Then
                BondDirection = True
            ElseIf m_IsDiagonalBrace(0, m_NumberOfRows) = True Then
                BondDirection = True
            End If

        End If
        ' With a restricted point, x moves +half and y −half, centring the cleat; a length of 100
        ' gives ±50. Otherwise x stays at the centre and y ends at −50, giving a half-length cleat
        ' of the ridge-cleat section.
        If strutType = "SA" OrElse BondDirection = True Then
            x.Add(vectorP)
            restrictedPoint = True
        End If
        vectorP.Multiply(-1)
        y.Add(vectorP)

        refrenceCS.setFrom(Me.SystemCS)
        If IsRidge = True Then
            refrenceCS.RotateCSAroundX(-Math.PI / 2)
        Else
            refrenceCS.RotateCSAroundX(Math.PI / 2)
        End If
        Dim topBrace As StraightBeam
        If restrictedPoint = True Then
            m_FBCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#7" & m_PurlinCount & m_RowCount, eClassType.Tube, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_FBCleatRole)
            topBrace = ThisJoint.CreateStraightBeam(m_StrutData.Cleat.ClassName, m_StrutData.Cleat.SectionName, m_FBCleatRole, y, x, refrenceCS)
        Else
            ' This role name appends m_RowCount twice, unlike the restricted branch.
            m_FBCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#7" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.Tube, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_FBCleatRole)
            topBrace = ThisJoint.CreateStraightBeam(m_StrutData.RidgeCleatClassName, m_StrutData.RidgeCleatSectionName, m_FBCleatRole, y, x, refrenceCS)
        End If

        topBrace.refAxis = eProfRefAxis.REFAXIS_BOTTOM_MID
        topBrace.Material = EavesBraceCleatMaterial
        topBrace.Coating = EavesBraceCleatCoating
        topBrace.Denotation = EavesBraceCleatName
        topBrace.Note = EavesBraceCleatOthers
        If EavesBraceCleatCommodity <> "" Then
            topBrace.ItemNumber = EavesBraceCleatCommodity
        End If

        ResultObjects.Add(topBrace)

        'CREATE PURLIN BOLTS
        Dim bottomBolt As Bolt

        ResultBolts = ThisJoint.CreateObjectsArray()

        ' i selects the purlin column for the strut fixing bolt lookup: 0 at eaves, the last
        ' purlin at ridges.
        Dim i As Integer = 0
        If IsRidge Then
            i = Me.Purlins.Count - 1
        End If

        Dim connectStrutOnBottomWeb = False
        ' An SB strut at eaves with a diagonal brace at purlin index 1 and more than two purlins
        ' always gets a new bolt, even when a fixing bolt exists.
        If IsRidge = False AndAlso NumberOfPurlins > 2 AndAlso m_IsDiagonalBrace(1, m_NumberOfRows) = True AndAlso strutType = "SB" Then
            connectStrutOnBottomWeb = True
        End If
        If m_StrutFixingBolts(m_RowCount, i) IsNot Nothing AndAlso Not connectStrutOnBottomWeb Then

            ' An existing strut fixing bolt is reused: its connected parts are collected, the top
            ' cleat is appended below, and Connect is applied again with the enlarged set.
            ResultBolts = m_StrutFixingBolts(m_RowCount, i).GetConnectedObjects()
            bottomBolt = m_StrutFixingBolts(m_RowCount, i)
        Else
            ' Without sag bars, the purlin bolt is centred on the purlin hit and passes
            ' GaugeLine2, like the web bolts.
            If SagbarType = "None" Then
                pointPointerCS3.setFrom(bracePosition)
                If IsRidge Then

                    ResultBolts.Add(Me.Purlins(Me.Purlins.Count - 1))
                Else
                    ResultBolts.Add(Me.Purlins(0))
                End If
                refrenceCS.Origin = pointPointerCS3
                bottomBolt = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, 0, Me.PurlinData.GaugeLine2, 1, 2, m_StrutData.BoltDiameter, refrenceCS)
                bottomBolt.AssemblyLocation = eAssembleLocation.ASS_LOCATION_AUTOMATIC
                bottomBolt.BoltSet = BoltAssembly
                bottomBolt.SetHoleTolerance(2, True)
            Else
                ' Otherwise a single bolt moves half of GaugeLine2 along Z from mid-gauge. With
                ' gauges 40 and 70, the ray at 75 gives 40 at eaves and 110 at ridges, one gauge
                ' line each.
                pointPointerCS3.setFrom(bracePosition)
                vectorP.setFrom(Me.SystemCS.ZAxis)
                vectorP.Normalize()
                vectorP.Multiply(Me.PurlinData.GaugeLine2 / -2)
                If IsRidge = True Then
                    ResultBolts.Add(Me.Purlins(Me.Purlins.Count - 1))
                    vectorP.Multiply(-1)
                Else
                    ResultBolts.Add(Me.Purlins(0))
                End If
                pointPointerCS3.Add(vectorP)
                refrenceCS.Origin = pointPointerCS3
                bottomBolt = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, 0, 0, 1, 1, m_StrutData.BoltDiameter, refrenceCS)
                bottomBolt.AssemblyLocation = eAssembleLocation.ASS_LOCATION_AUTOMATIC
                bottomBolt.BoltSet = BoltAssembly
                bottomBolt.SetHoleTolerance(2, True)
            End If
        End If
        ' The top cleat is always added last, so the purlin bolt clamps the purlin or the reused
        ' parts together with the new cleat.
        ResultBolts.Add(topBrace)
        bottomBolt.Connect(ResultBolts, eAssembleLocation.ASS_LOCATION_AUTOMATIC)
        ResultObjects.Add(bottomBolt)

        'WELD SECTION

        Dim aWeld As Weld = ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, bridgePoint, CS)
        aWeld.AssemblyLocation = eAssembleLocation.ASS_LOCATION_PRIMARY

        aWeld.ChangeSeamType(eWeldSeam.WELD_SEAM_ONE, UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
        aWeld.ChangeSeamType(eWeldSeam.WELD_SEAM_TWO, LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)

        aWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

        Dim weldObjects As AstObjectsArr
        weldObjects = ThisJoint.CreateObjectsArray()
        weldObjects.Add(EavesBrace)
        weldObjects.Add(bottomCleat)
        weldObjects.Add(topBrace)
        aWeld.Connect(weldObjects, eAssembleLocation.ASS_LOCATION_PRIMARY)
        ResultObjects.Add(aWeld)

    End Sub
#End Region


End Class
