' Builds the eaves-stiffener assembly for one rail/row position: an optional packing plate, a
' stiffener cleat, an optional eaves brace cleat and two bolt groups, all placed from a local
' system derived from thisCS and refPoint. mainCS is fixed first and every later part is offset
' from its origin along its Y and Z axes, or along thisCS.XAxis. StiffenerThickness and
' EavesBraceCleatThickness are read from profiles created earlier, so parts are stacked outward in
' order: packing plate, then stiffener cleat, then brace cleat. The shared objset collects
' whatever the web bolts must join, which makes the creation order matter.
Option Strict Off
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers

Partial Public Class TalvedexSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

    '-------------------------------------------------------------

    Private Sub CreateTalvedexEavesStiffeners(ByVal thisCS As DSCGEOMCOMLib.CS3d _
, ByVal refPoint As DSCGEOMCOMLib.Point3d _
, ByVal HangerCleat As StraightBeam _
, Optional ByVal IsSRS As Boolean = False)
        Dim objset As AstObjectsArr
        Dim mainCS As CS3d
        Dim mainCS2 As CS3d
        Dim StiffenerCleat As StraightBeam
        Dim PackingPlate As StraightBeam
        Dim Bolt As Bolt
        Dim Bolt1 As Bolt
        Dim EavesBeamStartPoint As Point3d
        Dim HoleDef As BoltHoleDefinition
        Dim HoleDef2 As BoltHoleDefinition
        ' StiffenerThickness stays 0 unless the countersunk branch creates a packing plate, so
        ' every later Y offset adds the plate only when one exists.
        Dim StiffenerThickness, EavesBraceCleatThickness As Double
        Dim StiffenerStartPoint As Point3d
        Dim EavesStiffenerComp As StraightBeam
        Dim CutPlane As New plane
        Dim tempPoint As New Point3d
        Dim tempVector As New Vector3d

        mainCS = New CS3d
        mainCS.setFrom(thisCS)
        PackingPlate = Nothing

        ' The plane passes through the eaves beam's top-flange-end reference point with
        ' thisCS.ZAxis as its normal; refPoint is projected onto it so the assembly origin lies on
        ' that face.
        EavesBeam.getRefAxisWCS(eProfRefAxis.TFlangeEnd, tempPoint, tempVector)
        tempVector.setFrom(thisCS.ZAxis)
        CutPlane.CreateFromPointAndNormal(tempPoint, tempVector)

        tempPoint.setFrom(refPoint)
        tempPoint.orthoProject(CutPlane)
        'Construct CS at refnode………..cs of Eavesbeam
        mainCS.Origin = tempPoint
        ' The quarter turn about X sets the axes that all later Y (through-thickness) and Z
        ' (along-gauge) offsets use.
        mainCS.RotateCSAroundX(-Math.PI / 2.0#)
        '--------------------------------------------------------------------
        EavesBeamStartPoint = New Point3d
        StiffenerStartPoint = New Point3d
        mainCS2 = New CS3d
        StiffenerThickness = 0

        ' Only countersunk bolting gets a packing plate, and only that plate gives
        ' StiffenerThickness a non-zero value.
        If Me.CounterSunkBolts = True Then
            EavesBeamStartPoint.setFrom((mainCS.Origin))
            tempVector.setFrom(mainCS.YAxis)
            tempVector.Normalize()
            tempVector.Multiply((Me.EavesBraceData.EavesBeamThickness))
            EavesBeamStartPoint.Add(tempVector)
            tempVector.setFrom(mainCS.ZAxis)
            tempVector.Normalize()
            ' Z offset GaugeLine1 + GaugeLine2/2 puts the point midway between the two gauge
            ' lines; for example, 40 and 70 give 75.
            tempVector.Multiply(Me.EavesBraceData.EavesBeamGaugeLine1 + Me.EavesBraceData.EavesBeamGaugeLine2 / 2)
            EavesBeamStartPoint.Add(tempVector)
            'stiffenerStart Point
            StiffenerStartPoint.setFrom(EavesBeamStartPoint)
            tempVector.Normalize()
            tempVector.Multiply((Me.EavesBraceData.EavesBeamGaugeLine2 + Me.EavesBraceData.PackingPlateEndDist * 2) / -2)
            EavesBeamStartPoint.Add(tempVector)
            tempVector.Multiply(-1)
            StiffenerStartPoint.Add(tempVector)

            '-----Creating PP with respect to CS------------------------------
            mainCS2.setFrom(mainCS)

            mainCS2.RotateCSAroundY(Math.PI / 2.0#)
            mainCS2.RotateCSAroundX(Math.PI / 2.0#)

            ' The role name joins a fixed tag with m_RailCount and m_RowCount, giving each
            ' rail/row position its own role.
            Me.m_PackingPlateRole = ConstructRole(Me.PackingPlateRoleName & "#50" & Me.m_RailCount & Me.m_RowCount, eClassType.StraightBeam, False)


            RoofAntiSagBase1.EnableBeamAttributes(Me.m_PackingPlateRole)

            PackingPlate = Me.ThisJoint.CreateStraightBeam(Me.EavesBraceData.PpClassName, Me.EavesBraceData.PpSectionName, Me.m_PackingPlateRole, EavesBeamStartPoint, StiffenerStartPoint, mainCS2)

            '---------------------------------------------------------------------------------------------------------------
            PackingPlate.refAxis = eProfRefAxis.HWebEnd
            PackingPlate.Material = Me.PackingPlateMaterial
            PackingPlate.Coating = Me.PackingPlateCoating
            PackingPlate.Denotation = Me.PackingPlateName
            PackingPlate.Note = Me.PackingPlateOthers
            If Me.PackingPlateCommodity <> "" Then
                PackingPlate.ItemNumber = Me.PackingPlateCommodity
            End If
            Me.ResultObjects.Add(PackingPlate)
            '------------------------------------------------------------

            StiffenerThickness = PackingPlate.getProfType.getGeometricalData(eProfCommonData.TypeThickness)

            tempVector.setFrom(mainCS.YAxis)
            tempVector.Normalize()
            tempVector.Multiply(StiffenerThickness)
        End If

        ' Both points are reset to the origin, so the cleat's position does not depend on the
        ' plate's end points.
        EavesBeamStartPoint.setFrom((mainCS.Origin))
        StiffenerStartPoint.setFrom((mainCS.Origin))

        tempVector.setFrom(mainCS.ZAxis)
        tempVector.Normalize()
        tempVector.Multiply(Me.EavesBraceData.StiffenerBottomGap)
        EavesBeamStartPoint.Add(tempVector)
        StiffenerStartPoint.Add(tempVector)

        tempVector.setFrom(mainCS.YAxis)
        tempVector.Normalize()
        ' The cleat sits on top of the eaves beam thickness plus any packing plate; with no plate
        ' only EavesBeamThickness is used.
        tempVector.Multiply(Me.EavesBraceData.EavesBeamThickness + StiffenerThickness)
        EavesBeamStartPoint.Add(tempVector)
        StiffenerStartPoint.Add(tempVector)

        tempVector.setFrom(thisCS.XAxis)
        tempVector.Normalize()
        ' The cleat is centred on the origin along thisCS.XAxis, not mainCS, with
        ' StiffenerLength/2 on each side.
        tempVector.Multiply(Me.EavesBraceData.StiffenerLength / 2)
        EavesBeamStartPoint.Add(tempVector)
        tempVector.Multiply(-1)
        StiffenerStartPoint.Add(tempVector)

        '------------------Creation of Eaves Stiffener Cleat and connecting it to EavesBeam, HangerCleat and Bolt

        'create the Material Role for Eaves Stiffener Cleats
        mainCS2.setFrom(mainCS)
        ' Role names are rebuilt on each call from the current m_RailCount and m_RowCount.
        Me.m_EavesStiffenerCleatRole = ConstructRole(Me.EavesStiffenerCleatRoleName & "#4" & Me.m_RailCount & Me.m_RowCount, eClassType.StraightBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_EavesStiffenerCleatRole)

        StiffenerCleat = Me.ThisJoint.CreateStraightBeam(EavesBraceData.StiffenerClassName, EavesBraceData.StiffenerSectionName, _
                        Me.m_EavesStiffenerCleatRole, EavesBeamStartPoint, StiffenerStartPoint, _
                        mainCS2)

        StiffenerCleat.refAxis = eProfRefAxis.TFlangeEnd
        StiffenerCleat.Material = Me.EavesStiffenerCleatMaterial
        StiffenerCleat.Coating = Me.EavesStiffenerCleatCoating
        StiffenerCleat.Denotation = Me.EavesStiffenerCleatName
        StiffenerCleat.Note = Me.EavesStiffenerCleatOthers
        If Me.EavesStiffenerCleatCommodity <> "" Then
            StiffenerCleat.ItemNumber = Me.EavesStiffenerCleatCommodity
        End If
        Me.ResultObjects.Add(StiffenerCleat)
        ' The cleat's top flange thickness is kept so the brace cleat can be stacked outside it
        ' later.
        EavesBraceCleatThickness = StiffenerCleat.getProfType.getGeometricalData(eProfCommonData.TypeTopFlangeThickness)

        'Bolt 
        mainCS2.setFrom(mainCS)

        tempVector.setFrom(mainCS2.YAxis)
        tempVector.Normalize()
        ' For a turned SRS the bolt origin is moved along Y by FlangeHoleDist; otherwise it is
        ' moved by a fixed 55. The two branches also pass the spacing and count arguments in
        ' swapped positions.
        If IsSRS = True AndAlso Me.UseTurnedSRS = True Then
            tempVector.Multiply(Me.EavesBraceData.FlangeHoleDist)
            tempPoint.setFrom(mainCS2.Origin)
            tempPoint.Add(tempVector)
            mainCS2.Origin = tempPoint
            Bolt = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
                    Me.EavesBraceData.FlangeHolePitch, 0, 2, 1, _
                    Me.EavesBraceData.FlangeBoltsDiameter, mainCS2)
        Else
            tempVector.Multiply(55)
            tempPoint.setFrom(mainCS2.Origin)
            tempPoint.Add(tempVector)
            mainCS2.Origin = tempPoint
            Bolt = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, Me.BoltsGrade, Me.BoltsType, 0, _
                    40, 1, 2, Me.EavesBraceData.FlangeBoltsDiameter, mainCS2)
        End If
        Bolt.AssemblyLocation = eAssembleLocation.Shop
        Bolt.BoltSet = Me.BoltsAssembly
        ' Tolerance 2 is applied before Connect, and the per-part holes are overridden afterwards
        ' with ChangeHole.
        Bolt.SetHoleTolerance(2.0#, True)
        objset = Me.ThisJoint.CreateObjectsArray
        objset.Add(StiffenerCleat)
        objset.Add(EavesBeam)
        objset.Add(HangerCleat)
        Bolt.Connect(objset, eAssembleLocation.Shop)
        Me.ResultObjects.Add(Bolt)
        '-------------
        HoleDef = Me.ThisJoint.CreateBoltHoleParameter
        ' Hole type 2 with slot length 24 and tolerance 2 is the shared base; only HoleOffset
        ' differs between the three cases below.
        HoleDef.HoleType = 2
        HoleDef.HoleSlotLength = 24
        HoleDef.HoleTolerance = 2
        HoleDef.HoleDirection = eAxisDirection.GPlusToGMinus
        If IsSRS = True AndAlso Me.UseTurnedSRS = True Then

            ' Turned SRS: for example, FlangeHoleDist 40, beam thickness 3 and no plate give 59 -
            ' 37 = 22.
            HoleDef.HoleOffset = 59 - (Me.EavesBraceData.FlangeHoleDist - Me.EavesBraceData.EavesBeamThickness - StiffenerThickness)

            Bolt.ChangeHole(StiffenerCleat, HoleDef)
        ElseIf IsSRS = True AndAlso Me.UseTurnedSRS = False Then

            ' Non-turned SRS subtracts a fixed 35; for example, beam thickness 3 with no plate
            ' gives 29 + 3 - 35 = -3.
            HoleDef.HoleOffset = 29 + Me.EavesBraceData.EavesBeamThickness + StiffenerThickness - 35
            Bolt.ChangeHole(StiffenerCleat, HoleDef)
        Else

            ' In the non-SRS case the offset subtracts FlangeHoleDist, and the hanger cleat also
            ' gets its own slotted hole of length 25.
            HoleDef.HoleOffset = 29 + Me.EavesBraceData.EavesBeamThickness + StiffenerThickness - Me.EavesBraceData.FlangeHoleDist
            Bolt.ChangeHole(StiffenerCleat, HoleDef)

            'CS MID Holes
            HoleDef2 = Me.ThisJoint.CreateBoltHoleParameter
            HoleDef2.HoleType = 2
            HoleDef2.HoleDirection = eAxisDirection.GPlusToGMinus
            HoleDef2.HoleSlotLength = 25
            HoleDef2.HoleTolerance = 2
            Bolt.ChangeHole(HangerCleat, HoleDef2)
        End If

        'create the Material Role for Bottem/Eves Brace Cleats 
        Me.m_EavesBraceCleatRole = ConstructRole(Me.EavesBraceCleatRoleName & "#3" & Me.m_RailCount & Me.m_RowCount, eClassType.StraightBeam, False)
        ' The brace cleat role is set up even when EavesBraceCleat is False; the cleat itself is
        ' created only inside the If.
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_EavesBraceCleatRole)

        ' A fresh array starts here, so the web bolts below join only the brace cleat (if made),
        ' the packing plate (if countersunk), the stiffener cleat and the eaves beam.
        objset = Me.ThisJoint.CreateObjectsArray

        'bottom/eaves brace cleat 
        If Me.EavesBraceCleat = True Then
            ' The brace cleat lies at the gauge midpoint and outside the beam, the plate and the
            ' stiffener cleat flange.
            tempPoint.setFrom(mainCS.Origin)
            tempVector.setFrom(mainCS.ZAxis)
            tempVector.Normalize()
            tempVector.Multiply(Me.EavesBraceData.EavesBeamGaugeLine1 + Me.EavesBraceData.EavesBeamGaugeLine2 / 2)
            tempPoint.Add(tempVector)
            tempVector.setFrom(mainCS.YAxis)
            tempVector.Normalize()
            tempVector.Multiply(Me.EavesBraceData.EavesBeamThickness + StiffenerThickness + EavesBraceCleatThickness)
            tempPoint.Add(tempVector)


            '---------------------------------------------------------------------------------

            tempVector.setFrom(mainCS.XAxis)
            tempVector.Normalize()
            ' The X shift is SetoutDistance + BottomCleatThickness, and its sign depends on the
            ' hand.
            tempVector.Multiply(Me.EavesBraceData.SetoutDistance + Me.EavesBraceData.BottomCleatThickness)

            mainCS2.setFrom(mainCS)

            mainCS2.RotateCSAroundY(-Math.PI / 2.0#)
            ' Change hand keeps the -90° Y rotation and the positive X shift; otherwise the shift
            ' is negated and the system is turned a further 180°, so the cleat is mirrored.
            If Me.EavesBraceCleatChangeHand = True Then
            Else
                tempVector.Multiply(-1)
                mainCS2.RotateCSAroundY(Math.PI)
            End If

            tempPoint.Add(tempVector)


            EavesBeamStartPoint.setFrom((tempPoint))
            StiffenerStartPoint.setFrom((tempPoint))

            tempVector.setFrom(mainCS.ZAxis)
            tempVector.Normalize()

            If Me.EavesBraceCleatChangeHand = True Then
                ' The hand also reverses which end point gets +BottomCleatLength/2 and which gets
                ' -BottomCleatLength/2, keeping the cleat centred on the gauge midpoint.
                tempVector.Multiply(Me.EavesBraceData.BottomCleatLength / -2)
            Else
                tempVector.Multiply(Me.EavesBraceData.BottomCleatLength / 2)
            End If
            StiffenerStartPoint.Add(tempVector)
            tempVector.Multiply(-1)
            EavesBeamStartPoint.Add(tempVector)

            EavesStiffenerComp = Me.ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName, EavesBraceData.BottomCleatSectionName, _
                    Me.m_EavesBraceCleatRole, EavesBeamStartPoint, StiffenerStartPoint, _
                    mainCS2)

            EavesStiffenerComp.refAxis = eProfRefAxis.TFlangeEnd
            EavesStiffenerComp.Material = Me.EavesBraceCleatMaterial
            EavesStiffenerComp.Coating = Me.EavesBraceCleatCoating
            EavesStiffenerComp.Denotation = Me.EavesBraceCleatName
            EavesStiffenerComp.Note = Me.EavesBraceCleatOthers
            If Me.EavesBraceCleatCommodity <> "" Then
                EavesStiffenerComp.ItemNumber = Me.EavesBraceCleatCommodity
            End If
            ' The brace cleat goes to m_EavesBraceCleats rather than ResultObjects, unlike the
            ' other parts created here.
            Me.m_EavesBraceCleats.Add(EavesStiffenerComp)

            objset.Add(EavesStiffenerComp)

        End If

        'Eaves Brace Cleat bolts
        '-----------------------------------------------------------
        tempPoint.setFrom(mainCS.Origin)
        ' The web bolt origin is the same gauge midpoint, GaugeLine1 + GaugeLine2/2 along mainCS
        ' Z.
        tempVector.setFrom(mainCS.ZAxis)
        tempVector.Normalize()
        tempVector.Multiply(Me.EavesBraceData.EavesBeamGaugeLine1 + Me.EavesBraceData.EavesBeamGaugeLine2 / 2)
        tempPoint.Add(tempVector)
        '----------------------------------------------------------
        mainCS2.setFrom(mainCS)
        mainCS2.Origin = tempPoint
        ' The quarter turn about X points the web bolt axis through the stacked plates instead of
        ' along the flange.
        mainCS2.RotateCSAroundX(Math.PI / 2.0#)

        Dim ejRole As Role
        ' The web bolts get their own bolt role with the nuts-under-head attribute set to 0,
        ' separate from m_BoltsRole used above.
        ejRole = ConstructRole(Me.BoltsModelRoleName & "#101", eClassType.Bolt, False)
        RoofAntiSagBase1.EnableBoltAttributes(ejRole)
        ejRole.Attribute(eAttributeCodes.ATT_NUTSUNDERHEAD) = 0

        Dim boltType As String
        If Me.CounterSunkBolts = True Then
            boltType = "CSK"
            ' The packing plate is joined only in the countersunk case, which is also the only
            ' case in which PackingPlate is not Nothing.
            objset.Add(PackingPlate)
        Else
            boltType = Me.BoltsType
        End If

        ' The spacing argument is GaugeLine2 and the origin sits midway between the gauge lines.
        Bolt1 = Me.ThisJoint.CreateBoltInfinitMid(ejRole, Me.BoltsGrade, boltType, _
            0, Me.EavesBraceData.EavesBeamGaugeLine2, 1, 2, Me.EavesBraceData.WebBoltsDiameter, mainCS2)
        Bolt1.AssemblyLocation = eAssembleLocation.Shop
        Bolt1.BoltSet = Me.BoltsAssembly
        Bolt1.SetHoleTolerance(2.0#, True)

        Me.ResultObjects.Add(Bolt1)
        '-----------------
        objset.Add(StiffenerCleat)
        objset.Add(EavesBeam)
        ' Connect runs after the bolt is added to ResultObjects, once objset holds all parts for
        ' this case.
        Bolt1.Connect(objset, eAssembleLocation.Shop)
        '-----------------

        'CS MID Holes
        If Me.CounterSunkBolts = True Then
            Dim CSPPHoleDef As BoltHoleDefinition

            CSPPHoleDef = Me.ThisJoint.CreateBoltHoleParameter
            ' The plate hole tolerance is set to PackingPlateHoleDia minus the bolt diameter; for
            ' example, 22 and 16 give 6.
            CSPPHoleDef.HoleTolerance = Me.EavesBraceData.PackingPlateHoleDia - Me.EavesBraceData.WebBoltsDiameter
            Bolt1.ChangeHole(PackingPlate, CSPPHoleDef)

            ' The same definition object is then changed to a countersunk hole with head diameter
            ' twice the bolt diameter, sunk depth 7 and a 90° angle, and applied to the eaves
            ' beam.
            CSPPHoleDef.HoleType = eHoleType.CounterSunk
            CSPPHoleDef.HoleTolerance = 2.0#
            CSPPHoleDef.HoleHeadDiameter = Me.EavesBraceData.WebBoltsDiameter * 2
            CSPPHoleDef.HoleSunkDepth = 7
            CSPPHoleDef.HoleAlpha_e = 90

            Bolt1.ChangeHole(EavesBeam, CSPPHoleDef)
        End If

    End Sub

End Class
