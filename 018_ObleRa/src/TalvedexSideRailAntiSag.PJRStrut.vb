' Builds one anti-sag strut between two neighbouring side rails, or between the last side rail and
' the eaves beam when hanging from the eaves, at a given distance along the system X axis. It
' finds both strut ends by running an axis along the local Y direction through each rail in turn.
' On the first and last struts of a C-section run it may add packing plates fixed with countersunk
' bolts. It then places and bolts an end cleat at each rail, creates the strut member, cuts it
' back at both ends and welds it to both cleats. Bolts are kept in m_StrutFixingBolts by row and
' rail, so a ridge-end bolt made by one call is reused by a later call for the next rail.
' SideRailFlushWeb is rewritten here, and every created part goes into ResultObjects.
Imports System.IO
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.ConstructionHelpers.TraceHelper
Imports ASBaseLibrary.AutocadHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib


Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2


    ''' <summary>
    ''' Needs m_RailCount, m_RowCount, RailData and SystemCS to be set before the call. Throws
    ''' CancelRuleException if the axis misses either rail. strutData supplies the section names,
    ''' cleat sizes, bolt diameter, gaps and offsets used below.
    ''' </summary>
    Private Sub CreateTalvedexPJR(ByVal settingOut As Double,
                                ByVal strutData As ColdRolledStrut,
                                Optional ByVal IsEavesHanger As Boolean = False)

        Dim RidgePackingPlate As StraightBeam = Nothing
        Dim EndPackingPlate As StraightBeam = Nothing
        ' Shift along the local Y axis that makes room for a packing plate. It also adds to the
        ' strut cut-back at each end that has a plate.
        Dim RidgeCleatOffset As Double = 6

        ' CS starts as a copy of SystemCS, so its axes match SystemCS and only its origin moves.
        ' Later code mixes SystemCS and CS axes freely for that reason.
        Dim CS As New CS3d
        CS.setFrom(SystemCS)

        Dim V As New Vector3d
        Dim P As New Point3d

        ' Moves the origin settingOut along X, so every later local position sits at this strut's
        ' setting-out line.
        V.setFrom(CS.XAxis)
        V.Normalize()
        V.Multiply(settingOut)
        P.setFrom(CS.Origin)
        P.Add(V)
        CS.Origin = P

        Dim Point_Mid_Out As New Point3d
        Dim RidgeBeamPoint As New Point3d
        If IsEavesHanger Then
            Point_Mid_Out.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        Else
            ' Create(x, y, z)
            Point_Mid_Out.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        End If

        ' Turns the local point into world coordinates before it is used to build the axis.
        Point_Mid_Out.TransformBy(CS.Matrix3d)

        ' The axis runs along the local Y direction, across the rails, through the chosen X and
        ' gauge height.
        Dim Axis_Mid As New Axis(CS.YAxis, Point_Mid_Out)

        Dim PJR As StraightBeam
        Dim RidgeBeam As StraightBeam
        ' Eaves hanger: the strut runs from the last side rail to the eaves beam. Otherwise it
        ' runs from rail m_RailCount to rail m_RailCount + 1. RidgeBeam names whichever member is
        ' the far end.
        If IsEavesHanger Then
            PJR = SideRails(SideRails.Count - 1)
            RidgeBeam = EavesBeam
        Else
            PJR = SideRails(m_RailCount)
            RidgeBeam = SideRails(m_RailCount + 1)
        End If

        Dim PJRThickness As Double
        Dim RidgeBeamThickness As Double

        ' The two thicknesses are used later to step the strut ends back past a rail web and to
        ' size the cut-backs.
        PJRThickness = GetRailThickness(PJR, ManufacturerName)
        RidgeBeamThickness = GetRailThickness(RidgeBeam, ManufacturerName)

        Dim AxisPoint As Point3d
        Dim FoundIntersection As Boolean = False

        FoundIntersection = False

        AxisPoint = New Point3d

        ' AxisPoint receives the hit point. The same variable is reused for the second
        ' intersection, so the first result must be copied out before that call.
        FoundIntersection = Axis_Mid.IntersectWithBeam(PJR,
                                                       AxisPoint,
                                                       CType(0, eBodyContext),
                                                       True,
                                                       False)

        ' With no hit on either rail there is nothing to connect, so the whole rule is cancelled
        ' rather than building partial parts.
        If Not FoundIntersection Then
            Throw New CancelRuleException()
        Else
            ' Rebuilding the axis from the hit point on the first rail keeps both end points on
            ' one line parallel to the local Y axis.
            Point_Mid_Out.setFrom(AxisPoint)

            Axis_Mid = New Axis(CS.YAxis, Point_Mid_Out)
            FoundIntersection = Axis_Mid.IntersectWithBeam(RidgeBeam,
                                                           AxisPoint,
                                                           CType(0, eBodyContext),
                                                           True,
                                                           False)

            If Not FoundIntersection Then
                Throw New CancelRuleException()
            End If
        End If

        ' RidgeBeamPoint is the far-end hit. From here on Point_Mid_Out is the near end and
        ' RidgeBeamPoint the far end.
        RidgeBeamPoint.setFrom(AxisPoint)

        ' Example with GaugeLine1 = 40 and GaugeLine2 = 50: the hits were found at 90, and
        ' shifting by -25 puts both points at 65. That equals the 40 + 50 / 2 used for ordinary
        ' struts.
        If IsEavesHanger Then
            V.setFrom(CS.ZAxis)
            V.Normalize()
            V.Multiply(RailData.GaugeLine2 / -2)
            Point_Mid_Out.Add(V)
            RidgeBeamPoint.Add(V)
        End If

        Dim PackingPlateStart As New Point3d
        Dim PackingPlateEnd As New Point3d
        Dim PackingPlateCS As New CS3d
        Dim PackingPlateIsNecessary As Boolean = False
        Dim PackingPlateFixingBoltStartAndEnd As Boolean = False
        Dim TempPnt As Point3d
        Dim RidgeCleatBoltRole As Role

        ' One role shared by the countersunk bolts that pass through packing plates, at either end
        ' of the strut.
        RidgeCleatBoltRole = ConstructionHelpers.ConstructRole(
                                      "Bolt#99",
                                      CType(406, eClassType),
                                      False)
        RoofAntiSagBase1.EnableBoltAttributes(RidgeCleatBoltRole)

        ' Only the first strut of a C-section run can get a plate at its near end, and only when
        ' the web is flush at the bottom or at both edges.
        If m_RailCount = 0 AndAlso IsCSection Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                ' When CheckRailFlange reports a flange at this height, no plate is made. The
                ' flush setting drops its bottom part instead. That change stays in the field and
                ' affects the rest of this call and later calls.
                If CheckRailFlange(
                        CS,
                        PJR,
                        RidgeBeamPoint,
                        RailData.Height - (RailData.GaugeLine1 + (RailData.GaugeLine2 / 2)),
                        3) Then
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Top"
                    ElseIf SideRailFlushWeb = "Bottom" Then
                        SideRailFlushWeb = "None"
                    End If
                Else

                    ' Point_Mid_Out moves 6 along Y for good. The near-end cleat, bolt and strut
                    ' start are all derived from it later, so they shift with it.
                    V.setFrom(CS.YAxis)
                    V.Normalize()
                    V.Multiply(RidgeCleatOffset)
                    Point_Mid_Out.Add(V)

                    PackingPlateStart.setFrom(Point_Mid_Out)
                    PackingPlateEnd.setFrom(Point_Mid_Out)

                    ' Adjust the translation
                    V.setFrom(SystemCS.ZAxis)
                    V.Normalize()
                    V.Multiply((RailData.GaugeLine2 + 60) / 2)

                    PackingPlateStart.Add(V)
                    V.Multiply(-1)
                    PackingPlateEnd.Add(V)

                    ' Stepping back half the offset centres the plate in the 6 gap between the
                    ' rail and the moved strut line.
                    V.setFrom(CS.YAxis)
                    V.Normalize()
                    V.Multiply(-RidgeCleatOffset / 2)
                    PackingPlateStart.Add(V)
                    PackingPlateEnd.Add(V)

                    ' The two quarter turns stand the plate profile upright against the rail web.
                    PackingPlateCS.setFrom(CS)
                    PackingPlateCS.RotateCSAroundY(Math.PI / 2)

                    PackingPlateCS.RotateCSAroundX(Math.PI / 2)

                    ' The name adds rail and row. For example, rail 1, row 2 gives the suffix
                    ' "#1012".
                    m_PackingPlateRole = ConstructionHelpers.ConstructRole(
                        PackingPlateRoleName & "#10" & m_RailCount & m_RowCount,
                        CType(203, eClassType), False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)

                    RidgePackingPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName,
                                                                    strutData.RidgeCleatSectionName,
                                                                    m_PackingPlateRole,
                                                                    PackingPlateStart,
                                                                    PackingPlateEnd,
                                                                    PackingPlateCS)

                    RidgePackingPlate.Material = PackingPlateMaterial
                    RidgePackingPlate.Coating = PackingPlateCoating
                    RidgePackingPlate.Denotation = PackingPlateName
                    RidgePackingPlate.Note = PackingPlateOthers

                    ' An empty commodity leaves the part's item number as CreateStraightBeam set
                    ' it.
                    If PackingPlateCommodity <> "" Then
                        RidgePackingPlate.ItemNumber = PackingPlateCommodity
                    End If

                    ResultObjects.Add(RidgePackingPlate)
                    ' Tells the bolt step to use the countersunk bolt through the plate, and tells
                    ' the cut-back step to add RidgeCleatOffset.
                    PackingPlateIsNecessary = True
                End If

            End If

        End If


        ' Last strut of the run, far end. With NumberOfRails = 2 both plate blocks run in the same
        ' call, and a "Both" already cut to "Top" above still passes this test.
        If m_RailCount = (NumberOfRails - 2) AndAlso IsCSection Then

            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then

                ' An eaves beam with an eaves hanger strut skips the plate just as a detected
                ' flange does. Either way the top part of the flush setting is dropped.
                If (IsEavesBeam AndAlso EavesHangerStrut) OrElse CheckRailFlange(
                        CS,
                        RidgeBeam,
                        Point_Mid_Out,
                        RailData.Height - (RailData.GaugeLine1 + (RailData.GaugeLine2 / 2)),
                        3) Then
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Bottom"
                    ElseIf SideRailFlushWeb = "Top" Then
                        SideRailFlushWeb = "None"
                    End If
                Else

                    ' Mirrors the near-end case: the far point moves 6 toward the near rail, and
                    ' the plate is then centred by adding +3.
                    V.setFrom(CS.YAxis)
                    V.Normalize()
                    V.Multiply(-RidgeCleatOffset)
                    RidgeBeamPoint.Add(V)

                    PackingPlateStart.setFrom(RidgeBeamPoint)
                    PackingPlateEnd.setFrom(RidgeBeamPoint)

                    ' Adjust the translation
                    V.setFrom(SystemCS.ZAxis)
                    V.Normalize()
                    V.Multiply((RailData.GaugeLine2 + 60) / 2)

                    PackingPlateStart.Add(V)
                    V.Multiply(-1)
                    PackingPlateEnd.Add(V)

                    TempPnt = New Point3d
                    TempPnt.setFrom(PackingPlateStart)

                    V.setFrom(CS.YAxis)
                    V.Normalize()
                    V.Multiply(RidgeCleatOffset / 2)
                    PackingPlateStart.Add(V)
                    PackingPlateEnd.Add(V)

                    PackingPlateCS.setFrom(CS)
                    PackingPlateCS.RotateCSAroundY(Math.PI / 2)

                    PackingPlateCS.RotateCSAroundX(Math.PI / 2)

                    ' The row is repeated in the name, for example "#10122", so it differs from a
                    ' near-end plate's role name built for the same rail and row.
                    m_PackingPlateRole = ConstructionHelpers.ConstructRole(
                        PackingPlateRoleName & "#10" & m_RailCount & m_RowCount & m_RowCount,
                        CType(203, eClassType), False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)

                    EndPackingPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName,
                                                                    strutData.RidgeCleatSectionName,
                                                                    m_PackingPlateRole,
                                                                    PackingPlateStart,
                                                                    PackingPlateEnd,
                                                                    PackingPlateCS)

                    EndPackingPlate.Material = PackingPlateMaterial
                    EndPackingPlate.Coating = PackingPlateCoating
                    EndPackingPlate.Denotation = PackingPlateName
                    EndPackingPlate.Note = PackingPlateOthers

                    If PackingPlateCommodity <> "" Then
                        EndPackingPlate.ItemNumber = PackingPlateCommodity
                    End If

                    ResultObjects.Add(EndPackingPlate)
                    ' Switches the far-end bolt to the countersunk pattern and adds
                    ' RidgeCleatOffset to the far cut-back.
                    PackingPlateFixingBoltStartAndEnd = True
                End If
            End If
        End If

        Dim StrutEndCleat As StraightBeam

        ' Near-end cleat: moved back by the cleat offset along X, then raised. Example with Height
        ' = 200, GaugeLine1 = 40, GaugeLine2 = 50, CSRotation = 0: from 65 it rises 110 to a
        ' centre at 175.
        PackingPlateStart.setFrom(Point_Mid_Out)
        V.setFrom(SystemCS.XAxis)
        V.Normalize()
        V.Multiply(strutData.Cleat.Offset * -1)
        PackingPlateStart.Add(V)
        V.setFrom(SystemCS.ZAxis)
        V.Normalize()
        V.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation)
        PackingPlateStart.Add(V)
        V.setFrom(SystemCS.ZAxis)
        V.Normalize()
        ' Start sits half a cleat length above the centre. Multiplying the same vector by -2 gives
        ' the end a full cleat length below the start.
        V.Multiply(strutData.Cleat.Lenght / 2)
        PackingPlateStart.Add(V)
        PackingPlateEnd.setFrom(PackingPlateStart)
        V.Multiply(-2)
        PackingPlateEnd.Add(V)

        PackingPlateCS.setFrom(CS)
        PackingPlateCS.RotateCSAroundZ(Math.PI / 2)

        ' Role named from the rail and row. A second name with the rail repeated is built later
        ' for the far cleat.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(
            StrutEndCleatRoleName & "#5" & m_RailCount & m_RowCount,
            CType(203, eClassType), False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        StrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName,
                                                     strutData.Cleat.SectionName,
                                                     m_StrutEndCleatRole,
                                                     PackingPlateStart,
                                                     PackingPlateEnd,
                                                     PackingPlateCS)
        StrutEndCleat.refAxis = CType(6, eProfRefAxis)
        StrutEndCleat.Material = StrutEndCleatMaterial
        StrutEndCleat.Coating = StrutEndCleatCoating
        StrutEndCleat.Denotation = StrutEndCleatName
        StrutEndCleat.Note = StrutEndCleatOthers

        If StrutEndCleatCommodity <> "" Then
            StrutEndCleat.ItemNumber = StrutEndCleatCommodity
        End If

        ResultObjects.Add(StrutEndCleat)

        Dim BoltStrutToBeam As AstObjectsArr
        Dim BoltStrut As Bolt

        ' The objects array is filled differently by each branch below and is then passed to
        ' Connect.
        BoltStrutToBeam = ThisJoint.CreateObjectsArray()

        ' An empty slot means no earlier call has made a bolt at this rail. A filled slot holds
        ' the far-end bolt from the call for the rail below, and the new cleat is simply joined to
        ' it.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then
            ' The bolt pattern is laid on the local XZ plane at the near gauge point, with its
            ' axis along local Y through the rail web.
            PackingPlateCS.setFrom(CS)
            PackingPlateCS.RotateCSAroundX(Math.PI / 2)
            PackingPlateCS.Origin = Point_Mid_Out

            ' With a plate, countersunk bolts go through plate, rail and cleat.
            If PackingPlateIsNecessary Then
                BoltStrut = ThisJoint.CreateBoltInfinitMid(RidgeCleatBoltRole,
                                                           BoltsGrade,
                                                           "CSK",
                                                           0,
                                                           RailData.GaugeLine2,
                                                           1,
                                                           2,
                                                           strutData.BoltDiameter,
                                                           PackingPlateCS)
                BoltStrut.AssemblyLocation = CType(0, eAssembleLocation)
                BoltStrut.BoltSet = BoltsAssembly
                BoltStrut.SetHoleTolerance(2, True)

                BoltStrutToBeam.Add(RidgePackingPlate)
                BoltStrutToBeam.Add(PJR)
                BoltStrutToBeam.Add(StrutEndCleat)
                BoltStrut.Connect(BoltStrutToBeam, CType(0, eAssembleLocation))

                ' Countersunk hole in the rail: head diameter twice the bolt and sink depth (2d -
                ' d - 2) / 2. For example, d = 12 gives a head of 24 and a depth of 5.
                Dim PackingPlateHole As BoltHoleDefinition
                PackingPlateHole = ThisJoint.CreateBoltHoleParameter()
                PackingPlateHole.HoleType = CType(6, eHoleType)
                PackingPlateHole.HoleTolerance = 2
                PackingPlateHole.HoleHeadDiameter = strutData.BoltDiameter * 2
                PackingPlateHole.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
                PackingPlateHole.HoleAlpha_e = 90
                BoltStrut.ChangeHole(PJR, PackingPlateHole)

                ' Plate hole widened by 36 - d. For example, d = 12 gives a tolerance of 24, so
                ' the plate hole clears the countersunk head.
                PackingPlateHole.HoleType = CType(1, eHoleType)
                PackingPlateHole.HoleTolerance = 36 - strutData.BoltDiameter
                BoltStrut.ChangeHole(RidgePackingPlate, PackingPlateHole)
            Else
                ' Without a plate, an ordinary bolt of the configured type joins only the rail and
                ' the cleat.
                BoltStrut = ThisJoint.CreateBoltInfinitMid(m_BoltsRole,
                                                           BoltsGrade,
                                                           BoltsType,
                                                           0,
                                                           RailData.GaugeLine2,
                                                           1,
                                                           2,
                                                           strutData.BoltDiameter,
                                                           PackingPlateCS)
                BoltStrut.AssemblyLocation = CType(0, eAssembleLocation)
                BoltStrut.BoltSet = BoltsAssembly
                BoltStrut.SetHoleTolerance(2, True)

                BoltStrutToBeam.Add(PJR)
                BoltStrutToBeam.Add(StrutEndCleat)
                BoltStrut.Connect(BoltStrutToBeam, CType(0, eAssembleLocation))
            End If

            ResultObjects.Add(BoltStrut)
            ' Stored so that a later call for the same row and rail reuses this bolt instead of
            ' creating a second one.
            m_StrutFixingBolts(m_RowCount, m_RailCount) = BoltStrut
        Else
            BoltStrut = m_StrutFixingBolts(m_RowCount, m_RailCount)
            BoltStrutToBeam.Add(StrutEndCleat)
            BoltStrut.Connect(BoltStrutToBeam, CType(0, eAssembleLocation))
        End If

        ' The slotted hole goes only in this call's cleat, on both the new-bolt and reused-bolt
        ' paths, so the rail hole stays as set above.
        Dim NewHole As BoltHoleDefinition
        NewHole = ThisJoint.CreateBoltHoleParameter()
        NewHole.HoleType = CType(2, eHoleType)
        NewHole.HoleDirection = CType(2, eAxisDirection)
        NewHole.HoleSlotLength = 25
        NewHole.HoleTolerance = 2
        ' Same vertical offset used when placing the cleat, so the slot lines up with the cleat's
        ' position on the rail.
        NewHole.HoleOffset = RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation
        BoltStrut.ChangeHole(StrutEndCleat, NewHole)

        ' Repeating the rail number in the name gives the far cleat a role distinct from the near
        ' cleat's.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(
            StrutEndCleatRoleName & "#5" & m_RailCount & m_RowCount & m_RailCount,
            CType(203, eClassType), False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        Dim CutPlane As New plane
        Dim RidgeStrutEndCleat As StraightBeam

        ' Eaves hanger: the far end gets a dropped cleat placed from the eaves brace hole data
        ' instead of a mirror of the near cleat.
        If IsEavesHanger Then
            ' Starts at rail-top height and drops by the first flange hole distance plus half the
            ' pitch, putting P midway between the two flange holes. It also moves back by the
            ' cleat offset along X.
            P.setFrom(RidgeBeamPoint)
            V.setFrom(CS.ZAxis)
            V.Normalize()
            V.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
            P.Add(V)
            V.setFrom(CS.ZAxis)
            V.Normalize()
            V.Multiply(EavesBraceData.FlangeHoleDist + EavesBraceData.FlangeHolePitch / 2)
            V.Multiply(-1)
            P.Add(V)
            V.setFrom(CS.XAxis)
            V.Normalize()
            V.Multiply(-strutData.Cleat.Offset)
            P.Add(V)

            ' The dropped cleat spans FlangeHolePitch + 44, reaching 22 past each hole position.
            PackingPlateStart.setFrom(P)
            PackingPlateEnd.setFrom(P)
            V.setFrom(CS.ZAxis)
            V.Normalize()
            V.Multiply(EavesBraceData.FlangeHolePitch / 2 + 22)
            PackingPlateStart.Add(V)
            V.Multiply(-1)
            PackingPlateEnd.Add(V)

            PackingPlateCS.setFrom(CS)
            PackingPlateCS.RotateCSAroundZ(Math.PI)
            PackingPlateCS.RotateCSAroundX(-Math.PI / 2)

            ' End and start are passed reversed, which together with the half-turn about Z sets
            ' the cleat's orientation.
            RidgeStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName,
                                                              strutData.DroppedCleatSectionName,
                                                              m_StrutEndCleatRole,
                                                              PackingPlateEnd,
                                                              PackingPlateStart,
                                                              PackingPlateCS)
            RidgeStrutEndCleat.refAxis = CType(6, eProfRefAxis)
            RidgeStrutEndCleat.Material = StrutEndCleatMaterial
            RidgeStrutEndCleat.Coating = StrutEndCleatCoating
            RidgeStrutEndCleat.Denotation = StrutEndCleatName
            RidgeStrutEndCleat.Note = StrutEndCleatOthers

            If StrutEndCleatCommodity <> "" Then
                RidgeStrutEndCleat.ItemNumber = StrutEndCleatCommodity
            End If

            ResultObjects.Add(RidgeStrutEndCleat)

            ' This branch makes no far-end bolt, so m_StrutFixingBolts(row, rail + 1) stays as it
            ' was.
            CreateTalvedexEavesStiffeners(CS,
                                        RidgeBeamPoint,
                                        RidgeStrutEndCleat,
                                        False)
        Else
            ' Projecting the near cleat's end points onto the plane through the far point along Y
            ' mirrors the cleat onto the far rail at the same height.
            CutPlane.CreateFromPointAndNormal(RidgeBeamPoint, CS.YAxis)
            PackingPlateStart.orthoProject(CutPlane)
            PackingPlateEnd.orthoProject(CutPlane)

            PackingPlateCS.setFrom(CS)
            PackingPlateCS.RotateCSAroundZ(Math.PI)
            PackingPlateCS.RotateCSAroundX(-Math.PI / 2)

            RidgeStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName,
                                                              strutData.Cleat.SectionName,
                                                              m_StrutEndCleatRole,
                                                              PackingPlateEnd,
                                                              PackingPlateStart,
                                                              PackingPlateCS)
            RidgeStrutEndCleat.refAxis = CType(6, eProfRefAxis)
            RidgeStrutEndCleat.Material = StrutEndCleatMaterial
            RidgeStrutEndCleat.Coating = StrutEndCleatCoating
            RidgeStrutEndCleat.Denotation = StrutEndCleatName
            RidgeStrutEndCleat.Note = StrutEndCleatOthers

            If StrutEndCleatCommodity <> "" Then
                RidgeStrutEndCleat.ItemNumber = StrutEndCleatCommodity
            End If

            ResultObjects.Add(RidgeStrutEndCleat)

            ' The far-end bolt pattern is set up like the near one, but at RidgeBeamPoint.
            PackingPlateCS.setFrom(CS)
            PackingPlateCS.RotateCSAroundX(Math.PI / 2)
            PackingPlateCS.Origin = RidgeBeamPoint

            Dim RidgeCleatBolt As Bolt

            ' A half-turn about X flips the bolt direction so the countersunk head sits on the
            ' plate side at this end.
            If PackingPlateFixingBoltStartAndEnd Then
                PackingPlateCS.RotateCSAroundX(Math.PI)
                RidgeCleatBolt = ThisJoint.CreateBoltInfinitMid(RidgeCleatBoltRole,
                                                                BoltsGrade,
                                                                "CSK",
                                                                0,
                                                                RailData.GaugeLine2,
                                                                1,
                                                                2,
                                                                strutData.BoltDiameter,
                                                                PackingPlateCS)
                RidgeCleatBolt.AssemblyLocation = CType(0, eAssembleLocation)
                RidgeCleatBolt.BoltSet = BoltsAssembly
                RidgeCleatBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(RidgeCleatBolt)
                ' Stored at rail + 1 so the next call, for the rail above, finds it and joins its
                ' own near cleat to it.
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = RidgeCleatBolt

                BoltStrutToBeam = ThisJoint.CreateObjectsArray()
                BoltStrutToBeam.Add(RidgeStrutEndCleat)
                BoltStrutToBeam.Add(RidgeBeam)
                BoltStrutToBeam.Add(EndPackingPlate)
                RidgeCleatBolt.Connect(BoltStrutToBeam, CType(0, eAssembleLocation))

                ' Same countersink and clearance sizes as the near-end plate, applied to the far
                ' rail and the far plate.
                Dim EndPackingPlateHole As BoltHoleDefinition
                EndPackingPlateHole = ThisJoint.CreateBoltHoleParameter()
                EndPackingPlateHole.HoleType = CType(6, eHoleType)
                EndPackingPlateHole.HoleTolerance = 2
                EndPackingPlateHole.HoleHeadDiameter = strutData.BoltDiameter * 2
                EndPackingPlateHole.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
                EndPackingPlateHole.HoleAlpha_e = 90
                RidgeCleatBolt.ChangeHole(RidgeBeam, EndPackingPlateHole)

                EndPackingPlateHole.HoleType = CType(1, eHoleType)
                EndPackingPlateHole.HoleTolerance = 36 - strutData.BoltDiameter
                RidgeCleatBolt.ChangeHole(EndPackingPlate, EndPackingPlateHole)
            Else
                RidgeCleatBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole,
                                                                BoltsGrade,
                                                                BoltsType,
                                                                0,
                                                                RailData.GaugeLine2,
                                                                1,
                                                                2,
                                                                strutData.BoltDiameter,
                                                                PackingPlateCS)
                RidgeCleatBolt.AssemblyLocation = CType(0, eAssembleLocation)
                RidgeCleatBolt.BoltSet = BoltsAssembly
                RidgeCleatBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(RidgeCleatBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = RidgeCleatBolt

                BoltStrutToBeam = ThisJoint.CreateObjectsArray()
                BoltStrutToBeam.Add(RidgeStrutEndCleat)
                BoltStrutToBeam.Add(RidgeBeam)
                RidgeCleatBolt.Connect(BoltStrutToBeam, CType(0, eAssembleLocation))
            End If

            ' Slot matches the near cleat's slot, with the same length, tolerance and vertical
            ' offset.
            Dim RidgeSlotHole As BoltHoleDefinition
            RidgeSlotHole = ThisJoint.CreateBoltHoleParameter()
            RidgeSlotHole.HoleType = CType(2, eHoleType)
            RidgeSlotHole.HoleDirection = CType(2, eAxisDirection)
            RidgeSlotHole.HoleSlotLength = 25
            RidgeSlotHole.HoleTolerance = 2
            RidgeSlotHole.HoleOffset = RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation
            RidgeCleatBolt.ChangeHole(RidgeStrutEndCleat, RidgeSlotHole)
        End If

        Dim CleatThickness As Double
        ' Read from the near cleat's profile data. It only reduces the X step below so the strut
        ' sits against the cleat face.
        CleatThickness = StrutEndCleat.getProfType().getGeometricalData(CType(3, eProfCommonData))

        ' Strut start: rail-top height. For example, 65 + (200 - 40 - 25) = 200 locally, at the
        ' near end point.
        PackingPlateStart.setFrom(Point_Mid_Out)
        V.setFrom(CS.XAxis)
        V.Normalize()
        V.Multiply(strutData.Cleat.Offset - CleatThickness)
        V.Multiply(-1)
        PackingPlateStart.Add(V)
        V.setFrom(CS.ZAxis)
        V.Normalize()
        V.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
        PackingPlateStart.Add(V)

        Dim StartShifted As Boolean = False
        ' With no flange detected just below the top, the start steps back through the rail
        ' thickness. StartShifted makes the cut-back add that thickness again.
        If Not CheckRailFlange(CS,
                               PJR,
                               RidgeBeamPoint,
                               RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3,
                               3) Then
            V.setFrom(CS.YAxis)
            V.Normalize()
            V.Multiply(-PJRThickness)
            PackingPlateStart.Add(V)
            StartShifted = True
        End If

        ' The end is the start projected onto the far end's plane, so the strut stays parallel to
        ' the local Y axis.
        CutPlane.CreateFromPointAndNormal(RidgeBeamPoint, CS.YAxis)
        PackingPlateEnd.setFrom(PackingPlateStart)
        PackingPlateEnd.orthoProject(CutPlane)

        Dim EndShifted As Boolean = True
        ' The far end steps past the far rail only for ordinary struts with no flange detected
        ' there. Eaves hangers never shift.
        If Not CheckRailFlange(CS,
                               RidgeBeam,
                               Point_Mid_Out,
                               RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3,
                               3) AndAlso Not IsEavesHanger Then
            V.setFrom(CS.YAxis)
            V.Normalize()
            V.Multiply(RidgeBeamThickness)
            PackingPlateEnd.Add(V)
        Else
            EndShifted = False
        End If

        PackingPlateCS.setFrom(CS)
        PackingPlateCS.RotateCSAroundZ(Math.PI / 2)

        m_HCSRole = ConstructionHelpers.ConstructRole(
            HCSRoleName & "#8" & m_RailCount & m_RowCount,
            CType(203, eClassType), False)
        RoofAntiSagBase1.EnableBeamAttributes(m_HCSRole)

        Dim HCS As StraightBeam
        ' The strut is built between the two end points, then cut back by the shortenings below.
        HCS = ThisJoint.CreateStraightBeam(strutData.ClassName,
                                           strutData.SectionName,
                                           m_HCSRole,
                                           PackingPlateStart,
                                           PackingPlateEnd,
                                           PackingPlateCS)
        HCS.refAxis = CType(0, eProfRefAxis)
        HCS.Material = HCSMaterial
        HCS.Coating = HCSCoating
        HCS.Denotation = HCSName
        HCS.Note = HCSOthers

        If HCSCommodity <> "" Then
            HCS.ItemNumber = HCSCommodity
        End If

        ' The strut is the main part of its assembly, and the cleats are welded to it.
        HCS.Assembly = LotOrPhase
        HCS.IsMainPart = True
        HCS.MainPartPrefix = HCSPrefix
        ResultObjects.Add(HCS)

        Dim HCSShortening As BeamShortening

        ' Cut at end 1: StartShifted adds EndGap plus the rail thickness, otherwise
        ' strutData.Offset; a near plate adds 6. For example, EndGap 10 and thickness 1.5 with a
        ' plate give 17.5.
        P.setFrom(PackingPlateStart)
        V.setFrom(CS.YAxis)
        V.Normalize()
        If StartShifted Then
            If PackingPlateIsNecessary Then
                V.Multiply(strutData.EndGap + PJRThickness + RidgeCleatOffset)
            Else
                V.Multiply(strutData.EndGap + PJRThickness)
            End If
        ElseIf PackingPlateIsNecessary Then
            V.Multiply(strutData.Offset + RidgeCleatOffset)
        Else
            V.Multiply(strutData.Offset)
        End If
        P.Add(V)
        CutPlane.CreateFromPointAndNormal(P, CS.YAxis)
        HCSShortening = HCS.addBeamShortening(CType(1, eBeamEnd), CutPlane)
        ResultObjects.Add(HCSShortening)

        ' V still points along local Y from the previous step. Normalize returns it to unit length
        ' before the negative end-2 distance is applied.
        P.setFrom(PackingPlateEnd)
        V.Normalize()
        If EndShifted Then
            If PackingPlateFixingBoltStartAndEnd Then
                V.Multiply(-strutData.EndGap - RidgeBeamThickness - RidgeCleatOffset)
            Else
                V.Multiply(-strutData.EndGap - RidgeBeamThickness)
            End If
        ElseIf PackingPlateFixingBoltStartAndEnd Then
            V.Multiply(-strutData.Offset - RidgeCleatOffset)
        Else
            V.Multiply(-strutData.Offset)
        End If
        P.Add(V)
        CutPlane.CreateFromPointAndNormal(P, CS.YAxis)
        HCSShortening = HCS.addBeamShortening(CType(2, eBeamEnd), CutPlane)
        ResultObjects.Add(HCSShortening)

        ' The weld sits at the end-2 cut point, taken from P after it was moved.
        Dim WeldPoint As New Point3d
        WeldPoint.setFrom(P)

        Dim WeldObjects As AstObjectsArr
        ' A single weld joins the strut to both cleats.
        WeldObjects = ThisJoint.CreateObjectsArray()
        WeldObjects.Add(StrutEndCleat)
        WeldObjects.Add(HCS)
        WeldObjects.Add(RidgeStrutEndCleat)

        PackingPlateCS.setFrom(CS)
        PackingPlateCS.Origin = WeldPoint

        Dim HCSWeld As Weld
        HCSWeld = ThisJoint.CreateWeld(m_WeldsRole,
                                       UpperWeldType,
                                       UpperWeldSize,
                                       WeldPoint,
                                       PackingPlateCS)
        ' Upper and lower seams come from separate settings. Both use LowerWeldDistanceFromUpper
        ' as the last argument.
        HCSWeld.AssemblyLocation = CType(1, eAssembleLocation)
        HCSWeld.ChangeSeamType(CType(0, eWeldSeam),
                               UpperWeldType,
                               UpperWeldSurfaceShape,
                               UpperWeldPreparation,
                               UpperWeldSize,
                               LowerWeldDistanceFromUpper)
        HCSWeld.ChangeSeamType(CType(1, eWeldSeam),
                               LowerWeldType,
                               LowerWeldSurfaceShape,
                               LowerWeldPreparation,
                               LowerWeldSize,
                               LowerWeldDistanceFromUpper)
        HCSWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        HCSWeld.Connect(WeldObjects, CType(1, eAssembleLocation))
        ResultObjects.Add(HCSWeld)

    End Sub


End Class
