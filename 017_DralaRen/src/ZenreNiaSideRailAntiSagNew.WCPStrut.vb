' Builds one side-rail WCP strut between two rails of a side-rail run. It places a strut with an
' end cleat at each rail and bolts through those cleats, adds clamp plates at flush-flange rails,
' and where the far end is the eaves beam it adds a stiffener, an optional brace cleat and web
' bolts. It then adds rail-clearance notches and a weld. All positions are worked out in a frame
' copied from SystemCS and shifted along X by the setting-out distance, and every later point
' comes from the two rail contact points found by axis intersection. Created objects go to
' ResultObjects, except the eaves brace cleat, which goes to m_EavesBraceCleats. Calls share state
' through m_StrutFixingBolts, indexed by m_RowCount and m_RailCount, and through SideRailFlushWeb,
' which this method rewrites at the first and last rail, so each call depends on what earlier
' calls for the row left behind.
Imports System.Math
Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2

#Region "Create Side Rail WCP Strut"


    ''' <summary>
    ''' Creates the strut for the rail pair chosen by m_RailCount, or for the rail at index
    ''' NumberOfRails - 1 and EavesBeam when IsEavesStrut is set; settingOut is the distance along
    ''' SystemCS X at which the strut lies, and strutData supplies the strut, cleat, bolt and
    ''' end-gap sizes.
    ''' </summary>
    Private Sub CreateSideRailWCPStrut(ByVal settingOut As Double, _
                                       ByVal strutData As ColdRolledStrut, _
                                       Optional ByVal IsEavesStrut As Boolean = False)
        Dim tmpObj As AstObjectsArr
        Dim tmpBeam As StraightBeam
        Dim tmpBolt As Bolt
        Dim railNotch As BeamContourNotch
        Dim tmpPoint As Point3d
        Dim tmpDouble As Double
        Dim tmpDouble2 As Double
        Dim tmpRole As Role
        Dim tmpPoint2 As Point3d
        Dim tmpPoint3 As Point3d
        Dim tmpPoint4 As Point3d
        Dim tmpPoint5 As Point3d
        Dim notchPoint1 As Point3d
        Dim notchPoint2 As Point3d
        Dim notchPoint3 As Point3d
        Dim notchPoint4 As Point3d
        Dim tmpPoint7 As Point3d
        Dim cmpAxis As Axis
        Dim tmpBeamShortening As BeamShortening
        Dim tmpStrutBeam As StraightBeam
        Dim counterFormPlateBeam As StraightBeam
        Dim endFaceCleat As StraightBeam
        Dim tmpWeld As Weld
        Dim workingCS As CS3d
        Dim tmpPlane As plane
        Dim centerDirection As Point3d
        Dim zVec As Vector3d

        ' Only the origin of workingCS is changed afterwards, so its axes stay as copied from
        ' SystemCS; that is why later steps use SystemCS.ZAxis and workingCS.ZAxis for the same
        ' direction.
        workingCS = New CS3d
        workingCS.setFrom(SystemCS)
        zVec = New Vector3d
        centerDirection = New Point3d

        ' Shifts the origin by settingOut along X, so every point built in this frame lies in the
        ' strut's setting-out plane: settingOut = 1500 places that plane 1500 from the SystemCS
        ' origin along X.
        zVec.setFrom(workingCS.XAxis)
        zVec.Normalize()
        zVec.Multiply(settingOut)
        centerDirection.setFrom(workingCS.Origin)
        centerDirection.Add(zVec)
        workingCS.Origin = centerDirection

        Dim tmpEndFaceBeam As StraightBeam
        Dim endFaceFlushFlange As Boolean
        Dim endFaceStrutNotch As BeamContourNotch
        Dim endFaceTempPoint As Point3d
        Dim lastRailBeam As StraightBeam
        ' The end-face beam carries the strut's end point and first cleat; lastRailBeam carries
        ' its start point and far cleat. For a normal strut these are the consecutive entries
        ' m_RailCount and m_RailCount + 1 of SideRails.
        If IsEavesStrut Then
            tmpEndFaceBeam = SideRails(NumberOfRails - 1)
            lastRailBeam = EavesBeam
        Else
            tmpEndFaceBeam = SideRails(m_RailCount)
            lastRailBeam = SideRails(m_RailCount + 1)
        End If

        tmpPoint = New Point3d
        tmpPoint2 = New Point3d
        tmpPoint.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        tmpPoint.TransformBy(workingCS.Matrix3d)

        cmpAxis = New Axis(workingCS.YAxis, tmpPoint)

        Dim hasIntersection As Boolean

        hasIntersection = False
        endFaceTempPoint = New Point3d

        hasIntersection = cmpAxis.IntersectWithBeam(tmpEndFaceBeam, endFaceTempPoint, CType(0, eBodyContext), True, False)

        ' Without a contact point the strut cannot be placed, so CancelRuleException ends the
        ' method before anything has been added to ResultObjects.
        If Not hasIntersection Then Throw New CancelRuleException

        tmpPoint.setFrom(endFaceTempPoint)


        ' The second axis runs along Y from the end-face contact point, so tmpPoint2 lies on the
        ' same Y line as tmpPoint, at the same local X and height, on the far rail.
        cmpAxis = New Axis(workingCS.YAxis, tmpPoint)

        hasIntersection = cmpAxis.IntersectWithBeam(lastRailBeam, endFaceTempPoint, CType(0, eBodyContext), True, False)


        If Not hasIntersection Then Throw New CancelRuleException

        tmpPoint2.setFrom(endFaceTempPoint)


        ' Both contact points drop by GaugeLine2 / 2, to GaugeLine1 + GaugeLine2 / 2, which is 100
        ' - 30 = 70 with the example gauges. Later steps add Height - GaugeLine1 - GaugeLine2 / 2
        ' to reach absolute heights, so with Height 200 they add 130 and land at 200.
        zVec.setFrom(workingCS.ZAxis)
        zVec.Normalize()
        zVec.Multiply(RailData.GaugeLine2 / -2.0)
        tmpPoint.Add(zVec)
        tmpPoint2.Add(zVec)

        tmpPoint3 = New Point3d
        tmpPoint4 = New Point3d
        Dim workingCS3 As CS3d

        workingCS3 = New CS3d
        endFaceFlushFlange = False
        Dim endFaceIsCounterFormPlate As Boolean
        endFaceIsCounterFormPlate = False

        ' Role for the countersunk bolts through clamp plates; it is rebuilt under the same name
        ' for the eaves web bolts.
        tmpRole = ConstructionHelpers.ConstructRole("Bolt#99", eClassType.BOLT, False)
        RoofAntiSagBase1.EnableBoltAttributes(tmpRole)

        ' First rail of a C-section run. If the flush-web setting covers the bottom and
        ' CheckRailFlange passes, no clamp plate is made and the setting is narrowed (Both to Top,
        ' Bottom to None). SideRailFlushWeb is a member, so later calls see the narrowed value. If
        ' the check fails, a clamp plate is placed against the end-face rail.
        If m_RailCount = 0 AndAlso IsCSection Then
            If Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Bottom" Then
                If CheckRailFlange(workingCS, tmpEndFaceBeam, tmpPoint2, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                    If Me.SideRailFlushWeb = "Both" Then
                        Me.SideRailFlushWeb = "Top"
                    ElseIf Me.SideRailFlushWeb = "Bottom" Then
                        Me.SideRailFlushWeb = "None"
                    End If
                Else
                    'clamp plate set out to face of column 5mm
                    zVec.setFrom(workingCS.YAxis)
                    ' This moves tmpPoint itself 10 along Y, so the first cleat, its bolt and the
                    ' end-face notches all start from the shifted point; the strut's end point
                    ' takes the 10 back off later.
                    zVec.Normalize()
                    zVec.Multiply(10)
                    tmpPoint.Add(zVec)


                    tmpPoint3.setFrom(tmpPoint)


                    zVec.setFrom(SystemCS.ZAxis)
                    zVec.Normalize()
                    ' Raises the plate centre so that, after the ±Cleat.Lenght / 2 below, the
                    ' plate spans the same heights as the strut end cleat. With Height 200, gauges
                    ' 40 and 60 and Cleat.Lenght 100, the centre is 70 + 55 = 125 and the plate
                    ' runs from 75 to 175, matching the cleat's span from 175 down to 75.
                    zVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - (strutData.Cleat.Lenght - 25))

                    tmpPoint3.Add(zVec)


                    tmpPoint4.setFrom(tmpPoint3)


                    zVec.setFrom(SystemCS.ZAxis)
                    zVec.Normalize()
                    zVec.Multiply(strutData.Cleat.Lenght / 2.0)
                    tmpPoint3.Add(zVec)
                    zVec.Multiply(-1.0)
                    tmpPoint4.Add(zVec)

                    tmpPoint5 = New Point3d
                    tmpPoint5.setFrom(tmpPoint3)
                    zVec.setFrom(workingCS.YAxis)
                    zVec.Normalize()
                    ' Both plate ends then step back 5 along Y, leaving the plate 5 from the
                    ' contact point (10 out, 5 back).
                    zVec.Multiply(-5.0)
                    tmpPoint3.Add(zVec)
                    tmpPoint4.Add(zVec)
                    workingCS3.setFrom(workingCS)
                    ' The two quarter turns orient the plate section; the far-rail plate uses the
                    ' same pair.
                    workingCS3.RotateCSAroundY(PI / 2.0)
                    workingCS3.RotateCSAroundX(PI / 2.0)
                    m_CounterFormPlateRole = ConstructionHelpers.ConstructRole(CounterformPlateRoleName & "#3" & m_RailCount & m_RowCount, eClassType.BEAM, False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_CounterFormPlateRole)
                    ' Create Clamp Plate
                    tmpStrutBeam = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_CounterFormPlateRole, tmpPoint3, tmpPoint4, workingCS3)
                    tmpStrutBeam.Material = ClampPlateMaterial
                    tmpStrutBeam.Coating = ClampPlateCoating
                    tmpStrutBeam.Denotation = ClampPlateName
                    tmpStrutBeam.Note = ClampPlateOthers
                    If ClampPlateCommodity <> "" Then tmpStrutBeam.ItemNumber = ClampPlateCommodity
                    ResultObjects.Add(tmpStrutBeam)

                    ' Selects the countersunk end-face bolt and the 10 correction of the strut's
                    ' end point further down.
                    endFaceFlushFlange = True

                End If

            End If
        End If

        ' Last strut of a C-section run (m_RailCount = NumberOfRails - 2), mirroring the
        ' first-rail case at the far rail. The eaves hanger case and a passing CheckRailFlange
        ' both narrow the setting (Both to Bottom, Top to None) and jump past the plate; a failing
        ' check jumps to FlushFlange.
        If m_RailCount = NumberOfRails - 2 AndAlso IsCSection Then
            If Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Top" Then
                'check flush or offset
                If Me.IsEavesBeam AndAlso Me.EavesHangerStrut Then

                ElseIf Not CheckRailFlange(workingCS, lastRailBeam, tmpPoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                    GoTo FlushFlange
                End If

                If Me.SideRailFlushWeb = "Both" Then
                    Me.SideRailFlushWeb = "Bottom"
                ElseIf Me.SideRailFlushWeb = "Top" Then
                    Me.SideRailFlushWeb = "None"
                End If
                GoTo StrutEndCleat
FlushFlange:
                'clamp plate set out to face of column 5mm
                zVec.setFrom(workingCS.YAxis)
                zVec.Normalize()
                ' Moves tmpPoint2 10 along negative Y, the mirror of the first-rail shift. The far
                ' cleat, its bolt and the far-end notches build from this shifted point, and the
                ' strut's start point adds the 10 back.
                zVec.Multiply(-10)
                tmpPoint2.Add(zVec)


                Dim dimensionPoint As Point3d

                tmpPoint3.setFrom(tmpPoint2)


                zVec.setFrom(SystemCS.ZAxis)
                zVec.Normalize()
                zVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - (strutData.Cleat.Lenght - 25))

                tmpPoint3.Add(zVec)


                tmpPoint4.setFrom(tmpPoint3)


                zVec.setFrom(SystemCS.ZAxis)
                zVec.Normalize()
                zVec.Multiply(strutData.Cleat.Lenght / 2.0)
                tmpPoint3.Add(zVec)
                zVec.Multiply(-1.0)
                tmpPoint4.Add(zVec)

                dimensionPoint = New Point3d
                dimensionPoint.setFrom(tmpPoint3)

                zVec.setFrom(workingCS.YAxis)
                zVec.Normalize()
                ' The +5 along Y mirrors the -5 on the first-rail plate, leaving this plate 5 from
                ' the far contact point.
                zVec.Multiply(5.0)
                tmpPoint3.Add(zVec)
                tmpPoint4.Add(zVec)
                workingCS3.setFrom(workingCS)
                workingCS3.RotateCSAroundY(PI / 2.0)
                workingCS3.RotateCSAroundX(PI / 2.0)
                m_CounterFormPlateRole = ConstructionHelpers.ConstructRole(CounterformPlateRoleName & "#3" & m_RailCount & m_RowCount, eClassType.BEAM, False)
                RoofAntiSagBase1.EnableBeamAttributes(m_CounterFormPlateRole)
                ' Kept in counterFormPlateBeam rather than tmpStrutBeam, because the far-end bolt
                ' needs this plate after the strut has replaced tmpStrutBeam.
                counterFormPlateBeam = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_CounterFormPlateRole, tmpPoint3, tmpPoint4, workingCS3)
                counterFormPlateBeam.Material = ClampPlateMaterial
                counterFormPlateBeam.Coating = ClampPlateCoating
                counterFormPlateBeam.Denotation = ClampPlateName
                counterFormPlateBeam.Note = ClampPlateOthers
                If ClampPlateCommodity <> "" Then counterFormPlateBeam.ItemNumber = ClampPlateCommodity
                ResultObjects.Add(counterFormPlateBeam)
                ' Selects the countersunk far-end bolt and the 10 correction of the strut's start
                ' point.
                endFaceIsCounterFormPlate = True

            End If
        End If

