' Builds one strut bay of a side-rail anti-sag system. It finds the strut line between two rails,
' or between the top rail and the eaves beam, and can add counter clamp plates at the bottom and
' top bays of C-section rails. It then creates inner and outer end cleats, the strut beam with end
' shortenings, and the bolts that join them, adding the created objects to ResultObjects. The
' method depends on shared class state: m_RailCount and m_RowCount pick the rail pair and name the
' roles; m_StrutFixingBolts passes the upper-rail bolt of one bay to the next bay in the row; and
' SideRailFlushWeb is downgraded in place when a flush flange is found. If the strut line misses
' either rail, a CancelRuleException stops the rule before any part is created, and the eaves case
' adds a stiffener cleat, two flange bolts, an optional bottom brace cleat and a countersunk web
' bolt.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ASBaseLibrary

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2

#Region "CreateSideRail VCR and Vcr end cleat Method"

    ''Create side rail strut
    Private Sub CreateSideRailVCRStrut(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsEavesStrut As Boolean = False)

        ' Half the strut's X hole pitch. TempCS is placed at settingOut minus this value, and the
        ' two eaves flange bolts later sit half a pitch either side of settingOut: settingOut 500
        ' and HolesPitch_X 70 give an origin at 465 and bolts at 465 and 535.
        Dim HalfHolePitchX As Double = strutData.HolesPitch_X / 2
        Dim AddBeamer As AstSTEELAUTOMATIONLib.BeamShortening
        Dim StrutEndCleatInner As AstSTEELAUTOMATIONLib.StraightBeam
        Dim StrutEndCleatOuter As AstSTEELAUTOMATIONLib.StraightBeam
        Dim VCRBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim EavesBraceCleatBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim StrutEndCleatBolt As AstSTEELAUTOMATIONLib.Bolt

        Dim CounterClampPlatesStartPoint As New DSCGEOMCOMLib.Point3d
        Dim CounterClampPlatesEndPoint As New DSCGEOMCOMLib.Point3d
        Dim CounterClampPlatesCS As New DSCGEOMCOMLib.CS3d
        Dim CounterClampPlates As AstSTEELAUTOMATIONLib.StraightBeam
        Dim CounterClampPlatesEnd As AstSTEELAUTOMATIONLib.StraightBeam
        Dim AddCounterClampPlates As Boolean = False
        Dim AddCounterClampPlatesEnd As Boolean = False

        Dim VCRBoltTmp As AstSTEELAUTOMATIONLib.Bolt

        Dim TSplane As DSCGEOMCOMLib.plane
        Dim TempCS As New DSCGEOMCOMLib.CS3d
        Dim TempBeamCS As New DSCGEOMCOMLib.CS3d
        Dim TempVector As New DSCGEOMCOMLib.Vector3d
        'Line Rule being used - Create strut end cleats outer edge at setting out
        Dim TempPoint As New DSCGEOMCOMLib.Point3d
        ' TempCS is a copy of SystemCS slid along its own X axis, and all later points, planes and
        ' bolt frames are built from it. Its Y axis is the direction the strut runs from one rail
        ' to the next, and its Z axis is the direction in which the rail gauge lines are measured.
        TempCS.setFrom(SystemCS)

        TempVector.setFrom(TempCS.XAxis)
        TempVector.Normalize()
        TempVector.Multiply(settingOut - HalfHolePitchX)
        TempPoint.setFrom(TempCS.Origin)
        TempPoint.Add(TempVector)
        TempCS.Origin = TempPoint

        Dim TempRailBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim TempRailBeam2 As AstSTEELAUTOMATIONLib.StraightBeam
        'Find the web connection beam from rails
        If IsEavesStrut Then
            ' An eaves strut spans from the last side rail to the eaves beam. Any other strut
            ' spans rail m_RailCount to rail m_RailCount + 1.
            TempRailBeam = SideRails.Item(NumberOfRails - 1)
            TempRailBeam2 = EavesBeam
        Else
            TempRailBeam = SideRails.Item(m_RailCount)
            TempRailBeam2 = SideRails.Item(m_RailCount + 1)
        End If

        Dim OffsetLineCenter As New DSCGEOMCOMLib.Point3d
        Dim OffsetLineCenter2 As New DSCGEOMCOMLib.Point3d
        Dim RailAxis As ASBaseLibrary.Axis
        Dim IsIntersect As Boolean
        Dim InterSectionPnt As DSCGEOMCOMLib.Point3d
        ' The large Y value only puts the point somewhere on the line. Because the axis runs along
        ' TempCS Y, only its X (zero, the setting-out plane) and its Z of GaugeLine1 + GaugeLine2
        ' matter: 40 + 60 gives 100. The line is intersected with the first rail.
        OffsetLineCenter.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        OffsetLineCenter.TransformBy(TempCS.Matrix3d)
        RailAxis = New ASBaseLibrary.Axis(TempCS.YAxis, OffsetLineCenter)
        IsIntersect = False
        InterSectionPnt = New DSCGEOMCOMLib.Point3d
        IsIntersect = RailAxis.IntersectWithBeam(TempRailBeam, InterSectionPnt, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False)
        If Not IsIntersect Then Throw New CancelRuleException
        ' The second axis passes through the first hit, so both points lie on one TempCS Y line
        ' and differ only along Y. A miss on either rail cancels the whole rule.
        OffsetLineCenter.setFrom(InterSectionPnt)
        RailAxis = New ASBaseLibrary.Axis(TempCS.YAxis, OffsetLineCenter)
        IsIntersect = RailAxis.IntersectWithBeam(TempRailBeam2, InterSectionPnt, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False)
        If Not IsIntersect Then Throw New CancelRuleException
        OffsetLineCenter2.setFrom(InterSectionPnt)


        'Move the center intersection point half of the rail spacing in -Z direction
        TempVector.setFrom(TempCS.ZAxis)
        ' Lowering both points by GaugeLine2 / 2 puts them between the two gauge lines. With
        ' GaugeLine1 40 and GaugeLine2 60 they move from Z 100 to Z 70, which is GaugeLine1 +
        ' GaugeLine2 / 2, the base of the flange-check distances below.
        TempVector.Normalize()
        TempVector.Multiply((RailData.GaugeLine2 / 2) * -1)
        OffsetLineCenter.Add(TempVector)
        OffsetLineCenter2.Add(TempVector)

        'Line Rule being used - Create strut end cleats at rail edge or web according to setting out
        Dim EndCleatPt As New DSCGEOMCOMLib.Point3d
        Dim EndCleatPt1 As New DSCGEOMCOMLib.Point3d

        Dim BoltNameRoleName As AstSTEELAUTOMATIONLib.Role
        ' Role for the countersunk bolts used wherever a counter clamp plate or the eaves web is
        ' bolted; plain bolts use m_BoltsRole.
        BoltNameRoleName = ASBaseLibrary.ConstructionHelpers.ConstructRole("Bolt#99", AstSTEELAUTOMATIONLib.eClassType.BOLT_CLASS, False)
        RoofAntiSagBase1.EnableBoltAttributes(BoltNameRoleName)
        ' Only the bottom bay (m_RailCount 0) of C-section rails can get a start counter clamp
        ' plate, and only while SideRailFlushWeb still includes the bottom.
        If m_RailCount = 0 Then
            If IsCSection Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    ' The distance passed runs from the gauge centre up to rail height, Height -
                    ' (GaugeLine1 + GaugeLine2 / 2), so 200 - 70 gives 130. On a true result no
                    ' plate is made, and the shared SideRailFlushWeb field is downgraded in place,
                    ' which also affects the top check below and every later call.
                    If CheckRailFlange(TempCS, TempRailBeam, OffsetLineCenter2, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                        'bottom flange flush
                        If SideRailFlushWeb = "Both" Then
                            SideRailFlushWeb = "Top"
                        ElseIf SideRailFlushWeb = "Bottom" Then
                            SideRailFlushWeb = "None"
                        End If
                        ' Skips the plate code, leaving AddCounterClampPlates False, so the start
                        ' bolt, the strut start point and the start clearance all take their
                        ' plain-rail path.
                        GoTo SkipCounterClampPlatesON_START
                    Else
                        'Add Counter Form Plates on Start Rail End
                        TempVector.setFrom(TempCS.YAxis)
                        TempVector.Normalize()
                        TempVector.Multiply(10)
                        ' OffsetLineCenter itself moves 10 along +Y and stays moved. The inner
                        ' cleat and its rail bolt are built from the shifted point, while the
                        ' strut start point later takes the same 10 back off.
                        OffsetLineCenter.Add(TempVector)
                        CounterClampPlatesStartPoint.setFrom(OffsetLineCenter)
                        CounterClampPlatesEndPoint.setFrom(OffsetLineCenter)
                        TempVector.setFrom(SystemCS.ZAxis)
                        TempVector.Normalize()
                        ' The plate is centred on the shifted point and runs (GaugeLine2 + 50) / 2
                        ' each way along SystemCS Z, so it is GaugeLine2 + 50 long and reaches 25
                        ' beyond each gauge line: a 60 gauge gives 110.
                        TempVector.Multiply((RailData.GaugeLine2 + 50) / 2)
                        CounterClampPlatesStartPoint.Add(TempVector)
                        TempVector.Multiply(-1)
                        CounterClampPlatesEndPoint.Add(TempVector)
                        Dim TestPts As New DSCGEOMCOMLib.Point3d
                        TestPts.setFrom(CounterClampPlatesStartPoint)
                        TempVector.setFrom(TempCS.YAxis)
                        TempVector.Normalize()
                        TempVector.Multiply(-5)
                        ' Both plate ends then step 5 along -Y, so the plate line ends up a net 5
                        ' along +Y from the original intersection.
                        CounterClampPlatesStartPoint.Add(TempVector)
                        CounterClampPlatesEndPoint.Add(TempVector)
                        CounterClampPlatesCS.setFrom(TempCS)
                        CounterClampPlatesCS.RotateCSAroundY(PI / 2)
                        CounterClampPlatesCS.RotateCSAroundX(PI / 2)

                        ' The role name joins the rail and row counters. The end plate of the same
                        ' bay rebuilds the same name into m_CounterFormPlateRole.
                        m_CounterFormPlateRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(CounterformPlateRoleName & "#3" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.BEAM_CLASS, False)
                        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_CounterFormPlateRole)
                        ' The plate's profile comes from the strut data's ridge cleat class and
                        ' section.
                        CounterClampPlates = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_CounterFormPlateRole, CounterClampPlatesStartPoint, CounterClampPlatesEndPoint, CounterClampPlatesCS)
                        'Set Info
                        CounterClampPlates.Material = ClampPlateMaterial
                        CounterClampPlates.Coating = ClampPlateCoating
                        CounterClampPlates.Denotation = ClampPlateName
                        CounterClampPlates.Note = ClampPlateOthers
                        ' ItemNumber is set only when a commodity code is given; otherwise it is
                        ' left untouched.
                        If ClampPlateCommodity <> "" Then
                            CounterClampPlates.ItemNumber = ClampPlateCommodity
                        End If
                        ResultObjects.Add(CounterClampPlates)
                        ' This flag is read later to choose the countersunk bolt, the slotted
                        ' plate hole, the extra 10 of start clearance and the undoing of the 10
                        ' shift.
                        AddCounterClampPlates = True
                    End If
                End If
            End If
        End If
