' Builds one rigid strut from one side rail to the next, with an end cleat on each rail, optional
' countersunk clamp plates, a bolt into each rail and one weld joining both cleats to the strut,
' and adds every created object to ResultObjects. The strut line comes from shifting SystemCS
' along X and shooting a Y-direction axis through the left rail and then the right rail. The
' caller sets m_RailCount and m_RowCount beforehand. Calls share m_StrutFixingBolts, whose
' right-hand bolt a later call reuses, and SideRailFlushWeb, which this method may narrow.
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports System.Runtime.InteropServices
Imports System.Math
Imports ASBaseLibrary

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2


#Region "Create Angle Strut"

    ''' <summary>
    ''' settingOut is the distance along the system X axis to the strut line. When IsSagBar is True
    ''' the line moves a further half hole pitch scaled by m_StrutStaggerFact: settingOut 1000,
    ''' factor 1 and HolesPitch_X 60 give 1030. Throws CancelRuleException if the line misses either
    ''' rail.
    ''' </summary>
    Private Sub CreateSideRailAngleStrut(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsSagBar As Boolean = False)
        'Get Location of Strut
        Dim tmpCS As New CS3d
        ' tmpCS keeps the system axes and only gets a shifted origin, so tmpCS and SystemCS axes
        ' are interchangeable below.
        tmpCS.setFrom(SystemCS)
        Dim tmpVector As New Vector3d
        Dim tmpPoint As New Point3d
        tmpVector.setFrom(tmpCS.XAxis)
        tmpVector.Normalize()
        If IsSagBar Then
            tmpVector.Multiply(settingOut + m_StrutStaggerFact * strutData.HolesPitch_X / 2)
        Else
            tmpVector.Multiply(settingOut)
        End If
        tmpPoint.setFrom(tmpCS.Origin)
        tmpPoint.Add(tmpVector)
        tmpCS.Origin = tmpPoint
        Dim cutLinePoint As New Point3d
        ' Local start point far out on +Y (999999) at Z = GaugeLine1 + GaugeLine2 / 2, e.g. 40 +
        ' 60 / 2 = 70. An axis along Y from here is then intersected with the rails.
        cutLinePoint.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        cutLinePoint.TransformBy(tmpCS.Matrix3d)
        Dim cutLineAxis As New Axis(tmpCS.YAxis, cutLinePoint)
        Dim leftRail As StraightBeam = SideRails(m_RailCount)
        Dim rightRail As StraightBeam = SideRails(m_RailCount + 1)
        Dim leftConnectingRailThickness As Double = GetRailThickness(leftRail, ManufacturerName)
        Dim rightConnectingRailThickness As Double = GetRailThickness(rightRail, ManufacturerName)
        Dim foundIntersection As Boolean = False
        Dim cutLineIntersectionPoint As New Point3d


        Dim ClampPlate As StraightBeam
        Dim TempClampPlate As StraightBeam

        Dim connectPoint2 As New Point3d

        ' The left rail's profile is hit first. That hit becomes the new cutLinePoint, and a fresh
        ' axis from there finds the right rail hit, kept in connectPoint2. These two points fix
        ' the strut ends and are adjusted further below.
        foundIntersection = cutLineAxis.IntersectWithBeam(leftRail, cutLineIntersectionPoint, eBodyContext.BODY_CONTEXT_PROFILE, True, False)
        If foundIntersection = False Then
            Throw New CancelRuleException
        End If
        cutLinePoint.setFrom(cutLineIntersectionPoint)
        cutLineAxis = New Axis(tmpCS.YAxis, cutLinePoint)
        foundIntersection = cutLineAxis.IntersectWithBeam(rightRail, cutLineIntersectionPoint, eBodyContext.BODY_CONTEXT_PROFILE, True, False)
        If foundIntersection = False Then
            Throw New CancelRuleException
        End If
        connectPoint2.setFrom(cutLineIntersectionPoint)

        'End Create Angle Strut
        Dim topPoint As New Point3d
        Dim bottomPoint As New Point3d
        Dim plateCS As New CS3d

        Dim createClampPlate As Boolean = False

        Dim ClampBoltAtRight As Boolean = False


        ' One role serves every countersunk clamp bolt made in this method, on either side.
        Dim clampBoltRole As Role = ASBaseLibrary.ConstructionHelpers.ConstructRole("Bolt#99", eClassType.CLASS_BOLT, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBoltAttributes(clampBoltRole)

        ' Only the first rail pair of a C-section run can get a left clamp plate, and only when
        ' the flush-web setting includes Bottom.
        If m_RailCount = 0 AndAlso Me.IsCSection Then
            If "Both" = SideRailFlushWeb OrElse "Bottom" = SideRailFlushWeb Then
                ' When CheckRailFlange returns True no plate is made. Instead Bottom is dropped
                ' from SideRailFlushWeb (Both becomes Top, Bottom becomes None), and this change
                ' persists into later calls.
                If Me.CheckRailFlange(tmpCS, leftRail, connectPoint2, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                    If "Both" = SideRailFlushWeb Then
                        SideRailFlushWeb = "Top"
                    ElseIf "Bottom" = SideRailFlushWeb Then
                        SideRailFlushWeb = "None"
                    End If
                Else

                    ' This moves cutLinePoint itself 10 along +Y. The cleat and strut start both
                    ' begin from cutLinePoint, and the strut start subtracts the 10 again.
                    tmpVector.setFrom(tmpCS.YAxis)
                    tmpVector.Normalize()
                    tmpVector.Multiply(10)
                    cutLinePoint.Add(tmpVector)
                    topPoint.setFrom(cutLinePoint)
                    bottomPoint.setFrom(cutLinePoint)

                    tmpVector.setFrom(SystemCS.ZAxis)
                    tmpVector.Normalize()
                    ' Plate length is GaugeLine2 + 50, centred on the cut line along Z. For
                    ' example, GaugeLine2 60 puts the ends 55 above and 55 below.
                    tmpVector.Multiply((Me.RailData.GaugeLine2 + 50) / 2)
                    topPoint.Add(tmpVector)
                    tmpVector.Multiply(-1)
                    bottomPoint.Add(tmpVector)
                    Dim clampPlateCheckPoint2 As New Point3d
                    clampPlateCheckPoint2.setFrom(topPoint)
                    tmpVector.setFrom(tmpCS.YAxis)
                    tmpVector.Normalize()
                    ' Both ends step back 5 along Y, so the plate axis ends up 5 beyond the left
                    ' intersection.
                    tmpVector.Multiply(-5)
                    topPoint.Add(tmpVector)
                    bottomPoint.Add(tmpVector)

                    plateCS.setFrom(tmpCS)
                    plateCS.RotateCSAroundY(PI / 2)
                    plateCS.RotateCSAroundX(PI / 2)

                    m_CounterFormPlateRole = ConstructionHelpers.ConstructRole(CounterformPlateRoleName & "#3" & m_RailCount & m_RowCount, eClassType.CLASS_ADVANCESTRAIGHTBEAM, False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_CounterFormPlateRole)


                    ClampPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_CounterFormPlateRole, topPoint, bottomPoint, plateCS)
                    ClampPlate.Material = ClampPlateMaterial
                    ClampPlate.Coating = ClampPlateCoating
                    ClampPlate.Denotation = ClampPlateName
                    ClampPlate.Note = ClampPlateOthers
                    ' ItemNumber is set only when a commodity text is given. Every part below
                    ' follows the same rule.
                    If Not ClampPlateCommodity = "" Then ClampPlate.ItemNumber = ClampPlateCommodity

                    ResultObjects.Add(ClampPlate)
                    ' createClampPlate later makes the left bolt countersunk and adds 10 to the
                    ' strut start offsets.
                    createClampPlate = True
                End If
            End If
        End If
        ' Mirror case for the last pair (index NumberOfRails - 2): it can get a right clamp plate
        ' when the setting includes Top. With NumberOfRails = 2, both cases apply in one call.
        If m_RailCount = NumberOfRails - 2 AndAlso Me.IsCSection Then
            If "Both" = SideRailFlushWeb OrElse "Top" = SideRailFlushWeb Then
                ' No plate is made for an eaves beam with a hanger strut, or when CheckRailFlange
                ' returns True. Top is then dropped from SideRailFlushWeb and the plate code is
                ' skipped.
                If (IsEavesBeam AndAlso EavesHangerStrut) OrElse Me.CheckRailFlange(tmpCS, rightRail, cutLinePoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                    If "Both" = SideRailFlushWeb Then
                        SideRailFlushWeb = "Bottom"
                    ElseIf "Top" = SideRailFlushWeb Then
                        SideRailFlushWeb = "None"
                    End If
                    GoTo Exit1
                End If


                ' This moves connectPoint2 10 along -Y. The right cleat plane and the strut end
                ' are built from this shifted point, and the strut end adds the 10 back.
                tmpVector.setFrom(tmpCS.YAxis)
                tmpVector.Normalize()
                tmpVector.Multiply(-10)
                connectPoint2.Add(tmpVector)
                topPoint.setFrom(connectPoint2)
                bottomPoint.setFrom(connectPoint2)

                tmpVector.setFrom(SystemCS.ZAxis)
                tmpVector.Normalize()
                tmpVector.Multiply((Me.RailData.GaugeLine2 + 50) / 2)
                topPoint.Add(tmpVector)
                tmpVector.Multiply(-1)
                bottomPoint.Add(tmpVector)
                Dim clampPlateCheckPoint2 As New Point3d
                clampPlateCheckPoint2.setFrom(topPoint)
                tmpVector.setFrom(tmpCS.YAxis)
                tmpVector.Normalize()
                ' A step of +5 puts the plate axis 5 short of the right intersection, mirroring
                ' the left plate.
                tmpVector.Multiply(5)
                topPoint.Add(tmpVector)
                bottomPoint.Add(tmpVector)

                plateCS.setFrom(tmpCS)
                plateCS.RotateCSAroundY(PI / 2)
                plateCS.RotateCSAroundX(PI / 2)

                m_CounterFormPlateRole = ConstructionHelpers.ConstructRole(CounterformPlateRoleName & "#3" & m_RailCount & m_RowCount, eClassType.CLASS_ADVANCESTRAIGHTBEAM, False)
                RoofAntiSagBase1.EnableBeamAttributes(m_CounterFormPlateRole)

                TempClampPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_CounterFormPlateRole, topPoint, bottomPoint, plateCS)
                TempClampPlate.Material = ClampPlateMaterial
                TempClampPlate.Coating = ClampPlateCoating
                TempClampPlate.Denotation = ClampPlateName
                TempClampPlate.Note = ClampPlateOthers
                If Not ClampPlateCommodity = "" Then TempClampPlate.ItemNumber = ClampPlateCommodity

                ResultObjects.Add(TempClampPlate)
                ' ClampBoltAtRight makes the right bolt countersunk, flips it, and adds 10 to the
                ' end gap at the strut end.
                ClampBoltAtRight = True
            End If
        End If

Exit1:

        'End Create Clamp plate
        'Create End Strut Cleat
        'Get Location of Strut End Cleat on strut's flange


        topPoint.setFrom(cutLinePoint)
        ' Left cleat: start at cutLinePoint, move Cleat.Offset along X, then half the cleat length
        ' down Z.
        tmpVector.setFrom(SystemCS.XAxis)
        tmpVector.Normalize()
        tmpVector.Multiply(strutData.Cleat.Offset)
        topPoint.Add(tmpVector)
        tmpVector.setFrom(SystemCS.ZAxis)
        tmpVector.Normalize()
        tmpVector.Multiply(strutData.Cleat.Lenght / -2)
        topPoint.Add(tmpVector)


        bottomPoint.setFrom(topPoint)
        ' tmpVector holds -Lenght/2 along Z, so multiplying by -2 gives +Lenght. The cleat
        ' therefore spans Lenght centred on the cut line, e.g. Lenght 100 runs from -50 to +50.
        tmpVector.Multiply(-2)
        bottomPoint.Add(tmpVector)

        plateCS.setFrom(tmpCS)
        plateCS.RotateCSAroundZ(PI / 2)

        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#11" & m_RailCount & m_RowCount, eClassType.CLASS_ADVANCESTRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        Dim EndStrutClip As StraightBeam = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, topPoint, bottomPoint, plateCS)
        EndStrutClip.refAxis = eProfRefAxis.REF_AXIS_Zloc_Yloc

        EndStrutClip.Material = StrutEndCleatMaterial
        EndStrutClip.Coating = StrutEndCleatCoating
        EndStrutClip.Denotation = StrutEndCleatName
        EndStrutClip.Note = StrutEndCleatOthers
        If Not StrutEndCleatCommodity = "" Then EndStrutClip.ItemNumber = StrutEndCleatCommodity

        ResultObjects.Add(EndStrutClip)
        ' tmpArr collects the parts the left bolt joins. It is recreated before the right bolt and
        ' again before the weld.
        Dim tmpArr As AstObjectsArr = ThisJoint.CreateObjectsArray
        Dim betweenflange As Bolt


        'End Create End Strut Cleat

        'Create Bolt between Angle Strut Flage and Side Rail Flange
        'Get Insert Point of the STB
        'Strut fixing bolts is an array,the index is Strut Row and Strut Column
        'then the element contains bolts for each rigid strut
        'This array is used to connect the rigid strut and the anti-sag bar if we create
        'one anti-sag bar the element contains 1 bolt,if two anti-sag bar cross ,the element will contains 3 bolts.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then
            ' First bolt at this row and rail: it goes at the cleat midpoint, moved back by
            ' Cleat.Offset along X, so it sits on the cut line rather than at the cleat's offset.
            plateCS.setFrom(tmpCS)
            plateCS.RotateCSAroundX(PI / 2)
            tmpPoint = GeometryHelpers.RelativePoint(topPoint, bottomPoint, 0.5)
            tmpVector.setFrom(SystemCS.XAxis)
            tmpVector.Normalize()
            tmpVector.Multiply((strutData.Cleat.Offset) * (-1))
            tmpPoint.Add(tmpVector)
            plateCS.Origin = tmpPoint
            If createClampPlate Then
                ' With a clamp plate the bolt is countersunk and passes through the plate, the
                ' left rail and the cleat.
                betweenflange = ThisJoint.CreateBoltInfinitMid(clampBoltRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1.0, 2.0, strutData.BoltDiameter, plateCS)
                betweenflange.AssemblyLocation = eAssembleLocation.BOTTOM_ASSEMBLY
                betweenflange.BoltSet = BoltsAssembly
                betweenflange.SetHoleTolerance(2, True)
                tmpArr.Add(ClampPlate)
                tmpArr.Add(leftRail)
                tmpArr.Add(EndStrutClip)
                betweenflange.Connect(tmpArr, eAssembleLocation.BOTTOM_ASSEMBLY)
                Dim tmpHoleParam As BoltHoleDefinition
                tmpHoleParam = ThisJoint.CreateBoltHoleParameter
                tmpHoleParam.HoleType = eHoleType.HEADED_BOLT_HOLE
                tmpHoleParam.HoleTolerance = 2
                tmpHoleParam.HoleHeadDiameter = strutData.BoltDiameter * 2
                ' The countersink head is twice the bolt diameter and its depth is (2d - d - 2) /
                ' 2. For d = 12 that gives head 24 and depth 5.
                tmpHoleParam.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
                tmpHoleParam.HoleAlpha_e = 90
                betweenflange.ChangeHole(leftRail, tmpHoleParam)
                tmpHoleParam.HoleType = eHoleType.LARGE_SLOTTED_HOLE
                ' The plate gets a large slotted hole with tolerance 32 minus the diameter, e.g.
                ' 20 for d = 12.
                tmpHoleParam.HoleTolerance = 32 - strutData.BoltDiameter
                betweenflange.ChangeHole(ClampPlate, tmpHoleParam)
            Else
                betweenflange = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1.0, 2.0, strutData.BoltDiameter, plateCS)
                betweenflange.AssemblyLocation = eAssembleLocation.BOTTOM_ASSEMBLY
                betweenflange.BoltSet = BoltsAssembly
                betweenflange.SetHoleTolerance(2, True)

                tmpArr.Add(leftRail)
                tmpArr.Add(EndStrutClip)
                betweenflange.Connect(tmpArr, eAssembleLocation.BOTTOM_ASSEMBLY)
            End If

            ResultObjects.Add(betweenflange)


            m_StrutFixingBolts(m_RowCount, m_RailCount) = betweenflange
        Else
            ' An earlier call already stored a bolt at this row and rail, such as the right-hand
            ' bolt of the previous rail pair. The new cleat is only added to that bolt's
            ' connection, so no second bolt is made.
            betweenflange = m_StrutFixingBolts(m_RowCount, m_RailCount)
            tmpArr.Add(EndStrutClip)
            betweenflange.Connect(tmpArr, eAssembleLocation.BOTTOM_ASSEMBLY)
        End If


        'Get Location of Strut's point project to the Flange face
        Dim tmpPlane As New plane
        ' This plane passes through the right intersection (shifted 10 if there is a right clamp
        ' plate) with normal Y. Projecting the left cleat's ends onto it gives the right cleat at
        ' the same X and Z.
        tmpPlane.CreateFromPointAndNormal(connectPoint2, tmpCS.YAxis)

        'Create Strut End Cleat on the right side flange of the angle strut
        topPoint.orthoProject(tmpPlane)
        bottomPoint.orthoProject(tmpPlane)
        plateCS.setFrom(tmpCS)
        plateCS.RotateCSAroundZ(PI)
        plateCS.RotateCSAroundX(-PI / 2)

        ' The role name repeats m_RowCount, so it differs from the left cleat's role name.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#11" & m_RailCount & m_RowCount & m_RowCount, eClassType.CLASS_ADVANCESTRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        ' This cleat is built from bottomPoint to topPoint, the reverse of the left cleat. plateCS
        ' is also turned half a turn about Z and a quarter turn about X.
        Dim EndStrutClip2 As StraightBeam = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, bottomPoint, topPoint, plateCS)
        EndStrutClip2.refAxis = eProfRefAxis.REF_AXIS_Zloc_Yloc

        EndStrutClip2.Material = StrutEndCleatMaterial
        EndStrutClip2.Coating = StrutEndCleatCoating
        EndStrutClip2.Denotation = StrutEndCleatName
        EndStrutClip2.Note = StrutEndCleatOthers
        If Not StrutEndCleatCommodity = "" Then EndStrutClip2.ItemNumber = StrutEndCleatCommodity

        ResultObjects.Add(EndStrutClip2)

        'Bolt between the strut and Angle strut

        plateCS.setFrom(tmpCS)
        plateCS.RotateCSAroundX(PI / 2)
        tmpPoint = GeometryHelpers.RelativePoint(topPoint, bottomPoint, 0.5)
        tmpVector.setFrom(SystemCS.XAxis)
        tmpVector.Normalize()
        tmpVector.Multiply((strutData.Cleat.Offset) * (-1))
        tmpPoint.Add(tmpVector)
        plateCS.Origin = tmpPoint
        Dim betweentowflanges As Bolt
        If ClampBoltAtRight = True Then
            ' Half a turn about X reverses the direction of the right countersunk bolt.
            plateCS.RotateCSAroundX(PI)

            betweentowflanges = ThisJoint.CreateBoltInfinitMid(clampBoltRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1.0, 2.0, strutData.BoltDiameter, plateCS)
            betweentowflanges.AssemblyLocation = eAssembleLocation.BOTTOM_ASSEMBLY
            betweentowflanges.BoltSet = BoltsAssembly
            betweentowflanges.SetHoleTolerance(2, True)
            ResultObjects.Add(betweentowflanges)
            ' Stored at the next rail index, so the following rail pair reuses this bolt for its
            ' left cleat. Any bolt already stored there is replaced.
            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = betweentowflanges
            Dim tmpHoleParam As BoltHoleDefinition
            tmpArr = ThisJoint.CreateObjectsArray
            tmpArr.Add(EndStrutClip2)
            tmpArr.Add(rightRail)
            tmpArr.Add(TempClampPlate)
            betweentowflanges.Connect(tmpArr, eAssembleLocation.BOTTOM_ASSEMBLY)
            tmpHoleParam = ThisJoint.CreateBoltHoleParameter
            tmpHoleParam.HoleType = eHoleType.HEADED_BOLT_HOLE
            tmpHoleParam.HoleTolerance = 2
            tmpHoleParam.HoleHeadDiameter = strutData.BoltDiameter * 2
            tmpHoleParam.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
            tmpHoleParam.HoleAlpha_e = 90
            betweentowflanges.ChangeHole(rightRail, tmpHoleParam)
            tmpHoleParam.HoleType = eHoleType.LARGE_SLOTTED_HOLE
            tmpHoleParam.HoleTolerance = 32 - strutData.BoltDiameter

            betweentowflanges.ChangeHole(TempClampPlate, tmpHoleParam)
        Else
            betweentowflanges = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1.0, 2.0, strutData.BoltDiameter, plateCS)
            betweentowflanges.AssemblyLocation = eAssembleLocation.BOTTOM_ASSEMBLY
            betweentowflanges.BoltSet = BoltsAssembly
            betweentowflanges.SetHoleTolerance(2, True)
            ResultObjects.Add(betweentowflanges)
            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = betweentowflanges
            tmpArr = ThisJoint.CreateObjectsArray
            tmpArr.Add(EndStrutClip2)
            tmpArr.Add(rightRail)
            betweentowflanges.Connect(tmpArr, eAssembleLocation.BOTTOM_ASSEMBLY)

        End If

        'Create Rigid Strut
        'Calculte the web height of the angle strut
        Dim offset2 As Double = EndStrutClip.getProfType.getGeometricalData(eProfCommonData.CommonData_H)

        'Calculte the Location of the one end of the rigid strut
        topPoint.setFrom(cutLinePoint)
        ' Strut start: cutLinePoint moved (Cleat.Offset minus cleat profile height H) along X,
        ' then -GaugeLine2/2 + strutData.Offset along Z, then back along -Y.
        tmpVector.setFrom(tmpCS.XAxis)
        tmpVector.Normalize()
        tmpVector.Multiply(strutData.Cleat.Offset - offset2)
        topPoint.Add(tmpVector)
        tmpVector.setFrom(tmpCS.ZAxis)
        tmpVector.Normalize()
        tmpVector.Multiply(RailData.GaugeLine2 / -2 + strutData.Offset)
        topPoint.Add(tmpVector)
        tmpVector.setFrom(tmpCS.YAxis)
        tmpVector.Normalize()
        ' The extra -10 cancels the +10 applied to cutLinePoint earlier. The start is therefore
        ' always one left-rail thickness behind the left intersection, e.g. -2 for thickness 2 in
        ' both branches.
        If createClampPlate Then
            tmpVector.Multiply(-leftConnectingRailThickness - 10)
        Else
            tmpVector.Multiply(-leftConnectingRailThickness)
        End If
        topPoint.Add(tmpVector)

        tmpPlane.CreateFromPointAndNormal(connectPoint2, tmpCS.YAxis)
        bottomPoint.setFrom(topPoint)
        ' The strut end is the start projected onto the plane through connectPoint2, so the strut
        ' runs purely along Y.
        bottomPoint.orthoProject(tmpPlane)
        ' With a right clamp plate, this +10 undoes the -10 shift of connectPoint2, returning the
        ' end to the right intersection plane.
        If ClampBoltAtRight Then
            tmpVector.setFrom(tmpCS.YAxis)
            tmpVector.Normalize()
            tmpVector.Multiply(10)
            bottomPoint.Add(tmpVector)

        End If

        'Set Cs to be used to constuct strut
        plateCS.setFrom(tmpCS)
        plateCS.RotateCSAroundZ(PI / 2)
        plateCS.RotateCSAroundX(PI)
        ' CSRotation is in degrees, converted to radians here; e.g. 90 adds PI / 2 about X.
        plateCS.RotateCSAroundX(PI * strutData.CSRotation / 180)
        m_RigidFixStrutRole = ConstructionHelpers.ConstructRole(RigidFixStrutRoleName & "#9" & m_RailCount & m_RowCount, eClassType.CLASS_ADVANCESTRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RigidFixStrutRole)
        Dim FixStrut As StraightBeam = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_RigidFixStrutRole, topPoint, bottomPoint, plateCS)
        FixStrut.refAxis = eProfRefAxis.REF_AXIS_Zloc_Yloc
        FixStrut.Material = RigidFixStrutMaterial
        FixStrut.Coating = RigidFixStrutCoating
        FixStrut.Denotation = RigidFixStrutName
        FixStrut.Note = RigidFixStrutOthers
        If Not RigidFixStrutCommodity = "" Then FixStrut.ItemNumber = RigidFixStrutCommodity
        ' Only the strut is flagged as a main part with an assembly and prefix; the cleats, plates
        ' and bolts get no such settings here.
        FixStrut.Assembly = LotOrPhase
        FixStrut.IsMainPart = True
        FixStrut.MainPartPrefix = RigidFixStrutPrefix
        ResultObjects.Add(FixStrut)


        'Beam shortening for the Rigid strut
        tmpPoint.setFrom(topPoint)
        tmpVector.setFrom(tmpCS.YAxis)
        tmpVector.Normalize()
        If createClampPlate Then
            ' Start cut plane: topPoint plus EndGap and thickness, which lands EndGap past the
            ' left intersection, plus 10 more with a clamp plate. Example: EndGap 5, thickness 2
            ' and a plate give -2 + 17 = 15 past the intersection.
            tmpVector.Multiply(strutData.EndGap + leftConnectingRailThickness + 10)
        Else
            tmpVector.Multiply(strutData.EndGap + leftConnectingRailThickness)
        End If
        tmpPoint.Add(tmpVector)
        tmpPlane.CreateFromPointAndNormal(tmpPoint, tmpCS.YAxis)
        Dim beamShort As BeamShortening
        beamShort = FixStrut.addBeamShortening(eBeamEnd.START_E, tmpPlane)
        ResultObjects.Add(beamShort)

        tmpPoint.setFrom(bottomPoint)
        ' tmpVector still points along Y. The end cut plane sits EndGap before the right
        ' intersection, or 10 more with a right clamp plate, e.g. 15 for EndGap 5.
        tmpVector.Normalize()
        If ClampBoltAtRight Then
            tmpVector.Multiply(-strutData.EndGap - 10)
        Else
            tmpVector.Multiply(-strutData.EndGap)
        End If
        tmpPoint.Add(tmpVector)
        tmpPlane.CreateFromPointAndNormal(tmpPoint, tmpCS.YAxis)
        beamShort = FixStrut.addBeamShortening(eBeamEnd.END_E, tmpPlane)
        ResultObjects.Add(beamShort)

        'end beam shoting
        'Create Strut End Weld
        Dim tmpWeldPoint As New Point3d
        ' The weld is placed at the end cut point and joins both cleats and the strut in a single
        ' weld object.
        tmpWeldPoint.setFrom(tmpPoint)
        'create  ObjectsArray
        tmpArr = ThisJoint.CreateObjectsArray
        tmpArr.Add(EndStrutClip)
        tmpArr.Add(FixStrut)
        tmpArr.Add(EndStrutClip2)
        plateCS.setFrom(tmpCS)
        plateCS.Origin = tmpWeldPoint
        Dim weldCOM As Weld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, tmpWeldPoint, plateCS)
        weldCOM.AssemblyLocation = eAssembleLocation.TOP_ASSEMBLY
        ' The start seam takes the upper weld settings and the middle seam the lower ones, and
        ' both use LowerWeldDistanceFromUpper.
        weldCOM.ChangeSeamType(eWeldSeam.START_SEAM, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        weldCOM.ChangeSeamType(eWeldSeam.MIDDLE_SEAM, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)


        weldCOM.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)


        ' The weld connects with TOP_ASSEMBLY, whereas every bolt in this method uses
        ' BOTTOM_ASSEMBLY.
        weldCOM.Connect(tmpArr, eAssembleLocation.TOP_ASSEMBLY)


        ResultObjects.Add(weldCOM)

    End Sub
#End Region


End Class
