' Builds one heavy-duty strut between the side rail at index m_RailCount and the rail above it, at
' a distance SettingOut along the system X axis. A line along the local Y axis is intersected with
' both rails. CheckRailFlange and SideRailFlushWeb then decide whether countersunk bolts and small
' shifts are needed at the first and last bay. Two end cleats, the strut between them with its end
' cuts, a weld tying the three parts, bolt groups to each rail and matching hole patterns are then
' created and added to ResultObjects. Bolt groups are kept in m_StrutFixingBolts by row and rail,
' so a group stored at slot m_RailCount + 1 here can be picked up by the call for the next rail.
Imports DSCGEOMCOMLib.CS3dClass
Imports DSCGEOMCOMLib.planeClass
Imports System.Windows.Forms
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.Temp_Variables
Imports ASBaseLibrary
Imports ASBaseLibrary.CreateASObjects

Imports AstSTEELAUTOMATIONLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "Create ultra side HDS strut"
    ''' <summary>
    ''' SettingOut is the distance along the SystemCS X axis, and StrutData supplies the cleat,
    ''' strut section, offsets, gaps and bolt layout; the rail pair and row come from the fields
    ''' m_RailCount and m_RowCount.
    ''' </summary>
    Private Sub CreateUltraSideHDSStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut)

        Dim CS As New DSCGEOMCOMLib.CS3d
        Dim oPlane As DSCGEOMCOMLib.plane
        Dim onPoint As New DSCGEOMCOMLib.Point3d
        Dim oVector As New DSCGEOMCOMLib.Vector3d

        ' The working frame is SystemCS moved SettingOut along its own X axis, e.g. SettingOut
        ' 1500 puts the origin 1500 along X; every later point is built from this frame.
        CS.setFrom(SystemCS)
        oVector.setFrom(CS.XAxis)
        oVector.Normalize()
        oVector.Multiply(SettingOut)
        onPoint.setFrom(CS.Origin)
        onPoint.Add(oVector)
        CS.Origin = onPoint

        Dim onPoint2 As New DSCGEOMCOMLib.Point3d
        Dim RailFlangeIntersect As New DSCGEOMCOMLib.Point3d
        Dim [boolean] As Boolean
        Dim oAxis As Axis
        Dim IntersectPoint As DSCGEOMCOMLib.Point3d
        Dim objectArray As AstObjectsArr
        Dim iStrutFixingBoltLeft As Bolt
        Dim oHole As Hole
        Dim iStrutFixingBoltRight As Bolt
        Dim oSideRail As AstSTEELAUTOMATIONLib.IAstObject
        Dim m_SectionB As Double = 0
        ' SideRails must hold an entry at m_RailCount + 1, since the strut always spans from one
        ' rail to the next.
        Dim gblRailProfileFlange As StraightBeam = SideRails(m_RailCount)
        Dim gblNextRailProfile As StraightBeam = SideRails(m_RailCount + 1)

        'Find the intersection with both rails
        onPoint2.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        ' The start point is given in local coordinates and moved to model space here; Z =
        ' GaugeLine1 + GaugeLine2 / 2, e.g. 60 + 50 / 2 = 85, and Y lies far down the axis so the
        ' line reaches both rails.
        onPoint2.TransformBy(CS.Matrix3d)
        oAxis = New Axis
        oAxis.Direction.setFrom(CS.YAxis)
        oAxis.Origin.setFrom(onPoint2)
        [boolean] = False
        IntersectPoint = New DSCGEOMCOMLib.Point3d
        ' IntersectWithBeam writes into IntersectPoint, so the lower rail's hit is copied into
        ' onPoint2 before the same point object is reused for the upper rail; a miss on either
        ' rail throws CancelRuleException.
        [boolean] = oAxis.IntersectWithBeam(gblRailProfileFlange, IntersectPoint, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False)
        If Not [boolean] Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        onPoint2.setFrom(IntersectPoint)
        [boolean] = oAxis.IntersectWithBeam(gblNextRailProfile, IntersectPoint, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False)
        If Not [boolean] Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        RailFlangeIntersect.setFrom(IntersectPoint)

        Dim IsRailFlange1UpperIntersected As Boolean = False
        Dim IsRailFlange2UpperIntersected As Boolean = True
        ' The probe depth is Height - GaugeLine1 - GaugeLine2 / 2 - 3, e.g. 200 - 60 - 25 - 3 =
        ' 112. The two flags start opposite, so each ends True exactly when its CheckRailFlange
        ' call returns False.
        If Not CheckRailFlange(CS, gblRailProfileFlange, RailFlangeIntersect, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) Then
            IsRailFlange1UpperIntersected = True
        End If
        If CheckRailFlange(CS, gblNextRailProfile, onPoint2, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) Then
            IsRailFlange2UpperIntersected = False
        End If

        ' For the first bay, the lower end point is moved 5 along +Y when the first flag is set
        ' and the bottom web is flush. Otherwise SideRailFlushWeb is downgraded (Both to Top,
        ' Bottom to None), and the rest of this method sees the new value.
        If m_RailCount = 0 Then
            If IsRailFlange1UpperIntersected Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    oVector.setFrom(CS.YAxis)
                    oVector.Normalize()
                    oVector.Multiply(5)
                    onPoint2.Add(oVector)
                End If
            ElseIf SideRailFlushWeb = "Both" Then
                SideRailFlushWeb = "Top"
            ElseIf SideRailFlushWeb = "Bottom" Then
                SideRailFlushWeb = "None"
            End If
        End If

        ' For the last bay, the upper end point is moved 5 along -Y, unless it is an eaves beam
        ' with a support hanger. Otherwise the top part of SideRailFlushWeb is dropped (Both to
        ' Bottom, Top to None); when NumberOfRails is 2, both this block and the one above run.
        If m_RailCount = NumberOfRails - 2 Then
            If IsRailFlange2UpperIntersected AndAlso (Not IsEavesBeam OrElse Not SideRailSupportHanger) Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    oVector.setFrom(CS.YAxis)
                    oVector.Normalize()
                    oVector.Multiply(-5)
                    RailFlangeIntersect.Add(oVector)
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Bottom"
                ElseIf SideRailFlushWeb = "Top" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If

        Dim oPoint2 As New DSCGEOMCOMLib.Point3d
        Dim EndCleatEndPoint As New DSCGEOMCOMLib.Point3d
        'getting rail profile Thickness
        Dim m_FlangeThickness As Double
        ' The rail thickness offsets the lower cleat off the rail face and later sets the strut's
        ' lower end cut.
        m_FlangeThickness = GetRailThickness(gblRailProfileFlange, ManufacturerName)

        ' The lower cleat end is the lower hit plus rail thickness along Y, Cleat.Offset along X
        ' and half the cleat length along Z.
        oPoint2.setFrom(onPoint2)
        oVector.setFrom(CS.YAxis)
        oVector.Normalize()
        oVector.Multiply(m_FlangeThickness)
        oPoint2.Add(oVector)
        oVector.setFrom(CS.XAxis)
        oVector.Normalize()
        oVector.Multiply(StrutData.Cleat.Offset)
        oPoint2.Add(oVector)
        oVector.setFrom(CS.ZAxis)
        oVector.Normalize()
        oVector.Multiply(StrutData.Cleat.Lenght / 2)
        oPoint2.Add(oVector)

        EndCleatEndPoint.setFrom(oPoint2)
        ' Multiplying the half-length Z vector by -2 gives the other end, so the cleat is centred
        ' on the hit's Z, e.g. Lenght 100 spans +50 to -50.
        oVector.Multiply(-2)
        EndCleatEndPoint.Add(oVector)

        Dim oCs2 As New DSCGEOMCOMLib.CS3d
        oCs2.setFrom(CS)
        ' The cleat profile is oriented by turning the frame 90 degrees about Y and then -90
        ' degrees about X.
        oCs2.RotateCSAroundY(90 * (Math.PI / 180))
        oCs2.RotateCSAroundX(-90 * (Math.PI / 180))

        ' The role name is built from EndCleatModelRoleName, "#5", the rail index and the row
        ' index; the upper cleat below uses m_RailCount + 1 instead.
        m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount & m_RowCount,
                        eClassType.CLASS_STRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        Dim objEndCleat As StraightBeam = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                        StrutData.Cleat.SectionName,
                                        m_StrutEndCleatRole,
                                        EndCleatEndPoint,
                                        oPoint2,
                                        oCs2)
        objEndCleat.SetBeamRefAxis(eProfRefAxis.AboveTopLeft)
        objEndCleat.Material = EndCleatMaterial
        objEndCleat.Coating = EndCleatCoating
        objEndCleat.Denotation = EndCleatName
        objEndCleat.Note = EndCleatOthers
        If EndCleatCommodity <> "" Then objEndCleat.ItemNumber = EndCleatCommodity
        ResultObjects.Add(objEndCleat)

        oPlane = New DSCGEOMCOMLib.plane
        oPlane.CreateFromPointAndNormal(RailFlangeIntersect, CS.YAxis)
        ' Both cleat end points are projected onto the plane through the upper hit normal to Y.
        ' The upper cleat keeps the lower cleat's X and Z extent but gets no rail-thickness
        ' offset.
        oPoint2.orthoProject(oPlane)
        EndCleatEndPoint.orthoProject(oPlane)

        oCs2.setFrom(CS)

        m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#5" & (m_RailCount + 1) & m_RowCount,
                        eClassType.CLASS_STRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        ' The upper cleat is built from the reset frame turned -90 degrees about Z, and its start
        ' and end points are swapped relative to the lower cleat.
        oCs2.RotateCSAroundZ(-90 * (Math.PI / 180))
        Dim objEndCleat2 As StraightBeam = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                        StrutData.Cleat.SectionName,
                                        m_StrutEndCleatRole,
                                        oPoint2,
                                        EndCleatEndPoint,
                                        oCs2)
        objEndCleat2.SetBeamRefAxis(eProfRefAxis.AboveTopLeft)
        objEndCleat2.Material = EndCleatMaterial
        objEndCleat2.Coating = EndCleatCoating
        objEndCleat2.Denotation = EndCleatName
        objEndCleat2.Note = EndCleatOthers
        If EndCleatCommodity <> "" Then objEndCleat2.ItemNumber = EndCleatCommodity
        ResultObjects.Add(objEndCleat2)

        If (m_RailCount = NumberOfRails - 2) Then
            ' In the last bay the upper cleat is kept per row in m_EavesHangerUnderCleats for use
            ' outside this method.
            m_EavesHangerUnderCleats(m_RowCount) = objEndCleat2
        End If
        'Create HeavyDuty strut 
        'Section B of end cleat is taken from section Dimension
        m_SectionB = objEndCleat.getProfType.getGeometricalData(eProfCommonData.PROF_SECTIONDIMENSION)

        oPoint2.setFrom(onPoint2)
        oVector.setFrom(CS.XAxis)
        oVector.Normalize()
        ' The strut is shifted along X by Cleat.Offset minus the cleat's section dimension, e.g.
        ' 40 - 60 = -20, so it sits beside the cleat rather than on it.
        oVector.Multiply(StrutData.Cleat.Offset - m_SectionB)
        oPoint2.Add(oVector)
        ' The strut end points lie at the lower and upper hits, both given the same X shift and a
        ' Z shift of StrutData.Offset.
        EndCleatEndPoint.setFrom(RailFlangeIntersect)
        EndCleatEndPoint.Add(oVector)
        oVector.setFrom(CS.ZAxis)
        oVector.Normalize()
        oVector.Multiply(StrutData.Offset)
        oPoint2.Add(oVector)
        EndCleatEndPoint.Add(oVector)

        oCs2.setFrom(CS)
        oCs2.RotateCSAroundZ(90 * (Math.PI / 180))
        ' InStr with CompareMethod.Text ignores case; section names containing "145" get an extra
        ' -90 degree turn about X.
        If InStr(StrutData.SectionName, "145", CompareMethod.Text) > 0 Then
            oCs2.RotateCSAroundX(-(Math.PI / 2))
        End If

        m_SRSRole = ConstructRole(SRSModelRoleName & "#10" & m_RailCount & m_RowCount,
                                    eClassType.CLASS_STRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_SRSRole)
        ' The strut starts at the upper point and ends at the lower one, which decides which end
        ' each shortening below acts on.
        Dim oStrut As StraightBeam = Me.ThisJoint.CreateStraightBeam(StrutData.ClassName,
                                                    StrutData.SectionName,
                                                    m_SRSRole,
                                                     CType(EndCleatEndPoint, AstSTEELAUTOMATIONLib.IPoint3d),
                                                     CType(oPoint2, AstSTEELAUTOMATIONLib.IPoint3d),
                                                    oCs2)


        oStrut.SetBeamRefAxis(StrutData.PointRefFactor)
        oStrut.Material = HeavyDutyStrutMaterial
        oStrut.Coating = HeavyDutyStrutCoating
        oStrut.Denotation = HeavyDutyStrutName
        oStrut.Note = HeavyDutyStrutOthers
        If HeavyDutyStrutCommodity <> "" Then
            oStrut.ItemNumber = HeavyDutyStrutCommodity
        End If
        oStrut.IsMainPart = True
        oStrut.MainPartPrefix = HeavyDutyStrutPrefix
        oStrut.Assembly = LotOrPhase

        ResultObjects.Add(oStrut)

        oVector.setFrom(CS.YAxis)
        oVector.Normalize()
        ' The cut plane for END_1 passes through the strut's end point moved up Y by rail
        ' thickness plus EndGap, matching the lower cleat's thickness offset plus the gap.
        oVector.Multiply(m_FlangeThickness + StrutData.EndGap)
        onPoint.setFrom(oStrut.EndPoint)
        onPoint.Add(oVector)
        oPlane.CreateFromPointAndNormal(onPoint, CS.YAxis)
        Dim StrutEndCut As BeamShortening
        StrutEndCut = oStrut.addBeamShortening(eBeamEnd.END_1, oPlane)
        ResultObjects.Add(StrutEndCut)

        oVector.setFrom(CS.YAxis)
        oVector.Normalize()
        ' The cut plane for END_2 passes through the start point moved EndGap down Y, leaving that
        ' gap at the upper end.
        oVector.Multiply(StrutData.EndGap * -1)
        onPoint.setFrom(oStrut.StartPoint)
        onPoint.Add(oVector)
        oPlane.CreateFromPointAndNormal(onPoint, CS.YAxis)
        Dim StrutEndCut2 As BeamShortening
        StrutEndCut2 = oStrut.addBeamShortening(eBeamEnd.END_2, oPlane)
        ResultObjects.Add(StrutEndCut2)

        Dim RailIntersect As New DSCGEOMCOMLib.Point3d
        ' onPoint still holds the END_2 cut point, so the weld is placed there.
        RailIntersect.setFrom(onPoint)
        Dim assembly As AstObjectsArr
        assembly = Me.ThisJoint.CreateObjectsArray
        assembly.Add(oStrut)
        assembly.Add(objEndCleat)
        assembly.Add(objEndCleat2)

        ' The weld is built in the working frame and connects the strut and both cleats; seam 0
        ' takes the upper settings and seam 1 the lower, and both use LowerWeldDistanceFromUpper.
        Dim oWeld As Weld = ThisJoint.CreateWeld(m_WeldsRole,
                                               UpperWeldType,
                                               UpperWeldSize,
                                               RailIntersect,
                                               CS)
        oWeld.AssemblyLocation = eAssembleLocation.PART2_LOC
        oWeld.ChangeSeamType(0, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        oWeld.ChangeSeamType(1, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
        oWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        oWeld.Connect(assembly, eAssembleLocation.PART2_LOC)
        ResultObjects.Add(oWeld)

        'Bolts
        objectArray = ThisJoint.CreateObjectsArray
        ' The list starts with only the lower cleat; the rail is added only when a new bolt group
        ' is made, since a reused group already holds it.
        objectArray.Add(objEndCleat)

        Dim NumberOfRows As Integer = StrutData.NumberOfBolts_Y

        'Bolt at rail web.....
        oCs2.setFrom(CS)
        ' The lower bolt frame sits at the lower hit, including any 5 shift from the first-bay
        ' rule, turned 90 degrees about X.
        oCs2.Origin = onPoint2
        oCs2.RotateCSAroundX(90 * (Math.PI / 180))

        onPoint.setFrom(oCs2.Origin)
        onPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        Dim RailBoltLocation As New DSCGEOMCOMLib.Point3d
        If m_StrutFixingBolts(m_RowCount, m_RailCount) IsNot Nothing Then
            RailBoltLocation.setFrom(m_StrutFixingBolts(m_RowCount, m_RailCount).cs.Origin)
        End If
        RailBoltLocation.TransformBy(SystemCS.Matrix3d.Inverse)

        ' A group already stored for this row and rail is reused when IsBoltsNearBy finds it
        ' within GaugeLine2 of the lower hit, and the new cleat is only connected to it. Otherwise
        ' a new group replaces whatever was in the slot.
        If ((m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing) _
            OrElse (Not IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_RailCount), onPoint2, RailData.GaugeLine2))) Then

            ' Only the first bay with a flush bottom web gets countersunk bolts at the lower rail.
            ' The grid is NumberOfBolts_X columns at HolesPitch_X by NumberOfBolts_Y rows at
            ' GaugeLine2.
            If IsRailFlange1UpperIntersected AndAlso (m_RailCount = 0) Then

                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    iStrutFixingBoltLeft = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole,
                               BoltsGrade,
                                "CSK",
                               StrutData.HolesPitch_X,
                                RailData.GaugeLine2,
                               StrutData.NumberOfBolts_X,
                               NumberOfRows,
                                 StrutData.BoltDiameter,
                               oCs2)

                    iStrutFixingBoltLeft.AssemblyLocation = eAssembleLocation.JOINT_LOC
                    iStrutFixingBoltLeft.BoltSet = BoltsAssembly
                    iStrutFixingBoltLeft.SetHoleTolerance(2, True)
                    m_StrutFixingBolts(m_RowCount, m_RailCount) = iStrutFixingBoltLeft

                    objectArray.Add(gblRailProfileFlange)

                    iStrutFixingBoltLeft.Connect(objectArray,
                        eAssembleLocation.JOINT_LOC)

                    ResultObjects.Add(iStrutFixingBoltLeft)
                    'Change bolt holes to CSK
                    oSideRail = gblRailProfileFlange
                    ' ChangeBoltHolesToCSK may hand back a different rail object through
                    ' oSideRail.
                    ChangeBoltHolesToCSK(iStrutFixingBoltLeft, oSideRail, ThisJoint)
                    'Store the reference of the modified SideRail which has changed profile (i.e from AstObject to StraightBeam)
                    gblRailProfileFlange = CType(oSideRail, AstSTEELAUTOMATIONLib.StraightBeam)
                Else
                    iStrutFixingBoltLeft = ThisJoint.CreateBoltInfinitMid(m_BoltsRole,
                               BoltsGrade,
                                BoltsType,
                               StrutData.HolesPitch_X,
                                RailData.GaugeLine2,
                               StrutData.NumberOfBolts_X,
                               NumberOfRows,
                                 StrutData.BoltDiameter,
                               oCs2)

                    iStrutFixingBoltLeft.AssemblyLocation = eAssembleLocation.JOINT_LOC
                    iStrutFixingBoltLeft.BoltSet = BoltsAssembly
                    iStrutFixingBoltLeft.SetHoleTolerance(2, True)
                    m_StrutFixingBolts(m_RowCount, m_RailCount) = iStrutFixingBoltLeft

                    objectArray.Add(gblRailProfileFlange)

                    iStrutFixingBoltLeft.Connect(objectArray,
                        eAssembleLocation.JOINT_LOC)

                    ResultObjects.Add(iStrutFixingBoltLeft)
                End If

            Else
                iStrutFixingBoltLeft = ThisJoint.CreateBoltInfinitMid(m_BoltsRole,
                              BoltsGrade,
                               BoltsType,
                              StrutData.HolesPitch_X,
                               RailData.GaugeLine2,
                              StrutData.NumberOfBolts_X,
                              NumberOfRows,
                                StrutData.BoltDiameter,
                              oCs2)

                iStrutFixingBoltLeft.AssemblyLocation = eAssembleLocation.JOINT_LOC
                iStrutFixingBoltLeft.BoltSet = BoltsAssembly
                iStrutFixingBoltLeft.SetHoleTolerance(2, True)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = iStrutFixingBoltLeft

                objectArray.Add(gblRailProfileFlange)

                iStrutFixingBoltLeft.Connect(objectArray, eAssembleLocation.JOINT_LOC)

                ResultObjects.Add(iStrutFixingBoltLeft)
            End If

        Else

            ' The stored group is connected to the new lower cleat without being rebuilt or added
            ' to ResultObjects again.
            iStrutFixingBoltLeft = m_StrutFixingBolts(m_RowCount, m_RailCount)
            iStrutFixingBoltLeft.Connect(objectArray, eAssembleLocation.JOINT_LOC)
        End If

        oCs2.setFrom(CS)
        ' The upper bolt frame starts at the upper hit, including any -5 shift from the last-bay
        ' rule.
        oCs2.Origin = RailFlangeIntersect
        NumberOfRows = StrutData.NumberOfBolts_Y

        'Bolt at rail flange...
        If IsEavesBeam AndAlso SideRailSupportHanger AndAlso (m_RailCount = NumberOfRails - 2) Then
            ' For an eaves beam with a support hanger in the last bay, one row of bolts is used
            ' and the frame moves half GaugeLine2 along -Z, e.g. 50 gives -25.
            NumberOfRows = 1
            oVector.Create(0, 0, RailData.GaugeLine2 / -2)
            oCs2.TranslateCS(oVector)
        End If

        ' In the last bay with a flush top web, countersunk bolts are created with the frame
        ' turned -90 degrees about X, the reverse of the normal case. GoTo Skip then jumps past
        ' the standard upper bolts so only one group is made.
        If IsRailFlange2UpperIntersected AndAlso (m_RailCount = NumberOfRails - 2) Then

            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                oCs2.RotateCSAroundX((Math.PI / 180) * -90)
                iStrutFixingBoltRight = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole,
                          BoltsGrade,
                            "CSK",
                         StrutData.HolesPitch_X,
                         RailData.GaugeLine2,
                         StrutData.NumberOfBolts_X,
                         NumberOfRows,
                         StrutData.BoltDiameter,
                         oCs2)
                iStrutFixingBoltRight.AssemblyLocation = eAssembleLocation.JOINT_LOC
                iStrutFixingBoltRight.BoltSet = BoltsAssembly
                iStrutFixingBoltRight.SetHoleTolerance(2, True)


                objectArray = ThisJoint.CreateObjectsArray
                objectArray.Add(objEndCleat2)
                objectArray.Add(gblNextRailProfile)

                ' Storing at slot m_RailCount + 1 lets the call for the next rail reuse this group
                ' for its lower cleat.
                m_StrutFixingBolts(m_RowCount, (m_RailCount + 1)) = iStrutFixingBoltRight

                iStrutFixingBoltRight.Connect(objectArray, eAssembleLocation.JOINT_LOC)

                ResultObjects.Add(iStrutFixingBoltRight)
                'Change bolt holes to CSK
                oSideRail = gblNextRailProfile
                ChangeBoltHolesToCSK(iStrutFixingBoltRight, oSideRail, ThisJoint)
                'Store the reference of the modified SideRail which has changed profile (i.e from AstObject to StraightBeam)
                gblNextRailProfile = CType(oSideRail, AstSTEELAUTOMATIONLib.StraightBeam)
                GoTo Skip
            End If
        End If

        ' Upper bolt groups are always created new, never reused, and they overwrite slot
        ' m_RailCount + 1.
        oCs2.RotateCSAroundX((Math.PI / 180) * 90)
        iStrutFixingBoltRight = ThisJoint.CreateBoltInfinitMid(m_BoltsRole,
                          BoltsGrade,
                          BoltsType,
                         StrutData.HolesPitch_X,
                         RailData.GaugeLine2,
                         StrutData.NumberOfBolts_X,
                         NumberOfRows,
                         StrutData.BoltDiameter,
                         oCs2)
        iStrutFixingBoltRight.AssemblyLocation = eAssembleLocation.JOINT_LOC
        iStrutFixingBoltRight.BoltSet = BoltsAssembly
        iStrutFixingBoltRight.SetHoleTolerance(2, True)


        objectArray = ThisJoint.CreateObjectsArray
        objectArray.Add(objEndCleat2)
        objectArray.Add(gblNextRailProfile)

        m_StrutFixingBolts(m_RowCount, (m_RailCount + 1)) = iStrutFixingBoltRight

        iStrutFixingBoltRight.Connect(objectArray, eAssembleLocation.JOINT_LOC)
        ResultObjects.Add(iStrutFixingBoltRight)

Skip:
        'Bolt at Strut  Web Left....
        oCs2.setFrom(CS)
        ' The lower hole frame is offset from the lower hit by rail thickness plus CSRotation
        ' along Y and Cleat.Offset along X, then turned 90 degrees about Y; here CSRotation is
        ' used as a distance.
        oVector.setFrom(CS.YAxis)
        oVector.Normalize()
        oVector.Multiply(m_FlangeThickness + StrutData.CSRotation)
        onPoint.setFrom(onPoint2)
        onPoint.Add(oVector)
        oVector.setFrom(CS.XAxis)
        oVector.Normalize()
        oVector.Multiply(StrutData.Cleat.Offset)
        onPoint.Add(oVector)
        oCs2.Origin = onPoint
        oCs2.RotateCSAroundY((Math.PI / 180) * 90)

        '***************Create holes in the side rails*************************
        Dim mat As Role = ConstructRole("Hole", eClassType.CLASS_HOLE, False)
        Dim hpat As Hole
        ' The strut and lower cleat get identical patterns from the same frame, so their holes
        ' line up; the hole diameter is BoltDiameter + 2, e.g. 12 gives 14.
        hpat = oStrut.CreateHolePattern(mat, eHoleType.ENDOFBEAM_HOLE, ePatternArranger.eRECTPATARNGR, StrutData.BoltDiameter + 2, eBeamEnd.END_2, oCs2)
        hpat.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
        ResultObjects.Add(hpat)

        oHole = objEndCleat.CreateHolePattern(mat, eHoleType.ENDOFBEAM_HOLE, ePatternArranger.eRECTPATARNGR, StrutData.BoltDiameter + 2, eBeamEnd.END_2, oCs2)
        oHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
        ResultObjects.Add(oHole)

        'Bolt at strut Web Right...
        onPoint.setFrom(RailFlangeIntersect)
        oVector.setFrom(CS.YAxis)
        oVector.Normalize()
        oVector.Multiply((StrutData.CSRotation * -1))
        onPoint.Add(oVector)
        oVector.setFrom(CS.XAxis)
        oVector.Normalize()
        oVector.Multiply((StrutData.Cleat.Offset))
        onPoint.Add(oVector)
        oCs2.Origin = onPoint

        ' These patterns also name END_2 of the strut and the upper cleat, and their positions
        ' come only from the frame origin set above.
        Dim oHole6 As Hole = oStrut.CreateHolePattern(mat, eHoleType.ENDOFBEAM_HOLE, ePatternArranger.eRECTPATARNGR, StrutData.BoltDiameter + 2, eBeamEnd.END_2, oCs2)
        oHole6.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
        ResultObjects.Add(oHole6)

        Dim oHole5 As Hole = objEndCleat2.CreateHolePattern(mat, eHoleType.ENDOFBEAM_HOLE, ePatternArranger.eRECTPATARNGR, StrutData.BoltDiameter + 2, eBeamEnd.END_2, oCs2)
        oHole5.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
        ResultObjects.Add(oHole5)

    End Sub
#End Region

End Class
