' Builds one horizontal strut (HCS) run between two side rails, or between the top side rail and
' the eaves beam. CreateTalvedexHCS finds the two fixing points by intersecting a line along the
' local Y axis with each rail. It then adds optional packing plates on the first and last spans,
' end cleats and fixing bolts at both rails, the strut beam with both ends shortened, and a weld
' joining the strut to its cleats. Each created part, bolt, shortening and weld is added to
' ResultObjects. Bolts are kept in m_StrutFixingBolts by row and rail, so the next span reuses the
' bolt on the rail it shares with this one. SideRailFlushWeb is rewritten when a flange check
' passes, which changes later calls.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Partial Public Class TalvedexSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

    ''' <summary>
    ''' settingOut shifts the whole run along the local X axis. IsEavesHanger pairs the top side
    ''' rail with EavesBeam instead of rails m_RailCount and m_RailCount + 1. A CancelRuleException
    ''' is thrown when the fixing line misses either rail.
    ''' </summary>
    Private Sub CreateTalvedexHCS(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False)
        Dim piPackingPlateLeft, piPackingPlateRight As AstSTEELAUTOMATIONLib.StraightBeam
        Dim piStrutEndLeft, piStrutEndRight As AstSTEELAUTOMATIONLib.StraightBeam
        Dim piObjs As AstSTEELAUTOMATIONLib.AstObjectsArr
        Dim piHCS As AstSTEELAUTOMATIONLib.StraightBeam
        Dim piLeftFixingBolt, piRightFixingBolt As AstSTEELAUTOMATIONLib.Bolt
        Dim bUsePacking As Boolean = False
        Dim pntFixingPoint As DSCGEOMCOMLib.Point3d
        Dim piRail As AstSTEELAUTOMATIONLib.StraightBeam
        Dim dRailFlangeWidth As Double
        Dim piBeamShorteningHCS As AstSTEELAUTOMATIONLib.BeamShortening
        Dim piHoleDef As AstSTEELAUTOMATIONLib.BoltHoleDefinition
        Dim pntLeft As DSCGEOMCOMLib.Point3d
        Dim pntStart As DSCGEOMCOMLib.Point3d
        Dim bStartFlush As Boolean
        Dim bEndFlush As Boolean
        ' Packing plate thickness in model units. It offsets the fixing points, the bolt origins
        ' and both strut shortening planes whenever a packing plate is used.
        Dim dPackingThickness As Double = 6.0#
        Dim CSEndFor2ndRun As DSCGEOMCOMLib.Point3d
        Dim piRail2 As AstSTEELAUTOMATIONLib.StraightBeam
        Dim pAx As Axis
        Dim piBeamShortening As AstSTEELAUTOMATIONLib.BeamShortening
        Dim polyPoints As DSCGEOMCOMLib.Point3d
        Dim piWeldPackingPlateLeft As AstSTEELAUTOMATIONLib.Weld
        Dim pCs1 As DSCGEOMCOMLib.CS3d
        Dim oPlane As DSCGEOMCOMLib.plane
        Dim pntEndEavesCorner As DSCGEOMCOMLib.Point3d


        ' Works on a copy of SystemCS, so moving the origin by settingOut leaves SystemCS
        ' unchanged for the later steps that still use its axes.
        Dim loCS1 As New DSCGEOMCOMLib.CS3d
        loCS1.setFrom(SystemCS)

        Dim loVec As New DSCGEOMCOMLib.Vector3d
        Dim loPoint As New DSCGEOMCOMLib.Point3d

        'Move the origin to the outside of the rail by settingOut 
        loVec.setFrom(loCS1.XAxis)
        loVec.Normalize()
        loVec.Multiply(settingOut)
        loPoint.setFrom(loCS1.Origin)
        loPoint.Add(loVec)
        loCS1.Origin = loPoint

        Dim oPnt As New DSCGEOMCOMLib.Point3d
        CSEndFor2ndRun = New DSCGEOMCOMLib.Point3d
        ' The eaves case aims at GaugeLine1 + GaugeLine2 and drops by GaugeLine2 / 2 after the
        ' intersections. With GaugeLine1 = 40 and GaugeLine2 = 60, the eaves line is found at 100
        ' and lowered to 70, the same height the plain case uses directly (40 + 30).
        If IsEavesHanger Then
            oPnt.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        Else
            oPnt.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        End If

        ' The point is built in loCS1 local coordinates and moved to model coordinates, so the
        ' axis below runs along loCS1.YAxis at the gauge height.
        oPnt.TransformBy(loCS1.Matrix3d)

        pAx = New Axis(loCS1.YAxis, oPnt)


        ' The eaves run always starts from the last side rail. Otherwise m_RailCount selects the
        ' lower rail and the next index the upper one, so m_RailCount + 1 must be a valid index of
        ' SideRails.
        If IsEavesHanger Then
            piRail = (SideRails.Item(SideRails.Count - 1))
            piRail2 = EavesBeam
        Else
            piRail = (SideRails.Item(m_RailCount))
            piRail2 = (SideRails.Item(m_RailCount + 1))
        End If

        dRailFlangeWidth = GetRailThickness(piRail, Me.ManufacturerName)


        Dim dRailFlangeWidth2 As Double = GetRailThickness(piRail2, Me.ManufacturerName)

        Dim bInt As Boolean = False

        pntFixingPoint = New DSCGEOMCOMLib.Point3d
        ' The intersection point on the first rail becomes the origin for everything on the left
        ' side. A miss cancels the whole rule rather than placing a strut with no support.
        bInt = pAx.IntersectWithBeam(piRail, pntFixingPoint, CType(0, AstSTEELAUTOMATIONLib.eBodyContext), True, False)

        If Not bInt Then
            Throw New CancelRuleException
        End If

        ' The second axis starts at the hit on the first rail, so the second intersection is found
        ' along the same line toward piRail2.
        oPnt.setFrom(pntFixingPoint)
        pAx = New Axis(loCS1.YAxis, oPnt)

        bInt = pAx.IntersectWithBeam(piRail2, pntFixingPoint, CType(0, AstSTEELAUTOMATIONLib.eBodyContext), True, False)

        If Not bInt Then
            Throw New CancelRuleException
        End If


        ' CSEndFor2ndRun holds the fixing point on the second rail. It anchors the right cleat,
        ' the right bolt and the strut end plane.
        CSEndFor2ndRun.setFrom(pntFixingPoint)


        If IsEavesHanger Then
            loVec.setFrom(loCS1.ZAxis)
            loVec.Normalize()
            loVec.Multiply(RailData.GaugeLine2 / -2)

            oPnt.Add(loVec)
            CSEndFor2ndRun.Add(loVec)

        End If

        pntStart = New DSCGEOMCOMLib.Point3d
        pntLeft = New DSCGEOMCOMLib.Point3d
        pCs1 = New DSCGEOMCOMLib.CS3d
        bUsePacking = False
        Dim bUseCleatForEndCorner As Boolean = False

        ' Role for the countersunk bolts used wherever a packing plate sits between rail and
        ' cleat.
        Dim PsackingPlateUpperEndPointRole As AstSTEELAUTOMATIONLib.Role = ConstructionHelpers.ConstructRole("Bolt#99", 406, False)
        RoofAntiSagBase1.EnableBoltAttributes(PsackingPlateUpperEndPointRole)

        ' A packing plate at the start is only considered on the first span of C-section rails.
        If m_RailCount = 0 AndAlso IsCSection Then


            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                ' A True flange check removes the bottom side from SideRailFlushWeb ("Both"
                ' becomes "Top", "Bottom" becomes "None"). The field keeps the new value for every
                ' later call.
                If Me.CheckRailFlange(loCS1, piRail, CSEndFor2ndRun, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then

                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Top"
                    ElseIf SideRailFlushWeb = "Bottom" Then
                        SideRailFlushWeb = "None"
                    End If

                Else


                    ' oPnt itself is moved by the packing thickness, so the left cleat, the left
                    ' bolt origin and the strut start all sit 6 further along Y than the rail hit.
                    loVec.setFrom(loCS1.YAxis)
                    loVec.Normalize()
                    loVec.Multiply(dPackingThickness)
                    oPnt.Add(loVec)

                    pntStart.setFrom(oPnt)
                    pntLeft.setFrom(oPnt)

                    ' The plate runs GaugeLine2 + 60 along Z, centred on the fixing point. With
                    ' GaugeLine2 = 60 it spans 60 each side, 120 in total.
                    loVec.setFrom(SystemCS.ZAxis)
                    loVec.Normalize()
                    loVec.Multiply((RailData.GaugeLine2 + 60) / 2)
                    pntStart.Add(loVec)

                    loVec.Multiply(-1)
                    pntLeft.Add(loVec)

                    ' Stepping back by half the thickness puts the plate centreline midway between
                    ' the rail face and the moved oPnt.
                    loVec.setFrom(loCS1.YAxis)
                    loVec.Normalize()
                    loVec.Multiply(-dPackingThickness / 2)
                    pntStart.Add(loVec)
                    pntLeft.Add(loVec)


                    pCs1.setFrom(loCS1)
                    pCs1.RotateCSAroundY(Math.PI / 2)
                    pCs1.RotateCSAroundX(Math.PI / 2)

                    ' The role name combines rail and row counts so each plate gets its own role.
                    m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#10" & m_RailCount & m_RowCount, 203, False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)

                    piPackingPlateLeft = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, _
                                                                      m_PackingPlateRole, pntStart, pntLeft, pCs1)

                    piPackingPlateLeft.Material() = PackingPlateMaterial()
                    piPackingPlateLeft.Coating() = PackingPlateCoating()
                    piPackingPlateLeft.Denotation() = PackingPlateName()
                    piPackingPlateLeft.Note() = PackingPlateOthers()
                    If PackingPlateCommodity <> "" Then
                        piPackingPlateLeft.ItemNumber() = PackingPlateCommodity
                    End If


                    ResultObjects.Add(piPackingPlateLeft)


                    bUsePacking = True

                End If

            End If

        End If

        ' A packing plate at the end is only considered on the last span (rails NumberOfRails - 2
        ' and NumberOfRails - 1) of C-section rails.
        If m_RailCount = NumberOfRails - 2 AndAlso IsCSection Then


            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then


                ' An eaves beam with EavesHangerStrut set skips the packing plate just as a True
                ' flange check does, and removes the top side from SideRailFlushWeb.
                If (IsEavesBeam AndAlso EavesHangerStrut) OrElse Me.CheckRailFlange(loCS1, piRail2, oPnt, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then

                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Bottom"
                    ElseIf SideRailFlushWeb = "Top" Then
                        SideRailFlushWeb = "None"
                    End If

                Else

                    ' CSEndFor2ndRun is moved 6 back toward the first rail. This shifts the right
                    ' cleat projection plane, the right bolt origin and the strut end.
                    loVec.setFrom(loCS1.YAxis)
                    loVec.Normalize()
                    loVec.Multiply(-dPackingThickness)
                    CSEndFor2ndRun.Add(loVec)

                    pntStart.setFrom(CSEndFor2ndRun)
                    pntLeft.setFrom(CSEndFor2ndRun)


                    loVec.setFrom(SystemCS.ZAxis)
                    loVec.Normalize()
                    loVec.Multiply((RailData.GaugeLine2 + 60) / 2)
                    pntStart.Add(loVec)

                    loVec.Multiply(-1)
                    pntLeft.Add(loVec)


                    pntEndEavesCorner = New DSCGEOMCOMLib.Point3d
                    pntEndEavesCorner.setFrom(pntStart)


                    ' The half-thickness step here is positive because the plate lies on the
                    ' opposite side of the moved point compared with the left plate.
                    loVec.setFrom(loCS1.YAxis)
                    loVec.Normalize()
                    loVec.Multiply(dPackingThickness / 2)

                    pntStart.Add(loVec)
                    pntLeft.Add(loVec)

                    pCs1.setFrom(loCS1)
                    pCs1.RotateCSAroundY(Math.PI / 2)
                    pCs1.RotateCSAroundX(Math.PI / 2)
                    ' Appending m_RowCount a second time keeps this role name different from the
                    ' left plate's role name for the same rail and row.
                    m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#10" & m_RailCount & m_RowCount & m_RowCount, 203, False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)

                    piPackingPlateRight = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, _
                                                                       m_PackingPlateRole, pntStart, pntLeft, pCs1)

                    piPackingPlateRight.Material() = PackingPlateMaterial()
                    piPackingPlateRight.Coating() = PackingPlateCoating()
                    piPackingPlateRight.Denotation() = PackingPlateName()
                    piPackingPlateRight.Note() = PackingPlateOthers()
                    If PackingPlateCommodity <> "" Then
                        piPackingPlateRight.ItemNumber() = PackingPlateCommodity
                    End If

                    ResultObjects.Add(piPackingPlateRight)

                    bUseCleatForEndCorner = True

                End If

            End If

        End If


        ' The left cleat is centred at the gauge height lifted by Height - GaugeLine1 - GaugeLine2
        ' - CSRotation and set back by Cleat.Offset along X. Its ends are Lenght / 2 above and
        ' below that point. With Lenght = 100 it runs from +50 to -50.
        pntStart.setFrom(oPnt)
        loVec.setFrom(SystemCS.XAxis)
        loVec.Normalize()
        loVec.Multiply(strutData.Cleat.Offset * -1)

        pntStart.Add(loVec)
        loVec.setFrom(SystemCS.ZAxis)
        loVec.Normalize()
        loVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation)
        pntStart.Add(loVec)
        loVec.setFrom(SystemCS.ZAxis)
        loVec.Normalize()
        loVec.Multiply(strutData.Cleat.Lenght / 2)

        pntStart.Add(loVec)

        pntLeft.setFrom(pntStart)
        ' Multiplying the half-length vector by -2 turns +Lenght / 2 into -Lenght, so pntLeft ends
        ' a full cleat length below pntStart.
        loVec.Multiply(-2)

        pntLeft.Add(loVec)
        pCs1.setFrom(loCS1)
        pCs1.RotateCSAroundZ(Math.PI / 2)

        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#5" & m_RailCount & m_RowCount, 203, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        piStrutEndLeft = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, _
                                                      m_StrutEndCleatRole, pntStart, pntLeft, pCs1)

        piStrutEndLeft.refAxis = 6
        piStrutEndLeft.Material() = StrutEndCleatMaterial()
        piStrutEndLeft.Coating() = StrutEndCleatCoating()
        piStrutEndLeft.Denotation() = StrutEndCleatName()
        piStrutEndLeft.Note() = StrutEndCleatOthers()
        If StrutEndCleatCommodity <> "" Then
            piStrutEndLeft.ItemNumber() = StrutEndCleatCommodity
        End If

        ResultObjects.Add(piStrutEndLeft)

        piObjs = ThisJoint.CreateObjectsArray
        ' An empty slot means no earlier span has placed a bolt at this rail and row. Otherwise
        ' the bolt made as the right bolt of the previous span is reused.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then

            pCs1.setFrom(loCS1)
            pCs1.RotateCSAroundX(Math.PI / 2)
            ' The bolt origin is oPnt, which already includes any packing offset.
            pCs1.Origin = oPnt

            If bUsePacking Then

                piLeftFixingBolt = ThisJoint.CreateBoltInfinitMid(PsackingPlateUpperEndPointRole, BoltsGrade, "CSK", 0.0#, RailData.GaugeLine2, 1.0#, 2.0#, strutData.BoltDiameter, pCs1)
                piLeftFixingBolt.AssemblyLocation() = eAssembleLocation.eAL_Logic

                piLeftFixingBolt.BoltSet() = BoltsAssembly

                piLeftFixingBolt.SetHoleTolerance(2.0#, True)

                piObjs.Add(piPackingPlateLeft)
                piObjs.Add(piRail)
                piObjs.Add(piStrutEndLeft)

                piLeftFixingBolt.Connect(piObjs, eAssembleLocation.eAL_Logic)


                ' Countersunk hole in the rail: head diameter 2d and depth (2d - d - 2) / 2. With
                ' d = 12, the head is 24 and the depth is 5.
                piHoleDef = ThisJoint.CreateBoltHoleParameter()
                piHoleDef.HoleType() = eHoleType.eHoT_BLSunk
                piHoleDef.HoleTolerance() = 2.0#
                piHoleDef.HoleHeadDiameter = strutData.BoltDiameter * 2
                piHoleDef.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
                piHoleDef.HoleAlpha_e = 90
                piLeftFixingBolt.ChangeHole(piRail, piHoleDef)

                ' The packing plate gets a slotted hole whose tolerance is 36 - d, for example 24
                ' with a 12 bolt.
                piHoleDef.HoleType() = eHoleType.eHoT_BLTSlot
                piHoleDef.HoleTolerance() = 36 - strutData.BoltDiameter
                piLeftFixingBolt.ChangeHole(piPackingPlateLeft, piHoleDef)


            Else

                piLeftFixingBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0#, RailData.GaugeLine2, 1.0#, 2.0#, strutData.BoltDiameter, pCs1)
                piLeftFixingBolt.AssemblyLocation() = eAssembleLocation.eAL_Logic

                piLeftFixingBolt.BoltSet() = BoltsAssembly

                piLeftFixingBolt.SetHoleTolerance(2.0#, True)

                piObjs.Add(piRail)
                piObjs.Add(piStrutEndLeft)

                piLeftFixingBolt.Connect(piObjs, eAssembleLocation.eAL_Logic)

            End If

            ResultObjects.Add(piLeftFixingBolt)
            m_StrutFixingBolts(m_RowCount, m_RailCount) = piLeftFixingBolt

        Else
            ' The existing bolt keeps its rail and packing connections and only gains this span's
            ' left cleat.
            piLeftFixingBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            piObjs.Add(piStrutEndLeft)
            piLeftFixingBolt.Connect(piObjs, eAssembleLocation.eAL_Logic)

        End If

        ' Every cleat gets a 25-long slot along Z. Its offset equals the cleat's height above the
        ' gauge line, so the slot lines up with the bolt.
        piHoleDef = ThisJoint.CreateBoltHoleParameter()

        piHoleDef.HoleType() = eHoleType.eHoT_BLSlot
        piHoleDef.HoleDirection() = eAxisDirection.AD_ZDIR
        piHoleDef.HoleSlotLength() = 25
        piHoleDef.HoleTolerance() = 2
        piHoleDef.HoleOffset() = RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation

        piLeftFixingBolt.ChangeHole(piStrutEndLeft, piHoleDef)

        ' Appending m_RowCount a second time gives the right cleat a role distinct from the left
        ' cleat's role.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#5" & m_RailCount & m_RowCount & m_RowCount, 203, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        oPlane = New DSCGEOMCOMLib.plane

        If IsEavesHanger Then

            ' The dropped cleat is centred at the eaves flange holes: up to the rail top, down by
            ' FlangeHoleDist + FlangeHolePitch / 2, and set back by Cleat.Offset like the left
            ' cleat.
            loPoint.setFrom(CSEndFor2ndRun)
            loVec.setFrom(loCS1.ZAxis)
            loVec.Normalize()
            loVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
            loPoint.Add(loVec)

            loVec.setFrom(loCS1.ZAxis)
            loVec.Normalize()
            loVec.Multiply(EavesBraceData.FlangeHoleDist + EavesBraceData.FlangeHolePitch / 2)
            loVec.Multiply(-1)
            loPoint.Add(loVec)

            loVec.setFrom(loCS1.XAxis)
            loVec.Normalize()
            loVec.Multiply(-strutData.Cleat.Offset)
            loPoint.Add(loVec)

            pntStart.setFrom(loPoint)
            pntLeft.setFrom(loPoint)

            ' The cleat extends FlangeHolePitch / 2 + 22 each side of its centre, so its total
            ' length is FlangeHolePitch + 44.
            loVec.setFrom(loCS1.ZAxis)
            loVec.Normalize()
            loVec.Multiply(EavesBraceData.FlangeHolePitch / 2 + 22)
            pntStart.Add(loVec)
            loVec.Multiply(-1)
            pntLeft.Add(loVec)


            pCs1.setFrom(loCS1)
            pCs1.RotateCSAroundZ(Math.PI)
            pCs1.RotateCSAroundX(-Math.PI / 2)

            ' End points are passed in reverse order compared with the left cleat, together with a
            ' CS turned half a turn about Z.
            piStrutEndRight = ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName, strutData.DroppedCleatSectionName, _
                                                           m_StrutEndCleatRole, pntLeft, pntStart, pCs1)


            piStrutEndRight.refAxis = 6
            piStrutEndRight.Material() = StrutEndCleatMaterial()
            piStrutEndRight.Coating() = StrutEndCleatCoating()
            piStrutEndRight.Denotation() = StrutEndCleatName()
            piStrutEndRight.Note() = StrutEndCleatOthers()
            If StrutEndCleatCommodity <> "" Then
                piStrutEndRight.ItemNumber() = StrutEndCleatCommodity
            End If

            ResultObjects.Add(piStrutEndRight)

            ' No fixing bolt is created on the eaves side here. The dropped cleat is passed to
            ' CreateTalvedexEavesStiffeners together with the eaves fixing point.
            CreateTalvedexEavesStiffeners(loCS1, CSEndFor2ndRun, piStrutEndRight, False)

        Else


            ' The left cleat's end points are projected onto the plane through the second fixing
            ' point, so the right cleat has the same height and X offset at the other rail.
            oPlane.CreateFromPointAndNormal(CSEndFor2ndRun, loCS1.YAxis)
            pntStart.orthoProject(oPlane)
            pntLeft.orthoProject(oPlane)
            pCs1.setFrom(loCS1)
            pCs1.RotateCSAroundZ(Math.PI)
            pCs1.RotateCSAroundX(-Math.PI / 2)


            piStrutEndRight = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, _
                                                           m_StrutEndCleatRole, pntLeft, pntStart, pCs1)

            piStrutEndRight.refAxis = 6

            piStrutEndRight.Material() = StrutEndCleatMaterial()
            piStrutEndRight.Coating() = StrutEndCleatCoating()
            piStrutEndRight.Denotation() = StrutEndCleatName()
            piStrutEndRight.Note() = StrutEndCleatOthers()
            If StrutEndCleatCommodity <> "" Then
                piStrutEndRight.ItemNumber() = StrutEndCleatCommodity
            End If

            ResultObjects.Add(piStrutEndRight)


            pCs1.setFrom(loCS1)
            pCs1.RotateCSAroundX(Math.PI / 2)
            ' The right bolt is centred on CSEndFor2ndRun, which already includes any end packing
            ' offset.
            pCs1.Origin = CSEndFor2ndRun


            If bUseCleatForEndCorner Then
                ' The extra half turn about X reverses the bolt axis compared with the plain case.
                pCs1.RotateCSAroundX(Math.PI)
                piRightFixingBolt = ThisJoint.CreateBoltInfinitMid(PsackingPlateUpperEndPointRole, BoltsGrade, "CSK", 0.0#, RailData.GaugeLine2, 1.0#, 2.0#, strutData.BoltDiameter, pCs1)
                piRightFixingBolt.AssemblyLocation() = eAssembleLocation.eAL_Logic

                piRightFixingBolt.BoltSet() = BoltsAssembly

                piRightFixingBolt.SetHoleTolerance(2.0#, True)

                ResultObjects.Add(piRightFixingBolt)
                ' Stored at rail index m_RailCount + 1 so the next span, whose first rail is this
                ' one, reuses the bolt instead of creating a second one.
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = piRightFixingBolt

                piObjs = ThisJoint.CreateObjectsArray
                piObjs.Add(piStrutEndRight)
                piObjs.Add(piRail2)
                piObjs.Add(piPackingPlateRight)

                piRightFixingBolt.Connect(piObjs, eAssembleLocation.eAL_Logic)

                piHoleDef = ThisJoint.CreateBoltHoleParameter
                piHoleDef.HoleType() = eHoleType.eHoT_BLSunk
                piHoleDef.HoleTolerance() = 2.0#
                piHoleDef.HoleHeadDiameter() = strutData.BoltDiameter * 2
                piHoleDef.HoleSunkDepth() = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
                piHoleDef.HoleAlpha_e = 90

                piRightFixingBolt.ChangeHole(piRail2, piHoleDef)

                piHoleDef.HoleType() = eHoleType.eHoT_BLTSlot
                piHoleDef.HoleTolerance() = 36 - strutData.BoltDiameter
                piRightFixingBolt.ChangeHole(piPackingPlateRight, piHoleDef)


            Else

                piRightFixingBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0#, RailData.GaugeLine2, 1.0#, 2.0#, strutData.BoltDiameter, pCs1)
                piRightFixingBolt.AssemblyLocation() = eAssembleLocation.eAL_Logic

                piRightFixingBolt.BoltSet() = BoltsAssembly

                piRightFixingBolt.SetHoleTolerance(2.0#, True)


                ResultObjects.Add(piRightFixingBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = piRightFixingBolt

                piObjs = ThisJoint.CreateObjectsArray
                piObjs.Add(piStrutEndRight)
                piObjs.Add(piRail2)

                piRightFixingBolt.Connect(piObjs, eAssembleLocation.eAL_Logic)


            End If


            ' Same slot as in the left cleat, applied to the right cleat through the right bolt.
            Dim bPHoleDef As AstSTEELAUTOMATIONLib.BoltHoleDefinition
            bPHoleDef = ThisJoint.CreateBoltHoleParameter()

            bPHoleDef.HoleType() = eHoleType.eHoT_BLSlot
            bPHoleDef.HoleDirection() = eAxisDirection.AD_ZDIR
            bPHoleDef.HoleSlotLength() = 25
            bPHoleDef.HoleTolerance() = 2
            bPHoleDef.HoleOffset() = RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation
            piRightFixingBolt.ChangeHole(piStrutEndRight, bPHoleDef)

        End If

        ' The left cleat's profile height fixes how far the strut sits from the cleat line along
        ' X.
        Dim iBeamWidth As Double = piStrutEndLeft.getProfType.getGeometricalData(eProfCommonData.eGCD_Height)


        ' The strut start is set back by Cleat.Offset - iBeamWidth and lifted by Height -
        ' GaugeLine1 - GaugeLine2 / 2. With Height 200, GaugeLine1 40 and GaugeLine2 60, the lift
        ' is 130.
        pntStart.setFrom(oPnt)

        loVec.setFrom(loCS1.XAxis)
        loVec.Normalize()
        loVec.Multiply(strutData.Cleat.Offset - iBeamWidth)
        loVec.Multiply(-1)

        pntStart.Add(loVec)

        loVec.setFrom(loCS1.ZAxis)
        loVec.Normalize()
        loVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)

        pntStart.Add(loVec)
        bStartFlush = False
        ' When the check on the first rail is False, the start moves back by that rail's flange
        ' thickness and is marked flush. This changes which gap the start shortening uses.
        If CheckRailFlange(loCS1, piRail, CSEndFor2ndRun, Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 / 2 - 3, 3) = False Then
            loVec.setFrom(loCS1.YAxis)
            loVec.Normalize()
            loVec.Multiply(-dRailFlangeWidth)
            pntStart.Add(loVec)
            bStartFlush = True

        End If


        ' The end point starts as the start point projected onto the plane of the second fixing
        ' point, so the strut runs straight along Y.
        oPlane.CreateFromPointAndNormal(CSEndFor2ndRun, loCS1.YAxis)
        pntLeft.setFrom(pntStart)
        pntLeft.orthoProject(oPlane)

        bEndFlush = True
        ' The end is only extended by the second flange thickness outside the eaves case. An eaves
        ' run is never end-flush.
        If CheckRailFlange(loCS1, piRail2, oPnt, Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 / 2 - 3, 3) = False AndAlso IsEavesHanger = False Then
            loVec.setFrom(loCS1.YAxis)
            loVec.Normalize()
            loVec.Multiply(dRailFlangeWidth2)
            pntLeft.Add(loVec)

        Else
            bEndFlush = False
        End If


        pCs1.setFrom(loCS1)
        pCs1.RotateCSAroundZ(Math.PI / 2)

        m_HCSRole = ConstructionHelpers.ConstructRole(HCSRoleName & "#8" & m_RailCount & m_RowCount, 203, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_HCSRole)

        piHCS = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, _
                                             m_HCSRole, pntStart, pntLeft, pCs1)

        piHCS.refAxis = 0
        piHCS.Material() = HCSMaterial()
        piHCS.Coating() = HCSCoating()
        piHCS.Denotation() = HCSName()
        piHCS.Note() = HCSOthers()
        If HCSCommodity <> "" Then
            piHCS.ItemNumber() = HCSCommodity
        End If
        ' The strut is the main part of its assembly, carrying LotOrPhase and HCSPrefix.
        piHCS.Assembly() = LotOrPhase
        piHCS.IsMainPart = True
        piHCS.MainPartPrefix = HCSPrefix

        ResultObjects.Add(piHCS)

        loPoint.setFrom(pntStart)
        loVec.setFrom(loCS1.YAxis)
        loVec.Normalize()

        ' The start plane sits EndGap plus flange thickness from a flush start, or Offset from a
        ' non-flush one, plus 6 with packing. For example, EndGap 10 with flange 2 and packing
        ' puts it 18 along Y.
        If bStartFlush Then
            If bUsePacking Then

                loVec.Multiply(strutData.EndGap + dRailFlangeWidth + dPackingThickness)

            Else

                loVec.Multiply(strutData.EndGap + dRailFlangeWidth)

            End If
        Else
            If bUsePacking Then

                loVec.Multiply(strutData.Offset + dPackingThickness)

            Else

                loVec.Multiply(strutData.Offset)

            End If
        End If

        loPoint.Add(loVec)
        oPlane.CreateFromPointAndNormal(loPoint, loCS1.YAxis)


        piBeamShorteningHCS = piHCS.addBeamShortening(eBeamEnd.eBE_Start, oPlane)
        ResultObjects.Add(piBeamShorteningHCS)

        loPoint.setFrom(pntLeft)
        ' loVec still points along Y from the start shortening, so normalizing and using negative
        ' factors places the end plane back from pntLeft toward the start.
        loVec.Normalize()

        If bEndFlush Then
            If bUseCleatForEndCorner Then

                loVec.Multiply(-strutData.EndGap - dRailFlangeWidth2 - dPackingThickness)

            Else

                loVec.Multiply(-strutData.EndGap - dRailFlangeWidth2)

            End If
        Else
            If bUseCleatForEndCorner Then

                loVec.Multiply(-strutData.Offset - dPackingThickness)

            Else

                loVec.Multiply(-strutData.Offset)

            End If
        End If

        loPoint.Add(loVec)

        oPlane.CreateFromPointAndNormal(loPoint, loCS1.YAxis)
        piBeamShortening = piHCS.addBeamShortening(eBeamEnd.eBE_End, oPlane)

        ResultObjects.Add(piBeamShortening)

        ' The end shortening point is reused as the weld position and as the weld CS origin.
        polyPoints = New DSCGEOMCOMLib.Point3d
        polyPoints.setFrom(loPoint)


        piObjs = ThisJoint.CreateObjectsArray

        piObjs.Add(piStrutEndLeft)
        piObjs.Add(piHCS)
        piObjs.Add(piStrutEndRight)

        pCs1.setFrom(loCS1)
        pCs1.Origin = polyPoints
        piWeldPackingPlateLeft = ThisJoint.CreateWeld(m_WeldsRole, _
                                                      UpperWeldType, UpperWeldSize, polyPoints, pCs1)

        ' A construction-location weld joining the left cleat, the strut and the right cleat, with
        ' the upper and lower seams set separately.
        piWeldPackingPlateLeft.AssemblyLocation = eAssembleLocation.eAL_Constr
        piWeldPackingPlateLeft.ChangeSeamType(0, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        piWeldPackingPlateLeft.ChangeSeamType(1, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
        piWeldPackingPlateLeft.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        piWeldPackingPlateLeft.Connect(piObjs, AstSTEELAUTOMATIONLib.eAssembleLocation.eAL_Constr)
        ResultObjects.Add(piWeldPackingPlateLeft)


    End Sub

End Class