StrutEndCleat:
        ' First end cleat, at the end-face rail. From tmpPoint it steps Cleat.Offset along X and
        ' rises to Height - 25, then runs Cleat.Lenght downward; with the example numbers it spans
        ' heights 175 down to 75.
        tmpPoint3.setFrom(tmpPoint)

        zVec.setFrom(workingCS.XAxis)
        zVec.Normalize()
        zVec.Multiply(strutData.Cleat.Offset)
        tmpPoint3.Add(zVec)


        zVec.setFrom(workingCS.ZAxis)
        zVec.Normalize()
        zVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 25)
        tmpPoint3.Add(zVec)


        tmpPoint4.setFrom(tmpPoint3)

        ' zVec still holds workingCS.ZAxis here, so the second point lies directly below the
        ' first.
        zVec.Normalize()
        zVec.Multiply(-strutData.Cleat.Lenght)

        tmpPoint4.Add(zVec)
        workingCS3.setFrom(workingCS)
        workingCS3.RotateCSAroundZ(PI / 2.0)
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#11" & m_RailCount & m_RowCount, eClassType.BEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        ' Create Cleat
        tmpBeam = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, tmpPoint4, tmpPoint3, workingCS3)
        ' Uses the same reference axis and X offset as the far cleat, so both cleats sit alike on
        ' their rails.
        tmpBeam.refAxis = eProfRefAxis.TopRight
        tmpBeam.BeamOffsetX = 2
        tmpBeam.Material = StrutEndCleatMaterial
        tmpBeam.Coating = StrutEndCleatCoating
        tmpBeam.Denotation = StrutEndCleatName
        tmpBeam.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then tmpBeam.ItemNumber = StrutEndCleatCommodity
        ResultObjects.Add(tmpBeam)

        ' Create Bolts  
        tmpObj = ThisJoint.CreateObjectsArray()

        ' Positions for Bolt Connections
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then

            ' m_StrutFixingBolts caches one bolt per row and rail. The far-end branch stores its
            ' bolt under m_RailCount + 1. A later call whose m_RailCount is one higher, in the
            ' same row, therefore finds that bolt and only connects its own cleat, instead of
            ' placing a second bolt in the same holes.
            workingCS3.setFrom(workingCS)
            workingCS3.RotateCSAroundX(PI / 2.0)
            workingCS3.RotateCSAroundY(PI)

            ' The bolt frame starts at tmpPoint raised to height Height - 75, which is 125 with
            ' Height 200, inside the cleat's span of 75 to 175.
            centerDirection.setFrom(tmpPoint)
            zVec.setFrom(workingCS.ZAxis)
            zVec.Normalize()
            zVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 75)

            centerDirection.Add(zVec)
            workingCS3.Origin = centerDirection

            If endFaceFlushFlange Then

                ' An extra half turn reverses the bolt frame for the countersunk bolt; it is
                ' turned back after the bolt is made.
                workingCS3.RotateCSAroundY(PI)

                tmpBolt = ThisJoint.CreateBoltInfinitMid(tmpRole, BoltsGrade, "CSK", 0, 50, 1, 2, strutData.BoltDiameter, workingCS3)
                tmpBolt.AssemblyLocation = eAssembleLocation.SUB_ASSEMBLY
                tmpBolt.BoltSet = BoltsAssembly
                tmpBolt.SetHoleTolerance(2, True)
                ' Here tmpStrutBeam is still the clamp plate, because endFaceFlushFlange is set
                ' only right after that plate is created.
                tmpObj.Add(tmpStrutBeam)
                tmpObj.Add(tmpEndFaceBeam)
                tmpObj.Add(tmpBeam)
                tmpBolt.Connect(tmpObj, eAssembleLocation.SUB_ASSEMBLY)
                Dim BoltHoleDefinition As BoltHoleDefinition

                ' Countersunk hole in the rail: head diameter 2d and sink depth (2d - d - 2) / 2,
                ' so d = 12 gives 24 and 5.
                BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()
                BoltHoleDefinition.HoleType = eHoleType.STANDARD_COUNTERSUNK
                BoltHoleDefinition.HoleTolerance = 2
                BoltHoleDefinition.HoleHeadDiameter = strutData.BoltDiameter * 2
                BoltHoleDefinition.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2.0
                BoltHoleDefinition.HoleAlpha_e = 90
                tmpBolt.ChangeHole(tmpEndFaceBeam, BoltHoleDefinition)

                ' The same definition object is reused for the plate as a slot with tolerance 32 -
                ' d, which is 20 for d = 12; the rail's hole must be set first.
                BoltHoleDefinition.HoleType = eHoleType.SLOTTED
                BoltHoleDefinition.HoleTolerance = 32 - strutData.BoltDiameter
                tmpBolt.ChangeHole(tmpStrutBeam, BoltHoleDefinition)
                ResultObjects.Add(tmpBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = tmpBolt
                workingCS3.RotateCSAroundY(PI)
            Else
                ' Without a clamp plate, an ordinary bolt of BoltsType passes through only the
                ' end-face rail and the cleat.
                tmpBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 50, 1, 2, strutData.BoltDiameter, workingCS3)
                tmpBolt.AssemblyLocation = eAssembleLocation.SUB_ASSEMBLY
                tmpBolt.BoltSet = BoltsAssembly
                tmpBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(tmpBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = tmpBolt

                tmpObj.Add(tmpEndFaceBeam)

                tmpObj.Add(tmpBeam)

                'Connect Assembly
                tmpBolt.Connect(tmpObj, eAssembleLocation.SUB_ASSEMBLY)
            End If

        Else
            ' A cached bolt already joins the rail, so only the new cleat is added to it.
            tmpBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            tmpObj.Add(tmpBeam)
            tmpBolt.Connect(tmpObj, eAssembleLocation.SUB_ASSEMBLY)

        End If


        tmpPlane = New planeClass


        ' The far cleat's role name appends m_RowCount twice, which keeps it apart from the first
        ' cleat's name built from the same counters.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#11" & m_RailCount & m_RowCount & m_RowCount, eClassType.BEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        ' Projecting the first cleat's end points onto the plane through tmpPoint2, normal to Y,
        ' gives the far cleat the same offset and height range, moved to the far rail.
        tmpPlane.CreateFromPointAndNormal(tmpPoint2, workingCS.YAxis)

        tmpPoint3.orthoProject(tmpPlane)
        tmpPoint4.orthoProject(tmpPlane)
        workingCS3.setFrom(workingCS)
        workingCS3.RotateCSAroundZ(PI)
        workingCS3.RotateCSAroundX(-PI / 2.0)

        endFaceCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, tmpPoint3, tmpPoint4, workingCS3)
        endFaceCleat.refAxis = eProfRefAxis.TopRight
        endFaceCleat.BeamOffsetX = 2

        endFaceCleat.Material = StrutEndCleatMaterial
        endFaceCleat.Coating = StrutEndCleatCoating
        endFaceCleat.Denotation = StrutEndCleatName
        endFaceCleat.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then endFaceCleat.ItemNumber = StrutEndCleatCommodity
        ResultObjects.Add(endFaceCleat)

        ' Eaves strut: the far end is EavesBeam. Instead of the clamp-plate choice, this adds a
        ' single bolt, a slotted hole in the far cleat, a stiffener on the eaves beam, an optional
        ' brace cleat and countersunk web bolts.
        If IsEavesStrut Then
            workingCS3.setFrom(workingCS)

            workingCS3.RotateCSAroundX(PI / 2.0)
            workingCS3.RotateCSAroundY(PI)

            ' The bolt height is Height - EavesBeamGaugeLine3 above the origin, because the added
            ' amount cancels the GaugeLine1 + GaugeLine2 / 2 already held by tmpPoint2.
            centerDirection.setFrom(tmpPoint2)
            zVec.setFrom(workingCS.ZAxis)
            zVec.Normalize()
            zVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - EavesBraceData.EavesBeamGaugeLine3)

            centerDirection.Add(zVec)
            workingCS3.Origin = centerDirection
            tmpBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, strutData.BoltDiameter, workingCS3)
            tmpBolt.AssemblyLocation = eAssembleLocation.SUB_ASSEMBLY
            tmpBolt.BoltSet = BoltsAssembly
            tmpBolt.SetHoleTolerance(2, True)
            ResultObjects.Add(tmpBolt)

            tmpObj = ThisJoint.CreateObjectsArray()

            tmpObj.Add(endFaceCleat)
            tmpObj.Add(lastRailBeam)

            Dim holeRole As Role
            Dim holePattern As Hole
            holeRole = ConstructionHelpers.ConstructRole("Hole#98", eClassType.HOLE, False)

            ' Moves the frame 50 below the bolt for the slotted hole pattern in the far cleat,
            ' sized bolt diameter + 2.
            centerDirection.setFrom(workingCS3.Origin)
            zVec.setFrom(workingCS.ZAxis)
            zVec.Normalize()
            zVec.Multiply(-50)
            centerDirection.Add(zVec)
            workingCS3.Origin = centerDirection

            holePattern = endFaceCleat.CreateHolePattern(holeRole, eHoleType.SLOTTED, ePatternArranger.RECTANGULAR, strutData.BoltDiameter + 2, eBeamEnd.START, workingCS3)
            holePattern.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(holePattern)
            Dim workingCS7 As CS3d

            workingCS7 = New CS3d
            workingCS7.setFrom(workingCS)
            ' The point that getRefAxisWCS leaves in centerDirection is projected onto the plane
            ' through the working origin, normal to X. This puts workingCS7 on the eaves beam's
            ' TopRight reference line within the strut's own setting-out plane.
            centerDirection.setFrom(tmpPoint2)

            EavesBeam.getRefAxisWCS(eProfRefAxis.TopRight, centerDirection, zVec)

            tmpPlane.CreateFromPointAndNormal(workingCS.Origin, workingCS.XAxis)

            centerDirection.orthoProject(tmpPlane)
            workingCS7.Origin = centerDirection
            workingCS7.RotateCSAroundX(-PI / 2.0)

            ' Stiffener line: StiffenerBottomGap along workingCS7 Z, 2.9 along its Y, centred on
            ' the setting-out plane. tmpPoint3 sits at -StiffenerLength / 2 along X, and tmpPoint4
            ' is +StiffenerLength from it (the vector times -2), so a length of 300 runs from -150
            ' to +150.
            tmpPoint3.setFrom(workingCS7.Origin)
            zVec.setFrom(workingCS7.ZAxis)
            zVec.Normalize()
            zVec.Multiply(EavesBraceData.StiffenerBottomGap)
            tmpPoint3.Add(zVec)

            zVec.setFrom(workingCS7.YAxis)
            zVec.Normalize()
            zVec.Multiply(2.9)
            tmpPoint3.Add(zVec)

            zVec.setFrom(workingCS7.XAxis)
            zVec.Normalize()
            zVec.Multiply(EavesBraceData.StiffenerLength / -2)
            tmpPoint3.Add(zVec)

            tmpPoint4.setFrom(tmpPoint3)

            zVec.Multiply(-2)
            tmpPoint4.Add(zVec)


            workingCS3.setFrom(workingCS7)
            workingCS3.RotateCSAroundZ(PI)

            m_EavesStiffenerCleatRole = ConstructionHelpers.ConstructRole(EavesStiffenerCleatRoleName & "#8" & m_RailCount & m_RowCount, eClassType.BEAM, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_EavesStiffenerCleatRole)
            Dim stiffenerBeam As StraightBeam
            ' Built from tmpPoint4 to tmpPoint3, with the same material and naming fields as the
            ' strut end cleats.
            stiffenerBeam = ThisJoint.CreateStraightBeam(EavesBraceData.StiffenerClassName, EavesBraceData.StiffenerSectionName, m_EavesStiffenerCleatRole, tmpPoint4, tmpPoint3, workingCS3)
            stiffenerBeam.refAxis = eProfRefAxis.TopRight
            stiffenerBeam.Material = StrutEndCleatMaterial
            stiffenerBeam.Coating = StrutEndCleatCoating
            stiffenerBeam.Denotation = StrutEndCleatName
            stiffenerBeam.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then stiffenerBeam.ItemNumber = StrutEndCleatCommodity
            ResultObjects.Add(stiffenerBeam)

            ' Added to the same array as the far cleat and EavesBeam, so the single bolt passes
            ' through all three; its hole in the stiffener is then widened to tolerance 6.
            tmpObj.Add(stiffenerBeam)
            tmpBolt.Connect(tmpObj, eAssembleLocation.SUB_ASSEMBLY)

            Dim bhd As BoltHoleDefinition
            bhd = ThisJoint.CreateBoltHoleParameter()
            bhd.HoleTolerance = 6
            tmpBolt.ChangeHole(stiffenerBeam, bhd)

            'end brace cleat
            tmpObj = ThisJoint.CreateObjectsArray()

            ' The brace cleat is made only when EavesBraceCleat is set. It is offset along Y by
            ' the stiffener's section height plus the same 2.9, raised to EavesBeamGaugeLine1 +
            ' EavesBeamGaugeLine2 / 2 + BottomCleatLength / 2, and set SetoutDistance +
            ' BottomCleatThickness along X, to the negative side unless EavesBraceCleatChangeHand
            ' is set.
            If EavesBraceCleat Then
                Dim tart As Double
                Dim braceCleatBeam As StraightBeam
                tart = stiffenerBeam.getProfType.getGeometricalData(eProfCommonData.HEIGHT)
                tmpPoint3.setFrom(workingCS7.Origin)

                zVec.setFrom(workingCS7.YAxis)
                zVec.Normalize()
                zVec.Multiply(tart + 2.9)
                tmpPoint3.Add(zVec)

                zVec.setFrom(workingCS7.ZAxis)
                zVec.Normalize()
                zVec.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2 + EavesBraceData.BottomCleatLength / 2.0)
                tmpPoint3.Add(zVec)

                zVec.setFrom(workingCS7.XAxis)
                zVec.Normalize()
                zVec.Multiply(EavesBraceData.SetoutDistance + EavesBraceData.BottomCleatThickness)
                If Not EavesBraceCleatChangeHand Then zVec.Multiply(-1)
                tmpPoint3.Add(zVec)

                tmpPoint4.setFrom(tmpPoint3)

                ' tmpPoint4 is BottomCleatLength lower, so the cleat is centred on the web-bolt
                ' height: gauges 50 and 70 with length 120 put its ends at 145 and 25.
                zVec.setFrom(workingCS7.ZAxis)
                zVec.Normalize()
                zVec.Multiply(-EavesBraceData.BottomCleatLength)
                tmpPoint4.Add(zVec)

                workingCS3.setFrom(workingCS7)
                workingCS3.RotateCSAroundY(PI / 2.0)
                workingCS3.RotateCSAroundX(-PI / 2.0)
                ' For the opposite hand the end points are swapped, with centerDirection as
                ' scratch, so the cleat runs the other way along its line.
                If EavesBraceCleatChangeHand Then
                    centerDirection.setFrom(tmpPoint3)
                    tmpPoint3.setFrom(tmpPoint4)
                    tmpPoint4.setFrom(centerDirection)
                End If
                m_EavesBraceCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#6" & m_RailCount & m_RowCount, eClassType.BEAM, False)
                RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)
                m_EavesBraceCleatRole.Attribute(eAttributeCodes.DT_ERECTION_PIECE_ID) = 0
                ' Create Cleat
                braceCleatBeam = ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName, EavesBraceData.BottomCleatSectionName, m_EavesBraceCleatRole, tmpPoint3, tmpPoint4, workingCS3)
                braceCleatBeam.refAxis = eProfRefAxis.TopRight
                braceCleatBeam.Material = EavesBraceCleatMaterial
                braceCleatBeam.Coating = EavesBraceCleatCoating
                braceCleatBeam.Denotation = EavesBraceCleatName
                braceCleatBeam.Note = EavesBraceCleatOthers
                If EavesBraceCleatCommodity <> "" Then braceCleatBeam.ItemNumber = EavesBraceCleatCommodity
                ' The brace cleat goes to m_EavesBraceCleats instead of ResultObjects. It stays in
                ' tmpObj, so the web bolts below also pass through it.
                m_EavesBraceCleats.Add(braceCleatBeam)

                tmpObj.Add(braceCleatBeam)

            End If

            workingCS3.setFrom(workingCS7)

            ' The web bolts sit at workingCS7 raised by EavesBeamGaugeLine1 + EavesBeamGaugeLine2
            ' / 2, the brace cleat's centre height, with EavesBeamGaugeLine2 passed where the
            ' strut bolts pass 50.
            zVec.Create(0, 0, EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
            workingCS3.TranslateCS(zVec)
            workingCS3.RotateCSAroundX(PI / 2.0)
            tmpRole = ConstructionHelpers.ConstructRole("Bolt#99", eClassType.BOLT, False)
            RoofAntiSagBase1.EnableBoltAttributes(tmpRole)
            tmpBolt = ThisJoint.CreateBoltInfinitMid(tmpRole, BoltsGrade, "CSK", 0, EavesBraceData.EavesBeamGaugeLine2, 1, 2, EavesBraceData.WebBoltsDiameter, workingCS3)
            tmpBolt.AssemblyLocation = eAssembleLocation.SUB_ASSEMBLY
            tmpBolt.BoltSet = BoltsAssembly
            tmpBolt.SetHoleTolerance(2, True)
            tmpObj.Add(stiffenerBeam)
            tmpObj.Add(EavesBeam)
            tmpBolt.Connect(tmpObj, eAssembleLocation.SUB_ASSEMBLY)

            Dim bhdef As BoltHoleDefinition
            ' Countersunk holes with fixed sink depths: in EavesBeam, head 2 × WebBoltsDiameter
            ' and depth 7; in the stiffener, head 2 × WebBoltsDiameter + 2 and depth 8. bhdef is
            ' changed between the two ChangeHole calls, so their order matters.
            bhdef = ThisJoint.CreateBoltHoleParameter()
            bhdef.HoleType = eHoleType.STANDARD_COUNTERSUNK
            bhdef.HoleTolerance = 2
            bhdef.HoleHeadDiameter = EavesBraceData.WebBoltsDiameter * 2
            bhdef.HoleSunkDepth = 7
            bhdef.HoleAlpha_e = 90
            tmpBolt.ChangeHole(EavesBeam, bhdef)

            bhdef.HoleHeadDiameter = EavesBraceData.WebBoltsDiameter * 2 + 2
            bhdef.HoleSunkDepth = 8

            tmpBolt.ChangeHole(stiffenerBeam, bhdef)

            ResultObjects.Add(tmpBolt)

        Else

            ' Non-eaves far end: the bolt is placed at tmpPoint2 raised to Height - 75, mirroring
            ' the end-face bolt, and cached under m_RailCount + 1 for the next call in this row.
            workingCS3.setFrom(workingCS)
            workingCS3.RotateCSAroundX(PI / 2.0)
            workingCS3.RotateCSAroundY(PI)

            centerDirection.setFrom(tmpPoint2)
            zVec.setFrom(workingCS.ZAxis)
            zVec.Normalize()
            zVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 75)
            centerDirection.Add(zVec)

            workingCS3.Origin = centerDirection

            If endFaceIsCounterFormPlate Then

                ' Countersunk bolt through the far cleat, the last rail and its clamp plate. It
                ' gets the countersunk hole in the rail and the 32 - d slot in the plate, the same
                ' as at the end face.
                tmpBolt = ThisJoint.CreateBoltInfinitMid(tmpRole, BoltsGrade, "CSK", 0, 50, 1, 2, strutData.BoltDiameter, workingCS3)
                tmpBolt.AssemblyLocation = eAssembleLocation.SUB_ASSEMBLY
                tmpBolt.BoltSet = BoltsAssembly
                tmpBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(tmpBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = tmpBolt
                tmpObj = ThisJoint.CreateObjectsArray()


                tmpObj.Add(endFaceCleat)

                tmpObj.Add(lastRailBeam)

                tmpObj.Add(counterFormPlateBeam)


                tmpBolt.Connect(tmpObj, eAssembleLocation.SUB_ASSEMBLY)
                Dim BoltHoleDefinition As BoltHoleDefinition
                BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()
                BoltHoleDefinition.HoleType = eHoleType.STANDARD_COUNTERSUNK
                BoltHoleDefinition.HoleTolerance = 2
                BoltHoleDefinition.HoleHeadDiameter = strutData.BoltDiameter * 2
                BoltHoleDefinition.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2.0
                BoltHoleDefinition.HoleAlpha_e = 90

                tmpBolt.ChangeHole(lastRailBeam, BoltHoleDefinition)

                BoltHoleDefinition.HoleType = eHoleType.SLOTTED
                BoltHoleDefinition.HoleTolerance = 32 - strutData.BoltDiameter
                tmpBolt.ChangeHole(counterFormPlateBeam, BoltHoleDefinition)

            Else
                tmpBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 50, 1, 2, strutData.BoltDiameter, workingCS3)
                tmpBolt.AssemblyLocation = eAssembleLocation.SUB_ASSEMBLY
                tmpBolt.BoltSet = BoltsAssembly
                tmpBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(tmpBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = tmpBolt
                tmpObj = ThisJoint.CreateObjectsArray()
                tmpObj.Add(endFaceCleat)

                tmpObj.Add(lastRailBeam)


                'Connect Assembly
                tmpBolt.Connect(tmpObj, eAssembleLocation.SUB_ASSEMBLY)
            End If

        End If



        ' Strut end point: tmpPoint plus Cleat.Offset along X, raised to height Height (70 + 130 =
        ' 200 in the example), so it lies on the cleats' offset line at rail height.
        tmpPoint3.setFrom(tmpPoint)
        zVec.setFrom(workingCS.XAxis)
        zVec.Normalize()
        zVec.Multiply(strutData.Cleat.Offset)
        tmpPoint3.Add(zVec)


        zVec.setFrom(workingCS.ZAxis)
        zVec.Normalize()
        zVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)

        tmpPoint3.Add(zVec)

        ' Takes back the 10 added to tmpPoint for the first-rail clamp plate, so the strut end
        ' returns to the end-face contact point.
        If endFaceFlushFlange Then

            zVec.setFrom(workingCS.YAxis)
            zVec.Normalize()
            zVec.Multiply(-10)
            tmpPoint3.Add(zVec)

        End If

        tmpPoint4.setFrom(tmpPoint3)

        ' The start point is the end point projected onto the far-rail plane through tmpPoint2;
        ' the +10 below undoes the -10 given to tmpPoint2 for the far clamp plate.
        tmpPlane.CreateFromPointAndNormal(tmpPoint2, workingCS.YAxis)

        tmpPoint4.orthoProject(tmpPlane)
        If endFaceIsCounterFormPlate Then

            zVec.setFrom(workingCS.YAxis)
            zVec.Normalize()
            zVec.Multiply(10)
            tmpPoint4.Add(zVec)

        End If

        workingCS3.setFrom(workingCS)
        workingCS3.RotateCSAroundZ(PI / 2.0)
        m_WCPRole = ConstructionHelpers.ConstructRole(WCPRoleName & "#15" & m_RailCount & m_RowCount, eClassType.BEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_WCPRole)
        ' The strut runs from tmpPoint4 to tmpPoint3, so StartPoint is at the far rail and
        ' EndPoint at the end face. From here on, tmpStrutBeam is the strut, not the clamp plate.
        tmpStrutBeam = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_WCPRole, tmpPoint4, tmpPoint3, workingCS3)
        tmpStrutBeam.refAxis = eProfRefAxis.CenterCenter
        tmpStrutBeam.Material = WCPMaterial
        tmpStrutBeam.Coating = WCPCoating
        tmpStrutBeam.Denotation = WCPName     'Strut side rail
        tmpStrutBeam.Note = WCPOthers
        If WCPCommodity <> "" Then tmpStrutBeam.ItemNumber = WCPCommodity
        tmpStrutBeam.Assembly = LotOrPhase
        tmpStrutBeam.IsMainPart = True
        tmpStrutBeam.MainPartPrefix = WCPPrefix
        ResultObjects.Add(tmpStrutBeam)


        ' If the flange check at the end face fails, the end point is pulled back along -Y by the
        ' thickness from GetRailThickness, and tmpDouble keeps EndGap as the signal to cut that
        ' end. If the check passes, the end stays at the contact point and is not cut.
        If CheckRailFlange(workingCS, tmpEndFaceBeam, tmpPoint2, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 5, 3) Then
            tmpDouble = 0
        Else
            tmpDouble = strutData.EndGap
            centerDirection.setFrom(tmpStrutBeam.EndPoint)
            zVec.setFrom(workingCS.YAxis)
            zVec.Multiply(-GetRailThickness(tmpEndFaceBeam, ManufacturerName))
            centerDirection.Add(zVec)
            tmpStrutBeam.EndPoint = centerDirection
        End If


        ' The eaves end is never pulled back or cut. Otherwise the far end gets the same check,
        ' with the start point moved +Y by the last rail's thickness.
        If IsEavesStrut Then

            tmpDouble2 = 0

        Else

            If CheckRailFlange(workingCS, lastRailBeam, tmpPoint, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 5, 3) Then
                tmpDouble2 = 0
            Else
                tmpDouble2 = strutData.EndGap
                centerDirection.setFrom(tmpStrutBeam.StartPoint)
                zVec.setFrom(workingCS.YAxis)
                zVec.Multiply(GetRailThickness(lastRailBeam, ManufacturerName))
                centerDirection.Add(zVec)
                tmpStrutBeam.StartPoint = centerDirection
            End If

        End If


        ' A shortening is added only when EndGap is above zero: the start is cut at the plane
        ' through tmpPoint2 and the end at the plane through tmpPoint, both normal to Y. An EndGap
        ' of 0 or less still moves the point but adds no cut.
        If tmpDouble2 > 0 Then


            tmpPlane.CreateFromPointAndNormal(tmpPoint2, workingCS.YAxis)
            tmpBeamShortening = tmpStrutBeam.addBeamShortening(eBeamEnd.START_POINT, tmpPlane)

            ResultObjects.Add(tmpBeamShortening)

        End If
        If tmpDouble > 0 Then
            'trim the strut to clear the clamp plate

            tmpPlane.CreateFromPointAndNormal(tmpPoint, workingCS.YAxis)
            tmpBeamShortening = tmpStrutBeam.addBeamShortening(eBeamEnd.END_POINT, tmpPlane)

            ResultObjects.Add(tmpBeamShortening)
        End If

        ' Notch frame: workingCS is turned a quarter turn about Y, placed at tmpPoint and moved by
        ' -(Height - GaugeLine1 - GaugeLine2 / 2) and Cleat.Offset in its own axes, the same
        ' height and offset as the strut's end point.
        workingCS3.setFrom(workingCS)
        workingCS3.RotateCSAroundY(PI / 2.0)
        workingCS3.Origin = tmpPoint
        workingCS3.TranslateCS(ConstructionHelpers.ConstructVector3d(-(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2), 0, strutData.Cleat.Offset))
        Dim axisYAdjust As Double
        axisYAdjust = 25
        Dim contourPoints As Point3dArray
        contourPoints = New Point3dArray
        Dim cpOffset As Double
        ' Notch depth cpOffset is 6 when the flange check passes and EndGap when it fails. This
        ' check uses 5 below the computed height; the second notch's check uses 148 below.
        If CheckRailFlange(workingCS, tmpEndFaceBeam, tmpPoint2, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 5, 3) Then
            cpOffset = 6
        Else
            cpOffset = strutData.EndGap
        End If

        notchPoint1 = New Point3d
        notchPoint2 = New Point3d
        notchPoint3 = New Point3d
        notchPoint4 = New Point3d

        ' Each notch is a closed rectangle of four corners with the first repeated: axisYAdjust
        ' (25) along the frame's X by cpOffset along its Y, so 0 to 25 by 0 to 6 when the check
        ' passes.
        notchPoint1.Create(0, 0, 0)
        notchPoint1.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint1)
        notchPoint2.Create(axisYAdjust, 0, 0)
        notchPoint2.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint2)
        notchPoint3.Create(axisYAdjust, cpOffset, 0)
        notchPoint3.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint3)
        notchPoint4.Create(0, cpOffset, 0)
        notchPoint4.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint4)
        contourPoints.Add(notchPoint1)
        ' All four notches share this role.
        tmpRole = ConstructionHelpers.ConstructRole("Not_Visible", eClassType.BEAMCONTOURNOTCH, False)
        railNotch = tmpStrutBeam.addBeamContourNotch(tmpRole, eBeamEnd.END_POINT, contourPoints, workingCS3.ZAxis)
        ResultObjects.Add(railNotch)


        If CheckRailFlange(workingCS, tmpEndFaceBeam, tmpPoint2, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 148, 3) Then
            cpOffset = 6
        Else
            cpOffset = strutData.EndGap
        End If

        ' The second frame is 150 further along X and its rectangle runs back 25, covering 125 to
        ' 150 in the frame where the first notch covers 0 to 25.
        workingCS3.TranslateCS(ConstructionHelpers.ConstructVector3d(150, 0, 0))
        contourPoints.Clear()

        notchPoint1.Create(0, 0, 0)
        notchPoint1.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint1)
        notchPoint2.Create(-axisYAdjust, 0, 0)
        notchPoint2.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint2)
        notchPoint3.Create(-axisYAdjust, cpOffset, 0)
        notchPoint3.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint3)
        notchPoint4.Create(0, cpOffset, 0)
        notchPoint4.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint4)
        contourPoints.Add(notchPoint1)
        railNotch = tmpStrutBeam.addBeamContourNotch(tmpRole, eBeamEnd.END_POINT, contourPoints, workingCS3.ZAxis)

        ResultObjects.Add(railNotch)

        ' Far-end notches: the eaves end always gets depth 6; otherwise the same two flange checks
        ' run at lastRailBeam with tmpPoint.
        If IsEavesStrut Then
            cpOffset = 6
        Else
            If CheckRailFlange(workingCS, lastRailBeam, tmpPoint, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 5, 3) Then
                cpOffset = 6
            Else
                cpOffset = strutData.EndGap
            End If
        End If

        ' Same construction at tmpPoint2, but the rectangles run -cpOffset along the frame's Y,
        ' opposite to the end-face notches.
        workingCS3.Origin = tmpPoint2
        workingCS3.TranslateCS(ConstructionHelpers.ConstructVector3d(-(RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1)), 0, strutData.Cleat.Offset))
        contourPoints.Clear()

        notchPoint1.Create(0, 0, 0)
        notchPoint1.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint1)
        notchPoint2.Create(axisYAdjust, 0, 0)
        notchPoint2.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint2)
        notchPoint3.Create(axisYAdjust, -cpOffset, 0)
        notchPoint3.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint3)
        notchPoint4.Create(0, -cpOffset, 0)
        notchPoint4.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint4)
        contourPoints.Add(notchPoint1)
        endFaceStrutNotch = tmpStrutBeam.addBeamContourNotch(tmpRole, eBeamEnd.END_POINT, contourPoints, workingCS3.ZAxis)

        ResultObjects.Add(endFaceStrutNotch)

        If IsEavesStrut Then
            cpOffset = 6
        Else
            If CheckRailFlange(workingCS, lastRailBeam, tmpPoint, RailData.Height - (RailData.GaugeLine2 / 2 + RailData.GaugeLine1) - 148, 3) Then
                cpOffset = 6
            Else
                cpOffset = strutData.EndGap
            End If
        End If

        ' Again 150 further along X, covering 125 to 150 from the far-end frame origin.
        workingCS3.TranslateCS(ConstructionHelpers.ConstructVector3d(150, 0, 0))
        contourPoints.Clear()

        notchPoint1.Create(0, 0, 0)
        notchPoint1.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint1)
        notchPoint2.Create(-axisYAdjust, 0, 0)
        notchPoint2.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint2)
        notchPoint3.Create(-axisYAdjust, -cpOffset, 0)
        notchPoint3.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint3)
        notchPoint4.Create(0, -cpOffset, 0)
        notchPoint4.TransformBy(workingCS3.Matrix3d)
        contourPoints.Add(notchPoint4)
        contourPoints.Add(notchPoint1)
        railNotch = tmpStrutBeam.addBeamContourNotch(tmpRole, eBeamEnd.END_POINT, contourPoints, workingCS3.ZAxis)
        ResultObjects.Add(railNotch)

        ' Create Welds
        tmpPoint7 = New Point3d
        ' The weld sits at the first cleat's StartPoint, its lower end, in a frame with
        ' workingCS's axes. It joins that cleat, the strut and the far cleat in the main assembly.
        tmpPoint7.setFrom(tmpBeam.StartPoint)
        tmpObj = ThisJoint.CreateObjectsArray
        tmpObj.Add(tmpBeam)
        tmpObj.Add(tmpStrutBeam)
        tmpObj.Add(endFaceCleat)

        workingCS3.setFrom(workingCS)

        workingCS3.Origin = tmpPoint7


        tmpWeld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, tmpPoint7, workingCS3)
        tmpWeld.AssemblyLocation = eAssembleLocation.MAIN_ASSEMBLY
        ' Seam 0 takes the upper weld settings and seam 1 the lower ones; both calls pass
        ' LowerWeldDistanceFromUpper.
        tmpWeld.ChangeSeamType(eWeldSeam.SEAM_0, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        tmpWeld.ChangeSeamType(eWeldSeam.SEAM_1, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
        tmpWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

        tmpWeld.Connect(tmpObj, eAssembleLocation.MAIN_ASSEMBLY)
        ResultObjects.Add(tmpWeld)

    End Sub

#End Region

End Class