SkipCounterClampPlatesON_START:
        ' The top bay is m_RailCount = NumberOfRails - 2, whose upper rail is the last one. With
        ' only two rails, the start plate block and the end plate block both run in the same call.
        If m_RailCount = NumberOfRails - 2 Then
            If IsCSection Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    ' VB binds AndAlso tighter than OrElse, so this reads (IsEavesBeam AndAlso
                    ' EavesHangerStrut) OrElse CheckRailFlange(...). The flange check is made on
                    ' the upper rail at OffsetLineCenter. When the condition holds, no end plate
                    ' is made and SideRailFlushWeb goes from "Both" to "Bottom" or from "Top" to
                    ' "None".
                    If IsEavesBeam AndAlso EavesHangerStrut OrElse CheckRailFlange(TempCS, TempRailBeam2, OffsetLineCenter, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                        'top flange flush
                        If SideRailFlushWeb = "Both" Then
                            SideRailFlushWeb = "Bottom"
                        ElseIf SideRailFlushWeb = "Top" Then
                            SideRailFlushWeb = "None"
                        End If
                    Else

                        'Add Counter Form Plates on End Rail End
                        TempVector.setFrom(TempCS.YAxis)
                        TempVector.Normalize()
                        TempVector.Multiply(-10)

                        ' This mirrors the start plate. OffsetLineCenter2 moves 10 along -Y and
                        ' stays moved, and the plate ends then step 5 along +Y, a net 5 along -Y.
                        ' The strut end point adds the 10 back later.
                        OffsetLineCenter2.Add(TempVector)
                        CounterClampPlatesStartPoint.setFrom(OffsetLineCenter2)
                        CounterClampPlatesEndPoint.setFrom(OffsetLineCenter2)

                        TempVector.setFrom(SystemCS.ZAxis)
                        TempVector.Normalize()
                        TempVector.Multiply((RailData.GaugeLine2 + 50) / 2)
                        CounterClampPlatesStartPoint.Add(TempVector)
                        TempVector.Multiply(-1)
                        CounterClampPlatesEndPoint.Add(TempVector)
                        Dim TestPts As New DSCGEOMCOMLib.Point3d
                        TestPts.setFrom(CounterClampPlatesStartPoint)

                        TempVector.setFrom(TempCS.YAxis)
                        TempVector.Normalize()
                        TempVector.Multiply(5)
                        CounterClampPlatesStartPoint.Add(TempVector)
                        CounterClampPlatesEndPoint.Add(TempVector)

                        CounterClampPlatesCS.setFrom(TempCS)
                        CounterClampPlatesCS.RotateCSAroundY(PI / 2)
                        CounterClampPlatesCS.RotateCSAroundX(PI / 2)

                        m_CounterFormPlateRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(CounterformPlateRoleName & "#3" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.BEAM_CLASS, False)
                        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_CounterFormPlateRole)
                        CounterClampPlatesEnd = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_CounterFormPlateRole, CounterClampPlatesStartPoint, CounterClampPlatesEndPoint, CounterClampPlatesCS)
                        'Set Info
                        CounterClampPlatesEnd.Material = ClampPlateMaterial
                        CounterClampPlatesEnd.Coating = ClampPlateCoating
                        CounterClampPlatesEnd.Denotation = ClampPlateName
                        CounterClampPlatesEnd.Note = ClampPlateOthers
                        If ClampPlateCommodity <> "" Then
                            CounterClampPlatesEnd.ItemNumber = ClampPlateCommodity
                        End If
                        ResultObjects.Add(CounterClampPlatesEnd)
                        AddCounterClampPlatesEnd = True
                    End If
                End If
            End If
        End If

        ' The inner end cleat starts at the gauge-centre point. It steps -Cleat.Offset along
        ' SystemCS X, then Cleat.Lenght / 2 + strutData.Offset up SystemCS Z. With Lenght 100 and
        ' Offset 0, the cleat spans from 50 above to 50 below the gauge centre.
        EndCleatPt.setFrom(OffsetLineCenter)

        TempVector.setFrom(SystemCS.XAxis)
        TempVector.Normalize()
        TempVector.Multiply(-strutData.Cleat.Offset)

        EndCleatPt.Add(TempVector)
        TempVector.setFrom(SystemCS.ZAxis)
        TempVector.Normalize()
        TempVector.Multiply((strutData.Cleat.Lenght / 2) + strutData.Offset)
        EndCleatPt.Add(TempVector)


        EndCleatPt1.setFrom(EndCleatPt)
        ' TempVector still holds the SystemCS Z step, so normalising it and scaling by -Lenght
        ' puts EndCleatPt1 one cleat length below EndCleatPt.
        TempVector.Normalize()
        TempVector.Multiply(-strutData.Cleat.Lenght)
        EndCleatPt1.Add(TempVector)

        TempVector.setFrom(TempCS.ZAxis)
        TempVector.Normalize()
        ' Both cleat ends shift by -strutData.CSRotation along TempCS Z; the value is used here as
        ' a distance.
        TempVector.Multiply(-strutData.CSRotation)
        EndCleatPt.Add(TempVector)
        EndCleatPt1.Add(TempVector)

        TempBeamCS.setFrom(TempCS)
        TempBeamCS.RotateCSAroundZ(PI / 2)

        'Create End Cleats
        m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#11" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.BEAM_CLASS, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        ' The cleat is created from EndCleatPt to EndCleatPt1, so its StartPoint is the upper end,
        ' and the strut bolts further down measure from that end.
        StrutEndCleatInner = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, EndCleatPt, EndCleatPt1, TempBeamCS)

        StrutEndCleatInner.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.CENTER_FACE

        StrutEndCleatInner.Material = StrutEndCleatMaterial
        StrutEndCleatInner.Coating = StrutEndCleatCoating
        StrutEndCleatInner.Denotation = StrutEndCleatName
        StrutEndCleatInner.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            StrutEndCleatInner.ItemNumber = StrutEndCleatCommodity
        End If

        ResultObjects.Add(StrutEndCleatInner)

        ' Each bolt clamps the parts held in an objects array, and a fresh array is made before
        ' each new bolt group so earlier parts do not carry over.
        Dim TempBoltArr As AstSTEELAUTOMATIONLib.AstObjectsArr
        ' m_StrutFixingBolts is keyed by row and rail. The previous bay in the row stores its
        ' upper-rail bolt at m_RailCount + 1. So when this bay starts on that rail, the bolt
        ' already exists and only gains this bay's inner cleat; otherwise a new rail bolt is made
        ' and stored here.
        TempBoltArr = ThisJoint.CreateObjectsArray


        'creates strut end cleat fixing bolts - one per cleat.
        If (m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing) Then

            ' The bolt frame is TempCS turned a quarter about X and moved to the gauge-centre
            ' point, which is plate-shifted when a plate exists. It is then turned half a turn
            ' about Y.
            TempBeamCS.setFrom(TempCS)
            TempBeamCS.RotateCSAroundX(PI / 2)

            TempBeamCS.Origin = OffsetLineCenter

            TempBeamCS.RotateCSAroundY(PI)
            If AddCounterClampPlates Then

                ' With a counter plate, the frame is turned back so the countersunk bolt is set
                ' opposite to the plain one. The half turn after creation returns the frame to its
                ' turned state.
                TempBeamCS.RotateCSAroundY(PI)

                ' The creation arguments match the plain branch apart from the role, the "CSK"
                ' type and the frame orientation. The bolt clamps the plate, the rail and the
                ' inner cleat.
                StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(BoltNameRoleName, BoltsGrade, "CSK", 0.0#, RailData.GaugeLine2, 1.0#, 2.0#, strutData.BoltDiameter, TempBeamCS)
                StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
                StrutEndCleatBolt.BoltSet = BoltsAssembly
                StrutEndCleatBolt.SetHoleTolerance(2.0#, True)
                TempBoltArr.Add(CounterClampPlates)
                TempBoltArr.Add(TempRailBeam)
                TempBoltArr.Add(StrutEndCleatInner)
                StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE)

                'Create Strut End Bolt Holes
                Dim BoltHole As AstSTEELAUTOMATIONLib.BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
                BoltHole.HoleType = AstSTEELAUTOMATIONLib.eHoleType.CSK_HOLE
                BoltHole.HoleTolerance = 2.0#
                ' The rail hole is countersunk with a head of 2d and a sink of (2d - d - 2) / 2 =
                ' (d - 2) / 2, so a 12 bolt gives a 24 head and a 5 sink.
                BoltHole.HoleHeadDiameter = strutData.BoltDiameter * 2.0#
                BoltHole.HoleSunkDepth = (strutData.BoltDiameter * 2.0# - strutData.BoltDiameter - 2.0#) / 2.0#
                BoltHole.HoleAlpha_e = 90
                StrutEndCleatBolt.ChangeHole(TempRailBeam, BoltHole)
                'Create Counter Form Plate Bolt Holes
                BoltHole.HoleType = AstSTEELAUTOMATIONLib.eHoleType.SLOTTED_HOLE
                ' The same hole definition is reused for the plate, switched to a slotted hole
                ' with tolerance 32 - d, which is 20 for a 12 bolt.
                BoltHole.HoleTolerance = 32.0# - strutData.BoltDiameter
                StrutEndCleatBolt.ChangeHole(CounterClampPlates, BoltHole)

                ResultObjects.Add(StrutEndCleatBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = StrutEndCleatBolt

                TempBeamCS.RotateCSAroundY(PI)
            Else

                StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0#, RailData.GaugeLine2, 1.0#, 2.0#, strutData.BoltDiameter, TempBeamCS)
                StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
                StrutEndCleatBolt.BoltSet = BoltsAssembly
                StrutEndCleatBolt.SetHoleTolerance(2.0#, True)
                TempBoltArr.Add(TempRailBeam)
                TempBoltArr.Add(StrutEndCleatInner)
                StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE)
                ResultObjects.Add(StrutEndCleatBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = StrutEndCleatBolt
            End If
        Else
            ' This is the bolt made by the previous bay at this rail; it now also clamps this
            ' bay's inner cleat.
            VCRBoltTmp = m_StrutFixingBolts(m_RowCount, m_RailCount)
            TempBoltArr.Add(StrutEndCleatInner)
            VCRBoltTmp.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE)
        End If

        TSplane = New DSCGEOMCOMLib.plane

        'Create cleat end cleats outer, except additional cases
        m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#11" & m_RailCount & m_RowCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.BEAM_CLASS, False)
        ' The outer cleat role repeats m_RowCount in its name, so it differs from this bay's inner
        ' cleat role.
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        If IsEavesStrut Then
            'This case is for the eave beams (these have inner webs facing each other to deepen the beam at the eave).
            EndCleatPt.setFrom(OffsetLineCenter2)
            ' In the eaves case the cleat starts at OffsetLineCenter2 and steps -Cleat.Offset
            ' along SystemCS X. It then rises from the gauge centre to rail height (adding Height
            ' - (GaugeLine1 + GaugeLine2 / 2) gives Z = Height), and moves 25 -
            ' EavesBeamGaugeLine3, because the minus applies only to the gauge term. Height 200
            ' and EavesBeamGaugeLine3 75 give Z 150.
            TempVector.setFrom(SystemCS.XAxis)
            TempVector.Normalize()
            TempVector.Multiply(-strutData.Cleat.Offset)
            EndCleatPt.Add(TempVector)
            TempVector.setFrom(TempCS.ZAxis)
            TempVector.Normalize()
            TempVector.Multiply(RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2))
            EndCleatPt.Add(TempVector)
            TempVector.Normalize()
            TempVector.Multiply(-EavesBraceData.EavesBeamGaugeLine3 + 25.0#)
            EndCleatPt.Add(TempVector)

            EndCleatPt1.setFrom(EndCleatPt)
            ' Normalising keeps the sign of the last step, so EndCleatPt1 lies 105 further in that
            ' direction. That is below EndCleatPt when EavesBeamGaugeLine3 is over 25 (Z 45 in the
            ' example), and above it when it is under 25.
            TempVector.Normalize()
            TempVector.Multiply(105)
            EndCleatPt1.Add(TempVector)
            TempBeamCS.setFrom(TempCS)
            ' The cleat created next uses the dropped cleat class and section. No rail bolt is
            ' made for it in this branch; its eaves-beam bolts come at the end of the method.
            TempBeamCS.RotateCSAroundY(PI / 2)
            ''Create End Cleats
            StrutEndCleatOuter = ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName, strutData.DroppedCleatSectionName, m_StrutEndCleatRole, EndCleatPt, EndCleatPt1, TempBeamCS)
            StrutEndCleatOuter.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.CENTER_FACE
            StrutEndCleatOuter.Material = StrutEndCleatMaterial
            StrutEndCleatOuter.Coating = StrutEndCleatCoating
            StrutEndCleatOuter.Denotation = StrutEndCleatName
            StrutEndCleatOuter.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then
                StrutEndCleatOuter.ItemNumber = StrutEndCleatCommodity
            End If
            ResultObjects.Add(StrutEndCleatOuter)

        Else
            'This is the standard case (non eaves).  The End cleat is in line with cleats of other struts.
            TSplane.CreateFromPointAndNormal(OffsetLineCenter2, TempCS.YAxis)
            ' Projecting both inner cleat points onto the plane through OffsetLineCenter2 normal
            ' to Y copies the inner cleat's X and Z position onto the second rail.
            EndCleatPt.orthoProject(TSplane)
            EndCleatPt1.orthoProject(TSplane)

            TempBeamCS.setFrom(TempCS)
            ' The outer cleat is created from EndCleatPt1 to EndCleatPt, reversed from the inner
            ' cleat. Its EndPoint is therefore the projected upper end, which the strut bolts
            ' measure from.
            TempBeamCS.RotateCSAroundZ(PI)
            TempBeamCS.RotateCSAroundX(-PI / 2)

            ''Create End Cleats
            StrutEndCleatOuter = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, EndCleatPt1, EndCleatPt, TempBeamCS)

            StrutEndCleatOuter.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.CENTER_FACE
            StrutEndCleatOuter.Material = StrutEndCleatMaterial
            StrutEndCleatOuter.Coating = StrutEndCleatCoating
            StrutEndCleatOuter.Denotation = StrutEndCleatName
            StrutEndCleatOuter.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then
                StrutEndCleatOuter.ItemNumber = StrutEndCleatCommodity
            End If
            ResultObjects.Add(StrutEndCleatOuter)

            'create bolts for standard strut cleats (eave beam cleats have their bolts created when strut cleats are created)
            TempBeamCS.setFrom(TempCS)
            ' The rail bolt at the second rail is framed like the first, but at OffsetLineCenter2,
            ' which is already moved 10 along -Y if an end plate was made.
            TempBeamCS.RotateCSAroundX(PI / 2)
            TempBeamCS.Origin = OffsetLineCenter2

            Dim IsTopFlange2 As Boolean = False
            ' The flange test uses 5 less than the gauge-centre-to-height distance, on the upper
            ' rail but at OffsetLineCenter. Unless it reports true, the bolt frame is turned half
            ' a turn about Y.
            IsTopFlange2 = CheckRailFlange(TempCS, TempRailBeam2, OffsetLineCenter, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 5.0#, 3)
            If Not IsTopFlange2 Then
                TempBeamCS.RotateCSAroundY(PI)
            End If
            ' Both branches store the new bolt at m_RailCount + 1. The next bay in this row, which
            ' starts on this rail, then reuses it instead of making a second bolt.
            If AddCounterClampPlatesEnd Then
                StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(BoltNameRoleName, BoltsGrade, "CSK", 0.0#, RailData.GaugeLine2, 1.0#, 2.0#, strutData.BoltDiameter, TempBeamCS)
                StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
                StrutEndCleatBolt.BoltSet = BoltsAssembly
                StrutEndCleatBolt.SetHoleTolerance(2.0#, True)
                ResultObjects.Add(StrutEndCleatBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = StrutEndCleatBolt

                TempBoltArr = ThisJoint.CreateObjectsArray
                TempBoltArr.Add(StrutEndCleatOuter)
                TempBoltArr.Add(TempRailBeam2)
                TempBoltArr.Add(CounterClampPlatesEnd)
                StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE)

                'Create Strut End Bolt Holes

                Dim BoltHole As AstSTEELAUTOMATIONLib.BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
                ' The holes are the same as at the start rail: a countersunk rail hole with a 2d
                ' head and a (d - 2) / 2 sink, and a slotted plate hole with tolerance 32 - d.
                BoltHole.HoleType = AstSTEELAUTOMATIONLib.eHoleType.CSK_HOLE
                BoltHole.HoleTolerance = 2.0#
                BoltHole.HoleHeadDiameter = strutData.BoltDiameter * 2.0#
                BoltHole.HoleSunkDepth = (strutData.BoltDiameter * 2.0# - strutData.BoltDiameter - 2.0#) / 2.0#
                BoltHole.HoleAlpha_e = 90
                StrutEndCleatBolt.ChangeHole(TempRailBeam2, BoltHole)
                'Create Counter Form Plate Bolt Holes
                BoltHole.HoleType = AstSTEELAUTOMATIONLib.eHoleType.SLOTTED_HOLE
                BoltHole.HoleTolerance = 32.0# - strutData.BoltDiameter
                StrutEndCleatBolt.ChangeHole(CounterClampPlatesEnd, BoltHole)
            Else
                StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0#, RailData.GaugeLine2, 1.0#, 2.0#, strutData.BoltDiameter, TempBeamCS)
                StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
                StrutEndCleatBolt.BoltSet = BoltsAssembly
                StrutEndCleatBolt.SetHoleTolerance(2.0#, True)
                ResultObjects.Add(StrutEndCleatBolt)
                ' Stored for the next bay in the row, as in the plate branch.
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = StrutEndCleatBolt

                TempBoltArr = ThisJoint.CreateObjectsArray
                TempBoltArr.Add(StrutEndCleatOuter)
                TempBoltArr.Add(TempRailBeam2)
                StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE)
            End If


        End If


        ' The inner cleat's profile thickness. The strut start is placed at X = -Cleat.Offset +
        ' thickness, which is one cleat thickness off the cleat line.
        Dim LegProfileReference As Double
        'Get end cleat profile thickness
        LegProfileReference = StrutEndCleatInner.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfThickness)
        'Create bottom point
        EndCleatPt.setFrom(OffsetLineCenter)
        ' The Z step -(GaugeLine2 / 2) - GaugeLine1 + Height takes the gauge-centre point to Z =
        ' Height. With GaugeLine1 40, GaugeLine2 60 and Height 200, it goes from 70 to 200.
        TempVector.setFrom(TempCS.XAxis)
        TempVector.Normalize()
        TempVector.Multiply(-strutData.Cleat.Offset + LegProfileReference)
        EndCleatPt.Add(TempVector)
        TempVector.setFrom(TempCS.ZAxis)
        TempVector.Normalize()
        TempVector.Multiply((RailData.GaugeLine2 / 2 * -1) - RailData.GaugeLine1 + RailData.Height)
        EndCleatPt.Add(TempVector)
        ' Takes off the 10 that the start plate added to OffsetLineCenter, so the strut starts on
        ' the original intersection line.
        If AddCounterClampPlates Then
            TempVector.setFrom(TempCS.YAxis)
            TempVector.Normalize()
            TempVector.Multiply(-10)
            EndCleatPt.Add(TempVector)
        End If

        ' The strut end is the start point projected onto the second rail's Y plane, so the strut
        ' runs purely along Y. An end plate's -10 shift is cancelled in the same way.
        TSplane.CreateFromPointAndNormal(OffsetLineCenter2, TempCS.YAxis)
        EndCleatPt1.setFrom(EndCleatPt)
        EndCleatPt1.orthoProject(TSplane)
        If AddCounterClampPlatesEnd Then
            TempVector.setFrom(TempCS.YAxis)
            TempVector.Normalize()
            TempVector.Multiply(10)
            EndCleatPt1.Add(TempVector)
        End If
        TempBeamCS.setFrom(TempCS)
        TempBeamCS.RotateCSAroundZ(PI / 2)

        'Create Vcr Beam
        m_VCRRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(VCRRoleName & "#14" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.BEAM_CLASS, False)
        ' This is the strut beam, with its role suffixed #14. It is marked as a main part with
        ' VCRPrefix and gets LotOrPhase as its assembly.
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_VCRRole)
        VCRBeam = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_VCRRole, EndCleatPt, EndCleatPt1, TempBeamCS)
        VCRBeam.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.CENTER
        VCRBeam.Material = VCRMaterial
        VCRBeam.Coating = VCRCoating
        VCRBeam.Denotation = VCRName
        VCRBeam.Note = VCROthers
        If VCRCommodity <> "" Then
            VCRBeam.ItemNumber = VCRCommodity
        End If
        VCRBeam.Assembly = LotOrPhase
        VCRBeam.IsMainPart = True
        VCRBeam.MainPartPrefix = VCRPrefix

        ResultObjects.Add(VCRBeam)
        'Add Beam Shortening
        Dim StartClearance As Double
        ' If this flush test holds, the start clearance is strutData.Cleat.Rotation and the start
        ' point stays as it is. Otherwise the clearance is EndGap, plus 10 with a start plate, and
        ' the start point is first pushed along -Y by the rail thickness.
        If CheckRailFlange(TempCS, TempRailBeam, OffsetLineCenter2, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 5.0#, 3) Then
            StartClearance = strutData.Cleat.Rotation
            GoTo WholeSideRailStrut12

        Else
            If AddCounterClampPlates Then
                StartClearance = strutData.EndGap + 10.0#
            Else
                StartClearance = strutData.EndGap
            End If
        End If
        TempPoint.setFrom(VCRBeam.StartPoint)
        TempVector.setFrom(TempCS.YAxis)
        ' The thickness comes from GetRailThickness for this rail and ManufacturerName. The start
        ' shortening below is measured from EndCleatPt, not from this moved point.
        TempVector.Multiply(-GetRailThickness(TempRailBeam, ManufacturerName))
        TempPoint.Add(TempVector)

        VCRBeam.StartPoint = TempPoint
WholeSideRailStrut12:
        Dim EndClearance As Double

        ' An eaves strut always gets an end clearance of 6. Any other strut repeats the start
        ' logic on the upper rail: EndGap, plus 10 with an end plate, and the end point pushed
        ' along +Y by that rail's thickness when the flush test fails.
        If IsEavesStrut Then
            EndClearance = 6.0#

        Else
            If CheckRailFlange(TempCS, TempRailBeam2, OffsetLineCenter, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 5.0#, 3) Then
                EndClearance = strutData.Cleat.Rotation
            Else
                If AddCounterClampPlatesEnd Then
                    EndClearance = strutData.EndGap + 10.0#
                Else
                    EndClearance = strutData.EndGap
                End If
                TempPoint.setFrom(VCRBeam.EndPoint)

                TempVector.setFrom(TempCS.YAxis)
                TempVector.Multiply(GetRailThickness(TempRailBeam2, ManufacturerName))
                TempPoint.Add(TempVector)

                VCRBeam.EndPoint = TempPoint
            End If
        End If

        ' The start cut plane is normal to Y and passes through EndCleatPt moved StartClearance
        ' along +Y. An EndGap of 10 puts the cut 10 from the strut's nominal start.
        TempPoint.setFrom(EndCleatPt)
        TempVector.setFrom(TempCS.YAxis)
        TempVector.Normalize()
        TempVector.Multiply(StartClearance)
        TempPoint.Add(TempVector)
        TSplane.CreateFromPointAndNormal(TempPoint, TempCS.YAxis)
        AddBeamer = VCRBeam.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BEAM_START, TSplane)

        ResultObjects.Add(AddBeamer)

        ' The end cut plane passes through EndCleatPt1 moved EndClearance along -Y, mirroring the
        ' start cut. Both shortenings are returned as result objects.
        TempPoint.setFrom(EndCleatPt1)
        TempVector.setFrom(TempCS.YAxis)
        TempVector.Normalize()
        TempVector.Multiply(-EndClearance)
        TempPoint.Add(TempVector)
        TSplane.CreateFromPointAndNormal(TempPoint, TempCS.YAxis)
        AddBeamer = VCRBeam.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BEAM_END, TSplane)

        ResultObjects.Add(AddBeamer)


        'create Stiffener bolts on VCR
        LegProfileReference = StrutEndCleatInner.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfLegA)

        ' The bolts through the inner cleat and the strut start at the cleat's StartPoint. They
        ' move LegA - 25 along Y (25 for a 50 leg) and 52.5 down TempCS Z, then the frame turns a
        ' quarter about Y.
        TempPoint.setFrom(StrutEndCleatInner.StartPoint)
        TempVector.setFrom(TempCS.YAxis)
        TempVector.Normalize()
        TempVector.Multiply(LegProfileReference - 25)
        TempPoint.Add(TempVector)
        'set web bolt height along the cleat
        TempVector.setFrom(TempCS.ZAxis)
        TempVector.Normalize()
        TempVector.Multiply(52.5)
        TempVector.Multiply(-1)
        TempPoint.Add(TempVector)

        TempBeamCS.setFrom(TempCS)

        TempBeamCS.Origin = TempPoint

        TempBeamCS.RotateCSAroundY(-PI / 2)


        ' The arguments are fixed at 55, 55, 2 and 1, with 12 in the diameter slot, so they do not
        ' follow strutData.BoltDiameter. This group clamps the cleat and the strut as
        ' BEAM_2ND_PART_ASSEMBLE.
        StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 55.0#, 55.0#, 2.0, 1, 12.0#, TempBeamCS)
        StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
        StrutEndCleatBolt.BoltSet = BoltsAssembly
        StrutEndCleatBolt.SetHoleTolerance(2.0#, True)

        ResultObjects.Add(StrutEndCleatBolt)

        TempBoltArr = ThisJoint.CreateObjectsArray
        TempBoltArr.Add(StrutEndCleatInner)

        TempBoltArr.Add(VCRBeam)
        StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_2ND_PART_ASSEMBLE)

        ' The dropped eaves cleat is measured from its StartPoint, using LegB - 28 along -Y. The
        ' standard outer cleat is measured from its EndPoint, using LegA - 25 along -Y. Both drop
        ' 52.5 along Z.
        If IsEavesStrut Then
            'get the height at which to create the bolts into the vcr
            LegProfileReference = StrutEndCleatOuter.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfLegB)
            TempPoint.setFrom(StrutEndCleatOuter.StartPoint)
            TempVector.setFrom(TempCS.YAxis)
            TempVector.Normalize()
            TempVector.Multiply(LegProfileReference - 28)
            TempVector.Multiply(-1)
            TempPoint.Add(TempVector)
            TempVector.setFrom(TempCS.ZAxis)
            TempVector.Normalize()
            TempVector.Multiply(52.5)
            TempVector.Multiply(-1)
            TempPoint.Add(TempVector)
        Else
            LegProfileReference = StrutEndCleatOuter.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfLegA)
            TempPoint.setFrom(StrutEndCleatOuter.EndPoint)
            TempVector.setFrom(TempCS.YAxis)
            TempVector.Normalize()
            TempVector.Multiply(LegProfileReference - 25)
            TempVector.Multiply(-1)
            TempPoint.Add(TempVector)
            TempVector.setFrom(TempCS.ZAxis)
            TempVector.Normalize()
            TempVector.Multiply(52.5)
            TempVector.Multiply(-1)
            TempPoint.Add(TempVector)
        End If
        TempBeamCS.setFrom(TempCS)

        TempBeamCS.Origin = TempPoint

        TempBeamCS.RotateCSAroundY(-PI / 2)


        StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 55.0#, 55.0#, 2.0, 1, 12.0#, TempBeamCS)
        StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
        StrutEndCleatBolt.BoltSet = BoltsAssembly
        StrutEndCleatBolt.SetHoleTolerance(2.0#, True)
        ResultObjects.Add(StrutEndCleatBolt)

        TempBoltArr = ThisJoint.CreateObjectsArray
        TempBoltArr.Add(StrutEndCleatOuter)
        TempBoltArr.Add(VCRBeam)
        StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_2ND_PART_ASSEMBLE)

        'create bolts for eave stiffener strut cleats if applicable
        If IsEavesStrut Then
            ' The eaves stiffener frame starts from the gauge-centre point at the eaves beam,
            ' passed to getRefAxisWCS for the beam's CENTER_FACE axis. The point is projected back
            ' onto the plane through TempCS.Origin normal to X, moved one full hole pitch along X,
            ' and the frame is turned a quarter about X.
            Dim EavesStiffenerCleatCS As New DSCGEOMCOMLib.CS3d
            EavesStiffenerCleatCS.setFrom(TempCS)
            TempPoint.setFrom(OffsetLineCenter2)
            EavesBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.CENTER_FACE, TempPoint, TempVector)

            TSplane.CreateFromPointAndNormal(TempCS.Origin, TempCS.XAxis)
            TempPoint.orthoProject(TSplane)



            TempVector.setFrom(TempCS.XAxis)
            TempVector.Normalize()
            TempVector.Multiply(HalfHolePitchX * 2)
            TempPoint.Add(TempVector)
            EavesStiffenerCleatCS.Origin = TempPoint
            EavesStiffenerCleatCS.RotateCSAroundX(PI / -2)




            'Create top point
            TempPoint.setFrom(EavesStiffenerCleatCS.Origin)
            ' The stiffener cleat runs along the frame's X, centred on the origin, offset
            ' StiffenerBottomGap along Z and 2.9 along Y. A StiffenerLength of 200 gives a span
            ' from -100 to +100.
            TempVector.setFrom(EavesStiffenerCleatCS.ZAxis)
            TempVector.Normalize()
            TempVector.Multiply(EavesBraceData.StiffenerBottomGap)
            TempPoint.Add(TempVector)
            TempVector.setFrom(EavesStiffenerCleatCS.YAxis)
            TempVector.Normalize()
            TempVector.Multiply(2.9)
            TempPoint.Add(TempVector)
            TempVector.setFrom(EavesStiffenerCleatCS.XAxis)
            TempVector.Normalize()
            TempVector.Multiply((EavesBraceData.StiffenerLength / -2))
            TempPoint.Add(TempVector)

            EndCleatPt1.setFrom(TempPoint)
            TempVector.Multiply(-2)
            EndCleatPt1.Add(TempVector)


            'Create the eaves stiffener strut cleats
            TempBeamCS.setFrom(EavesStiffenerCleatCS)
            TempBeamCS.RotateCSAroundZ(PI)
            m_EavesStiffenerCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(EavesStiffenerCleatRoleName & "#8" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.BEAM_CLASS, False)
            ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_EavesStiffenerCleatRole)
            ' StrutEndCleatInner is reused here for the stiffener cleat. The earlier inner cleat
            ' is already bolted, and both eaves bolt groups below mean the stiffener cleat when
            ' they use this variable.
            StrutEndCleatInner = ThisJoint.CreateStraightBeam(EavesBraceData.StiffenerClassName, EavesBraceData.StiffenerSectionName, m_EavesStiffenerCleatRole, EndCleatPt1, TempPoint, TempBeamCS)

            StrutEndCleatInner.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.CENTER_FACE
            StrutEndCleatInner.Material = StrutEndCleatMaterial
            StrutEndCleatInner.Coating = StrutEndCleatCoating
            StrutEndCleatInner.Denotation = StrutEndCleatName
            StrutEndCleatInner.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then
                StrutEndCleatInner.ItemNumber = StrutEndCleatCommodity
            End If
            ResultObjects.Add(StrutEndCleatInner)

            'get the point for the bolt.  On eaves beam, it is set out a set out distance plus offset of the eaves strut from the eaves beam.
            TempPoint.setFrom(EavesStiffenerCleatCS.Origin)
            ' The first flange bolt sits EavesBeamGaugeLine3 along Y and one pitch back along X
            ' from the frame origin, which brings it to the setting-out point minus half a pitch.
            ' It clamps the outer cleat to the eaves beam.
            TempVector.setFrom(EavesStiffenerCleatCS.YAxis)
            TempVector.Normalize()
            TempVector.Multiply(EavesBraceData.EavesBeamGaugeLine3)
            TempPoint.Add(TempVector)
            TempBeamCS.setFrom(EavesStiffenerCleatCS)

            TempVector.setFrom(EavesStiffenerCleatCS.XAxis)
            TempVector.Normalize()
            TempVector.Multiply(HalfHolePitchX * -2)
            TempPoint.Add(TempVector)


            TempBeamCS.Origin = TempPoint

            StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0#, 0.0#, 1.0#, 1.0#, EavesBraceData.FlangeBoltsDiameter, TempBeamCS)
            StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
            StrutEndCleatBolt.BoltSet = BoltsAssembly
            StrutEndCleatBolt.SetHoleTolerance(2.0#, True)
            TempBoltArr = ThisJoint.CreateObjectsArray
            TempBoltArr.Add(StrutEndCleatOuter)
            TempBoltArr.Add(EavesBeam)
            StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE)

            ResultObjects.Add(StrutEndCleatBolt)


            TempBoltArr = ThisJoint.CreateObjectsArray
            ' The second flange bolt sits one pitch along TempCS X from the first, at setting-out
            ' plus half a pitch. It also clamps the stiffener cleat.
            TempVector.setFrom(TempCS.XAxis)
            TempVector.Normalize()
            TempVector.Multiply(HalfHolePitchX * 2)
            TempPoint.setFrom(TempBeamCS.Origin)
            TempPoint.Add(TempVector)
            TempBeamCS.Origin = TempPoint

            StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0#, 0.0#, 1.0#, 1.0#, EavesBraceData.FlangeBoltsDiameter, TempBeamCS)
            StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
            StrutEndCleatBolt.BoltSet = BoltsAssembly
            StrutEndCleatBolt.SetHoleTolerance(2.0#, True)
            TempBoltArr = ThisJoint.CreateObjectsArray
            TempBoltArr.Add(StrutEndCleatOuter)
            TempBoltArr.Add(EavesBeam)
            TempBoltArr.Add(StrutEndCleatInner)
            StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE)
            ResultObjects.Add(StrutEndCleatBolt)

            'create the bottom cleats and bolts into the bottom flange
            Dim EavesStrutNoLengthAdj As Double
            TempBoltArr = ThisJoint.CreateObjectsArray
            ' The optional bottom brace cleat sits past the stiffener thickness plus 2.9 along Y,
            ' with its centre BottomCleatLength / 2 above the eaves gauge centre. It is set
            ' SetoutDistance + BottomCleatThickness to one side, toward -X unless
            ' EavesBraceCleatChangeHand, and spans BottomCleatLength down Z.
            If EavesBraceCleat Then
                EavesStrutNoLengthAdj = StrutEndCleatInner.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfThickness)
                TempPoint.setFrom(EavesStiffenerCleatCS.Origin)
                TempVector.setFrom(EavesStiffenerCleatCS.YAxis)
                TempVector.Normalize()
                TempVector.Multiply(EavesStrutNoLengthAdj + 2.9)
                TempPoint.Add(TempVector)
                TempVector.setFrom(EavesStiffenerCleatCS.ZAxis)
                TempVector.Normalize()
                TempVector.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2 + EavesBraceData.BottomCleatLength / 2)
                TempPoint.Add(TempVector)


                TempVector.setFrom(EavesStiffenerCleatCS.XAxis)
                TempVector.Normalize()
                TempVector.Multiply(EavesBraceData.SetoutDistance + EavesBraceData.BottomCleatThickness)
                If Not EavesBraceCleatChangeHand Then
                    TempVector.Multiply(-1)
                End If
                TempPoint.Add(TempVector)

                EndCleatPt1.setFrom(TempPoint)
                TempVector.setFrom(EavesStiffenerCleatCS.ZAxis)
                TempVector.Normalize()
                TempVector.Multiply(-EavesBraceData.BottomCleatLength)
                EndCleatPt1.Add(TempVector)


                TempBeamCS.setFrom(EavesStiffenerCleatCS)
                TempBeamCS.RotateCSAroundY(PI / 2)
                TempBeamCS.RotateCSAroundX(-PI / 2)

                ' For the other hand, the start and end points are swapped, which reverses the
                ' cleat's direction.
                If EavesBraceCleatChangeHand Then
                    EndCleatPt.setFrom(TempPoint)
                    TempPoint.setFrom(EndCleatPt1)
                    EndCleatPt1.setFrom(EndCleatPt)
                End If
                m_EavesBraceCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#6" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.BEAM_CLASS, False)
                ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)
                ' The role sets PROD_NO_DRAW_LENGTH_ADJUST to 0, and the cleat gets the fixed
                ' denotation "35". The cleat goes into m_EavesBraceCleats and into the web bolt's
                ' array, not into ResultObjects here.
                m_EavesBraceCleatRole.Attribute(AstSTEELAUTOMATIONLib.eAttributeCodes.PROD_NO_DRAW_LENGTH_ADJUST) = 0
                EavesBraceCleatBeam = ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName, EavesBraceData.BottomCleatSectionName, m_EavesBraceCleatRole, TempPoint, EndCleatPt1, TempBeamCS)
                EavesBraceCleatBeam.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.CENTER_FACE
                EavesBraceCleatBeam.Material = EavesBraceCleatMaterial
                EavesBraceCleatBeam.Coating = EavesBraceCleatCoating
                EavesBraceCleatBeam.Denotation = "35"
                EavesBraceCleatBeam.Note = EavesBraceCleatOthers
                If EavesBraceCleatCommodity <> "" Then
                    EavesBraceCleatBeam.ItemNumber = EavesBraceCleatCommodity
                End If
                m_EavesBraceCleats.Add(EavesBraceCleatBeam)
                TempBoltArr.Add(EavesBraceCleatBeam)

            End If

            'create bolts for eave bottom cleat
            TempBeamCS.setFrom(EavesStiffenerCleatCS)

            ' The web bolt frame is the stiffener frame translated by a Z-only vector of
            ' EavesBeamGaugeLine1 + EavesBeamGaugeLine2 / 2, then turned a quarter about X.
            TempVector.Create(0, 0, EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)

            TempBeamCS.TranslateCS(TempVector)
            TempBeamCS.RotateCSAroundX(PI / 2)


            BoltNameRoleName = ASBaseLibrary.ConstructionHelpers.ConstructRole("Bolt#99", AstSTEELAUTOMATIONLib.eClassType.BOLT_CLASS, False)
            RoofAntiSagBase1.EnableBoltAttributes(BoltNameRoleName)

            ' This countersunk bolt, sized by EavesBeamGaugeLine2 and WebBoltsDiameter, clamps the
            ' optional bottom cleat, the stiffener cleat and the eaves beam.
            StrutEndCleatBolt = ThisJoint.CreateBoltInfinitMid(BoltNameRoleName, BoltsGrade, "CSK", 0.0#, EavesBraceData.EavesBeamGaugeLine2, 1.0#, 2.0#, EavesBraceData.WebBoltsDiameter, TempBeamCS)
            StrutEndCleatBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE
            StrutEndCleatBolt.BoltSet = BoltsAssembly
            StrutEndCleatBolt.SetHoleTolerance(2.0#, True)
            TempBoltArr.Add(StrutEndCleatInner)
            TempBoltArr.Add(EavesBeam)
            StrutEndCleatBolt.Connect(TempBoltArr, AstSTEELAUTOMATIONLib.eAssembleLocation.BEAM_MAIN_PART_ASSEMBLE)

            'Create Strut End Bolt Holes

            Dim BoltHole As AstSTEELAUTOMATIONLib.BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
            BoltHole.HoleType = AstSTEELAUTOMATIONLib.eHoleType.CSK_HOLE
            BoltHole.HoleTolerance = 2.0#
            ' The countersinks are fixed: a head of 2d with a sink of 7 in the eaves beam, and a
            ' head of 2d + 2 with a sink of 8 in the stiffener cleat. A 12 bolt gives heads of 24
            ' and 26.
            BoltHole.HoleHeadDiameter = EavesBraceData.WebBoltsDiameter * 2.0#
            BoltHole.HoleSunkDepth = 7
            BoltHole.HoleAlpha_e = 90
            StrutEndCleatBolt.ChangeHole(EavesBeam, BoltHole)
            'Create Strut End Cleat Inner Bolt Holes
            BoltHole.HoleHeadDiameter = EavesBraceData.WebBoltsDiameter * 2.0# + 2.0#
            BoltHole.HoleSunkDepth = 8
            StrutEndCleatBolt.ChangeHole(StrutEndCleatInner, BoltHole)
            ResultObjects.Add(StrutEndCleatBolt)

        End If

    End Sub

#End Region

End Class
