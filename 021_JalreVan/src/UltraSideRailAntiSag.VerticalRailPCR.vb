' Builds one strut and its fittings between two vertical side rails, or between a rail and the
' eaves beam, at a position set out along the local X axis. A line along the local Y axis is
' intersected with both supports to give one anchor point per end, and every cleat, notch, strut
' cut and bolt is placed by offsets from those anchors. Flush and bunkering choices for each end
' come from CheckRailFlange, the rail index and SideRailFlushWeb, and this method can overwrite
' that field for later calls. Rail bolts are cached in m_StrutFixingBolts by row and rail so that
' neighbouring calls can share them, and every created object goes into ResultObjects.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary
Imports ASBaseLibrary.CreateASObjects
Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib
Imports System.Math


Partial Public Class UltraSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

    ''' <summary>
    ''' SettingOut is the distance along the system X axis, and StrutData supplies the cleat, bolt
    ''' and strut dimensions. With IsEavesHanger the far support is EavesBeam, its end gets two
    ''' ridge cleats instead of an end cleat, and no rail bolt is made there. A CancelRuleException
    ''' ends the call when the probe line misses either support, and IsPCRdrawn is already set by
    ''' then.
    ''' </summary>
    Private Sub CreateUltraSideVerticalRailPCR(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False)
        IsPCRdrawn = True
        'Get The Transformation Matrix and erase it's location
        Dim csOffsetDistance As New DSCGEOMCOMLib.CS3d
        ' All later points are built in this frame, which is the system frame with its origin
        ' moved along X by SettingOut. The axis is normalized first so the shift is exactly
        ' SettingOut; for example, 1200 moves the origin 1200 units whatever the axis length.
        csOffsetDistance.setFrom(SystemCS)

        'Translate the Trans
        Dim mVector As New DSCGEOMCOMLib.Vector3d
        Dim ptOrig As New DSCGEOMCOMLib.Point3d
        mVector.setFrom(csOffsetDistance.XAxis)
        mVector.Normalize()
        mVector.Multiply(SettingOut)
        ptOrig.setFrom(csOffsetDistance.Origin)
        ptOrig.Add(mVector)
        csOffsetDistance.Origin = ptOrig


        ' This margin is used by both flange checks below, once subtracted from the checked height
        ' and once passed on its own.
        Const SideRailWebAllowance As Double = 3

        'Create PCR Points
        Dim PTPCR As DSCGEOMCOMLib.Point3d
        Dim CSPCR As DSCGEOMCOMLib.CS3d
        Dim ObjetcArray As AstObjectsArr
        Dim EndBolt1 As Bolt, EndBolt2 As Bolt

        Dim FirstRail As StraightBeam
        Dim SecondRail As StraightBeam
        Dim SecondCleat As StraightBeam
        Dim FirstRidgeCleat As StraightBeam
        Dim SecondRidgeCleat As StraightBeam
        Dim PTPCROnGarbleLine As DSCGEOMCOMLib.Point3d
        Dim Flush1 As Boolean
        Dim Flush2 As Boolean
        Dim BunkeringIsToCutBottomSide As Boolean
        Dim BunkeringIsToCutTopSide As Boolean

        Dim RailThickness As Double
        Dim SideRailRole As Role

        Dim t As StraightBeam
        Dim pts As DSCGEOMCOMLib.Point3dArray
        Dim RailSecondPoint As New DSCGEOMCOMLib.Point3d
        Dim pt2 As New DSCGEOMCOMLib.Point3d
        Dim LineGarbleCheck As Boolean
        Dim TempAxis As ASBaseLibrary.Axis

        ' The near support is the rail at m_RailCount. Unless IsEavesHanger is set, the far
        ' support is the rail at m_RailCount + 1, which must exist in SideRails.
        FirstRail = CType(Me.SideRails(m_RailCount), AstSTEELAUTOMATIONLib.StraightBeam)


        ' Only the local Z of this point matters, because the probe line runs along Y and the Y
        ' value is replaced by the hit points. With GaugeLine1 40 and GaugeLine2 60, the eaves
        ' probe runs at Z 100 and the rail probe runs at Z 70.
        If IsEavesHanger Then
            SecondRail = EavesBeam
            RailSecondPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        Else
            SecondRail = Me.SideRails(m_RailCount + 1)
            RailSecondPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        End If

        'Get the PCR point position
        RailSecondPoint.TransformBy(csOffsetDistance.Matrix3d)
        TempAxis = New ASBaseLibrary.Axis
        ' The probe axis has the offset frame's Y direction and passes through the transformed
        ' probe point.
        TempAxis.Direction.setFrom(csOffsetDistance.YAxis)

        TempAxis.Origin.setFrom(RailSecondPoint)
        LineGarbleCheck = False

        PTPCROnGarbleLine = New DSCGEOMCOMLib.Point3d

        ' IntersectWithBeam reports success as a Boolean and writes the hit into
        ' PTPCROnGarbleLine, using the beams' final bodies.
        LineGarbleCheck = TempAxis.IntersectWithBeam(FirstRail, PTPCROnGarbleLine, eBodyContext.eFinal)

        If LineGarbleCheck = False Then Throw New ASBaseLibrary.CancelRuleException("No intersection point was found.")

        ' Despite its name, RailSecondPoint now holds the anchor on the near rail. It must be
        ' copied here, before the same output point is reused for the far support.
        RailSecondPoint.setFrom(PTPCROnGarbleLine)
        LineGarbleCheck = TempAxis.IntersectWithBeam(SecondRail, PTPCROnGarbleLine, eBodyContext.eFinal)

        If LineGarbleCheck = False Then Throw New ASBaseLibrary.CancelRuleException("No intersection point was found.")

        ' pt2 is the anchor on the far support, which is either a rail or the eaves beam.
        pt2.setFrom(PTPCROnGarbleLine)

        ' In the eaves case both anchors drop by half of GaugeLine2. With the numbers above they
        ' end at Z 70, the same height the rail case uses.
        If IsEavesHanger Then
            mVector.setFrom(csOffsetDistance.ZAxis)
            mVector.Normalize()
            mVector.Multiply(RailData.GaugeLine2 / -2)
            RailSecondPoint.Add(mVector)
            pt2.Add(mVector)
        End If


        'Check if we need to flush the PCRs 
        '=================================================================
        '' If the rail is PCR, make it flush to web. if not breap from web
        Flush1 = False
        ' Flush1 starts false and becomes true when the near-rail check fails. Flush2 starts true
        ' and becomes false in any eaves case or when the far-rail check passes. The checked
        ' height is Height - GaugeLine1 - GaugeLine2/2 - 3, so 200, 40 and 60 give 127.
        Flush2 = True
        'need to recheck flange shift before shorten the beam

        If Not CheckRailFlange(csOffsetDistance, FirstRail, pt2, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - SideRailWebAllowance, SideRailWebAllowance) Then Flush1 = True

        'need to recheck flange shift before shorten the beam
        If IsEavesHanger OrElse CheckRailFlange(csOffsetDistance, SecondRail, RailSecondPoint, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - SideRailWebAllowance, SideRailWebAllowance) Then
            Flush2 = False
        End If

        ' Bunkering stays off for every middle pair of rails; only the first and last pairs below
        ' can turn it on.
        BunkeringIsToCutBottomSide = False
        BunkeringIsToCutTopSide = False

        ' On the lowest pair, a flush near end turns the Bottom setting into bunkering. A
        ' non-flush near end removes Bottom from SideRailFlushWeb: Both becomes Top and Bottom
        ' becomes None. The field itself is overwritten, so the change carries over to later
        ' calls.
        If m_RailCount = 0 Then
            If Flush1 Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    BunkeringIsToCutBottomSide = True
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Top"
                ElseIf SideRailFlushWeb = "Bottom" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If


        ' On the last pair, a flush far end turns Top into bunkering and jumps past the downgrade,
        ' unless IsEavesBeam and SideRailSupportHanger are both set. Otherwise Top is removed:
        ' Both becomes Bottom and Top becomes None. This test uses the IsEavesBeam field, not the
        ' IsEavesHanger argument.
        If m_RailCount = (NumberOfRails - 2) Then
            If Flush2 Then
                'We do not need the end cleat if we do bunkering this end
                If IsEavesBeam AndAlso SideRailSupportHanger Then
                Else
                    If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                        BunkeringIsToCutTopSide = True
                    End If
                    GoTo Continue1
                End If
            End If

            If SideRailFlushWeb = "Both" Then
                SideRailFlushWeb = "Bottom"
            ElseIf SideRailFlushWeb = "Top" Then
                SideRailFlushWeb = "None"
            End If
        End If

Continue1:

        'Place PCR at Middle_Rail faces of rails

        PTPCR = New DSCGEOMCOMLib.Point3d
        PTPCROnGarbleLine = New DSCGEOMCOMLib.Point3d
        ' The near end cleat starts RailThickness along Y from the near anchor, with the thickness
        ' looked up for FirstRail and the manufacturer. It then shifts along Z by GaugeLine2/2 -
        ' BoltCSRotation, so 60 and 10 give 20.
        RailThickness = GetRailThickness(FirstRail, Me.ManufacturerName)
        PTPCR.setFrom(RailSecondPoint)
        mVector.setFrom(csOffsetDistance.YAxis)
        mVector.Normalize()
        mVector.Multiply(RailThickness)
        PTPCR.Add(mVector)

        mVector.setFrom(csOffsetDistance.XAxis)
        mVector.Normalize()
        mVector.Multiply(StrutData.Cleat.Offset)

        mVector.setFrom(csOffsetDistance.ZAxis)
        mVector.Normalize()
        mVector.Multiply(RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)

        PTPCR.Add(mVector)
        ' The cleat's second point lies Cleat.Lenght further along Z, so the cleat runs along the
        ' rail's depth.
        PTPCROnGarbleLine.setFrom(PTPCR)
        mVector.setFrom(csOffsetDistance.ZAxis)
        mVector.Normalize()
        mVector.Multiply(StrutData.Cleat.Lenght)
        PTPCROnGarbleLine.Add(mVector)
        'CS to draw the PCR and set bunkering 
        CSPCR = New DSCGEOMCOMLib.CS3d()
        CSPCR.setFrom(csOffsetDistance)
        ' A quarter turn about Y gives the cleat's orientation. The same frame is reused for the
        ' far cleat after the projection below.
        CSPCR.RotateCSAroundY(pi / 2)

        Dim ptbk1 As New DSCGEOMCOMLib.Point3d
        Dim ptbk2 As New DSCGEOMCOMLib.Point3d
        Dim ptbk3 As New DSCGEOMCOMLib.Point3d
        Dim ptbk4 As New DSCGEOMCOMLib.Point3d

        pts = New DSCGEOMCOMLib.Point3dArray
        ' Every notch in this method uses this role.
        SideRailRole = ASBaseLibrary.ConstructionHelpers.ConstructRole("Not_Visible", eClassType.BEAMCONTOURNOTCH)

        Dim bk As BeamContourNotch
        Dim bk2 As BeamContourNotch


        'Create the strut end cleat drawing
        m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount & m_RowCount, eClassType.STRAIGHTBEAM)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        If Flush1 Then
            ' Bottom bunkering lengthens the cleat by GaugeLine2 at its start. The start point
            ' moves down by GaugeLine2 and both points move 5 along Y. The start point is then
            ' raised back, so only the 5 along Y stays in PTPCR.
            If BunkeringIsToCutBottomSide Then
                mVector.setFrom(csOffsetDistance.ZAxis)
                mVector.Normalize()
                mVector.Multiply(-RailData.GaugeLine2)
                PTPCR.Add(mVector)
                mVector.setFrom(csOffsetDistance.YAxis)
                mVector.Normalize()
                mVector.Multiply(5)
                PTPCR.Add(mVector)
                PTPCROnGarbleLine.Add(mVector)
                t = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.HoleType, m_StrutEndCleatRole, PTPCR, PTPCROnGarbleLine, CSPCR)
                mVector.setFrom(csOffsetDistance.ZAxis)
                mVector.Normalize()
                mVector.Multiply(RailData.GaugeLine2)
                PTPCR.Add(mVector)
                ' The triangular notch is laid out in the new cleat's start frame, so t must exist
                ' first. Its corners are (0, y), (-50, y + 50) and (0, y + 50), where y =
                ' CSRotation + EndGap + Cleat.Rotation - 33.
                CSPCR.setFrom(t.getSysCSStart())
                ptbk1.Create(0, StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation + 22 - 5 - 50, 0)
                ptbk2.Create(-50, ptbk1.y + 50, 0)
                ptbk3.Create(0, ptbk2.y, 0)
                ptbk1.TransformBy(CSPCR.Matrix3d)
                ptbk2.TransformBy(CSPCR.Matrix3d)
                ptbk3.TransformBy(CSPCR.Matrix3d)

                pts = New DSCGEOMCOMLib.Point3dArray
                pts.Add(ptbk1)
                pts.Add(ptbk2)
                pts.Add(ptbk3)

                bk2 = t.addBeamContourNotch(SideRailRole, eBeamEnd.eBeamEndStart, pts, csOffsetDistance.XAxis)
                ResultObjects.Add(bk2)
            Else
                t = Me.ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_StrutEndCleatRole, PTPCR, PTPCROnGarbleLine, CSPCR)
            End If
            ' Both flush variants also get a rectangular notch, Cleat.Lenght - 38 long and 13
            ' wide. Its frame is the near anchor moved RailThickness along Y and GaugeLine2/2 -
            ' BoltCSRotation + Cleat.Lenght along Z, then turned about Y. The notch is applied at
            ' both beam ends.
            CSPCR.setFrom(csOffsetDistance)
            CSPCR.Origin = RailSecondPoint
            mVector.Create(0, RailThickness, RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation + StrutData.Cleat.Lenght)
            CSPCR.TranslateCS(mVector)
            CSPCR.RotateCSAroundY(pi / 2)

            ptbk1.Create(0, 0, 0)
            ptbk2.Create(StrutData.Cleat.Lenght - 38, 0, 0)
            ptbk3.Create(StrutData.Cleat.Lenght - 38, 13, 0)
            ptbk4.Create(0, 13, 0)
            ptbk1.TransformBy(CSPCR.Matrix3d)
            ptbk2.TransformBy(CSPCR.Matrix3d)
            ptbk3.TransformBy(CSPCR.Matrix3d)
            ptbk4.TransformBy(CSPCR.Matrix3d)

            pts = New DSCGEOMCOMLib.Point3dArray
            pts.Add(ptbk1)
            pts.Add(ptbk2)
            pts.Add(ptbk3)
            pts.Add(ptbk4)

            bk = t.addBeamContourNotch(SideRailRole, eBeamEnd.eBeamEndBoth, pts, CSPCR.ZAxis)
            ResultObjects.Add(bk)

        Else

            t = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                                StrutData.Cleat.SectionName, m_StrutEndCleatRole, PTPCR, PTPCROnGarbleLine, CSPCR)

        End If
        ' Every cleat variant gets the same end cleat attributes. ItemNumber is set only when a
        ' commodity text is given.
        t.SetBeamRefAxis(eProfRefAxis.eCentre)
        t.Material = EndCleatMaterial
        t.Coating = EndCleatCoating

        t.Denotation = EndCleatName
        t.Note = EndCleatOthers

        If EndCleatCommodity <> "" Then t.ItemNumber = EndCleatCommodity
        ResultObjects.Add(t)

        ' Projecting onto the plane through pt2, with Y as the normal, moves both cleat points to
        ' the far anchor while keeping their X and Z, so the far cleat mirrors the near one. The Y
        ' offsets added earlier, RailThickness and the bunkering 5, are dropped here.
        Dim Pl As New DSCGEOMCOMLib.plane
        Pl.CreateFromPointAndNormal(pt2, csOffsetDistance.YAxis)
        PTPCR.orthoProject(Pl)
        PTPCROnGarbleLine.orthoProject(Pl)

        CSPCR.setFrom(csOffsetDistance)
        ' At the eaves end, two ridge cleats hang 60 down along Z. They start from a point
        ' Cleat.Offset back on X from pt2 and Height - GaugeLine1 - GaugeLine2/2 -
        ' EavesBeamGaugeLine3 + 30 above it.
        If IsEavesHanger Then
            CSPCR.setFrom(csOffsetDistance)
            CSPCR.Origin = pt2
            mVector.Create(-StrutData.Cleat.Offset, 0, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - EavesBraceData.EavesBeamGaugeLine3 + 30)
            CSPCR.TranslateCS(mVector)
            CSPCR.RotateCSAroundY(pi / 2)
            CSPCR.RotateCSAroundX(pi / 2)
            PTPCR.setFrom(CSPCR.Origin)
            mVector.setFrom(csOffsetDistance.ZAxis)
            mVector.Normalize()
            mVector.Multiply(-60)
            PTPCROnGarbleLine.setFrom(PTPCR)
            PTPCROnGarbleLine.Add(mVector)

            ' Addition binds tighter than &, so m_RailCount 2 and m_RowCount 1 give "#5131".
            m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#51" & m_RailCount + 1 & m_RowCount, eClassType.STRAIGHTBEAM)
            ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
            FirstRidgeCleat = Me.ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_StrutEndCleatRole, PTPCR, PTPCROnGarbleLine, CSPCR)
            FirstRidgeCleat.SetBeamRefAxis(eProfRefAxis.eCentre3rd)
            FirstRidgeCleat.Material = EndCleatMaterial
            FirstRidgeCleat.Coating = EndCleatCoating

            FirstRidgeCleat.Denotation = EndCleatName
            FirstRidgeCleat.Note = EndCleatOthers

            If EndCleatCommodity <> "" Then FirstRidgeCleat.ItemNumber = EndCleatCommodity
            ResultObjects.Add(FirstRidgeCleat)

            ' Shifting both points by twice Cleat.Offset puts the second ridge cleat at +Offset,
            ' so an offset of 40 gives -40 and +40. Its points are passed in reverse order.
            mVector.setFrom(csOffsetDistance.XAxis)
            mVector.Normalize()
            mVector.Multiply(StrutData.Cleat.Offset * 2)
            PTPCR.Add(mVector)
            PTPCROnGarbleLine.Add(mVector)
            m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#52" & m_RailCount + 1 & m_RowCount, eClassType.STRAIGHTBEAM)
            ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
            SecondRidgeCleat = Me.ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_StrutEndCleatRole, PTPCROnGarbleLine, PTPCR, CSPCR)
            SecondRidgeCleat.SetBeamRefAxis(eProfRefAxis.eCentre3rd)
            SecondRidgeCleat.Material = EndCleatMaterial
            SecondRidgeCleat.Coating = EndCleatCoating

            SecondRidgeCleat.Denotation = EndCleatName
            SecondRidgeCleat.Note = EndCleatOthers

            If EndCleatCommodity <> "" Then SecondRidgeCleat.ItemNumber = EndCleatCommodity
            ResultObjects.Add(SecondRidgeCleat)
        Else
            ' The far cleat's role is keyed with the far rail's index, m_RailCount + 1.
            m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount + 1 & m_RowCount, eClassType.STRAIGHTBEAM)
            ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
            If Flush2 Then
                ' Top bunkering mirrors the bottom case: the lower point drops by GaugeLine2 and
                ' both points move 5 along -Y. The cleat is built from the upper point to the
                ' lower one, so the extension and the triangle notch, with its x corner at +50,
                ' sit at the cleat's end. Unlike the near end, PTPCR is not raised back.
                If BunkeringIsToCutTopSide Then
                    mVector.setFrom(csOffsetDistance.ZAxis)
                    mVector.Normalize()
                    mVector.Multiply(-RailData.GaugeLine2)
                    PTPCR.Add(mVector)
                    mVector.setFrom(csOffsetDistance.YAxis)
                    mVector.Normalize()
                    mVector.Multiply(-5)
                    PTPCR.Add(mVector)
                    PTPCROnGarbleLine.Add(mVector)
                    SecondCleat = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.HoleType, m_StrutEndCleatRole, PTPCROnGarbleLine, PTPCR, CSPCR)
                    CSPCR.setFrom(SecondCleat.getSysCSEnd())
                    ptbk1.Create(0, StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation + 22 - 5 - 50, 0)
                    ptbk2.Create(50, ptbk1.y + 50, 0)
                    ptbk3.Create(0, ptbk2.y, 0)
                    ptbk1.TransformBy(CSPCR.Matrix3d)
                    ptbk2.TransformBy(CSPCR.Matrix3d)
                    ptbk3.TransformBy(CSPCR.Matrix3d)
                    pts = New DSCGEOMCOMLib.Point3dArray
                    pts.Add(ptbk1)
                    pts.Add(ptbk2)
                    pts.Add(ptbk3)


                    bk2 = SecondCleat.addBeamContourNotch(SideRailRole, eBeamEnd.eBeamEndEnd, pts, csOffsetDistance.XAxis)
                    ResultObjects.Add(bk2)
                Else
                    SecondCleat = Me.ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_StrutEndCleatRole, PTPCROnGarbleLine, PTPCR, CSPCR)

                End If
                ' This rectangular notch matches the one at the near end but is measured from pt2,
                ' with no RailThickness term and a width of -13.
                CSPCR.setFrom(csOffsetDistance)
                CSPCR.Origin = pt2

                'CLeat changed a little due to packing this cleat
                mVector.Create(0, 0, StrutData.Cleat.Lenght + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                CSPCR.TranslateCS(mVector)
                CSPCR.RotateCSAroundY(pi / 2)

                ptbk1.Create(0, 0, 0)
                ptbk2.Create(StrutData.Cleat.Lenght - 38, 0, 0)
                ptbk3.Create(StrutData.Cleat.Lenght - 38, -13, 0)
                ptbk4.Create(0, -13, 0)
                ptbk1.TransformBy(CSPCR.Matrix3d)
                ptbk2.TransformBy(CSPCR.Matrix3d)
                ptbk3.TransformBy(CSPCR.Matrix3d)
                ptbk4.TransformBy(CSPCR.Matrix3d)

                pts = New DSCGEOMCOMLib.Point3dArray
                pts.Add(ptbk1)
                pts.Add(ptbk2)
                pts.Add(ptbk3)
                pts.Add(ptbk4)
                bk = SecondCleat.addBeamContourNotch(SideRailRole, eBeamEnd.eBeamEndBoth, pts, CSPCR.ZAxis)
                ResultObjects.Add(bk)

            Else

                SecondCleat = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                                    StrutData.Cleat.SectionName, m_StrutEndCleatRole, PTPCROnGarbleLine, PTPCR, CSPCR)
            End If
            SecondCleat.SetBeamRefAxis(eProfRefAxis.eCentre)
            SecondCleat.Material = EndCleatMaterial
            SecondCleat.Coating = EndCleatCoating

            SecondCleat.Denotation = EndCleatName
            SecondCleat.Note = EndCleatOthers

            If EndCleatCommodity <> "" Then SecondCleat.ItemNumber = EndCleatCommodity
            ResultObjects.Add(SecondCleat)
        End If

        ' The strut runs between the two anchors raised along Z by Height - GaugeLine1 -
        ' GaugeLine2/2. Because the anchors sit at GaugeLine1 + GaugeLine2/2, the strut lies at
        ' local Z equal to Height; for example, 70 + 130 = 200.
        PTPCR.setFrom(RailSecondPoint)
        PTPCROnGarbleLine.setFrom(pt2)
        mVector.setFrom(csOffsetDistance.ZAxis)
        mVector.Normalize()
        mVector.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
        PTPCR.Add(mVector)
        PTPCROnGarbleLine.Add(mVector)
        'Load the cs
        CSPCR.setFrom(csOffsetDistance)
        CSPCR.RotateCSAroundZ(pi / 2)
        CSPCR.RotateCSAroundX(-pi / 2)

        Dim FirstPCR As StraightBeam

        ' The strut's role uses the "#13" tag with the near rail and row indices.
        m_PCRRole = ConstructRole(PCRModelRoleName & "#13" & m_RailCount & m_RowCount, eClassType.STRAIGHTBEAM)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_PCRRole)
        ' The start point is on the far support and the end point is on the near rail. So the end
        ' cut below follows Flush1, and the start cut follows Flush2 or the eaves case.
        FirstPCR = Me.ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_PCRRole, PTPCROnGarbleLine, PTPCR, CSPCR)
        FirstPCR.SetBeamRefAxis(eProfRefAxis.eCentre)

        FirstPCR.Material = PCRMaterial
        FirstPCR.Coating = PCRCoating


        FirstPCR.Denotation = PCRName
        FirstPCR.Note = PCROthers

        If PCRCommodity <> "" Then FirstPCR.ItemNumber = PCRCommodity

        ' Only the strut is marked as a main part, with its prefix and lot or phase.
        FirstPCR.IsMainPart = True
        FirstPCR.MainPartPrefix = PCRPrefix
        FirstPCR.Assembly = LotOrPhase

        ResultObjects.Add(FirstPCR) 'Insert the PCR to the result container

        ' The end is cut at a plane normal to Y, offset from the end point by RailThickness +
        ' EndGap + CSRotation when flush, otherwise by RailThickness + 2 * EndGap. With 2, 5 and
        ' 10 that gives 17 or 12.
        mVector.setFrom(csOffsetDistance.YAxis)
        mVector.Normalize()

        If Flush1 Then
            mVector.Multiply(RailThickness + StrutData.EndGap + StrutData.CSRotation)
        Else
            mVector.Multiply(RailThickness + StrutData.EndGap * 2)
        End If


        ptOrig.setFrom(FirstPCR.EndPoint)
        ptOrig.Add(mVector)


        Pl.CreateFromPointAndNormal(ptOrig, csOffsetDistance.YAxis)
        'Shorten the PCR from the end
        Dim PCRShortening As BeamShortening
        PCRShortening = FirstPCR.addBeamShortening(eBeamEnd.eBeamEndEnd, Pl)
        ResultObjects.Add(PCRShortening)


        ' The start cut steps back along -Y with no rail thickness term. The step is
        ' Cleat.Rotation in the eaves case, EndGap + CSRotation when flush, otherwise 2 * EndGap;
        ' with EndGap 5 and CSRotation 10 that gives 15 or 10.
        mVector.setFrom(csOffsetDistance.YAxis)
        mVector.Normalize()
        If IsEavesHanger Then
            mVector.Multiply(-StrutData.Cleat.Rotation)
        ElseIf Flush2 Then
            mVector.Multiply((StrutData.EndGap + StrutData.CSRotation) * -1)
        Else
            mVector.Multiply(StrutData.EndGap * 2 * -1)
        End If


        ptOrig.setFrom(FirstPCR.StartPoint)
        ptOrig.Add(mVector)


        Pl.CreateFromPointAndNormal(ptOrig, csOffsetDistance.YAxis)
        'Shorten the PCR from the start

        PCRShortening = FirstPCR.addBeamShortening(eBeamEnd.eBeamEndStart, Pl)
        ' Each cut is a separate result object, so both cuts are added to ResultObjects.
        ResultObjects.Add(PCRShortening)

        'Create the object array for the bolts
        ObjetcArray = Me.ThisJoint.CreateObjectsArray
        ' The near rail bolt always takes the near cleat. The near rail is added to the array only
        ' when a new bolt is made.
        ObjetcArray.Add(t)

        Dim NumberOfBoltsYByRow As Integer
        NumberOfBoltsYByRow = StrutData.NumberOfBolts_Y

        ' The bolt frame is the near anchor raised by half of GaugeLine2 along Z and turned a
        ' quarter about X.
        CSPCR.setFrom(csOffsetDistance)
        mVector.setFrom(csOffsetDistance.ZAxis)
        mVector.Normalize()
        mVector.Multiply(RailData.GaugeLine2 / 2)
        ptOrig.setFrom(RailSecondPoint)
        ptOrig.Add(mVector)
        CSPCR.Origin = ptOrig

        CSPCR.RotateCSAroundX(pi / 2)
        ptOrig.setFrom(CSPCR.Origin)
        ptOrig.TransformBy(Me.SystemCS.Matrix3d.Inverse)

        Dim ptAxialRailGable As New DSCGEOMCOMLib.Point3d

        'Get The StrutFixingid location
        If Not m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then ptAxialRailGable.setFrom(CType(m_StrutFixingBolts(m_RowCount,
                                                                                                                              m_RailCount), Bolt).cs.Origin)
        ptAxialRailGable.TransformBy(Me.SystemCS.Matrix3d.Inverse)


        'Create shared bolts only when the bolts does not exists near by
        'OR the IsBoltsNearBy and array of bolts enables options is not checked
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing _
            OrElse (Not IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_RailCount), RailSecondPoint, RailData.GaugeLine2)) Then

            ' A bolt is made only when m_StrutFixingBolts holds none for this row and rail, or
            ' when IsBoltsNearBy rejects the stored one within GaugeLine2 of the near anchor. With
            ' bottom bunkering, the frame shifts by -GaugeLine2/2 along its Y and the grid is
            ' forced to two rows GaugeLine2 apart. These bolts use the CSK role and type, and
            ' their holes in the near rail become countersunk after connecting.
            If BunkeringIsToCutBottomSide Then
                'Changed the end cleat to CSK bolts

                'endcleat setfrom cs
                mVector.Create(0, RailData.GaugeLine2 / -2, 0)
                CSPCR.TranslateCS(mVector)

                'Create graphical containers if we do not found it?
                NumberOfBoltsYByRow = 2
                EndBolt2 = Me.ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole,
                                                             BoltsGrade,
                                                            "CSK",
                                                             StrutData.HolesPitch_X, RailData.GaugeLine2,
                             StrutData.NumberOfBolts_X,
                             NumberOfBoltsYByRow, StrutData.BoltDiameter, CSPCR)
                EndBolt2.AssemblyLocation = eAssembleLocation.eShop
                EndBolt2.BoltSet = BoltsAssembly
                EndBolt2.SetHoleTolerance(2, True)
                ' Storing the new bolt in the cache lets a later call for the same row and rail
                ' reuse it.
                m_StrutFixingBolts(m_RowCount, m_RailCount) = EndBolt2
                ObjetcArray.Add(FirstRail)

                EndBolt2.Connect(ObjetcArray, eAssembleLocation.eShop)
                ResultObjects.Add(EndBolt2)
                CreateASObjects.ChangeBoltHolesToCSK(EndBolt2, FirstRail, Me.ThisJoint)
            Else
                ' The plain grid is NumberOfBolts_X by NumberOfBolts_Y, pitched HolesPitch_X and
                ' GaugeLine2.
                EndBolt2 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType,
                     StrutData.HolesPitch_X, RailData.GaugeLine2,
                             StrutData.NumberOfBolts_X,
                             NumberOfBoltsYByRow, StrutData.BoltDiameter, CSPCR)
                EndBolt2.AssemblyLocation = eAssembleLocation.eShop
                EndBolt2.BoltSet = BoltsAssembly
                EndBolt2.SetHoleTolerance(2, True)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = EndBolt2
                ObjetcArray.Add(FirstRail)

                EndBolt2.Connect(ObjetcArray, eAssembleLocation.eShop)
                ResultObjects.Add(EndBolt2)
            End If
        Else
            ' When reused, the stored bolt only gains the new cleat and is not added to
            ' ResultObjects again.
            EndBolt2 = m_StrutFixingBolts(m_RowCount, m_RailCount)

            EndBolt2.Connect(ObjetcArray, eAssembleLocation.eShop)
        End If


        ' The far rail bolt is skipped in the eaves case. It is always newly made and stored at
        ' m_RailCount + 1, so a call one rail higher finds it in the cache.
        If Not IsEavesHanger Then
            CSPCR.setFrom(csOffsetDistance)
            mVector.setFrom(csOffsetDistance.ZAxis)
            mVector.Normalize()
            mVector.Multiply(RailData.GaugeLine2 / 2)
            ptOrig.setFrom(pt2)
            ptOrig.Add(mVector)
            CSPCR.Origin = ptOrig
            NumberOfBoltsYByRow = StrutData.NumberOfBolts_Y

            ' Top bunkering turns the frame about X the opposite way from the bottom case and
            ' shifts it +GaugeLine2/2. It again makes two CSK rows, and their holes in the far
            ' rail become countersunk.
            If BunkeringIsToCutTopSide Then

                'Changed end cleats to CSK 
                CSPCR.RotateCSAroundX(-pi / 2)
                'endcleat setfrom cs
                mVector.Create(0, RailData.GaugeLine2 / 2, 0)
                CSPCR.TranslateCS(mVector)

                'Create graphical containers if we do not found it?
                NumberOfBoltsYByRow = 2
                EndBolt1 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_CSKBoltRole, BoltsGrade, "CSK", StrutData.HolesPitch_X, RailData.GaugeLine2,
                    StrutData.NumberOfBolts_X,
                    NumberOfBoltsYByRow, StrutData.BoltDiameter, CSPCR)
                EndBolt1.AssemblyLocation = eAssembleLocation.eShop
                EndBolt1.BoltSet = BoltsAssembly
                EndBolt1.SetHoleTolerance(2, True)

                ObjetcArray = Me.ThisJoint.CreateObjectsArray
                ObjetcArray.Add(SecondCleat)
                ObjetcArray.Add(SecondRail)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = EndBolt1
                EndBolt1.Connect(ObjetcArray, eAssembleLocation.eShop)
                ResultObjects.Add(EndBolt1)
                CreateASObjects.ChangeBoltHolesToCSK(EndBolt1, SecondRail, Me.ThisJoint)
            Else
                CSPCR.RotateCSAroundX(pi / 2)

                'Create graphical containers if we do not found it?
                EndBolt1 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType,
                        StrutData.HolesPitch_X, RailData.GaugeLine2,
                             StrutData.NumberOfBolts_X, NumberOfBoltsYByRow,
                             StrutData.BoltDiameter, CSPCR)
                EndBolt1.AssemblyLocation = eAssembleLocation.eShop
                EndBolt1.BoltSet = BoltsAssembly
                EndBolt1.SetHoleTolerance(2, True)

                ObjetcArray = Me.ThisJoint.CreateObjectsArray
                ObjetcArray.Add(SecondCleat)
                ObjetcArray.Add(SecondRail)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = EndBolt1
                EndBolt1.Connect(ObjetcArray, eAssembleLocation.eShop)
                ResultObjects.Add(EndBolt1)

            End If
        End If

        'Place Start cleat bolts
        CSPCR.setFrom(csOffsetDistance)
        CSPCR.Origin = RailSecondPoint
        If Flush1 Then
            mVector.Create(-StrutData.Cleat.Offset, RailThickness + StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation,
                           StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        Else
            mVector.Create(-StrutData.Cleat.Offset, RailThickness + StrutData.EndGap * 2 + StrutData.Cleat.Rotation,
                           StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        End If

        CSPCR.TranslateCS(mVector)
        CSPCR.RotateCSAroundY(-pi / 2)

        EndBolt1 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CSPCR)
        ' FactoryAssembledVRCleats moves these cleat bolts to site assembly, otherwise they are
        ' shop-assembled. Connect always uses the same location as AssemblyLocation.
        If FactoryAssembledVRCleats Then
            EndBolt1.AssemblyLocation = eAssembleLocation.eSite
        Else
            EndBolt1.AssemblyLocation = eAssembleLocation.eShop
        End If
        EndBolt1.BoltSet = BoltsAssembly
        EndBolt1.SetHoleTolerance(2, True)
        ObjetcArray = Me.ThisJoint.CreateObjectsArray
        ObjetcArray.Add(t)
        ObjetcArray.Add(FirstPCR)
        If FactoryAssembledVRCleats Then
            EndBolt1.Connect(ObjetcArray, eAssembleLocation.eSite)
        Else
            EndBolt1.Connect(ObjetcArray, eAssembleLocation.eShop)
        End If

        ResultObjects.Add(EndBolt1)

        CSPCR.setFrom(csOffsetDistance)
        CSPCR.Origin = RailSecondPoint
        If Flush1 Then
            mVector.Create(StrutData.Cleat.Offset, RailThickness + StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation,
                           StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        Else
            mVector.Create(StrutData.Cleat.Offset, RailThickness + StrutData.EndGap * 2 + StrutData.Cleat.Rotation,
                           StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        End If
        CSPCR.TranslateCS(mVector)
        CSPCR.RotateCSAroundY(pi / 2)
        EndBolt1 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CSPCR)

        If FactoryAssembledVRCleats Then
            EndBolt1.AssemblyLocation = eAssembleLocation.eSite
        Else
            EndBolt1.AssemblyLocation = eAssembleLocation.eShop
        End If
        EndBolt1.BoltSet = BoltsAssembly
        EndBolt1.SetHoleTolerance(2, True)
        ObjetcArray = Me.ThisJoint.CreateObjectsArray
        ObjetcArray.Add(t)
        ObjetcArray.Add(FirstPCR)
        If FactoryAssembledVRCleats Then
            EndBolt1.Connect(ObjetcArray, eAssembleLocation.eSite)
        Else
            EndBolt1.Connect(ObjetcArray, eAssembleLocation.eShop)
        End If
        ResultObjects.Add(EndBolt1)


        ' For the eaves beam, each ridge cleat gets a 2 x 1 bolt group pitched 50. The first is at
        ' X -(Offset + 53), and the second is shifted by twice that to +(Offset + 53), so an
        ' offset of 40 gives -93 and +93. The turn about X leaves X unchanged.
        If IsEavesHanger Then
            CSPCR.setFrom(csOffsetDistance)
            CSPCR.Origin = pt2
            '25 for the bracket in the web of the strut
            mVector.Create(-StrutData.Cleat.Offset - 28 - 25, 0, RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2) / 2 - EavesBraceData.EavesBeamGaugeLine3)
            CSPCR.TranslateCS(mVector)
            CSPCR.RotateCSAroundX(-pi / 2)
            Dim EndBolt11 As Bolt
            EndBolt11 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType, 50, 0, 2, 1, StrutData.BoltDiameter, CSPCR)
            EndBolt11.AssemblyLocation = eAssembleLocation.eShop
            EndBolt11.BoltSet = BoltsAssembly
            EndBolt11.SetHoleTolerance(2, True)
            ObjetcArray = Me.ThisJoint.CreateObjectsArray
            ObjetcArray.Add(FirstRidgeCleat)
            ObjetcArray.Add(SecondRail)
            EndBolt11.Connect(ObjetcArray, eAssembleLocation.eShop)
            ResultObjects.Add(EndBolt11)
            mVector.Create((StrutData.Cleat.Offset + 28 + 25) * 2, 0, 0)
            CSPCR.TranslateCS(mVector)
            Dim EndBolt21 As Bolt
            EndBolt21 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType, 50, 0, 2, 1, StrutData.BoltDiameter, CSPCR)
            EndBolt21.AssemblyLocation = eAssembleLocation.eShop
            EndBolt21.BoltSet = BoltsAssembly
            EndBolt21.SetHoleTolerance(2, True)
            ObjetcArray = Me.ThisJoint.CreateObjectsArray
            ObjetcArray.Add(SecondRidgeCleat)
            ObjetcArray.Add(SecondRail)
            EndBolt21.Connect(ObjetcArray, eAssembleLocation.eShop)
            ResultObjects.Add(EndBolt21)


            'Yellow part bolt
            CSPCR.setFrom(csOffsetDistance)
            ' The ridge-cleat-to-strut bolts sit 60 along -Y from pt2, starting at X -Offset. The
            ' second bolt is reached by turning back, moving 2 * Offset on X and turning again, so
            ' it ends at +Offset and a half turn from the first.
            CSPCR.Origin = pt2
            'endcleat setfrom cs
            mVector.Create(-StrutData.Cleat.Offset, -60, RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2) / 2 - EavesBraceData.EavesBeamGaugeLine3)
            CSPCR.TranslateCS(mVector)
            CSPCR.RotateCSAroundY(-pi / 2)

            Dim EndBolt12 As Bolt
            EndBolt12 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CSPCR)
            ' These two bolts are always site-assembled, whatever FactoryAssembledVRCleats is set
            ' to.
            EndBolt12.AssemblyLocation = eAssembleLocation.eSite

            EndBolt12.BoltSet = BoltsAssembly
            EndBolt12.SetHoleTolerance(2, True)
            ObjetcArray = Me.ThisJoint.CreateObjectsArray
            ObjetcArray.Add(FirstRidgeCleat)
            ObjetcArray.Add(FirstPCR)
            EndBolt12.Connect(ObjetcArray, eAssembleLocation.eSite)
            ResultObjects.Add(EndBolt12)


            CSPCR.RotateCSAroundY(pi / 2)
            mVector.Create(StrutData.Cleat.Offset * 2, 0, 0)
            CSPCR.TranslateCS(mVector)
            CSPCR.RotateCSAroundY(pi / 2)
            Dim EndBolt22 As Bolt

            EndBolt22 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CSPCR)
            EndBolt22.AssemblyLocation = eAssembleLocation.eSite

            EndBolt22.BoltSet = BoltsAssembly
            EndBolt22.SetHoleTolerance(2, True)
            ObjetcArray = Me.ThisJoint.CreateObjectsArray
            ObjetcArray.Add(SecondRidgeCleat)
            ObjetcArray.Add(FirstPCR)
            EndBolt22.Connect(ObjetcArray, eAssembleLocation.eSite)
            ResultObjects.Add(EndBolt22)

            ' Their holes in the ridge cleats become slots along X, 60 + diameter + 2 long; for
            ' example, a diameter of 12 gives 74.
            Dim HoleDef As BoltHoleDefinition

            HoleDef = Me.ThisJoint.CreateBoltHoleParameter
            HoleDef.HoleType = eHoleType.eSlotHole
            HoleDef.HoleDirection = eAxisDirection.eXAxis
            HoleDef.HoleSlotLength = 60 + StrutData.BoltDiameter + 2

            EndBolt12.ChangeHole(FirstRidgeCleat, HoleDef)
            EndBolt22.ChangeHole(SecondRidgeCleat, HoleDef)

        Else
            ' The far cleat-to-strut bolts mirror the near pair from pt2, with negative Y offsets
            ' and no RailThickness term. Flush2 chooses the offsets, and each exceeds the start
            ' cut's offset by Cleat.Rotation.
            CSPCR.setFrom(csOffsetDistance)
            CSPCR.Origin = pt2
            If Flush2 Then
                mVector.Create(-StrutData.Cleat.Offset, -StrutData.CSRotation - StrutData.EndGap - StrutData.Cleat.Rotation,
                               StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
            Else
                mVector.Create(-StrutData.Cleat.Offset, -StrutData.EndGap * 2 - StrutData.Cleat.Rotation,
                               StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
            End If
            CSPCR.TranslateCS(mVector)
            CSPCR.RotateCSAroundY(-pi / 2)
            Dim EndBolt10 As Bolt
            EndBolt10 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CSPCR)

            If FactoryAssembledVRCleats Then
                EndBolt10.AssemblyLocation = eAssembleLocation.eSite
            Else
                EndBolt10.AssemblyLocation = eAssembleLocation.eShop
            End If
            EndBolt10.BoltSet = BoltsAssembly
            EndBolt10.SetHoleTolerance(2, True)
            ObjetcArray = Me.ThisJoint.CreateObjectsArray
            ObjetcArray.Add(SecondCleat)

            ObjetcArray.Add(FirstPCR)
            If FactoryAssembledVRCleats Then
                EndBolt10.Connect(ObjetcArray, eAssembleLocation.eSite)
            Else
                EndBolt10.Connect(ObjetcArray, eAssembleLocation.eShop)
            End If
            ResultObjects.Add(EndBolt10)

            CSPCR.setFrom(csOffsetDistance)
            CSPCR.Origin = pt2
            If Flush2 Then
                mVector.Create(StrutData.Cleat.Offset, -StrutData.CSRotation - StrutData.EndGap - StrutData.Cleat.Rotation,
                               StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
            Else
                mVector.Create(StrutData.Cleat.Offset, -StrutData.EndGap * 2 - StrutData.Cleat.Rotation,
                               StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
            End If
            CSPCR.TranslateCS(mVector)
            CSPCR.RotateCSAroundY(pi / 2)
            Dim EndBolt20 As Bolt
            EndBolt20 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CSPCR)

            If FactoryAssembledVRCleats Then
                EndBolt20.AssemblyLocation = eAssembleLocation.eSite
            Else
                EndBolt20.AssemblyLocation = eAssembleLocation.eShop
            End If
            EndBolt20.BoltSet = BoltsAssembly
            EndBolt20.SetHoleTolerance(2, True)
            ObjetcArray = Me.ThisJoint.CreateObjectsArray
            ObjetcArray.Add(SecondCleat)

            ObjetcArray.Add(FirstPCR)
            If FactoryAssembledVRCleats Then
                EndBolt20.Connect(ObjetcArray, eAssembleLocation.eSite)
            Else
                EndBolt20.Connect(ObjetcArray, eAssembleLocation.eShop)
            End If
            ResultObjects.Add(EndBolt20)


        End If

    End Sub

End Class
