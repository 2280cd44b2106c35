' Builds a vertical strut between a side rail and the member above it. That upper member is either
' the next rail up or, for an eaves strut, the eaves beam. Each end of the strut gets a cleat. The
' method places a local frame at the setting-out position and casts a line along its Y axis
' through both members to find the two attachment points. It then creates the lower and upper
' cleats, bolts them to existing fixing bolts found on the members, and creates the strut between
' them with end shortenings. Finally it adds one site-drilled bolt at each end joining cleat and
' strut. Fixing bolts are cached per rail index in m_StrutFixingBolts, so later calls for the same
' rail reuse them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports AxASTCONTROLSLib
Imports DSCGEOMCOMLib

Partial Public Class ZenreNiaVCRatColumn
    Inherits VCRAtColumnBase1

#Region "Protected Methods"

    ''' <summary>
    ''' settingOut is the distance along the system X axis where the strut stands. IsEavesStrut
    ''' switches the upper member from the next side rail to the eaves beam and changes the upper
    ''' cleat's section, placement and bolting. Throws CancelRuleException when the line along the
    ''' local Y axis misses either member.
    ''' </summary>
    Private Sub CreateSideRailVCRStrut(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsEavesStrut As Boolean = False)
        Dim railCleatBoltArr As AstObjectsArr
        Dim leftCleat As StraightBeam
        Dim boltSideclip As Bolt
        Dim startPoint As Point3d
        Dim leftRail As StraightBeam
        Dim rotation As Double
        Dim strutBolt As Bolt
        Dim thickness As Double = 0
        Dim toeThickness As Double
        Dim cleatLength As Double
        Dim rightEavesStrut As StraightBeam
        ' Sign applied to cleat X offsets: +1 normally, -1 when the handing is changed, so the
        ' cleats mirror to the other side of the column.
        Dim left_Right As Integer = 1
        If VCRatColumnChangeHanding Then
            left_Right = -1
        End If

        Dim intersections As Point3d = Nothing
        Dim left_Right_CS As Integer = 1
        Dim railCount As Integer
        Dim ok As Boolean
        Dim rightSideRails As AstObjectsArr
        Dim railAxis As Axis
        Dim offset As Double
        Dim shortening As BeamShortening
        Dim VCRStrut As StraightBeam
        Dim taperendPlane As plane
        Dim grid As Point3d
        Dim vector As Vector3d
        Dim cs As CS3d
        Dim leftEavesCleat As StraightBeam
        Dim cleatFixBolt As Bolt
        Dim refPoint As Point3d = Nothing
        Dim eavesCleatThickness As Double = 0
        Dim leftEavesStrut As StraightBeam
        Dim angle1 As Double = 0
        Dim eavesCleatBolt As Bolt
        Dim isRefFlange As Boolean
        Dim thicknessFound As Boolean
        Dim sideRailThickness As Double
        Dim otherEavesBolt As Bolt
        Dim eavesRefFlange As Boolean
        Dim eavesThicknessFound As Boolean
        Dim eavesRailThickness As Double

        rightSideRails = Me.ThisJoint.CreateObjectsArray()

        ' Picks the side that matches the handing: the right eaves beam and rails when changed,
        ' otherwise the left ones. The local names are kept whichever side is chosen.
        If VCRatColumnChangeHanding Then
            rightEavesStrut = Me.m_RightEavesBeam
            rightSideRails = Me.m_RightSideRails
            railCount = Me.NumberOfRightRails
        Else
            rightEavesStrut = Me.m_LeftEavesBeam
            rightSideRails = Me.m_LeftSideRails
            railCount = Me.NumberOfLeftRails
        End If

        left_Right_CS = 0

        ' Half the hole pitch is taken off the setting-out so the frame origin sits half a pitch
        ' inside. For example, settingOut 1000 and HolesPitch_X 60 move the origin 970 along X, or
        ' 1030 when the handing is changed.
        offset = strutData.HolesPitch_X / 2
        If VCRatColumnChangeHanding Then
            offset = -offset
        End If

        cs = New CS3d()
        cs.setFrom(Me.m_SystemCS)
        vector = New Vector3d()
        grid = New Point3d()
        vector.setFrom(cs.XAxis)
        vector.Normalize()
        vector.Multiply(settingOut - offset)

        grid.setFrom(cs.Origin)

        grid.Add(vector)

        cs.Origin = grid

        ' The eaves strut starts from the last rail in the list (railCount 4 gives index 3) and
        ' ends at the eaves beam. Otherwise it runs from the rail at m_RailCount to the rail at
        ' m_RailCount + 1, so that index plus one must exist.
        If IsEavesStrut Then
            leftRail = rightSideRails(railCount - 1)
            leftEavesStrut = rightEavesStrut
        Else
            leftRail = rightSideRails(Me.m_RailCount)
            leftEavesStrut = rightSideRails(Me.m_RailCount + 1)
        End If

        startPoint = New Point3d()

        refPoint = New Point3d()
        ' A point at the rail gauge height in local coordinates, moved to world space. Only its X
        ' and Z matter for the line built along the local Y axis.
        startPoint.Create(0.0#, 999999.0#, Me.m_RailData.GaugeLine1 + Me.m_RailData.GaugeLine2 - Me.m_RailData.Height / 2)
        startPoint.TransformBy(cs.Matrix3d)
        railAxis = New Axis(cs.YAxis, startPoint)

        ok = False
        intersections = New Point3d()
        ' The rail intersection becomes startPoint. If the line misses the rail, the whole rule is
        ' cancelled rather than leaving a partial strut.
        ok = railAxis.IntersectWithBeam(leftRail, intersections, eBodyContext.kNormal, True, False)
        If ok = False Then
            Throw New CancelRuleException
        End If

        startPoint.setFrom(intersections)
        ' The second line starts at the rail hit, so refPoint lies on the same Y line at the upper
        ' member and both ends share X and Z.
        railAxis = New Axis(cs.YAxis, startPoint)
        ok = railAxis.IntersectWithBeam(leftEavesStrut, intersections, eBodyContext.kNormal, True, False)
        If ok = False Then
            Throw New CancelRuleException
        End If
        refPoint.setFrom(intersections)


        ' Both attachment points drop by half of GaugeLine2 along local Z. Every later Z offset is
        ' measured from this lowered level.
        vector.setFrom(cs.ZAxis)
        vector.Normalize()
        vector.Multiply(-Me.m_RailData.GaugeLine2 / 2)

        startPoint.Add(vector)

        refPoint.Add(vector)

        Dim leftEavesCleatStartPoint As Point3d = New Point3d()
        Dim leftEavesCleatEndPoint As Point3d = New Point3d()
        Dim rotatedCS As CS3d = New CS3d()

        leftEavesCleatStartPoint.setFrom(startPoint)

        ' Lower cleat start: back along system X by the cleat offset, signed by handing, then up
        ' by half the cleat length plus the strut offset. For example, Lenght 100 and Offset 20
        ' put the start 70 above the attachment point and the end 30 below it.
        vector.setFrom(Me.m_SystemCS.XAxis)
        vector.Normalize()
        vector.Multiply(-strutData.Cleat.Offset * left_Right)

        leftEavesCleatStartPoint.Add(vector)


        vector.setFrom(Me.m_SystemCS.ZAxis)
        vector.Normalize()
        vector.Multiply(strutData.Cleat.Lenght / 2 + strutData.Offset)

        leftEavesCleatStartPoint.Add(vector)


        leftEavesCleatEndPoint.setFrom(leftEavesCleatStartPoint)
        ' vector still points along system Z here, so the end point lands exactly one cleat length
        ' below the start.
        vector.Normalize()
        vector.Multiply(-strutData.Cleat.Lenght)
        leftEavesCleatEndPoint.Add(vector)

        ' Both ends then shift together by CSRotation along local Z, which keeps the cleat length
        ' unchanged.
        vector.setFrom(cs.ZAxis)
        vector.Normalize()
        vector.Multiply(-strutData.CSRotation)

        leftEavesCleatStartPoint.Add(vector)

        leftEavesCleatEndPoint.Add(vector)

        rotatedCS.setFrom(cs)
        rotatedCS.RotateCSAroundZ(Math.PI / 2)

        ' Role names carry the rail count so each rail's cleats get distinct roles: "#6" for the
        ' left-handed cleat and "#7" for the right-handed one.
        Me.m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(Me.StrutEndCleatRoleName & "#6" & CStr(Me.m_RailCount), eClassType.MiddleAttribute, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_LeftStrutEndCleatRole)

        Me.m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(Me.StrutEndCleatRoleName & "#7" & CStr(Me.m_RailCount), eClassType.MiddleAttribute, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_RightStrutEndCleatRole)

        ' With the handing changed, the start and end points are swapped and the right role is
        ' used. That keeps the cleat's reference side facing the same way after mirroring.
        If VCRatColumnChangeHanding Then
            leftCleat = Me.ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, Me.m_RightStrutEndCleatRole, leftEavesCleatEndPoint, leftEavesCleatStartPoint, rotatedCS)
        Else
            leftCleat = Me.ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, Me.m_LeftStrutEndCleatRole, leftEavesCleatStartPoint, leftEavesCleatEndPoint, rotatedCS)
        End If

        leftCleat.refAxis = eProfRefAxis.yLeft
        leftCleat.Material = Me.StrutEndCleatMaterial
        leftCleat.Coating = Me.StrutEndCleatCoating
        leftCleat.Denotation = Me.StrutEndCleatName
        leftCleat.Note = Me.StrutEndCleatOthers
        ' ItemNumber is set only when a commodity value is given; otherwise the beam keeps
        ' whatever the create call gave it.
        If Not Me.StrutEndCleatCommodity = "" Then
            leftCleat.ItemNumber = Me.StrutEndCleatCommodity
        End If
        Me.m_ResultObjects.Add(leftCleat)

        railCleatBoltArr = Me.ThisJoint.CreateObjectsArray()

        ' Reuses a bolt cached for this rail by an earlier call; otherwise searches near
        ' startPoint on the rail for one.
        If Me.m_StrutFixingBolts(Me.m_RailCount) Is Nothing Then
            boltSideclip = Me.GetNearestBolt(leftRail, strutData.HolesPitch_X / 2, startPoint, False, Nothing, Nothing)
        Else
            boltSideclip = Me.m_StrutFixingBolts(Me.m_RailCount)
        End If

        If Not boltSideclip Is Nothing Then
            sideRailThickness = 0.0#

            ' Probe point for GetRailCleatThickness: 2 along system Y and 70 along system X from
            ' the rail attachment, with X negated when the handing is changed.
            grid.setFrom(startPoint)
            vector.setFrom(Me.m_SystemCS.YAxis)
            vector.Normalize()
            vector.Multiply(2)
            grid.Add(vector)
            vector.setFrom(Me.m_SystemCS.XAxis)
            vector.Normalize()
            If VCRatColumnChangeHanding Then
                vector.Multiply(-70.0#)
            Else
                vector.Multiply(70.0#)
            End If
            grid.Add(vector)

            thickness = Me.GetRailCleatThickness(boltSideclip, grid, thicknessFound, isRefFlange, sideRailThickness)

            ' Fallback when no thickness is reported. With a reference flange, a reported rail
            ' thickness under 0.005 counts as none and is replaced by PointRefFactor for C
            ' sections or the rail data thickness otherwise. A value such as 2.5 is used as it
            ' stands. Without a flange the offset is 0.
            If thicknessFound = False Then
                If isRefFlange Then
                    If sideRailThickness < 0.005 Then
                        If Me.IsCSection = True Then
                            thickness = strutData.PointRefFactor
                        Else
                            thickness = Me.m_RailData.Thickness
                        End If
                    Else
                        thickness = sideRailThickness
                    End If
                Else
                    thickness = 0
                End If
            End If

            ' Both cleat ends move by the thickness along +Y so the cleat clears the rail face.
            ' The same value is reused later in the strut's rail-end gap.
            vector.setFrom(Me.m_SystemCS.YAxis)
            vector.Normalize()
            vector.Multiply(thickness)
            grid.setFrom(leftCleat.StartPoint)
            grid.Add(vector)
            leftCleat.StartPoint = grid
            grid.setFrom(leftCleat.EndPoint)
            grid.Add(vector)
            leftCleat.EndPoint = grid

            railCleatBoltArr = Me.ThisJoint.CreateObjectsArray()
            railCleatBoltArr.Add(leftCleat)
            ' The found bolt is connected to the new cleat and cached at this rail's index for
            ' later calls.
            boltSideclip.Connect(railCleatBoltArr, eAssembleLocation.kOnSite)
            Me.m_StrutFixingBolts(Me.m_RailCount) = boltSideclip
        End If

        ' New roles for the upper cleat repeat the rail count so they differ from the lower
        ' cleat's roles. For example, rail count 3 gives "#63" for the lower cleat and "#633" for
        ' the upper one.
        Me.m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(Me.StrutEndCleatRoleName & "#6" & CStr(Me.m_RailCount) & CStr(Me.m_RailCount), eClassType.MiddleAttribute, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_LeftStrutEndCleatRole)

        Me.m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(Me.StrutEndCleatRoleName & "#7" & CStr(Me.m_RailCount) & CStr(Me.m_RailCount), eClassType.MiddleAttribute, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_RightStrutEndCleatRole)

        taperendPlane = New plane()

        If IsEavesStrut Then
            ' Eaves cleat start: from refPoint, the same X offset as the lower cleat, then up to
            ' the top of the rail profile above the lowered level.
            leftEavesCleatStartPoint.setFrom(refPoint)

            vector.setFrom(Me.m_SystemCS.XAxis)
            vector.Normalize()
            vector.Multiply(-strutData.Cleat.Offset * left_Right)
            leftEavesCleatStartPoint.Add(vector)

            vector.setFrom(cs.ZAxis)
            vector.Normalize()
            vector.Multiply(Me.m_RailData.Height - (Me.m_RailData.GaugeLine1 + Me.m_RailData.GaugeLine2 / 2))
            leftEavesCleatStartPoint.Add(vector)
            ' vector is unit local Z here. Multiplying by 25 - EavesBeamGaugeLine3 moves the start
            ' down when that gauge line exceeds 25.
            vector.Normalize()
            vector.Multiply(-Me.m_EavesBraceData.EavesBeamGaugeLine3 + 25)
            leftEavesCleatStartPoint.Add(vector)

            ' The end point is 105 further in the same direction as the previous step, because
            ' vector is normalized again without resetting its direction.
            leftEavesCleatEndPoint.setFrom(leftEavesCleatStartPoint)
            vector.Normalize()
            vector.Multiply(105)
            leftEavesCleatEndPoint.Add(vector)

            rotatedCS.setFrom(cs)
            rotatedCS.RotateCSAroundY(Math.PI / 2)
            ' When the handing is changed, the frame also turns half a turn about X and the ends
            ' are swapped to mirror the dropped cleat.
            If VCRatColumnChangeHanding Then
                rotatedCS.RotateCSAroundX(Math.PI)
                leftEavesCleat = Me.ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName, strutData.DroppedCleatSectionName, Me.m_RightStrutEndCleatRole, leftEavesCleatEndPoint, leftEavesCleatStartPoint, rotatedCS)
            Else
                leftEavesCleat = Me.ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName, strutData.DroppedCleatSectionName, Me.m_LeftStrutEndCleatRole, leftEavesCleatStartPoint, leftEavesCleatEndPoint, rotatedCS)
            End If

            leftEavesCleat.refAxis = eProfRefAxis.yLeft
            leftEavesCleat.Material = Me.StrutEndCleatMaterial
            leftEavesCleat.Coating = Me.StrutEndCleatCoating
            leftEavesCleat.Denotation = Me.StrutEndCleatName
            leftEavesCleat.Note = Me.StrutEndCleatOthers
            If Not Me.StrutEndCleatCommodity = "" Then
                leftEavesCleat.ItemNumber = Me.StrutEndCleatCommodity
            End If
            Me.m_ResultObjects.Add(leftEavesCleat)


            otherEavesBolt = Nothing
            ' The eaves bolt is looked up on the left eaves beam with the right eaves beam as a
            ' second candidate. The call can also return otherEavesBolt, and each bolt found is
            ' connected to the eaves cleat.
            cleatFixBolt = Me.GetNearestBolt(Me.m_LeftEavesBeam, strutData.HolesPitch_X / 2, Nothing, True, Me.m_RightEavesBeam, otherEavesBolt)
            If Not cleatFixBolt Is Nothing Then
                railCleatBoltArr = Me.ThisJoint.CreateObjectsArray()
                railCleatBoltArr.Add(leftEavesCleat)
                cleatFixBolt.Connect(railCleatBoltArr, eAssembleLocation.kOnSite)
            End If

            If Not otherEavesBolt Is Nothing Then
                railCleatBoltArr = Me.ThisJoint.CreateObjectsArray()
                railCleatBoltArr.Add(leftEavesCleat)
                otherEavesBolt.Connect(railCleatBoltArr, eAssembleLocation.kOnSite)
            End If
        Else
            ' For a rail-to-rail strut, the lower cleat's two points are projected onto the plane
            ' through refPoint normal to local Y. The upper cleat therefore copies the lower one's
            ' X and Z at the upper rail.
            taperendPlane.CreateFromPointAndNormal(refPoint, cs.YAxis)
            leftEavesCleatStartPoint.orthoProject(taperendPlane)

            leftEavesCleatEndPoint.orthoProject(taperendPlane)

            rotatedCS.setFrom(cs)
            rotatedCS.RotateCSAroundZ(Math.PI)
            rotatedCS.RotateCSAroundX(-Math.PI / 2)
            ' End order here is the reverse of the lower cleat's, because the upper cleat faces
            ' back down the strut.
            If VCRatColumnChangeHanding Then
                leftEavesCleat = Me.ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, Me.m_RightStrutEndCleatRole, leftEavesCleatStartPoint, leftEavesCleatEndPoint, rotatedCS)
            Else
                leftEavesCleat = Me.ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, Me.m_LeftStrutEndCleatRole, leftEavesCleatEndPoint, leftEavesCleatStartPoint, rotatedCS)
            End If

            leftEavesCleat.refAxis = eProfRefAxis.yLeft
            leftEavesCleat.Material = Me.StrutEndCleatMaterial
            leftEavesCleat.Coating = Me.StrutEndCleatCoating
            leftEavesCleat.Denotation = Me.StrutEndCleatName
            leftEavesCleat.Note = Me.StrutEndCleatOthers
            If Not Me.StrutEndCleatCommodity = "" Then
                leftEavesCleat.ItemNumber = Me.StrutEndCleatCommodity
            End If
            Me.m_ResultObjects.Add(leftEavesCleat)


            rotatedCS.setFrom(cs)
            rotatedCS.RotateCSAroundX(Math.PI / 2)
            rotatedCS.Origin = refPoint
            If Not Me.CheckRailFlange(cs, leftEavesStrut, startPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                rotatedCS.RotateCSAroundY(Math.PI)
            End If

            ' The upper rail's bolt is cached at index m_RailCount + 1, which is the slot the next
            ' rail up uses as its own lower bolt.
            If Not Me.m_StrutFixingBolts(Me.m_RailCount + 1) Is Nothing Then
                cleatFixBolt = Me.m_StrutFixingBolts(Me.m_RailCount + 1)
            Else
                cleatFixBolt = Me.GetNearestBolt(leftEavesStrut, strutData.HolesPitch_X / 2, refPoint, False, Nothing, Nothing)
            End If

            If Not cleatFixBolt Is Nothing Then
                eavesRailThickness = 0
                ' Probe point: vector is unit Y when added, then scaled by -2 and added again. The
                ' net move is 1 along -Y, plus 70 along X with the sign set by handing.
                grid.setFrom(refPoint)
                vector.setFrom(Me.m_SystemCS.YAxis)
                vector.Normalize()
                grid.Add(vector)
                vector.Multiply(-2)
                grid.Add(vector)
                vector.setFrom(Me.m_SystemCS.XAxis)
                vector.Normalize()
                If VCRatColumnChangeHanding Then
                    vector.Multiply(-70.0#)
                Else
                    vector.Multiply(70.0#)
                End If
                grid.Add(vector)

                eavesCleatThickness = Me.GetRailCleatThickness(cleatFixBolt, grid, eavesThicknessFound, eavesRefFlange, eavesRailThickness)
                If eavesThicknessFound = False Then
                    If eavesRefFlange Then
                        If eavesRailThickness < 0.005 Then
                            If Me.IsCSection = True Then
                                eavesCleatThickness = strutData.PointRefFactor
                            Else
                                eavesCleatThickness = Me.m_RailData.Thickness
                            End If
                        Else
                            eavesCleatThickness = eavesRailThickness
                        End If
                    Else
                        eavesCleatThickness = 0
                    End If
                End If

                ' The upper cleat shifts by its thickness along -Y, opposite to the lower cleat,
                ' so both cleats clear the faces they sit against.
                vector.setFrom(Me.m_SystemCS.YAxis)
                vector.Normalize()
                vector.Multiply(-eavesCleatThickness)
                grid.setFrom(leftEavesCleat.StartPoint)
                grid.Add(vector)
                leftEavesCleat.StartPoint = grid
                grid.setFrom(leftEavesCleat.EndPoint)
                grid.Add(vector)
                leftEavesCleat.EndPoint = grid

                railCleatBoltArr = Me.ThisJoint.CreateObjectsArray()
                railCleatBoltArr.Add(leftEavesCleat)
                cleatFixBolt.Connect(railCleatBoltArr, eAssembleLocation.kOnSite)
                Me.m_StrutFixingBolts(Me.m_RailCount + 1) = cleatFixBolt
            End If
        End If

        ' Strut start: from startPoint, along X by the cleat length minus the cleat offset, signed
        ' by handing. For example, offset 10 and length 50 give 40, or -40 when mirrored. The
        ' start is then raised to the top of the rail profile.
        cleatLength = leftCleat.getProfType.getGeometricalData(eProfCommonData.ProfLength)
        leftEavesCleatStartPoint.setFrom(startPoint)

        vector.setFrom(cs.XAxis)
        vector.Normalize()
        vector.Multiply((-strutData.Cleat.Offset + cleatLength) * left_Right)

        leftEavesCleatStartPoint.Add(vector)
        vector.setFrom(cs.ZAxis)
        vector.Normalize()
        vector.Multiply(-Me.m_RailData.GaugeLine2 / 2 - Me.m_RailData.GaugeLine1 + Me.m_RailData.Height)

        leftEavesCleatStartPoint.Add(vector)

        ' The strut end is the start projected onto the upper member's plane normal to local Y, so
        ' the strut runs straight along local Y.
        grid.setFrom(refPoint)
        taperendPlane.CreateFromPointAndNormal(grid, cs.YAxis)
        leftEavesCleatEndPoint.setFrom(leftEavesCleatStartPoint)
        leftEavesCleatEndPoint.orthoProject(taperendPlane)

        rotatedCS.setFrom(cs)
        rotatedCS.RotateCSAroundZ(Math.PI / 2)

        Me.m_VCRRole = ConstructionHelpers.ConstructRole(Me.VCRRoleName & "#4" & CStr(Me.m_RailCount), eClassType.MiddleAttribute, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_VCRRole)

        ' Swapping the points when the handing is changed puts the rail end at EndPt. That is why
        ' the shortenings below switch between EndPt and StartPt.
        If VCRatColumnChangeHanding Then
            VCRStrut = Me.ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, Me.m_VCRRole, leftEavesCleatEndPoint, leftEavesCleatStartPoint, rotatedCS)
        Else
            VCRStrut = Me.ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, Me.m_VCRRole, leftEavesCleatStartPoint, leftEavesCleatEndPoint, rotatedCS)
        End If

        VCRStrut.refAxis = eProfRefAxis.yRight
        VCRStrut.Material = Me.VCRMaterial
        VCRStrut.Coating = Me.VCRCoating
        VCRStrut.Denotation = Me.VCRName
        VCRStrut.Note = Me.VCROthers
        If Not Me.VCRCommodity = "" Then
            VCRStrut.ItemNumber = Me.VCRCommodity
        End If
        ' The strut is the main part of the assembly, tagged with the lot or phase and the VCR
        ' prefix.
        VCRStrut.Assembly = Me.LotOrPhase
        VCRStrut.IsMainPart = True
        VCRStrut.MainPartPrefix = Me.VCRPrefix
        Me.m_ResultObjects.Add(VCRStrut)

        If VCRatColumnChangeHanding Then
            ' Rail-end gap: Cleat.Rotation plus the cleat thickness when CheckRailFlange holds.
            ' Otherwise EndGap plus the thickness, and the strut's rail end also moves back along
            ' local Y by the rail thickness.
            If Me.CheckRailFlange(cs, leftRail, refPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) = True Then
                rotation = strutData.Cleat.Rotation + thickness
            Else
                rotation = strutData.EndGap + thickness

                grid.setFrom(VCRStrut.EndPoint)
                vector.setFrom(cs.YAxis)
                vector.Multiply(-SideAntiSagBase2.GetRailThickness(leftRail, Me.m_ManufacturerName))
                grid.Add(vector)
                VCRStrut.EndPoint = grid
            End If

            ' Upper-end gap: a fixed 6 for an eaves strut. Otherwise the same flange test on the
            ' upper member picks Cleat.Rotation or EndGap, plus the upper cleat thickness. When
            ' the flange test fails, the end also moves forward along Y by the rail thickness.
            If IsEavesStrut Then
                angle1 = 6
            ElseIf Me.CheckRailFlange(cs, leftEavesStrut, startPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) = True Then
                angle1 = strutData.Cleat.Rotation + eavesCleatThickness
            Else
                angle1 = strutData.EndGap + eavesCleatThickness

                grid.setFrom(VCRStrut.StartPoint)
                vector.setFrom(cs.YAxis)
                vector.Multiply(SideAntiSagBase2.GetRailThickness(leftEavesStrut, Me.m_ManufacturerName))

                grid.Add(vector)
                VCRStrut.StartPoint = grid
            End If


            ' The rail-end cut plane sits the gap distance forward along Y from the lower
            ' attachment point and trims the strut's rail end.
            grid.setFrom(leftEavesCleatStartPoint)
            vector.setFrom(cs.YAxis)
            vector.Normalize()
            vector.Multiply(rotation)
            grid.Add(vector)
            taperendPlane.CreateFromPointAndNormal(grid, cs.YAxis)
            shortening = VCRStrut.addBeamShortening(eBeamEnd.EndPt, taperendPlane)
            Me.m_ResultObjects.Add(shortening)

            ' vector still holds local Y, so the upper cut plane sits the gap back along Y from
            ' the upper point. For an eaves strut that is 6 short of refPoint's plane.
            grid.setFrom(leftEavesCleatEndPoint)
            vector.Normalize()
            vector.Multiply(-angle1)
            grid.Add(vector)
            taperendPlane.CreateFromPointAndNormal(grid, cs.YAxis)
            shortening = VCRStrut.addBeamShortening(eBeamEnd.StartPt, taperendPlane)
            Me.m_ResultObjects.Add(shortening)

        Else

            ' Same gap rules as above, but the rail end is StartPt, so the rail-thickness moves
            ' and the shortenings apply to the opposite ends.
            If Me.CheckRailFlange(cs, leftRail, refPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) = True Then
                rotation = strutData.Cleat.Rotation + thickness
            Else
                rotation = strutData.EndGap + thickness

                grid.setFrom(VCRStrut.StartPoint)
                vector.setFrom(cs.YAxis)
                vector.Multiply(-SideAntiSagBase2.GetRailThickness(leftRail, Me.m_ManufacturerName))
                grid.Add(vector)
                VCRStrut.StartPoint = grid
            End If

            If IsEavesStrut Then
                angle1 = 6
            ElseIf Me.CheckRailFlange(cs, leftEavesStrut, startPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) = True Then
                angle1 = strutData.Cleat.Rotation + eavesCleatThickness
            Else
                angle1 = strutData.EndGap + eavesCleatThickness

                grid.setFrom(VCRStrut.EndPoint)
                vector.setFrom(cs.YAxis)
                vector.Multiply(SideAntiSagBase2.GetRailThickness(leftEavesStrut, Me.m_ManufacturerName))

                grid.Add(vector)
                VCRStrut.EndPoint = grid
            End If


            grid.setFrom(leftEavesCleatStartPoint)
            vector.setFrom(cs.YAxis)
            vector.Normalize()
            vector.Multiply(rotation)
            grid.Add(vector)
            taperendPlane.CreateFromPointAndNormal(grid, cs.YAxis)
            shortening = VCRStrut.addBeamShortening(eBeamEnd.StartPt, taperendPlane)
            Me.m_ResultObjects.Add(shortening)

            grid.setFrom(leftEavesCleatEndPoint)
            vector.Normalize()
            vector.Multiply(-angle1)
            grid.Add(vector)
            taperendPlane.CreateFromPointAndNormal(grid, cs.YAxis)
            shortening = VCRStrut.addBeamShortening(eBeamEnd.EndPt, taperendPlane)
            Me.m_ResultObjects.Add(shortening)

        End If

        ' The bolt position starts at whichever lower-cleat end was built from the cleat's start
        ' point, since the ends were swapped for changed handing. It then moves (toe thickness -
        ' 25) along local Y and 52.5 down along local Z.
        toeThickness = leftCleat.getProfType.getGeometricalData(eProfCommonData.ProfToeThick)
        If VCRatColumnChangeHanding Then
            grid.setFrom(leftCleat.EndPoint)
        Else
            grid.setFrom(leftCleat.StartPoint)
        End If

        vector.setFrom(cs.YAxis)
        vector.Normalize()
        vector.Multiply(toeThickness - 25)
        grid.Add(vector)

        vector.setFrom(cs.ZAxis)
        vector.Normalize()
        vector.Multiply(52.5)
        vector.Multiply(-1)
        grid.Add(vector)

        rotatedCS.setFrom(cs)
        rotatedCS.Origin = grid
        rotatedCS.RotateCSAroundY(-Math.PI / 2)

        ' The bolt's frame is the local frame turned a quarter turn about Y, with its origin at
        ' the computed position. The site-drilled connection joins the lower cleat to the strut.
        strutBolt = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, Me.BoltsGrade, Me.BoltsType, 55, 55, 2, 1, 12, rotatedCS)
        strutBolt.AssemblyLocation = eAssembleLocation.kOnSite
        strutBolt.BoltSet = Me.BoltsAssembly
        strutBolt.SetHoleTolerance(2, True)
        Me.m_ResultObjects.Add(strutBolt)

        railCleatBoltArr = Me.ThisJoint.CreateObjectsArray()
        railCleatBoltArr.Add(leftCleat)
        railCleatBoltArr.Add(VCRStrut)
        strutBolt.Connect(railCleatBoltArr, eAssembleLocation.kSiteDrill)

        ' The upper bolt also starts from the cleat end built from the cleat's start point. For
        ' the eaves cleat it is offset by web height minus 28 along -Y; for a rail cleat, by toe
        ' thickness minus 25 along -Y. Both move 52.5 down along Z.
        If IsEavesStrut Then

            toeThickness = leftEavesCleat.getProfType.getGeometricalData(eProfCommonData.ProfWebHeight)
            If VCRatColumnChangeHanding Then
                grid.setFrom(leftEavesCleat.EndPoint)
            Else
                grid.setFrom(leftEavesCleat.StartPoint)
            End If

            vector.setFrom(cs.YAxis)
            vector.Normalize()
            vector.Multiply(toeThickness - 28)
            vector.Multiply(-1)
            grid.Add(vector)

            vector.setFrom(cs.ZAxis)
            vector.Normalize()
            vector.Multiply(52.5)
            vector.Multiply(-1)
            grid.Add(vector)
        Else
            toeThickness = leftEavesCleat.getProfType.getGeometricalData(eProfCommonData.ProfToeThick)
            If VCRatColumnChangeHanding Then
                grid.setFrom(leftEavesCleat.StartPoint)
            Else
                grid.setFrom(leftEavesCleat.EndPoint)
            End If

            vector.setFrom(cs.YAxis)
            vector.Normalize()
            vector.Multiply(toeThickness - 25)
            vector.Multiply(-1)
            grid.Add(vector)

            vector.setFrom(cs.ZAxis)
            vector.Normalize()
            vector.Multiply(52.5)
            vector.Multiply(-1)
            grid.Add(vector)
        End If


        ' The upper bolt is built the same way as the lower one and site-drills the upper cleat to
        ' the strut, which completes both ends.
        rotatedCS.setFrom(cs)
        rotatedCS.Origin = grid
        rotatedCS.RotateCSAroundY(-Math.PI / 2)
        eavesCleatBolt = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, Me.BoltsGrade, Me.BoltsType, 55, 55, 2, 1, 12, rotatedCS)
        eavesCleatBolt.AssemblyLocation = eAssembleLocation.kOnSite
        eavesCleatBolt.BoltSet = Me.BoltsAssembly
        eavesCleatBolt.SetHoleTolerance(2, True)
        Me.m_ResultObjects.Add(eavesCleatBolt)

        railCleatBoltArr = Me.ThisJoint.CreateObjectsArray()
        railCleatBoltArr.Add(leftEavesCleat)
        railCleatBoltArr.Add(VCRStrut)
        eavesCleatBolt.Connect(railCleatBoltArr, eAssembleLocation.kSiteDrill)
    End Sub

#End Region
End Class
