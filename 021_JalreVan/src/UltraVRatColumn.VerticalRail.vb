' Builds one vertical rail between two horizontal members on a column, together with its end
' cleats, notches, bolts, holes, welds or fin plates, and adds every created object to
' m_ResultObjects. The work runs in one order. A local system is shifted by the setting out. One
' axis along its Y direction is intersected with the side rail at m_RailCount and with either the
' next side rail or the eaves beam. CheckRailFlange then decides per end whether the rail overlaps
' that member's flange, and the end points are moved by rail or cleat thicknesses. With
' "RailCleat" fixing, the cleats are made first, because the notches, bolts and weld that follow
' are attached to them. The rail is then created and cut back at both ends by planes. Bolt groups
' are cached in m_StrutFixingBolts by rail index, so a later call for the neighbouring bay reuses
' the bolt made here rather than creating a second one; the role fields are overwritten on each
' call.
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.LogHelpers
Imports ASBaseLibrary.TubeHelpers
Imports ASBaseLibrary.LibraryHelpers
Imports ASBaseLibrary.GeometryHelpers
Imports ASBaseLibrary.CollectionHelpers
Imports ASBaseLibrary.StringHelpers

Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib
Partial Public Class UltraVRatColumn
    Inherits VCRAtColumnBase1

    ''' <summary>
    ''' SettingOut is the distance along the system X axis at which the rail stands. StrutData
    ''' supplies sections, cleat sizes and bolt data. IsWide places the rail under m_PCSRole with a
    ''' 1.5 Y offset and no sideways shift. IsEavesHanger takes m_EavesBeam as the second member and
    ''' uses a ridge cleat with a slotted lock bolt. A CancelRuleException is thrown if either
    ''' intersection fails.
    ''' </summary>
    Private Sub CreateUltraVerticalRail(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal IsWide As Boolean = False, Optional ByVal IsEavesHanger As Boolean = False)


        Dim VerticalRail As StraightBeam

        Dim ThicknessOrWidth As Double
        Dim JunctionPoint As Point3d
        Dim Shortening As BeamShortening
        Dim CleatWebThickness As Double



        'create csystem
        Dim CL_System As New CS3d
        ' A copy is worked on, so the shared m_SystemCS keeps its origin and axes for the later
        ' inverse transforms.
        CL_System.setFrom(m_SystemCS)


        'move SystemCS in the beam reference direction by setting out
        Dim VCRV As New Vector3d
        Dim VRatColumnPT As New Point3d

        ' The origin is moved SettingOut along the unit X axis; for example, 300 moves it 300
        ' along X. VRatColumnPT and VCRV are then reused as scratch point and vector for the rest
        ' of the method.
        VCRV.setFrom(CL_System.XAxis)
        VCRV.Normalize()
        VCRV.Multiply(SettingOut)
        VRatColumnPT.setFrom(CL_System.Origin)
        VRatColumnPT.Add(VCRV)

        CL_System.Origin = VRatColumnPT

        'move to the flange(either Up- or upper edge)
        VCRV.Create(0.0, 0.0, m_RailData.Height / -2)
        CL_System.TranslateCS(VCRV)

        Dim IntersectionPointInside As New Point3d
        Dim JunctionBeamSide As StraightBeam
        Dim IntersectionPointSide As New Point3d
        Dim JunctionBeamInside As StraightBeam
        Dim SideJunctionBeamCleat As StraightBeam

        ' The side rail at index m_RailCount always supplies the first end. The second end comes
        ' from the eaves beam or from the rail at m_RailCount + 1, so that index must exist when
        ' this is not an eaves hanger.
        JunctionBeamSide = m_SideRails(m_RailCount)
        If IsEavesHanger Then
            JunctionBeamInside = m_EavesBeam
            ' The eaves case sets the axis at local height GaugeLine1 + GaugeLine2, while the rail
            ' case uses GaugeLine1 + GaugeLine2/2. With GaugeLine1 40 and GaugeLine2 60, these
            ' give 100 and 70.
            IntersectionPointInside.Create(0, -999999, m_RailData.GaugeLine1 + m_RailData.GaugeLine2)
        Else
            JunctionBeamInside = m_SideRails(m_RailCount + 1)
            IntersectionPointInside.Create(0, -999999, m_RailData.GaugeLine1 + m_RailData.GaugeLine2 / 2)
        End If


        ' The point is given in CL_System coordinates and is mapped into world coordinates by the
        ' system matrix.
        IntersectionPointInside.TransformBy(CL_System.Matrix3d)
        Dim InsideAxis As Axis
        InsideAxis = New Axis

        ' The axis runs along the local Y direction through the start point, so both junction hits
        ' lie on this one line.
        InsideAxis.Direction.setFrom(CL_System.YAxis)
        InsideAxis.Origin.setFrom(IntersectionPointInside)
        Dim IntersectionStatus As Boolean
        IntersectionStatus = False
        JunctionPoint = New Point3d
        ' The hit with the first member is written into JunctionPoint, and the returned flag
        ' reports whether one was found.
        If VRatColumnFixingMethod = "RailCleat" Then
            IntersectionStatus = InsideAxis.IntersectWithBeam(JunctionBeamSide, JunctionPoint, eBodyContext.eNormal, True, False)
        Else
            IntersectionStatus = InsideAxis.IntersectWithBeam(JunctionBeamSide, JunctionPoint, eBodyContext.eNormal, True, False)
        End If


        ' Nothing has been created yet at this point, so cancelling here leaves no partial objects
        ' from this call.
        If IntersectionStatus = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        ' The hit on JunctionBeamSide is kept as IntersectionPointInside and becomes the rail's
        ' start end. The hit on JunctionBeamInside becomes IntersectionPointSide, the far end.
        IntersectionPointInside.setFrom(JunctionPoint)

        If VRatColumnFixingMethod = "RailCleat" Then
            ' JunctionPoint is reused, so the first hit must already have been copied out above.
            IntersectionStatus = InsideAxis.IntersectWithBeam(JunctionBeamInside, JunctionPoint, eBodyContext.eNormal, True, False)
        Else
            IntersectionStatus = InsideAxis.IntersectWithBeam(JunctionBeamInside, JunctionPoint, eBodyContext.eNormal, True, False)
        End If

        If IntersectionStatus = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        IntersectionPointSide.setFrom(JunctionPoint)

        ' For the eaves case, both points drop by GaugeLine2/2. Because the axis was set
        ' GaugeLine2 higher, the net height returns to GaugeLine1 + GaugeLine2/2. For example, 100
        ' - 30 = 70, the same as the rail case.
        If IsEavesHanger Then
            'an additional offset of gauge back into the flange
            VCRV.setFrom(CL_System.ZAxis)
            VCRV.Normalize()
            VCRV.Multiply(m_RailData.GaugeLine2 / -2)
            IntersectionPointInside.Add(VCRV)
            IntersectionPointSide.Add(VCRV)
        End If

        'let the other part of the flange sit back to avoid clash between big end and the girt
        Dim LeftEndOverlap As Boolean
        LeftEndOverlap = False
        Dim RightEndOverlap As Boolean
        RightEndOverlap = True

        Dim PurlinMoment As Double
        ' PurlinMoment = Height - GaugeLine1 - GaugeLine2/2 - 3. For example, 200 - 40 - 30 - 3 =
        ' 127, which is passed to both flange checks together with 3.
        PurlinMoment = m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - 3
        ' A failed check on the first member marks the left end as overlapping.
        If Not CheckRailFlange(CL_System, JunctionBeamSide, IntersectionPointSide, PurlinMoment, 3) Then
            LeftEndOverlap = True
        End If
        ' OrElse skips the check for an eaves hanger, so the right end never overlaps the eaves
        ' beam.
        If IsEavesHanger OrElse CheckRailFlange(CL_System, JunctionBeamInside, IntersectionPointInside, PurlinMoment, 3) Then
            RightEndOverlap = False
        End If

        ' The thicknesses are looked up per member for the current manufacturer and are used in
        ' the shifts and shortenings below.
        ThicknessOrWidth = SideAntiSagBase2.GetRailThickness(JunctionBeamSide, m_ManufacturerName)
        Dim SideThicknessOrWidth As Double
        SideThicknessOrWidth = SideAntiSagBase2.GetRailThickness(JunctionBeamInside, m_ManufacturerName)


        ' If the left end does not overlap, the intersection point itself moves one rail thickness
        ' along +Y. If it overlaps, only StartPoint moves below. Either way StartPoint ends one
        ' thickness along +Y, but IntersectionPointInside differs between the two cases.
        If LeftEndOverlap = False Then
            VCRV.setFrom(CL_System.YAxis)
            VCRV.Multiply(ThicknessOrWidth)
            IntersectionPointInside.Add(VCRV)
        End If

        ' An overlapping right end moves the far point along +Y by the second member's thickness;
        ' later steps pull back from it in -Y.
        If RightEndOverlap Then
            VCRV.setFrom(CL_System.YAxis)
            VCRV.Multiply(SideThicknessOrWidth)
            IntersectionPointSide.Add(VCRV)
        End If

        Dim ThicknessOrWidthCleat As Double
        Dim SideThicknessOrWidthCleat As Double

        Dim FirstCleatFlag As Boolean
        Dim SecondCleatFlag As Boolean
        Dim MGapBetween As Double
        ' Cleat thicknesses are read only for "RailCleat" fixing, from the cached bolt at each
        ' rail index. For an eaves hanger SideThicknessOrWidthCleat stays at its default of 0.
        If VRatColumnFixingMethod = "RailCleat" Then
            ThicknessOrWidthCleat = GetRailCleatThickness(m_StrutFixingBolts(m_RailCount), IntersectionPointInside, FirstCleatFlag, SecondCleatFlag, MGapBetween)

            If Not IsEavesHanger Then
                SideThicknessOrWidthCleat = GetRailCleatThickness(m_StrutFixingBolts(m_RailCount + 1), IntersectionPointSide, FirstCleatFlag, SecondCleatFlag, MGapBetween)
            End If
        End If

        Dim StartPoint As New Point3d
        Dim EndPoint As New Point3d

        StartPoint.setFrom(IntersectionPointInside)

        If LeftEndOverlap Then
            VCRV.setFrom(CL_System.YAxis)
            VCRV.Normalize()
            VCRV.Multiply(ThicknessOrWidth)
            StartPoint.Add(VCRV)
        End If

        ' The sideways shift is the cleat offset along X, and its sign flips with
        ' VRatColumnChangeHanding, so a handed rail mirrors about the setting-out line.
        VCRV.setFrom(CL_System.XAxis)
        VCRV.Normalize()

        If VRatColumnChangeHanding Then
            VCRV.Multiply(StrutData.Cleat.Offset)
        Else
            VCRV.Multiply(-StrutData.Cleat.Offset)
        End If

        StartPoint.Add(VCRV)

        ' The top of the cleat is at Cleat.Lenght - GaugeLine2/2 - BoltCSRotation above the axis;
        ' for example, 100 - 30 - 20 = 50.
        VCRV.setFrom(CL_System.ZAxis)
        VCRV.Normalize()
        VCRV.Multiply(StrutData.Cleat.Lenght - m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)

        StartPoint.Add(VCRV)

        ' VCRV was scaled by the previous step, so it is normalised again before EndPoint is set
        ' Cleat.Lenght below StartPoint. With the figures above, the cleat runs from +50 to -50.
        EndPoint.setFrom(StartPoint)
        VCRV.Normalize()
        VCRV.Multiply(StrutData.Cleat.Lenght * -1)
        EndPoint.Add(VCRV)

        ' The cleat system is turned 90° about Y and then -90° about X, which fixes the cleat
        ' section's orientation.
        Dim CL_System2 As New CS3d
        CL_System2.setFrom(CL_System)
        CL_System2.RotateCSAroundY(Math.PI / 2)
        CL_System2.RotateCSAroundX(-Math.PI / 2)


        ' The role names carry the rail index; with m_RailCount 3 they are "#73" and "#83". The
        ' second pair below becomes "#733" and "#833", so the two cleats of one rail get distinct
        ' roles.
        m_LeftStrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#7" & m_RailCount, eClassType.SingleBeamClass, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_LeftStrutEndCleatRole)

        m_RightStrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#8" & m_RailCount, eClassType.SingleBeamClass, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RightStrutEndCleatRole)

        Dim JunctionBeamCleat As StraightBeam

        If VRatColumnFixingMethod = "RailCleat" Then
            'dropped cleat need to me moved back to avoid a clash with the CE
            If LeftEndOverlap Then

                ' Handing picks the right role and reverses the point order, so the cleat's start
                ' end stays on the same physical side.
                If VRatColumnChangeHanding Then
                    JunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_RightStrutEndCleatRole, EndPoint, StartPoint, CL_System2)
                Else
                    JunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_LeftStrutEndCleatRole, StartPoint, EndPoint, CL_System2)
                End If


            Else
                ' A cleat that does not overlap is pushed one cleat thickness along +Y and uses
                ' the standard cleat section instead of the dropped one.
                VCRV.setFrom(CL_System.YAxis)
                VCRV.Normalize()
                VCRV.Multiply(ThicknessOrWidthCleat)

                StartPoint.Add(VCRV)
                EndPoint.Add(VCRV)
                If VRatColumnChangeHanding Then
                    JunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_RightStrutEndCleatRole, EndPoint, StartPoint, CL_System2)
                Else
                    JunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_LeftStrutEndCleatRole, StartPoint, EndPoint, CL_System2)
                End If


            End If


            ' The same attribute block is used for every cleat; ItemNumber is set only when a
            ' commodity is given, so an empty value leaves the default.
            JunctionBeamCleat.SetBeamRefAxis(eProfRefAxis.rx)
            JunctionBeamCleat.Material = EndCleatMaterial
            JunctionBeamCleat.Coating = EndCleatCoating
            JunctionBeamCleat.Denotation = EndCleatName
            JunctionBeamCleat.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then
                JunctionBeamCleat.ItemNumber = EndCleatCommodity
            End If
            m_ResultObjects.Add(JunctionBeamCleat)
        End If

        m_LeftStrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#7" & m_RailCount & m_RailCount, eClassType.SingleBeamClass, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_LeftStrutEndCleatRole)

        m_RightStrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#8" & m_RailCount & m_RailCount, eClassType.SingleBeamClass, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RightStrutEndCleatRole)


        Dim VerticalRailPlane As New plane
        ' For the eaves hanger, the ridge cleat starts from the far point, shifted by the same
        ' handed X offset as the first cleat.
        If IsEavesHanger AndAlso VRatColumnFixingMethod = "RailCleat" Then
            StartPoint.setFrom(IntersectionPointSide)
            'cleat is to be created from the middle of the bottom plate going up
            VCRV.setFrom(CL_System.XAxis)
            VCRV.Normalize()
            If VRatColumnChangeHanding Then
                VCRV.Multiply(StrutData.Cleat.Offset)
            Else
                VCRV.Multiply(-StrutData.Cleat.Offset)
            End If
            StartPoint.Add(VCRV)

            VCRV.setFrom(CL_System.ZAxis)
            VCRV.Normalize()
            ' Its top is at Height - GaugeLine1 - GaugeLine2/2 - Cleat.CSRotation + 30. For
            ' example, 200 - 40 - 30 - 20 + 30 = 140.
            VCRV.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation + 30)
            StartPoint.Add(VCRV)

            EndPoint.setFrom(StartPoint)

            VCRV.Normalize()
            ' The cleat runs 60 + Cleat.Rotation downward; with Rotation 40, EndPoint lies 100
            ' below StartPoint.
            VCRV.Multiply(-30 - StrutData.Cleat.Rotation - 30)
            EndPoint.Add(VCRV)

            CL_System2.setFrom(CL_System)
            CL_System2.RotateCSAroundZ(-Math.PI / 2)

            If VRatColumnChangeHanding Then
                ' The point order under each role is the reverse of the first cleat's, because
                ' this cleat faces the opposite member.
                SideJunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_RightStrutEndCleatRole, StartPoint, EndPoint, CL_System2)
            Else
                SideJunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_LeftStrutEndCleatRole, EndPoint, StartPoint, CL_System2)
            End If

            SideJunctionBeamCleat.SetBeamRefAxis(eProfRefAxis.rx)
            SideJunctionBeamCleat.Material = EndCleatMaterial
            SideJunctionBeamCleat.Coating = EndCleatCoating
            SideJunctionBeamCleat.Denotation = EndCleatName
            SideJunctionBeamCleat.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then
                SideJunctionBeamCleat.ItemNumber = EndCleatCommodity
            End If
            m_ResultObjects.Add(SideJunctionBeamCleat)
        ElseIf VRatColumnFixingMethod = "RailCleat" Then
            ' Projecting onto a plane through the far point with normal Y keeps the first cleat's
            ' X and Z but moves it to the far member. Any earlier Y shift of StartPoint and
            ' EndPoint is discarded by this projection.
            VerticalRailPlane.CreateFromPointAndNormal(IntersectionPointSide, CL_System.YAxis)
            StartPoint.orthoProject(VerticalRailPlane)
            EndPoint.orthoProject(VerticalRailPlane)

            CL_System2.setFrom(CL_System)
            CL_System2.RotateCSAroundZ(-Math.PI / 2)

            ' From the far point, the cleat is pulled back along -Y by the member thickness
            ' (dropped cleat) or by the cleat thickness (standard cleat). This is the mirror of
            ' the first cleat's +Y shifts.
            If RightEndOverlap Then
                VCRV.setFrom(CL_System.YAxis)
                VCRV.Normalize()
                VCRV.Multiply(-SideThicknessOrWidth)
                StartPoint.Add(VCRV)

                EndPoint.Add(VCRV)
                If VRatColumnChangeHanding Then
                    SideJunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_RightStrutEndCleatRole, StartPoint, EndPoint, CL_System2)
                Else
                    SideJunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_LeftStrutEndCleatRole, EndPoint, StartPoint, CL_System2)
                End If
            Else
                VCRV.setFrom(CL_System.YAxis)
                VCRV.Normalize()
                VCRV.Multiply(-SideThicknessOrWidthCleat)

                StartPoint.Add(VCRV)
                EndPoint.Add(VCRV)
                If VRatColumnChangeHanding Then
                    SideJunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_RightStrutEndCleatRole, StartPoint, EndPoint, CL_System2)
                Else
                    SideJunctionBeamCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_LeftStrutEndCleatRole, EndPoint, StartPoint, CL_System2)
                End If


            End If

            SideJunctionBeamCleat.SetBeamRefAxis(eProfRefAxis.rx)
            SideJunctionBeamCleat.Material = EndCleatMaterial
            SideJunctionBeamCleat.Coating = EndCleatCoating
            SideJunctionBeamCleat.Denotation = EndCleatName
            SideJunctionBeamCleat.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then
                SideJunctionBeamCleat.ItemNumber = EndCleatCommodity
            End If
            m_ResultObjects.Add(SideJunctionBeamCleat)

        End If

        Dim WebPoint1 As New Point3d
        Dim WebPoint2 As New Point3d
        Dim WebPoint3 As New Point3d
        Dim WebPoint4 As New Point3d

        Dim StrutWebPoints As New Point3dArray

        Dim NotchRole As Role
        ' A single non-visible notch role is shared by every recess and corner notch below.
        NotchRole = ConstructRole("Not_Visible", eClassType.PlaneSurfaceClass, False)

        ' Recesses are cut only when SagBarPositionFac is positive and cleats exist.
        If StrutData.SagBarPositionFac > 0 AndAlso VRatColumnFixingMethod = "RailCleat" Then

            If LeftEndOverlap Then
                'webpoints for VerticalRail recess
                Dim VRLeftWebPoint1 As New Point3d
                Dim VRLeftWebPoint2 As New Point3d
                Dim VRLeftWebPoint3 As New Point3d
                Dim VRLeftWebPoint4 As New Point3d

                'webpoints for vertical rail web contour notch
                Dim VRCL_System As New CS3d
                VRCL_System.setFrom(CL_System)
                ' The recess system starts at the near point and takes the same Y and Z offsets as
                ' the dropped cleat's StartPoint, then is turned 90° about Y.
                VRCL_System.Origin = IntersectionPointInside
                'move to the underside of the middle of the dropped cleat
                VCRV.Create(StrutData.Cleat.Offset, ThicknessOrWidth, StrutData.Cleat.Lenght - m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                VRCL_System.TranslateCS(VCRV)

                'rotate with y axis
                VRCL_System.RotateCSAroundY(Math.PI / 2)

                'vertical rail recess points
                VRLeftWebPoint1.Create(0.0, 0, 0)
                VRLeftWebPoint2.Create(21, 0, 0)
                VRLeftWebPoint3.Create(21, 15, 0)
                VRLeftWebPoint4.Create(0, 15, 0)

                VRLeftWebPoint1.TransformBy(VRCL_System.Matrix3d)
                VRLeftWebPoint2.TransformBy(VRCL_System.Matrix3d)
                VRLeftWebPoint3.TransformBy(VRCL_System.Matrix3d)
                VRLeftWebPoint4.TransformBy(VRCL_System.Matrix3d)

                StrutWebPoints = New Point3dArray
                StrutWebPoints.Add(VRLeftWebPoint1)
                StrutWebPoints.Add(VRLeftWebPoint2)
                StrutWebPoints.Add(VRLeftWebPoint3)
                StrutWebPoints.Add(VRLeftWebPoint4)

                Dim VRLeftBeamContourNotch As BeamContourNotch
                VRLeftBeamContourNotch = JunctionBeamCleat.AddBeamContourNotch(NotchRole, eBeamEnd.eUndefinedEnd, StrutWebPoints, VRCL_System.ZAxis)

                m_ResultObjects.Add(VRLeftBeamContourNotch)

            End If


            ' For an eaves hanger, the second cleat is the ridge cleat, which gets no recess.
            If Not IsEavesHanger Then


                If RightEndOverlap Then

                    'webpoints for VerticalRail recess
                    Dim VRRightWebPoint1 As New Point3d
                    Dim VRRightWebPoint2 As New Point3d
                    Dim VRRightWebPoint3 As New Point3d
                    Dim VRRightWebPoint4 As New Point3d

                    'webpoints for vertical rail web contour notch
                    Dim VRCL_System As New CS3d
                    VRCL_System.setFrom(CL_System)
                    VRCL_System.Origin = IntersectionPointSide
                    'move to the underside of the middle of the dropped cleat
                    VCRV.Create(StrutData.Cleat.Offset, -SideThicknessOrWidth, StrutData.Cleat.Lenght - m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                    VRCL_System.TranslateCS(VCRV)

                    'rotate with y axis
                    VRCL_System.RotateCSAroundY(Math.PI / 2)

                    'vertical rail recess points
                    VRRightWebPoint1.Create(0, 0, 0)
                    VRRightWebPoint2.Create(21, 0, 0)
                    VRRightWebPoint3.Create(21, -15, 0)
                    VRRightWebPoint4.Create(0, -15, 0)

                    VRRightWebPoint1.TransformBy(VRCL_System.Matrix3d)
                    VRRightWebPoint2.TransformBy(VRCL_System.Matrix3d)
                    VRRightWebPoint3.TransformBy(VRCL_System.Matrix3d)
                    VRRightWebPoint4.TransformBy(VRCL_System.Matrix3d)

                    StrutWebPoints = New Point3dArray
                    StrutWebPoints.Add(VRRightWebPoint1)
                    StrutWebPoints.Add(VRRightWebPoint2)
                    StrutWebPoints.Add(VRRightWebPoint3)
                    StrutWebPoints.Add(VRRightWebPoint4)

                    Dim VRRightBeamContourNotch As BeamContourNotch
                    VRRightBeamContourNotch = SideJunctionBeamCleat.AddBeamContourNotch(NotchRole, eBeamEnd.eUndefinedEnd, StrutWebPoints, VRCL_System.ZAxis)

                    m_ResultObjects.Add(VRRightBeamContourNotch)

                End If


            End If

        End If


        'corner notches in the cleats of deep rails
        If m_RailData.Height >= 255 AndAlso VRatColumnFixingMethod = "RailCleat" Then
            CL_System2.setFrom(CL_System)
            CL_System2.RotateCSAroundY(Math.PI / 2)

            ' getRefAxisWCS writes the cleat's upper-left reference axis start into VRatColumnPT
            ' and its direction and length into VCRV.
            JunctionBeamCleat.getRefAxisWCS(eProfRefAxis.eUpperLeft, VRatColumnPT, VCRV)

            Dim CleatEndPoint As New Point3d
            Dim CleatMidPoint As New Point3d
            Dim CleatDepthVector As New Vector3d

            CleatEndPoint.setFrom(VRatColumnPT)
            CleatEndPoint.Add(VCRV)
            ' The notch origin is the axis midpoint lowered by half the axis length; for a 100
            ' long axis this is the midpoint minus 50 along Z.
            CleatMidPoint = RelativePoint(VRatColumnPT, CleatEndPoint, 0.5)
            CleatDepthVector.setFrom(CL_System.ZAxis)
            CleatDepthVector.Normalize()
            CleatDepthVector.Multiply(VCRV.Length / -2)
            CleatMidPoint.Add(CleatDepthVector)
            CL_System2.Origin = CleatMidPoint

            WebPoint1.Create(0, 0, 0)
            If m_RailData.Height > 255 Then
                WebPoint2.Create(0, -50, 0)
                WebPoint3.Create(-50, 0, 0)
            Else
                WebPoint2.Create(0, -20, 0)
                WebPoint3.Create(-20, 0, 0)
            End If

            WebPoint1.TransformBy(CL_System2.Matrix3d)
            WebPoint2.TransformBy(CL_System2.Matrix3d)
            WebPoint3.TransformBy(CL_System2.Matrix3d)

            StrutWebPoints = New Point3dArray
            StrutWebPoints.Add(WebPoint1)
            StrutWebPoints.Add(WebPoint2)
            StrutWebPoints.Add(WebPoint3)

            Dim LeftCornerNotch As BeamContourNotch
            LeftCornerNotch = JunctionBeamCleat.AddBeamContourNotch(NotchRole, eBeamEnd.eUndefinedEnd, StrutWebPoints, CL_System2.ZAxis)
            m_ResultObjects.Add(LeftCornerNotch)

            If Not IsEavesHanger Then
                ' A half turn about X mirrors the triangle for the cleat at the far member.
                CL_System2.RotateCSAroundX(Math.PI)

                SideJunctionBeamCleat.getRefAxisWCS(eProfRefAxis.eUpperLeft, VRatColumnPT, VCRV)

                CleatEndPoint.setFrom(VRatColumnPT)
                CleatEndPoint.Add(VCRV)
                CleatMidPoint = RelativePoint(VRatColumnPT, CleatEndPoint, 0.5)
                CleatDepthVector.setFrom(CL_System.ZAxis)
                CleatDepthVector.Normalize()
                CleatDepthVector.Multiply(VCRV.Length / -2)
                CleatMidPoint.Add(CleatDepthVector)
                CL_System2.Origin = CleatMidPoint

                WebPoint1.Create(0, 0, 0)
                If m_RailData.Height > 255 Then
                    WebPoint2.Create(0, -50, 0)
                    WebPoint3.Create(-50, 0, 0)
                Else
                    WebPoint2.Create(0, -20, 0)
                    WebPoint3.Create(-20, 0, 0)
                End If

                WebPoint1.TransformBy(CL_System2.Matrix3d)
                WebPoint2.TransformBy(CL_System2.Matrix3d)
                WebPoint3.TransformBy(CL_System2.Matrix3d)

                StrutWebPoints = New Point3dArray
                StrutWebPoints.Add(WebPoint1)
                StrutWebPoints.Add(WebPoint2)
                StrutWebPoints.Add(WebPoint3)

                Dim RightCornerNotch As BeamContourNotch
                RightCornerNotch = SideJunctionBeamCleat.AddBeamContourNotch(NotchRole, eBeamEnd.eUndefinedEnd, StrutWebPoints, CL_System2.ZAxis)
                m_ResultObjects.Add(RightCornerNotch)
            End If
        End If


        'offset a bit
        StartPoint.setFrom(IntersectionPointInside)
        EndPoint.setFrom(IntersectionPointSide)

        ' The web thickness of the first cleat comes from its profile; 0 is used if no cleat was
        ' made.
        If Not JunctionBeamCleat Is Nothing Then
            CleatWebThickness = JunctionBeamCleat.getProfType().getGeometricalData(eProfCommonData.OmegaWeb)
        Else
            CleatWebThickness = 0
        End If


        VCRV.setFrom(CL_System.XAxis)
        VCRV.Normalize()

        ' Fin-plate rails that are not wide shift ±8 along X. Other rails that are not wide shift
        ' by the cleat offset less the web; for example, 30 - 2 = 28, signed the same way as the
        ' cleats. Wide rails stay on the setting-out line.
        If VRatColumnFixingMethod = "FinPlate" AndAlso Not IsWide Then
            If VRatColumnChangeHanding Then
                VCRV.Multiply(-8)
            Else
                VCRV.Multiply(8)
            End If
            StartPoint.Add(VCRV)
            EndPoint.Add(VCRV)

        ElseIf Not IsWide Then
            If VRatColumnChangeHanding Then
                VCRV.Multiply(StrutData.Cleat.Offset - CleatWebThickness)
            Else
                VCRV.Multiply(-(StrutData.Cleat.Offset - CleatWebThickness))
            End If
            StartPoint.Add(VCRV)
            EndPoint.Add(VCRV)
        End If

        ' The points sit at local height GaugeLine1 + GaugeLine2/2, so adding Height - GaugeLine1
        ' - GaugeLine2/2 brings them to local height Height; for example, 70 + 130 = 200.
        VCRV.setFrom(CL_System.ZAxis)
        VCRV.Normalize()
        VCRV.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2)

        StartPoint.Add(VCRV)
        EndPoint.Add(VCRV)

        'set rail coordinate system
        CL_System2.setFrom(CL_System)
        ' The rail system is the working system turned 90° about Z.
        CL_System2.RotateCSAroundZ(Math.PI / 2)

        'add VerticalRail
        m_PCSRole = ConstructRole(PCSModelRoleName & "#5" & m_RailCount, eClassType.SingleBeamClass, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_PCSRole)

        m_VRRole = ConstructRole(VerticalRailModelRoleName & "#6" & m_RailCount, eClassType.SingleBeamClass, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_VRRole)

        If IsWide Then


            If VRatColumnChangeHanding Then
                ' Handing swaps the start and end points, which is why the shortenings and hole
                ' patterns below choose their beam end by VRatColumnChangeHanding.
                VerticalRail = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_PCSRole, EndPoint, StartPoint, CL_System2)
            Else
                VerticalRail = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_PCSRole, StartPoint, EndPoint, CL_System2)
            End If

            VerticalRail.BeamOffsetY = 1.5
        Else

            If VRatColumnChangeHanding Then
                VerticalRail = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_VRRole, EndPoint, StartPoint, CL_System2)
            Else
                VerticalRail = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_VRRole, StartPoint, EndPoint, CL_System2)
            End If
        End If


        VerticalRail.SetBeamRefAxis(StrutData.PointRefFactor)

        VerticalRail.Material = VerticalRailMaterial
        VerticalRail.Coating = VerticalRailCoating
        VerticalRail.Denotation = VerticalRailName
        VerticalRail.Note = VerticalRailOthers
        If VerticalRailCommodity <> "" Then
            VerticalRail.ItemNumber = VerticalRailCommodity
        End If
        ' The rail is the main part of its assembly, with the vertical-rail prefix and LotOrPhase.
        VerticalRail.IsMainPart = True
        VerticalRail.MainPartPrefix = VerticalRailPrefix
        VerticalRail.Assembly = LotOrPhase
        m_ResultObjects.Add(VerticalRail)

        ' The cut plane at the start end lies along +Y from the rail end. For "RailCleat" without
        ' overlap the distance is EndGap + cleat thickness; for example, 5 + 3 = 8. Otherwise it
        ' is the member thickness + gap + CSRotation, and fin plates use VRatColumnGap.
        VCRV.setFrom(CL_System.YAxis)
        VCRV.Normalize()

        'check for a clash between the VerticalRail and the other vertical rail and adjust location if yes
        If VRatColumnFixingMethod = "RailCleat" Then
            If LeftEndOverlap Then
                VCRV.Multiply(ThicknessOrWidth + StrutData.EndGap + StrutData.CSRotation)
            Else
                VCRV.Multiply(StrutData.EndGap + ThicknessOrWidthCleat)
            End If

        Else
            If LeftEndOverlap Then
                VCRV.Multiply(ThicknessOrWidth + VRatColumnGap + StrutData.CSRotation)
            Else
                VCRV.Multiply(VRatColumnGap)
            End If


        End If

        If VRatColumnChangeHanding Then
            ' On a handed rail, the near member is at EndPoint, because the rail was created from
            ' EndPoint to StartPoint.
            VRatColumnPT.setFrom(VerticalRail.EndPoint)
        Else
            VRatColumnPT.setFrom(VerticalRail.StartPoint)
        End If

        VRatColumnPT.Add(VCRV)

        VerticalRailPlane.CreateFromPointAndNormal(VRatColumnPT, CL_System.YAxis)

        Dim VerticalRailPT As New Point3d

        ' VerticalRailPT keeps this cut-plane point for the fin plate at the near end.
        VerticalRailPT.setFrom(VRatColumnPT)
        If VRatColumnChangeHanding Then
            Shortening = VerticalRail.addBeamShortening(eBeamEnd.eEndEnd, VerticalRailPlane)
        Else
            Shortening = VerticalRail.addBeamShortening(eBeamEnd.eStartEnd, VerticalRailPlane)
        End If
        m_ResultObjects.Add(Shortening)


        'same for the other end of the rail
        VCRV.setFrom(CL_System.YAxis)
        VCRV.Normalize()
        If VRatColumnFixingMethod = "RailCleat" Then
            If IsEavesHanger Then
                VCRV.Multiply(StrutData.EndGap * -2)
            ElseIf RightEndOverlap Then
                VCRV.Multiply(((SideThicknessOrWidth + StrutData.EndGap) + StrutData.CSRotation) * -1)
            Else
                VCRV.Multiply((StrutData.EndGap + SideThicknessOrWidthCleat) * -1)
            End If

        Else
            If RightEndOverlap Then
                VCRV.Multiply(((SideThicknessOrWidth + VRatColumnGap) + StrutData.CSRotation) * -1)
            Else
                VCRV.Multiply((VRatColumnGap) * -1)
            End If


        End If

        If VRatColumnChangeHanding Then
            VRatColumnPT.setFrom(VerticalRail.StartPoint)
        Else
            VRatColumnPT.setFrom(VerticalRail.EndPoint)
        End If

        VRatColumnPT.Add(VCRV)
        VerticalRailPlane.CreateFromPointAndNormal(VRatColumnPT, CL_System.YAxis)

        Dim VerticalRailPT2 As New Point3d

        ' VerticalRailPT2 keeps the far cut-plane point. VRatColumnPT still holds it when the weld
        ' location is taken below.
        VerticalRailPT2.setFrom(VRatColumnPT)
        If VRatColumnChangeHanding Then
            Shortening = VerticalRail.addBeamShortening(eBeamEnd.eStartEnd, VerticalRailPlane)
        Else
            Shortening = VerticalRail.addBeamShortening(eBeamEnd.eEndEnd, VerticalRailPlane)
        End If

        m_ResultObjects.Add(Shortening)

        Dim CleatHedgeHogRelation As AstObjectsArr
        If VRatColumnFixingMethod = "RailCleat" Then

            ' With factory-assembled cleats, one weld at the far cut-plane point joins the rail
            ' and both cleats, with separate seam settings for the main and secondary seams.
            If FactoryAssembledVRCleats Then
                Dim WeldLocationPoint As New Point3d
                WeldLocationPoint.setFrom(VRatColumnPT)
                Dim WeldObjectsArray As AstObjectsArr
                WeldObjectsArray = ThisJoint.CreateObjectsArray
                WeldObjectsArray.Add(VerticalRail)
                WeldObjectsArray.Add(JunctionBeamCleat)
                WeldObjectsArray.Add(SideJunctionBeamCleat)

                Dim m_Weld As Weld
                m_Weld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, WeldLocationPoint, CL_System)
                m_Weld.AssemblyLocation = eAssembleLocation.eOnSite_BVAssembly

                m_Weld.ChangeSeamType(eWeldSeam.eSeamPrincipale, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
                m_Weld.ChangeSeamType(eWeldSeam.eSeamSaldatura, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)

                m_Weld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

                m_Weld.Connect(WeldObjectsArray, eAssembleLocation.eOnSite_BVAssembly)
                m_ResultObjects.Add(m_Weld)
            End If

            ' The connection list starts with the first cleat; the member is added only when a new
            ' bolt group is made.
            CleatHedgeHogRelation = ThisJoint.CreateObjectsArray

            CleatHedgeHogRelation.Add(JunctionBeamCleat)

            Dim CleatBoltNumX As Integer
            CleatBoltNumX = StrutData.NumberOfBolts_Y

            ' The bolt system is placed at the near point and turned 90° about X, so its normal
            ' follows the member web.
            CL_System2.setFrom(CL_System)
            CL_System2.Origin = IntersectionPointInside

            CL_System2.RotateCSAroundX(Math.PI / 2)

            'normal is now in direction of web, first is flange
            VRatColumnPT.setFrom(CL_System2.Origin)
            VRatColumnPT.TransformBy(m_SystemCS.Matrix3d.Inverse)

            'for the end cleats
            Dim BoltOriginPoint As New Point3d
            'take the origin of the first strut fixment bolts and cleat bolts from
            'that position unless it has not been set
            If Not m_StrutFixingBolts(m_RailCount) Is Nothing Then
                BoltOriginPoint.setFrom(m_StrutFixingBolts(m_RailCount).cs.Origin)
            End If

            BoltOriginPoint.TransformBy(m_SystemCS.Matrix3d.Inverse)

            Dim StrutFixingbolt As Bolt
            ' The group for this rail index is created once and cached. It has NumberOfBolts_X by
            ' NumberOfBolts_Y bolts at HolesPitch_X and GaugeLine2 spacing and joins the cleat to
            ' the first member. A later call that finds it cached only connects its own cleat, so
            ' neighbouring vertical rails share one bolt group through the member.
            If m_StrutFixingBolts(m_RailCount) Is Nothing Then
                StrutFixingbolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X, m_RailData.GaugeLine2, StrutData.NumberOfBolts_X, CleatBoltNumX, StrutData.BoltDiameter, CL_System2)
                StrutFixingbolt.AssemblyLocation = eAssembleLocation.eDefaultObj
                StrutFixingbolt.BoltSet = BoltsAssembly
                StrutFixingbolt.SetHoleTolerance(2, True)

                m_StrutFixingBolts(m_RailCount) = StrutFixingbolt

                CleatHedgeHogRelation.Add(JunctionBeamSide)
                StrutFixingbolt.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)
                m_ResultObjects.Add(StrutFixingbolt)
            Else
                StrutFixingbolt = m_StrutFixingBolts(m_RailCount)
                StrutFixingbolt.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)
            End If

            Dim HoleRole As Role
            HoleRole = ConstructRole("Hole", eClassType.eHoleClass, False)

            ' For the eaves hanger, a pair of lock bolts is placed 60 back along -Y at height
            ' Height - GaugeLine1 - GaugeLine2/2 - Cleat.CSRotation - Cleat.Rotation/2. For
            ' example, 200 - 40 - 30 - 20 - 20 = 90, with the two bolts Cleat.Rotation apart.
            If IsEavesHanger Then

                CL_System2.setFrom(CL_System)
                CL_System2.Origin = IntersectionPointSide

                If VRatColumnChangeHanding Then
                    VCRV.Create(StrutData.Cleat.Offset, -60, m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)

                Else
                    VCRV.Create(-StrutData.Cleat.Offset, -60, m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)
                End If
                CL_System2.TranslateCS(VCRV)

                CL_System2.RotateCSAroundY(Math.PI / 2)

                Dim CleatLockNut As Bolt
                CleatLockNut = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CL_System2)
                ' The assembly location follows FactoryAssembledVRCleats, matching the weld's site
                ' assembly when cleats are welded.
                If FactoryAssembledVRCleats Then
                    CleatLockNut.AssemblyLocation = eAssembleLocation.eOnSite_BVAssembly

                Else
                    CleatLockNut.AssemblyLocation = eAssembleLocation.eDefaultObj

                End If

                CleatLockNut.BoltSet = BoltsAssembly
                CleatLockNut.SetHoleTolerance(2, True)

                CleatHedgeHogRelation = ThisJoint.CreateObjectsArray
                CleatHedgeHogRelation.Add(SideJunctionBeamCleat)
                CleatHedgeHogRelation.Add(VerticalRail)

                If FactoryAssembledVRCleats Then
                    CleatLockNut.Connect(CleatHedgeHogRelation, eAssembleLocation.eOnSite_BVAssembly)

                Else
                    CleatLockNut.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)
                End If

                m_ResultObjects.Add(CleatLockNut)

                ' The lock bolt hole in the ridge cleat is turned into a Y slot 60 + diameter + 2
                ' long; for a 12 diameter this is 74.
                Dim BoltParameter As BoltHoleDefinition
                BoltParameter = ThisJoint.CreateBoltHoleParameter
                BoltParameter.HoleType = eHoleType.eSlotHoleType
                BoltParameter.HoleSlotLength = 60 + StrutData.BoltDiameter + 2
                BoltParameter.HoleDirection = eAxisDirection.eY
                CleatLockNut.ChangeHole(SideJunctionBeamCleat, BoltParameter)

                CL_System2.setFrom(CL_System)
                CL_System2.Origin = IntersectionPointSide

                ' The ridge cleat is bolted to the eaves beam at Height - GaugeLine1 -
                ' GaugeLine2/2 - EavesBeamGaugeLine3 above the far point.
                VCRV.Create(0, 0, m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - m_EavesBraceData.EavesBeamGaugeLine3)

                CL_System2.TranslateCS(VCRV)
                CL_System2.RotateCSAroundX(-Math.PI / 2)

                Dim StrutVerticalRailBolts As Bolt
                StrutVerticalRailBolts = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CL_System2)

                StrutVerticalRailBolts.AssemblyLocation = eAssembleLocation.eDefaultObj
                StrutVerticalRailBolts.BoltSet = BoltsAssembly
                StrutVerticalRailBolts.SetHoleTolerance(2, True)

                CleatHedgeHogRelation = ThisJoint.CreateObjectsArray
                CleatHedgeHogRelation.Add(SideJunctionBeamCleat)
                CleatHedgeHogRelation.Add(JunctionBeamInside)



                StrutVerticalRailBolts.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)
                m_ResultObjects.Add(StrutVerticalRailBolts)


                ' The second single bolt sits 50 along X from the first, on the handed side, and
                ' shares the same connection list.
                If VRatColumnChangeHanding Then
                    VCRV.Create(-50, 0, 0)
                Else
                    VCRV.Create(50, 0, 0)
                End If
                CL_System2.TranslateCS(VCRV)

                Dim StrutVerticalRailBolts2 As Bolt
                StrutVerticalRailBolts2 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CL_System2)

                StrutVerticalRailBolts2.AssemblyLocation = eAssembleLocation.eDefaultObj
                StrutVerticalRailBolts2.BoltSet = BoltsAssembly
                StrutVerticalRailBolts2.SetHoleTolerance(2, True)
                StrutVerticalRailBolts2.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)
                m_ResultObjects.Add(StrutVerticalRailBolts2)

                ' Stepping back 25 puts the origin midway between the two bolts. From there it is
                ' lowered 61, and a pair of round holes 50 apart is cut in the ridge cleat.
                If VRatColumnChangeHanding Then
                    VCRV.Create(25, 0, 0)
                Else
                    VCRV.Create(-25, 0, 0)
                End If

                CL_System2.TranslateCS(VCRV)

                VCRV.setFrom(CL_System.ZAxis)
                VCRV.Normalize()
                VCRV.Multiply(-61)

                VRatColumnPT.setFrom(CL_System2.Origin)
                VRatColumnPT.Add(VCRV)
                CL_System2.Origin = VRatColumnPT


                Dim HolePosition As Hole
                HolePosition = SideJunctionBeamCleat.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eUndefinedEnd, CL_System2)
                HolePosition.SetRectangularArrangerInfo(50, 0, 2, 1)

                m_ResultObjects.Add(HolePosition)


            Else


                ' For a rail-to-rail bay, the far bolt group is cached at m_RailCount + 1, which
                ' is where a call for the next rail looks first. Both the new and the reused group
                ' connect the second cleat and the second member.
                CL_System2.setFrom(CL_System)
                CL_System2.Origin = IntersectionPointSide

                CleatBoltNumX = StrutData.NumberOfBolts_Y

                CL_System2.RotateCSAroundX(Math.PI / 2)

                'plate is the other way
                'flange 2nd bolt-side
                If m_StrutFixingBolts(m_RailCount + 1) Is Nothing Then
                    StrutFixingbolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X, m_RailData.GaugeLine2, StrutData.NumberOfBolts_X, CleatBoltNumX, StrutData.BoltDiameter, CL_System2)
                    StrutFixingbolt.AssemblyLocation = eAssembleLocation.eDefaultObj

                    StrutFixingbolt.BoltSet = BoltsAssembly
                    StrutFixingbolt.SetHoleTolerance(2, True)

                    CleatHedgeHogRelation = ThisJoint.CreateObjectsArray

                    CleatHedgeHogRelation.Add(SideJunctionBeamCleat)
                    CleatHedgeHogRelation.Add(JunctionBeamInside)


                    'add into the collection
                    m_StrutFixingBolts(m_RailCount + 1) = StrutFixingbolt

                    StrutFixingbolt.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)
                    m_ResultObjects.Add(StrutFixingbolt)
                Else
                    StrutFixingbolt = m_StrutFixingBolts(m_RailCount + 1)

                    CleatHedgeHogRelation = ThisJoint.CreateObjectsArray

                    CleatHedgeHogRelation.Add(SideJunctionBeamCleat)
                    CleatHedgeHogRelation.Add(JunctionBeamInside)

                    'add into the collection
                    m_StrutFixingBolts(m_RailCount + 1) = StrutFixingbolt

                    StrutFixingbolt.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)

                End If
            End If


            'lockbolt/nut in top flange
            CL_System2.setFrom(CL_System)

            VCRV.setFrom(CL_System.YAxis)
            VCRV.Normalize()

            If LeftEndOverlap Then
                VCRV.Multiply(ThicknessOrWidth + StrutData.Offset + StrutData.CSRotation)
            Else
                VCRV.Multiply(ThicknessOrWidthCleat + StrutData.Offset)
            End If


            VRatColumnPT.setFrom(IntersectionPointInside)
            VRatColumnPT.Add(VCRV)

            VCRV.setFrom(CL_System.XAxis)
            VCRV.Normalize()
            If VRatColumnChangeHanding Then
                VCRV.Multiply(StrutData.Cleat.Offset)
            Else
                VCRV.Multiply(-StrutData.Cleat.Offset)
            End If
            VRatColumnPT.Add(VCRV)

            VCRV.setFrom(CL_System.ZAxis)
            VCRV.Normalize()
            VCRV.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)

            VRatColumnPT.Add(VCRV)

            CL_System2.Origin = VRatColumnPT
            ' This turn about Y is kept in CL_System2 for the far-end holes below; only its origin
            ' is replaced there.
            CL_System2.RotateCSAroundY(Math.PI / 2)

            ' Welded cleats get only two holes in the rail. Loose cleats get two lock bolts
            ' joining the cleat and the rail instead.
            If FactoryAssembledVRCleats Then
                Dim m_HolePatternCleat As Hole
                m_HolePatternCleat = VerticalRail.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eStartEnd, CL_System2)
                m_HolePatternCleat.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                m_ResultObjects.Add(m_HolePatternCleat)
            Else
                Dim CleatLockNut As Bolt
                CleatLockNut = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CL_System2)
                CleatLockNut.AssemblyLocation = eAssembleLocation.eDefaultObj

                CleatLockNut.BoltSet = BoltsAssembly
                CleatLockNut.SetHoleTolerance(2, True)

                CleatHedgeHogRelation = ThisJoint.CreateObjectsArray
                CleatHedgeHogRelation.Add(JunctionBeamCleat)
                CleatHedgeHogRelation.Add(VerticalRail)
                CleatLockNut.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)
                m_ResultObjects.Add(CleatLockNut)

            End If

            'if there is other end cleat than create an hole in them
            If LeftEndOverlap Then
                VCRV.setFrom(CL_System.YAxis)
                VCRV.Normalize()

                If FactoryAssembledVRCleats Then
                    VCRV.Multiply(StrutData.CSRotation / -2)
                    VRatColumnPT.setFrom(CL_System2.Origin)
                    VRatColumnPT.Add(VCRV)
                    CL_System2.Origin = VRatColumnPT

                    Dim m_HolePatternCleat As Hole
                    m_HolePatternCleat = JunctionBeamCleat.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eStartEnd, CL_System2)
                    m_HolePatternCleat.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, StrutData.CSRotation, 2, 2)
                    m_ResultObjects.Add(m_HolePatternCleat)

                Else


                    VCRV.Multiply(-StrutData.CSRotation)
                    VRatColumnPT.setFrom(CL_System2.Origin)
                    VRatColumnPT.Add(VCRV)
                    CL_System2.Origin = VRatColumnPT

                    Dim m_HolePatternCleat As Hole
                    m_HolePatternCleat = JunctionBeamCleat.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eStartEnd, CL_System2)
                    m_HolePatternCleat.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                    m_ResultObjects.Add(m_HolePatternCleat)
                End If

            ElseIf FactoryAssembledVRCleats Then
                Dim m_HolePatternCleat As Hole
                m_HolePatternCleat = JunctionBeamCleat.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eStartEnd, CL_System2)
                m_HolePatternCleat.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                m_ResultObjects.Add(m_HolePatternCleat)
            End If

            ' The far end mirrors the near-end lock bolt position along -Y; it is skipped for the
            ' eaves hanger, which already has its slotted lock bolts.
            If Not IsEavesHanger Then


                VRatColumnPT.setFrom(IntersectionPointSide)

                VCRV.setFrom(CL_System.YAxis)
                VCRV.Normalize()

                If RightEndOverlap Then
                    VCRV.Multiply(-(StrutData.Offset + StrutData.CSRotation + SideThicknessOrWidth))
                Else
                    VCRV.Multiply(-(StrutData.Offset + SideThicknessOrWidthCleat))
                End If

                VRatColumnPT.Add(VCRV)


                VCRV.setFrom(CL_System.XAxis)
                VCRV.Normalize()
                If VRatColumnChangeHanding Then
                    VCRV.Multiply(StrutData.Cleat.Offset)
                Else
                    VCRV.Multiply(-StrutData.Cleat.Offset)
                End If
                VRatColumnPT.Add(VCRV)

                VCRV.setFrom(CL_System.ZAxis)
                VCRV.Normalize()

                VCRV.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)

                VRatColumnPT.Add(VCRV)

                CL_System2.Origin = VRatColumnPT

                If FactoryAssembledVRCleats Then
                    Dim m_HolePatternRail As Hole
                    m_HolePatternRail = VerticalRail.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eStartEnd, CL_System2)
                    m_HolePatternRail.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                    m_ResultObjects.Add(m_HolePatternRail)
                Else
                    Dim CleatLockNut As Bolt
                    CleatLockNut = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CL_System2)
                    CleatLockNut.AssemblyLocation = eAssembleLocation.eDefaultObj

                    CleatLockNut.BoltSet = BoltsAssembly
                    CleatLockNut.SetHoleTolerance(2, True)

                    CleatHedgeHogRelation = ThisJoint.CreateObjectsArray
                    CleatHedgeHogRelation.Add(SideJunctionBeamCleat)
                    CleatHedgeHogRelation.Add(VerticalRail)
                    CleatLockNut.Connect(CleatHedgeHogRelation, eAssembleLocation.eDefaultObj)
                    m_ResultObjects.Add(CleatLockNut)

                End If


                Dim m_HolePatternCleat As Hole

                ' The CSRotation shifts here are positive, the mirror of the near end. A loose
                ' standard cleat leaves m_HolePatternCleat as Nothing, which the check below
                ' skips.
                If RightEndOverlap Then
                    VCRV.setFrom(CL_System.YAxis)
                    VCRV.Normalize()

                    If FactoryAssembledVRCleats Then
                        VCRV.Multiply(StrutData.CSRotation / 2)
                        VRatColumnPT.setFrom(CL_System2.Origin)
                        VRatColumnPT.Add(VCRV)
                        CL_System2.Origin = VRatColumnPT

                        m_HolePatternCleat = SideJunctionBeamCleat.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eStartEnd, CL_System2)
                        m_HolePatternCleat.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, StrutData.CSRotation, 2, 2)


                    Else


                        VCRV.Multiply(StrutData.CSRotation)
                        VRatColumnPT.setFrom(CL_System2.Origin)
                        VRatColumnPT.Add(VCRV)
                        CL_System2.Origin = VRatColumnPT

                        m_HolePatternCleat = SideJunctionBeamCleat.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eStartEnd, CL_System2)
                        m_HolePatternCleat.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                    End If

                Else
                    If FactoryAssembledVRCleats Then
                        m_HolePatternCleat = SideJunctionBeamCleat.CreateHolePattern(HoleRole, eHoleType.eRoundHoleType, ePatternArranger.eRectangleArranger, StrutData.BoltDiameter + 2, eBeamEnd.eStartEnd, CL_System2)
                        m_HolePatternCleat.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                    End If
                End If
                If Not m_HolePatternCleat Is Nothing Then
                    m_ResultObjects.Add(m_HolePatternCleat)
                End If

            End If
        Else

            ' For fin plates, the two cut-plane points move VRatColumnEndDistance further out
            ' along +Y and -Y. For example, 10 moves the near point +10 and the far point -10.
            VCRV.setFrom(CL_System.YAxis)
            VCRV.Normalize()
            VCRV.Multiply(VRatColumnEndDistance)
            VerticalRailPT.Add(VCRV)
            VCRV.Multiply(-1)
            VerticalRailPT2.Add(VCRV)

            ' One fin plate is made per end, from the intersection point and the moved cut-plane
            ' point at that end.
            CreateFinPlate(m_SupportingColumn, VerticalRail, StrutData, IntersectionPointInside, VerticalRailPT)
            CreateFinPlate(m_SupportingColumn, VerticalRail, StrutData, IntersectionPointSide, VerticalRailPT2)

        End If
    End Sub

End Class
