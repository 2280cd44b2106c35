' Builds one eaves or ridge brace assembly at a given setting-out distance. It places a stiffener
' cleat on the eaves or ridge beam (or reuses a cleat already there for this row), a flange cleat
' bolted to it, an inclined tie up to the first or last purlin, and a top cleat or dropped cleat
' at the purlin end, joined by bolts, hole patterns and a stitched weld. Geometry flows from a
' local coordinate system built where the setting-out plane meets the top of the reference beam,
' and the tie's upper end is found by intersecting a probe axis with a purlin. Every created part,
' bolt, hole and weld is appended to ResultObjects. The method reads per-row state shared with the
' class (m_RowCount, m_PurlinCount, the cleat collections, m_StrutFixingBolts, m_FirstRowWelds)
' and overwrites several role fields on each call.
Option Strict Off
Option Explicit On


Imports System.Math
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.ConstructionHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class ZenreNiaRoofAntiSag
    Inherits RoofAntiSagBase1
#Region "ZenreNia Eaves Brace Construction"

    ''' <summary>
    ''' SettingOut is measured along SystemCS X. IsRidge switches to RidgeEavesBeam, the last purlin
    ''' and reversed directions. IsDropped replaces the top cleat with a dropped cleat and moves the
    ''' tie end.
    ''' </summary>
    Private Sub CreateZenreNiaEavesBrace(ByVal SettingOut As Double, ByRef eBrace As EavesBrace, Optional ByVal IsRidge As Boolean = False, Optional ByVal IsDropped As Boolean = False)
        Dim MyArr1 As AstObjectsArr, MyArr2 As AstObjectsArr, oTempObjects As AstObjectsArr
        Dim startP As New Point3d, endP As New Point3d
        Dim oTopBolt As Bolt, oBindingBolt As Bolt
        Dim oAllowFlangeCleatStiffener As StraightBeam, oFlangeCleat As StraightBeam, oEavesBrace As StraightBeam
        Dim oExistingStiffener As StraightBeam
        Dim refBeam As StraightBeam
        Dim oPoint As Point3d
        Dim StiffenerLocationCS As CS3d
        Dim AllowFlangeCleatStiffenerIsMirror As Integer
        Dim TopBolt1 As Bolt
        Dim BoltRole1 As Role
        Dim oPCleatEaveBolt As Bolt
        Dim InterSectPoint3d As Point3d
        Dim InterSect As Boolean
        Dim tempAxis As Axis
        Dim oTopCleat As StraightBeam
        Dim rRole As Role
        Dim tempC As Integer
        ' The existing-cleat lookup is indexed by m_RowCount, so whenever the upper or lower cleat
        ' count is positive, that collection must hold an entry at that index.
        If IsRidge Then
            refBeam = RidgeEavesBeam
            If NumberOfUpperEbCleats > 0 Then
                oExistingStiffener = UpperEavesBraceCleats.Item(m_RowCount)
            End If
        Else
            refBeam = EavesBeam
            If NumberOfLowerEbCleats > 0 Then
                oExistingStiffener = LowerEavesBraceCleats.Item(m_RowCount)
            End If
        End If
        Dim pt_CleatWebBolt As Bolt
        Dim r_rowrole As Role
        Dim hasAFStiffener As Boolean = False
        Dim stiffenerIsMirrord = False
        Dim offDistance As Double
        Dim rEaveBraceNewCS As New CS3d
        ' rEaveBraceNewCS is a scratch coordinate system reused for nearly every part below, so
        ' each use first resets it with setFrom.
        rEaveBraceNewCS.setFrom(refBeam.getSysCSStart)

        ' The displacement is read from the existing cleat's Denotation when it is numeric and
        ' stays 0 otherwise. At 0, every displacement shift and every strap-strut bolt adjustment
        ' below has no effect.
        Dim flangeCleatStiffnerDisplacement As Double = 0

        'check the existing stiffener cleat
        If (oExistingStiffener IsNot Nothing) Then
            hasAFStiffener = True
            ' A cleat whose X axis is not parallel to the reference beam's start X is treated as
            ' mirrored. In that case it serves as the flange cleat instead of the stiffener.
            If Not oExistingStiffener.getSysCSStart.XAxis.IsParallelWith(rEaveBraceNewCS.XAxis) Then
                stiffenerIsMirrord = True
            End If
            If IsNumeric(oExistingStiffener.Denotation) Then
                flangeCleatStiffnerDisplacement = CDbl(oExistingStiffener.Denotation)
            End If
        End If
        ' This factor multiplies the displacement: it is 1 on eaves and 0 on a ridge. A
        ' displacement of 50 therefore shifts the flange cleat, tie start and tie end by 50 on
        ' eaves but by 0 on a ridge, where only the final binding bolt and slot CS use the raw
        ' value.
        AllowFlangeCleatStiffenerIsMirror = 1
        If IsRidge Then
            AllowFlangeCleatStiffenerIsMirror = 0
        End If

        ' SBCS is SystemCS moved SettingOut along its own X axis. For example, SettingOut 1500
        ' puts its origin 1500 along X from the SystemCS origin.
        Dim beamXAxis As New Vector3d
        Dim origin As New Point3d, SBCS As New CS3d
        SBCS.setFrom(SystemCS)
        beamXAxis.setFrom(SBCS.XAxis)
        beamXAxis.Normalize()
        beamXAxis.Multiply(SettingOut)
        origin.setFrom(SBCS.Origin)
        origin.Add(beamXAxis)
        SBCS.Origin = origin
        ' StiffenerLocationCS keeps the reference beam's start orientation but replaces X and Y
        ' with SBCS X and Y projected into the plane normal to the beam's Z. Z is then rebuilt as
        ' X × Y, so the system stays right-handed even when SBCS is tilted against the beam.
        Dim p1 As New plane
        StiffenerLocationCS = New CS3d
        StiffenerLocationCS.setFrom(refBeam.getSysCSStart)
        origin.setFrom(SBCS.Origin)
        StiffenerLocationCS.Origin = origin
        beamXAxis.setFrom(SBCS.XAxis)
        p1.CreateFromPointAndNormal(SBCS.Origin, StiffenerLocationCS.ZAxis)
        beamXAxis.Project(p1)
        beamXAxis.Normalize()
        StiffenerLocationCS.XAxis = beamXAxis
        beamXAxis.setFrom(SBCS.YAxis)
        beamXAxis.Project(p1)
        beamXAxis.Normalize()
        StiffenerLocationCS.YAxis = beamXAxis
        StiffenerLocationCS.ZAxis = StiffenerLocationCS.XAxis.CrossProduct(StiffenerLocationCS.YAxis)
        ' The origin is the beam's top-centre reference point, orthogonally projected onto the
        ' plane through the SBCS origin whose normal is SBCS X. This brings the origin into the
        ' setting-out plane.
        refBeam.getRefAxisWCS(eProfRefAxis.TopCenter, origin, beamXAxis)
        p1.CreateFromPointAndNormal(SBCS.Origin, SBCS.XAxis)
        origin.orthoProject(p1)
        StiffenerLocationCS.Origin = origin

        'if it's ridge beam
        If IsRidge Then
            ' A half turn about Z reverses X and Y on the ridge, so the same positive offsets used
            ' below point the opposite way on the ridge beam.
            StiffenerLocationCS.RotateCSAroundZ(PI)
        End If

        Dim leftPt As New Point3d
        Dim rightPt As New Point3d
        ' MyArr2 starts empty here. When a cleat is reused, it later holds only the flange cleat
        ' before the web bolt is connected.
        MyArr2 = ThisJoint.CreateObjectsArray

        'create stiffener cleat
        If hasAFStiffener Then
            If Not stiffenerIsMirrord Then
                oAllowFlangeCleatStiffener = oExistingStiffener
            End If

            ' A reused cleat must already carry a web bolt into the reference beam. Without one, a
            ' warning from the GUI string table is shown and CancelRuleException aborts the whole
            ' rule.
            pt_CleatWebBolt = GetCleatWebBolt(oExistingStiffener, refBeam)
            If pt_CleatWebBolt Is Nothing Then
                MsgBox(DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, Me.ApplicationTitle)
                Throw New CancelRuleException
            End If
        Else
            ' A new stiffener is centred on the location origin, raised StiffenerBottomGap along Z
            ' and 2.9 along Y, and spans StiffenerLength along SBCS X. On the ridge the two ends
            ' are passed in reverse order.
            leftPt.setFrom(StiffenerLocationCS.Origin)
            rightPt.setFrom(StiffenerLocationCS.Origin)

            beamXAxis.setFrom(StiffenerLocationCS.ZAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.StiffenerBottomGap)
            leftPt.Add(beamXAxis)
            rightPt.Add(beamXAxis)

            beamXAxis.setFrom(StiffenerLocationCS.YAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(2.9)
            leftPt.Add(beamXAxis)
            rightPt.Add(beamXAxis)

            beamXAxis.setFrom(SBCS.XAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.StiffenerLength / 2)
            leftPt.Add(beamXAxis)
            beamXAxis.Multiply(-1)
            rightPt.Add(beamXAxis)

            'create eavesStiffenerCleatRole
            m_EavesStiffenerCleatRole = ConstructRole(EavesStiffenerCleatRoleName & "#6" & m_PurlinCount & m_RowCount, eClassType.StraightBeamClass, False)
            ' The role name built just above appends the purlin and row counters, giving each row
            ' and purlin its own role. Every ConstructRole call below follows the same pattern.
            EnableBeamAttributes(m_EavesStiffenerCleatRole)
            If IsRidge Then
                oAllowFlangeCleatStiffener = ThisJoint.CreateStraightBeam(eBrace.StiffenerClassName, eBrace.StiffenerSectionName, m_EavesStiffenerCleatRole, rightPt, leftPt, StiffenerLocationCS)
            Else
                oAllowFlangeCleatStiffener = ThisJoint.CreateStraightBeam(eBrace.StiffenerClassName, eBrace.StiffenerSectionName, m_EavesStiffenerCleatRole, leftPt, rightPt, StiffenerLocationCS)
            End If

            oAllowFlangeCleatStiffener.refAxis = eProfRefAxis.TopCenter
            oAllowFlangeCleatStiffener.Material = EavesStiffenerCleatMaterial
            oAllowFlangeCleatStiffener.Coating = EavesStiffenerCleatCoating
            oAllowFlangeCleatStiffener.Denotation = EavesStiffenerCleatName
            oAllowFlangeCleatStiffener.Note = EavesStiffenerCleatOthers
            If (EavesStiffenerCleatCommodity <> "") Then
                oAllowFlangeCleatStiffener.ItemNumber = EavesStiffenerCleatCommodity
            End If
            ResultObjects.Add(oAllowFlangeCleatStiffener)

            ' The flange bolt sits EavesBeamGaugeLine3 along the stiffener Y from the location
            ' origin and ties the reference beam to the new stiffener.
            rEaveBraceNewCS.setFrom(StiffenerLocationCS)
            beamXAxis.setFrom(rEaveBraceNewCS.YAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.EavesBeamGaugeLine3)
            origin.setFrom(rEaveBraceNewCS.Origin)
            origin.Add(beamXAxis)
            rEaveBraceNewCS.Origin = origin

            TopBolt1 = ThisJoint.CreateBoltInfinitMid(m_EavesBoltsRole, BoltGrade, BoltType, 0.0#, 0.0#, 1, 1, eBrace.FlangeBoltsDiameter, rEaveBraceNewCS)
            TopBolt1.AssemblyLocation = eAssembleLocation.AfterAssy
            TopBolt1.BoltSet = Me.BoltAssembly
            TopBolt1.SetHoleTolerance(2, True)
            MyArr2 = ThisJoint.CreateObjectsArray
            MyArr2.Add(refBeam)
            MyArr2.Add(oAllowFlangeCleatStiffener)
            TopBolt1.Connect(MyArr2, eAssembleLocation.AfterAssy)
            ResultObjects.Add(TopBolt1)

            beamXAxis.setFrom(rEaveBraceNewCS.ZAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
            origin.setFrom(StiffenerLocationCS.Origin)
            origin.Add(beamXAxis)
            rEaveBraceNewCS.Origin = origin
            rEaveBraceNewCS.RotateCSAroundX(PI / 2)

            ' The countersunk web bolt is created here without being connected. It is connected
            ' only after the flange cleat exists, so it can clamp that cleat as well.
            pt_CleatWebBolt = ThisJoint.CreateBoltInfinitMid(m_EavesStiffBoltsRole, BoltGrade, "CSK", 0.0#, eBrace.EavesBeamGaugeLine2, 1, 2, eBrace.WebBoltsDiameter, rEaveBraceNewCS)
            pt_CleatWebBolt.AssemblyLocation = eAssembleLocation.AfterAssy
            pt_CleatWebBolt.BoltSet = BoltAssembly
            pt_CleatWebBolt.SetHoleTolerance(2, True)
            ResultObjects.Add(pt_CleatWebBolt)

        End If

        ' A mirrored existing cleat becomes the flange cleat directly. In that case the fixed
        ' offDistance of 8 replaces the stiffener profile radius used otherwise.
        If hasAFStiffener AndAlso stiffenerIsMirrord Then
            oFlangeCleat = oExistingStiffener
            offDistance = 8
        Else
            ' offDistance is the stiffener profile's A radius. It pushes both the flange cleat and
            ' the tie start further out along Y.
            offDistance = oAllowFlangeCleatStiffener.getProfType.getGeometricalData(eProfCommonData.ProfCroSecARadius)

            rEaveBraceNewCS.setFrom(StiffenerLocationCS)
            beamXAxis.setFrom(rEaveBraceNewCS.ZAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
            origin.setFrom(StiffenerLocationCS.Origin)
            origin.Add(beamXAxis)
            rEaveBraceNewCS.Origin = origin

            ' The two turns about X (90° then 180°) leave the system turned 270°, i.e. −90°, from
            ' the stiffener system. Its Z axis then carries the 2.9 + offDistance offset.
            rEaveBraceNewCS.RotateCSAroundX(PI / 2)
            rEaveBraceNewCS.RotateCSAroundX(PI)
            'create cleatLeftBoltPoint
            beamXAxis.setFrom(rEaveBraceNewCS.ZAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(2.9 + offDistance)
            origin.setFrom(rEaveBraceNewCS.Origin)
            origin.Add(beamXAxis)
            rEaveBraceNewCS.Origin = origin

            ' The flange cleat spans BottomCleatLength along the stiffener Z, centred on the
            ' shifted origin. It then moves by displacement × factor along X, and by
            ' SetoutDistance + BottomCleatThickness towards −X on eaves or +X on the ridge; the
            ' ridge also reverses the end order.
            leftPt.setFrom(rEaveBraceNewCS.Origin)
            rightPt.setFrom(rEaveBraceNewCS.Origin)
            beamXAxis.setFrom(StiffenerLocationCS.ZAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.BottomCleatLength / 2)
            leftPt.Add(beamXAxis)
            beamXAxis.Multiply(-1)
            rightPt.Add(beamXAxis)

            beamXAxis.setFrom(StiffenerLocationCS.XAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(flangeCleatStiffnerDisplacement * AllowFlangeCleatStiffenerIsMirror)
            If (IsRidge) Then
                beamXAxis.Multiply(-1)
            End If
            leftPt.Add(beamXAxis)
            rightPt.Add(beamXAxis)

            beamXAxis.setFrom(StiffenerLocationCS.XAxis)
            beamXAxis.Normalize()

            'create flangeCleat
            m_EavesBraceCleatRole = ConstructRole(EavesBraceCleatRoleName & "#4" & m_PurlinCount & m_RowCount, eClassType.StraightBeamClass, False)
            EnableBeamAttributes(m_EavesBraceCleatRole)
            If IsRidge Then
                beamXAxis.Multiply(1 * (eBrace.SetoutDistance + eBrace.BottomCleatThickness))
                leftPt.Add(beamXAxis)
                rightPt.Add(beamXAxis)
                oFlangeCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, rightPt, leftPt, rEaveBraceNewCS)
            Else
                beamXAxis.Multiply(-1 * (eBrace.SetoutDistance + eBrace.BottomCleatThickness))
                leftPt.Add(beamXAxis)
                rightPt.Add(beamXAxis)
                oFlangeCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, leftPt, rightPt, rEaveBraceNewCS)
            End If

            oFlangeCleat.refAxis = eProfRefAxis.TopCenter
            oFlangeCleat.Material = EavesBraceCleatMaterial
            oFlangeCleat.Coating = EavesBraceCleatCoating
            oFlangeCleat.Denotation = EavesBraceCleatName
            oFlangeCleat.Note = EavesBraceCleatOthers
            If (EavesBraceCleatCommodity <> "") Then
                oFlangeCleat.ItemNumber = EavesBraceCleatCommodity
            End If
            ResultObjects.Add(oFlangeCleat)

            ' MyArr2 now holds the reference beam, new stiffener and flange cleat, so the web bolt
            ' clamps all three. When the cleat is reused, it holds only the flange cleat, which is
            ' added to the existing bolt.
            MyArr2.Add(oFlangeCleat)

            'connect the eaves stiffener cleat and flange cleat
            pt_CleatWebBolt.Connect(MyArr2, eAssembleLocation.AfterAssy)

            'Create boltHole
            Dim oHoleParameterA As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
            ' These are countersunk hole definitions. In the reference beam the head diameter is
            ' twice the web bolt diameter with sink 7; in the stiffener it is 2 larger with sink
            ' 8. For a 12 bolt that gives 24/7 and 26/8.
            oHoleParameterA.HoleType = eHoleType.bEllipse
            oHoleParameterA.HoleTolerance = 2.0#
            oHoleParameterA.HoleHeadDiameter = eBrace.WebBoltsDiameter * 2
            oHoleParameterA.HoleSunkDepth = 7
            oHoleParameterA.HoleAlpha_e = 90
            pt_CleatWebBolt.ChangeHole(refBeam, oHoleParameterA)

            oHoleParameterA.HoleHeadDiameter = eBrace.WebBoltsDiameter * 2 + 2
            oHoleParameterA.HoleSunkDepth = 8
            pt_CleatWebBolt.ChangeHole(oAllowFlangeCleatStiffener, oHoleParameterA)
        End If

        ' The tie start is taken from the location origin, moved up EavesBeamGaugeLine1 +
        ' EavesBeamGaugeLine2/2 (the web bolt centre height) and out 2.9 + BottomPointOffset +
        ' offDistance along Y.
        rEaveBraceNewCS.setFrom(StiffenerLocationCS)
        beamXAxis.Create(0, 0, eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
        rEaveBraceNewCS.TranslateCS(beamXAxis)
        beamXAxis.Create(0, 2.9 + eBrace.BottomPointOffset + offDistance, 0)
        rEaveBraceNewCS.TranslateCS(beamXAxis)
        startP.setFrom(rEaveBraceNewCS.Origin)

        'calculate it
        beamXAxis.setFrom(StiffenerLocationCS.XAxis)
        ' Along X, a dropped tie start moves back by SetoutDistance plus the flange cleat radius.
        ' Otherwise it moves by −SetoutDistance plus displacement × factor: setout 100 with
        ' displacement 50 gives −50 on eaves, while the ridge gives −100, which is then flipped to
        ' +100.
        beamXAxis.Normalize()
        If IsDropped Then
            beamXAxis.Multiply((eBrace.SetoutDistance + oFlangeCleat.getProfType.getGeometricalData(eProfCommonData.ProfCroSecARadius)) * -1)
        Else
            beamXAxis.Multiply(eBrace.SetoutDistance * -1 + flangeCleatStiffnerDisplacement * AllowFlangeCleatStiffenerIsMirror)
        End If

        If IsRidge Then
            beamXAxis.Multiply(-1)
        End If
        startP.Add(beamXAxis)
        'calculate get the purlin's end point

        tempAxis = New Axis
        ' The probe axis origin is built in SystemCS coordinates with X = SettingOut, a ±999999 Y
        ' and a purlin gauge-line Z, then mapped to world coordinates. The direction is −Y, or +Y
        ' when dropped. Which gauge line is used and the Y sign depend on dropped, ridge, and
        ' whether RoofSlope exceeds 15.
        tempAxis.Direction.setFrom(SystemCS.YAxis)
        tempAxis.Direction.Multiply(-1)
        If IsDropped Then
            origin.Create(SettingOut, 999999, PurlinData.GaugeLine1)
            tempAxis.Direction.Multiply(-1)
        Else
            If (RoofSlope > 15) Then
                If (IsRidge) Then
                    origin.Create(SettingOut, 999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2)
                Else
                    origin.Create(SettingOut, -999999, PurlinData.GaugeLine1)
                End If
            Else
                If (IsRidge) Then
                    origin.Create(SettingOut, 999999, PurlinData.GaugeLine1)
                Else
                    origin.Create(SettingOut, -999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2)
                End If
            End If
        End If
        origin.TransformBy(SystemCS.Matrix3d)

        tempAxis.Origin.setFrom(origin)

        InterSect = False
        InterSectPoint3d = New Point3d
        ' A ridge intersects the last purlin and an eaves brace the first, so Purlins must not be
        ' empty. A miss cancels the rule without any message, unlike the missing-web-bolt case.
        If IsRidge Then
            InterSect = tempAxis.IntersectWithBeam(Purlins.Item(Purlins.Count - 1), InterSectPoint3d)
        Else
            InterSect = tempAxis.IntersectWithBeam(Purlins.Item(0), InterSectPoint3d)
        End If

        If Not InterSect Then
            Throw New CancelRuleException
        End If
        ' The tie end is the intersection moved along SystemCS Y by −TopPointOffset, or by
        ' TieOffset when dropped, with the sign reversed on the ridge. It is then moved along X by
        ' displacement × factor so it follows the tie start's shift.
        endP.setFrom(InterSectPoint3d)
        beamXAxis.setFrom(SystemCS.YAxis)
        beamXAxis.Normalize()
        If IsRidge Then
            beamXAxis.Multiply(-1)
        End If
        If IsDropped Then
            beamXAxis.Multiply(eBrace.TieOffset)
        Else
            beamXAxis.Multiply(eBrace.TopPointOffset * -1)
        End If
        endP.Add(beamXAxis)

        beamXAxis.setFrom(SystemCS.XAxis)
        beamXAxis.Normalize()
        beamXAxis.Multiply(flangeCleatStiffnerDisplacement * AllowFlangeCleatStiffenerIsMirror)
        endP.Add(beamXAxis)
        Dim tempcs1 As New CS3d, tempVector3d1 As New Vector3d
        ' For a dropped tie, the end is pulled back along X by SetoutDistance plus the flange
        ' cleat radius, matching the start. It is also moved down Z by EavesBeamGaugeLine1 +
        ' TieOffset + 10.
        If IsDropped Then
            beamXAxis.setFrom(SystemCS.XAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.SetoutDistance + oFlangeCleat.getProfType.getGeometricalData(eProfCommonData.ProfCroSecARadius))
            beamXAxis.Multiply(-1)
            endP.Add(beamXAxis)
            beamXAxis.setFrom(SystemCS.ZAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.EavesBeamGaugeLine1 + eBrace.TieOffset + 10)
            beamXAxis.Multiply(-1)
            endP.Add(beamXAxis)
            Dim tempPointg As New Point3d
            Dim EndingPG As New Point3d
            tempPointg.setFrom(InterSectPoint3d)
            beamXAxis.setFrom(SystemCS.ZAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.EavesBeamGaugeLine2 + eBrace.TopEndDistance)
            tempPointg.Add(beamXAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(-1)
            beamXAxis.Multiply(eBrace.EavesBeamGaugeLine1 + eBrace.TieOffset + 10 + eBrace.TopEndDistance)
            EndingPG.setFrom(InterSectPoint3d)
            EndingPG.Add(beamXAxis)
            beamXAxis.setFrom(SystemCS.XAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.TieOffset * -1)
            tempPointg.Add(beamXAxis)
            EndingPG.Add(beamXAxis)
            tempcs1.setFrom(SystemCS)
            tempcs1.RotateCSAroundZ(PI / 2)

            m_EavesBraceBW1Role = ConstructRole(EavesBraceCleatBW1RoleName & "#5" & m_PurlinCount & m_RowCount, eClassType.StraightBeamClass, False)
            EnableBeamAttributes(m_EavesBraceBW1Role)

            oEavesBrace = ThisJoint.CreateStraightBeam(m_StrutData.DroppedCleatClassName, m_StrutData.DroppedCleatSectionName, m_EavesBraceBW1Role, tempPointg, EndingPG, tempcs1)
            oEavesBrace.refAxis = eProfRefAxis.TopCenter
            oEavesBrace.Material = EavesBraceCleatBW1Material
            oEavesBrace.Coating = EavesBraceCleatBW1Coating
            oEavesBrace.Denotation = EavesBraceCleatBW1Name
            oEavesBrace.Note = EavesBraceCleatBW1Others

            If (EavesBraceCleatBW1Commodity <> "") Then
                oEavesBrace.ItemNumber = EavesBraceCleatBW1Commodity
            End If
            ResultObjects.Add(oEavesBrace)

            ' Joins the dropped cleat to this row's first-row weld when one has been stored.
            If m_FirstRowWelds(m_RowCount) IsNot Nothing Then
                oTempObjects = ThisJoint.CreateObjectsArray
                oTempObjects.Add(oEavesBrace)
                m_FirstRowWelds(m_RowCount).Connect(oTempObjects, eAssembleLocation.LastAssy)
            End If

            ' If a strut fixing bolt is already stored for this row at purlin column 0, it also
            ' clamps the dropped cleat. Otherwise a new bolt goes through the cleat and the first
            ' purlin, at the intersection shifted PurlinData.GaugeLine2 along Z, negated when
            ' RoofSlope exceeds 15.
            MyArr1 = ThisJoint.CreateObjectsArray
            MyArr1.Add(oEavesBrace)
            If m_StrutFixingBolts(m_RowCount, 0) Is Nothing Then
                tempcs1.setFrom(SystemCS)
                origin.setFrom(InterSectPoint3d)
                beamXAxis.setFrom(SystemCS.ZAxis)
                beamXAxis.Normalize()
                beamXAxis.Multiply(PurlinData.GaugeLine2)
                If (RoofSlope > 15) Then
                    beamXAxis.Multiply(-1)
                End If

                origin.Add(beamXAxis)
                tempcs1.Origin = origin
                tempcs1.RotateCSAroundX(-PI / 2)

                'update for sagbar purlin data
                Dim boltDiameter As Integer = m_StrutData.BoltDiameter
                ' The bolt diameter switches to the adjacent diagonal-brace strut data only when
                ' there is more than one purlin and either the cladding is Restrained with
                ' Springfix sag bars or m_IsDiagonalBrace(1, m_NumberOfRows) is set.
                If NumberOfPurlins > 1 Then
                    If (CladdingType = "Restrained" AndAlso SagbarType = "Springfix") OrElse Me.m_IsDiagonalBrace(1, m_NumberOfRows) Then
                        boltDiameter = m_AdjDbStrutData.BoltDiameter
                    End If
                End If
                oBindingBolt = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, 0, 0, 1, 1, boltDiameter, tempcs1)
                oBindingBolt.AssemblyLocation = eAssembleLocation.AfterAssy
                oBindingBolt.BoltSet = BoltAssembly
                oBindingBolt.SetHoleTolerance(2, True)
                MyArr1.Add(Purlins.Item(0))
                oBindingBolt.Connect(MyArr1, eAssembleLocation.AfterAssy)
                ResultObjects.Add(oBindingBolt)

                ' A matching normal hole is cut in the dropped cleat at the intersection, with
                ' size bolt diameter + 2. A 12 bolt, for example, gets 14.
                origin.setFrom(InterSectPoint3d)
                tempcs1.Origin = origin
                Dim rRoleHPatternEaveStiff As Role = ThisJoint.CreateRole("Hole#11")
                Dim oBoltNormalHolePatternEaveStiff As Hole = oEavesBrace.CreateHolePattern(rRoleHPatternEaveStiff, _
                        eHoleType.bLargeNormal, ePatternArranger.bPattDirectionXY, boltDiameter + 2, eBeamEnd.BeamBegin, tempcs1)
                oBoltNormalHolePatternEaveStiff.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(oBoltNormalHolePatternEaveStiff)
            Else
                m_StrutFixingBolts(m_RowCount, 0).Connect(MyArr1, eAssembleLocation.AfterAssy)
            End If

            ' The bolt between the dropped cleat and the tie sits at the cleat's lower end, moved
            ' TieOffset along Y and TopEndDistance up Z. MyArr1 is left holding only the cleat;
            ' the tie is added and the bolt connected after the tie is created.
            tempcs1.setFrom(SystemCS)
            tempcs1.RotateCSAroundY(PI / 2)
            beamXAxis.setFrom(SystemCS.YAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.TieOffset)
            EndingPG.Add(beamXAxis)
            beamXAxis.setFrom(SystemCS.ZAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.TopEndDistance)
            EndingPG.Add(beamXAxis)
            tempcs1.Origin = EndingPG
            oPCleatEaveBolt = ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts2Role, BoltGrade, BoltType, 0, 0, 1, 1, eBrace.TopBoltsDiameter, tempcs1)
            oPCleatEaveBolt.AssemblyLocation = eAssembleLocation.LastAssy
            oPCleatEaveBolt.BoltSet = BoltAssembly
            oPCleatEaveBolt.SetHoleTolerance(2, True)
            MyArr1 = ThisJoint.CreateObjectsArray
            MyArr1.Add(oEavesBrace)

            ResultObjects.Add(oPCleatEaveBolt)
        Else
            beamXAxis.setFrom(SystemCS.XAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.SetoutDistance * -1)
            endP.Add(beamXAxis)
        End If

        'create the lowerRafter to eavesBrace 's Bv - Bolt 2
        tempVector3d1 = endP.Subtract(startP)
        ' Both tie ends shift by the tie direction turned 90° about the stiffener X axis and
        ' scaled to TieOffset. Moving both ends by the same vector keeps the tie's direction and
        ' length.
        tempVector3d1.RotateBy(StiffenerLocationCS.XAxis, PI / 2)
        tempVector3d1.Normalize()
        tempVector3d1.Multiply(eBrace.TieOffset)
        startP.Add(tempVector3d1)
        endP.Add(tempVector3d1)

        ' The CS passed to the tie is the start CS turned 90° about Y, with a further 90° for
        ' ridge or dropped ties.
        rEaveBraceNewCS.RotateCSAroundY(PI / 2)

        ' EavesTieType "Standard" uses the eaves brace role and attributes. Any other value uses
        ' the BW1 cleat role and attributes, although both set IsMainPart with EavesBracePrefix.
        If (EavesTieType = "Standard") Then
            m_EavesBraceRole = ConstructRole(EavesBraceRoleName & "#3" & m_PurlinCount & m_RowCount, eClassType.StraightBeamClass, False)
            EnableBeamAttributes(m_EavesBraceRole)
            rRole = m_EavesBraceRole
        Else
            m_EavesBraceBW1Role = ConstructRole(EavesBraceCleatBW1RoleName & "#5" & m_PurlinCount & m_RowCount, eClassType.StraightBeamClass, False)
            EnableBeamAttributes(m_EavesBraceBW1Role)
            rRole = m_EavesBraceBW1Role
        End If

        If IsRidge Then
            rEaveBraceNewCS.RotateCSAroundY(PI / 2)
        ElseIf IsDropped Then
            rEaveBraceNewCS.RotateCSAroundY(PI / 2)
        End If

        'create eaveBrace
        oEavesBrace = ThisJoint.CreateStraightBeam(eBrace.TieClassName, eBrace.TieSectionName, rRole, startP, endP, rEaveBraceNewCS)

        If IsRidge Then
            rEaveBraceNewCS.RotateCSAroundY(PI / 2)
        End If
        If IsDropped Then
            rEaveBraceNewCS.RotateCSAroundY(-PI / 2)
        End If

        oEavesBrace.refAxis = eProfRefAxis.TopCenter

        If EavesTieType = "Standard" Then
            oEavesBrace.Material = EavesBraceMaterial
            oEavesBrace.Coating = EavesBraceCoating
            oEavesBrace.Denotation = EavesBraceName
            oEavesBrace.Note = EavesBraceOthers
            If (EavesBraceCommodity <> "") Then
                oEavesBrace.ItemNumber = EavesBraceCommodity
            End If
            oEavesBrace.IsMainPart = True
            oEavesBrace.MainPartPrefix = EavesBracePrefix
        Else
            oEavesBrace.Material = EavesBraceCleatBW1Material
            oEavesBrace.Coating = EavesBraceCleatBW1Coating
            oEavesBrace.Denotation = EavesBraceCleatBW1Name
            oEavesBrace.Note = EavesBraceCleatBW1Others
            If (EavesBraceCleatBW1Commodity <> "") Then
                oEavesBrace.ItemNumber = EavesBraceCleatBW1Commodity
            End If
            oEavesBrace.IsMainPart = True
            oEavesBrace.MainPartPrefix = EavesBracePrefix
        End If

        ' The tie is the main part and takes LotOrPhase as its assembly.
        oEavesBrace.Assembly = LotOrPhase
        ResultObjects.Add(oEavesBrace)

        'calculate start point of eavesBrace
        tempVector3d1 = startP.Subtract(endP)
        ' After creation, the tie is lengthened by BottomEndDistance past its start and then by
        ' TopEndDistance past its end. The extended start is kept in oPoint as the weld location.
        tempVector3d1.Normalize()
        tempVector3d1.Multiply(eBrace.BottomEndDistance)
        startP.Add(tempVector3d1)

        oEavesBrace.StartPoint = startP
        oPoint = New Point3d
        oPoint.setFrom(startP)
        'calculate end point of eavesBrace
        tempVector3d1 = endP.Subtract(startP)
        tempVector3d1.Normalize()
        tempVector3d1.Multiply(eBrace.TopEndDistance)
        endP.Add(tempVector3d1)

        oEavesBrace.EndPoint = endP

        ' For a dropped tie, the bolt prepared earlier now clamps the dropped cleat and the tie
        ' together.
        If IsDropped Then
            MyArr1.Add(oEavesBrace)
            oPCleatEaveBolt.Connect(MyArr1, eAssembleLocation.AfterAssy)
        Else
            ' The top cleat is centred at the intersection moved −(SetoutDistance +
            ' BottomCleatThickness) along X and is TopCleatLength long along Z. On the ridge its
            ' CS turns the other way about X and its ends are reversed.
            startP.setFrom(InterSectPoint3d)
            tempVector3d1.setFrom(SystemCS.XAxis)
            tempVector3d1.Normalize()
            tempVector3d1.Multiply(-(eBrace.SetoutDistance + eBrace.BottomCleatThickness))
            startP.Add(tempVector3d1)
            endP.setFrom(startP)
            tempVector3d1.setFrom(SystemCS.ZAxis)
            tempVector3d1.Normalize()
            tempVector3d1.Multiply(eBrace.TopCleatLength / 2)
            startP.Add(tempVector3d1)
            tempVector3d1.Multiply(-1)
            endP.Add(tempVector3d1)
            rEaveBraceNewCS.setFrom(SystemCS)
            m_FBCleatRole = ConstructRole(FixingBracketCleatRoleName & "#7" & m_PurlinCount & m_RowCount, eClassType.StraightBeamClass, False)
            EnableBeamAttributes(m_FBCleatRole)
            If IsRidge Then
                rEaveBraceNewCS.RotateCSAroundX(-PI / 2)
                oTopCleat = ThisJoint.CreateStraightBeam(eBrace.TopCleatClassName, eBrace.TopCleatSectoinName, m_FBCleatRole, startP, endP, rEaveBraceNewCS)
            Else
                rEaveBraceNewCS.RotateCSAroundX(PI / 2)
                oTopCleat = ThisJoint.CreateStraightBeam(eBrace.TopCleatClassName, eBrace.TopCleatSectoinName, m_FBCleatRole, endP, startP, rEaveBraceNewCS)
            End If
            oTopCleat.refAxis = eProfRefAxis.TopCenter
            oTopCleat.Material = FixingBracketCleatMaterial
            oTopCleat.Coating = FixingBracketCleatCoating
            oTopCleat.Denotation = FixingBracketCleatName
            oTopCleat.Note = FixingBracketCleatOthers
            If (FixingBracketCleatCommodity <> "") Then
                oTopCleat.ItemNumber = FixingBracketCleatCommodity
            End If
            ResultObjects.Add(oTopCleat)
            'create first boltArr and add the purlin and oTopCleat to boltArr
            MyArr1 = ThisJoint.CreateObjectsArray
            ' The top bolt reuses the objects already clamped by this row's strut fixing bolt at
            ' the first (eaves) or last (ridge) purlin column; if there is none, it uses just that
            ' purlin. The top cleat is added in both cases.
            tempC = 0
            If IsRidge Then
                tempC = Purlins.Count - 1
            End If
            If m_StrutFixingBolts(m_RowCount, tempC) IsNot Nothing Then
                MyArr1 = m_StrutFixingBolts(m_RowCount, tempC).GetConnectedObjects
            Else
                If IsRidge Then
                    MyArr1.Add(Purlins.Item(Purlins.Count - 1))
                Else
                    MyArr1.Add(Purlins.Item(0))
                End If
            End If

            MyArr1.Add(oTopCleat)

            rEaveBraceNewCS.Origin = InterSectPoint3d
            'create topBolt RoleName = "Bolt1" 'end cleat bolt
            BoltRole1 = ConstructRole(BoltRoleName & "#99", eClassType.BoltClass, False)
            EnableBoltAttributes(BoltRole1)
            oTopBolt = ThisJoint.CreateBoltInfinitMid(BoltRole1, BoltGrade, BoltType, 0.0#, 0.0#, 1, 1, m_StrutData.BoltDiameter, rEaveBraceNewCS)
            oTopBolt.AssemblyLocation = eAssembleLocation.AfterAssy
            oTopBolt.BoltSet = BoltAssembly
            oTopBolt.SetHoleTolerance(2, False)
            oTopBolt.Connect(MyArr1, eAssembleLocation.AfterAssy)

            ' The top cleat hole tolerance is 18 minus the strut bolt diameter. A 12 bolt gets 6
            ' and a 16 bolt gets 2.
            Dim HoleTolerance1 As Double
            HoleTolerance1 = 18 - m_StrutData.BoltDiameter

            Dim oBoltBHoleParameter As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
            oBoltBHoleParameter.HoleType = eHoleType.bLargeNormal
            oBoltBHoleParameter.HoleTolerance = HoleTolerance1
            oTopBolt.ChangeHole(oTopCleat, oBoltBHoleParameter)

            ResultObjects.Add(oTopBolt)

            ' The second top bolt, joining the top cleat and the tie, sits at the intersection
            ' moved −SetoutDistance along X and −TopPointOffset along Y, with Y reversed on the
            ' ridge. Its CS is SystemCS turned −90° about Y.
            beamXAxis.setFrom(SystemCS.XAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.SetoutDistance * -1)
            origin.setFrom(InterSectPoint3d)
            origin.Add(beamXAxis)

            beamXAxis.setFrom(SystemCS.YAxis)
            beamXAxis.Normalize()
            beamXAxis.Multiply(eBrace.TopPointOffset * -1)
            If (IsRidge) Then
                beamXAxis.Multiply(-1)
            End If
            origin.Add(beamXAxis)

            rEaveBraceNewCS.setFrom(SystemCS)
            rEaveBraceNewCS.RotateCSAroundY(-PI / 2)
            rEaveBraceNewCS.Origin = origin

            oPCleatEaveBolt = ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts2Role, BoltGrade, BoltType, 0, 0, 1, 1, eBrace.TopBoltsDiameter, rEaveBraceNewCS)
            oPCleatEaveBolt.AssemblyLocation = eAssembleLocation.LastAssy
            oPCleatEaveBolt.BoltSet = BoltAssembly
            oPCleatEaveBolt.SetHoleTolerance(2, True)

            MyArr1 = ThisJoint.CreateObjectsArray
            'create secondBoltArr and add oTopcleat , oEavesBrace to obltArr2
            MyArr1.Add(oTopCleat)
            MyArr1.Add(oEavesBrace)

            'Diaphragm(Strap) strut 
            If flangeCleatStiffnerDisplacement > 0 AndAlso Not IsRidge Then
                ' For a diaphragm (strap) strut on eaves with a positive displacement, the bolt's
                ' binding length is reduced by displacement × factor and its calculation does not
                ' finish at the gap. A displacement of 50 gives −50.
                oPCleatEaveBolt.BindingLengthAddition = -flangeCleatStiffnerDisplacement * AllowFlangeCleatStiffenerIsMirror
                oPCleatEaveBolt.Connect(MyArr1, eAssembleLocation.LastAssy)
                ResultObjects.Add(oPCleatEaveBolt)
                oPCleatEaveBolt.FinishCalculationAtGap = False
            Else
                oPCleatEaveBolt.Connect(MyArr1, eAssembleLocation.LastAssy)
                ResultObjects.Add(oPCleatEaveBolt)
            End If

        End If

        'create oPointBolts
        rEaveBraceNewCS.setFrom(oEavesBrace.getSysCSStart)

        ' The binding bolts at the tie start are built from the tie's own start CS, at
        ' −(BottomHolesPitch/2 + BottomEndDistance) along X. Ridge and dropped ties offset
        ' TieOffset along Z and turn 90° about X; eaves ties first flip 180° about X and offset
        ' −TieOffset along Y.
        If IsRidge Then
            origin.Create(eBrace.BottomHolesPitch / -2 - eBrace.BottomEndDistance, 0.0#, eBrace.TieOffset)
            origin.TransformBy(rEaveBraceNewCS.Matrix3d)
            rEaveBraceNewCS.Origin = origin
            rEaveBraceNewCS.RotateCSAroundX(PI / 2)
        ElseIf IsDropped Then
            origin.Create(eBrace.BottomHolesPitch / -2 - eBrace.BottomEndDistance, 0.0#, eBrace.TieOffset)
            origin.TransformBy(rEaveBraceNewCS.Matrix3d)
            rEaveBraceNewCS.Origin = origin
            rEaveBraceNewCS.RotateCSAroundX(PI / 2)
        Else
            rEaveBraceNewCS.RotateCSAroundX(PI)
            origin.Create(eBrace.BottomHolesPitch / -2 - eBrace.BottomEndDistance, -eBrace.TieOffset, 0.0#)
            origin.TransformBy(rEaveBraceNewCS.Matrix3d)
            rEaveBraceNewCS.Origin = origin
        End If

        ' The first bolt sits half a pitch forward and the second one full pitch back from it.
        ' With pitch 60 and end distance 30, the origin at −60 gives bolts at −30 and −90.
        tempcs1.setFrom(rEaveBraceNewCS)
        beamXAxis.setFrom(tempcs1.XAxis)
        beamXAxis.Normalize()
        beamXAxis.Multiply(eBrace.BottomHolesPitch / 2)
        origin.setFrom(tempcs1.Origin)
        origin.Add(beamXAxis)
        tempcs1.Origin = origin

        tempcs1.RotateCSAroundX(PI)

        ' The first binding bolt clamps the tie and the flange cleat.
        oBindingBolt = ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts1Role, BoltGrade, BoltType, eBrace.BottomHolesPitch, 0.0#, 1, 1, eBrace.BottomBoltsDiameter, tempcs1)
        oBindingBolt.AssemblyLocation = eAssembleLocation.LastAssy
        oBindingBolt.BoltSet = BoltAssembly
        oBindingBolt.SetHoleTolerance(2, True)
        MyArr1 = ThisJoint.CreateObjectsArray
        MyArr1.Add(oEavesBrace)
        MyArr1.Add(oFlangeCleat)

        'Diaphragm(Strap) strut 
        If flangeCleatStiffnerDisplacement > 0 AndAlso IsRidge Then
            ' On a ridge with a positive displacement, this bolt's binding length is reduced by
            ' the raw displacement, not by displacement × factor, and its calculation does not
            ' finish at the gap.
            oBindingBolt.BindingLengthAddition = -flangeCleatStiffnerDisplacement
            oBindingBolt.Connect(MyArr1, eAssembleLocation.LastAssy)
            ResultObjects.Add(oBindingBolt)
            oBindingBolt.FinishCalculationAtGap = False
        Else
            oBindingBolt.Connect(MyArr1, eAssembleLocation.LastAssy)
            ResultObjects.Add(oBindingBolt)
        End If

        beamXAxis.setFrom(tempcs1.XAxis)
        beamXAxis.Normalize()
        beamXAxis.Multiply(eBrace.BottomHolesPitch * -1)
        origin.setFrom(tempcs1.Origin)
        origin.Add(beamXAxis)
        tempcs1.Origin = origin

        'create the secondBindingBolt
        oBindingBolt = ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts1Role, BoltGrade, BoltType, eBrace.BottomHolesPitch, 0.0#, 1, 1, eBrace.BottomBoltsDiameter, tempcs1)
        ' The second binding bolt connects only the tie, with its binding length extended by
        ' BottomCleatThickness.
        oBindingBolt.AssemblyLocation = eAssembleLocation.LastAssy
        oBindingBolt.BoltSet = BoltAssembly
        oBindingBolt.SetHoleTolerance(2, True)
        oBindingBolt.BindingLengthAddition = eBrace.BottomCleatThickness
        MyArr1 = ThisJoint.CreateObjectsArray
        MyArr1.Add(oEavesBrace)
        oBindingBolt.Connect(MyArr1, eAssembleLocation.LastAssy)
        ResultObjects.Add(oBindingBolt)

        'create hole in eavesbrace cleat
        origin.Create(eBrace.BottomHolesPitch / 2, 0.0#, 0.0#)
        ' The slot pattern origin is half a pitch along the binding-bolt CS, which matches the
        ' first bolt's position. Its orientation is the stiffener system turned 90° about Y and
        ' then 15° about Z; the ridge first moves by the displacement along Z and turns −15°.
        origin.TransformBy(rEaveBraceNewCS.Matrix3d)

        rEaveBraceNewCS.setFrom(StiffenerLocationCS)
        rEaveBraceNewCS.Origin = origin
        rEaveBraceNewCS.RotateCSAroundY(PI / 2)

        If IsRidge Then
            beamXAxis.Create(0, 0, flangeCleatStiffnerDisplacement)
            rEaveBraceNewCS.TranslateCS(beamXAxis)
            rEaveBraceNewCS.RotateCSAroundZ(-1 * (15 * PI / 180))
        Else
            rEaveBraceNewCS.RotateCSAroundZ(15 * PI / 180)
        End If

        r_rowrole = ThisJoint.CreateRole("Hole")
        ' The circular arranger uses BottomHolesPitch with a count of 1. The slot length is the
        ' 30° arc at that radius plus bolt diameter + 2, so pitch 60 with a 12 bolt gives 31.4 +
        ' 14 ≈ 45.4.
        Dim r_rectholepattern As Hole = oFlangeCleat.CreateHolePattern(r_rowrole, eHoleType.bLargeSlot, ePatternArranger.bPattDirectionX, eBrace.BottomBoltsDiameter + 2, eBeamEnd.BeamBegin, rEaveBraceNewCS)
        r_rectholepattern.SetCircularArrangerInfo(eBrace.BottomHolesPitch, 1)
        r_rectholepattern.SetHoleSlotLength(eBrace.BottomHolesPitch * Math.PI * 2 / 12 + eBrace.BottomBoltsDiameter + 2)
        ResultObjects.Add(r_rectholepattern)

        ' The stitched fillet weld sits at the tie's extended start and joins the tie, flange
        ' cleat and stiffener. For a mirrored cleat, the stiffener is the first straight beam
        ' connected to the flange cleat whose section matches StiffenerSectionName; if none
        ' matches, no stiffener is added.
        Dim rEavesStiffenerCleatWeld As Weld = ThisJoint.CreateWeld(Me.m_WeldRole, eWeldType.FilletStitchedStaggered, UpperWeldSize, oPoint, Me.SystemCS)
        MyArr2 = ThisJoint.CreateObjectsArray
        MyArr2.Add(oEavesBrace)
        MyArr2.Add(oFlangeCleat)

        If (stiffenerIsMirrord) Then
            Dim arrObjs As AstObjectsArr = ThisJoint.CreateObjectsArray
            arrObjs = oFlangeCleat.GetConnectedObjects
            For Each oObj As AstObject In arrObjs
                If oObj.IsKindOf(eClassType.StraightBeamClass) Then
                    Dim oBeam As StraightBeam = oObj
                    If eBrace.StiffenerSectionName = oBeam.getProfType.getSectionName Then
                        MyArr2.Add(oBeam)
                        Exit For
                    End If
                End If
            Next
        Else
            MyArr2.Add(oAllowFlangeCleatStiffener)
        End If
        rEavesStiffenerCleatWeld.Connect(MyArr2, eAssembleLocation.LastAssy)
        ResultObjects.Add(rEavesStiffenerCleatWeld)

    End Sub

#End Region

End Class
