Imports ASBaseLibrary

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2

    Private Function CreateSingleZenreNiaBrace( _
    ByVal multiFactor As Double, _
    ByVal settingOut As Double, _
    ByVal BottomPoint As DSCGEOMCOMLib.Point3d, _
    ByVal TopPoint As DSCGEOMCOMLib.Point3d, _
    ByVal strutType As String, _
    ByVal IsQuarterMid As Boolean, _
    ByVal bottomRail As AstSTEELAUTOMATIONLib.StraightBeam, _
    ByVal topRail As AstSTEELAUTOMATIONLib.StraightBeam, _
    ByVal forEaves As Boolean, _
    ByVal IsTest As Boolean) As Boolean

        Dim topClamp As AstSTEELAUTOMATIONLib.StraightBeam
        Dim aliases As AstSTEELAUTOMATIONLib.AstObjectsArr
        Dim bottomCleatExists As Boolean
        Dim bottomBeamShort As AstSTEELAUTOMATIONLib.BeamShortening
        Dim DiagonalBrace As AstSTEELAUTOMATIONLib.StraightBeam
        Dim angle As Double
        Dim className As String
        Dim sectionName As String
        Dim tempRole As AstSTEELAUTOMATIONLib.Role
        Dim tempSection As String
        Dim bottomBolt As AstSTEELAUTOMATIONLib.Bolt
        Dim tmpRole As AstSTEELAUTOMATIONLib.Role
        Dim topPoint7 As DSCGEOMCOMLib.Point3d
        Dim DoNotCreateBrace As Boolean = True
        Dim sidePlanePoint As DSCGEOMCOMLib.Point3d
        Dim tmpSecondPoint As DSCGEOMCOMLib.Point3d
        Dim tmpCS As DSCGEOMCOMLib.CS3d
        Dim bottomPoint7 As DSCGEOMCOMLib.Point3d
        Dim tempVec As DSCGEOMCOMLib.Vector3d
        Dim tmpCS1 As DSCGEOMCOMLib.CS3d
        Dim counterFormPlate As AstSTEELAUTOMATIONLib.StraightBeam
        Dim topBolt As AstSTEELAUTOMATIONLib.Bolt
        Dim topBeamShort As AstSTEELAUTOMATIONLib.BeamShortening
        Dim pHolePar As AstSTEELAUTOMATIONLib.BoltHoleDefinition
        Dim bhd As AstSTEELAUTOMATIONLib.BoltHoleDefinition

        Dim topCleatExists As Boolean
        tempVec = New DSCGEOMCOMLib.Vector3dClass
        tmpCS1 = New DSCGEOMCOMLib.CS3dClass
        tmpCS1.setFrom(SystemCS)

        bottomPoint7 = New DSCGEOMCOMLib.Point3dClass()
        topPoint7 = New DSCGEOMCOMLib.Point3dClass()

        If DiagonalBraceType = "Standard" Then
            If multiFactor < 0 Then
                m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(DiagonalBraceRoleName & "#4" & _
                CStr(m_RailCount) & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.STRAIGHT_BEAM_CLASS_TYPE, False)

                RoofAntiSagBase1.EnableBeamAttributes(m_DiagonalBraceRole)
            Else
                m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(DiagonalBraceRoleName & "#4" & _
                CStr(m_RailCount) & CStr(m_RowCount) & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.STRAIGHT_BEAM_CLASS_TYPE, False)
                RoofAntiSagBase1.EnableBeamAttributes(m_DiagonalBraceRole)
            End If
            tempRole = m_DiagonalBraceRole
        Else
            If multiFactor < 0 Then
                m_DiagonalBraceHeaRole = ConstructionHelpers.ConstructRole(DiagonalBraceHeavyRoleName & "#5" & _
                CStr(m_RailCount) & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.STRAIGHT_BEAM_CLASS_TYPE, False)

                RoofAntiSagBase1.EnableBeamAttributes(m_DiagonalBraceHeaRole)
            Else
                m_DiagonalBraceHeaRole = ConstructionHelpers.ConstructRole(DiagonalBraceHeavyRoleName & "#5" & _
                CStr(m_RailCount) & CStr(m_RowCount) & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.STRAIGHT_BEAM_CLASS_TYPE, False)
                RoofAntiSagBase1.EnableBeamAttributes(m_DiagonalBraceHeaRole)
            End If
            tempRole = m_DiagonalBraceHeaRole
        End If

        tempVec.setFrom(tmpCS1.XAxis)
        tempVec.Normalize()
        tempVec.Multiply(m_DiagonalBrace.HolesPitchX * multiFactor)
        bottomPoint7.setFrom(BottomPoint)
        bottomPoint7.Add(tempVec)
        tempVec.Normalize()
        If IsQuarterMid Then
            tempVec.Multiply(settingOut - m_DiagonalBrace.HolesPitchX)
        Else
            If multiFactor < 0 Then
                If SideDiagonalBraceTopFixingLeft = "RailCleatStandard" Then
                    tempVec.Multiply(settingOut - m_StrutData.HolesPitch_X / 2)
                ElseIf SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard" Then
                    tempVec.Multiply(settingOut - SideDiagonalBraceBoltPositionXLeft)
                ElseIf SideDiagonalBraceTopFixingLeft = "RailCleatFirewall" Then
                    tempVec.Multiply(settingOut - 55)
                End If
            Else
                If SideDiagonalBraceTopFixingRight = "RailCleatStandard" Then
                    tempVec.Multiply(settingOut - m_StrutData.HolesPitch_X / 2)
                ElseIf SideDiagonalBraceTopFixingRight = "RailCleatNonStandard" Then
                    tempVec.Multiply(settingOut - SideDiagonalBraceBoltPositionXRight)
                ElseIf SideDiagonalBraceTopFixingRight = "RailCleatFirewall" Then
                    tempVec.Multiply(settingOut - 55)
                End If
            End If
        End If

        topPoint7.setFrom(TopPoint)
        topPoint7.Add(tempVec)

        className = m_DiagonalBrace.ClassName
        sectionName = m_DiagonalBrace.SectionName
        angle = 0


        If forEaves = False Then
            tempVec = topPoint7.Subtract(bottomPoint7)
            angle = tempVec.GetAngle(SystemCS.XAxis)
            angle = (angle * 180.0#) / Math.PI
            If angle > 90 Then
                angle = 180 - angle
            End If
            If angle < MinAngleOfDiagonalBrace OrElse angle > MaxAngleOfDiagonalBrace Then
                DoNotCreateBrace = False
                className = "ZenreNia Purlin Rafter Cleat"
                sectionName = "HIS-Unavailable"
            ElseIf IsTest Then
                DoNotCreateBrace = False
                className = "ZenreNia Purlin Rafter Cleat"
                sectionName = "HIS-Unavailable"
            End If

        End If


        tmpCS = New DSCGEOMCOMLib.CS3dClass()
        bottomCleatExists = False
        topCleatExists = False
        tmpRole = ConstructionHelpers.ConstructRole("Bolt#99", AstSTEELAUTOMATIONLib.eClassType.BOLT_CLASS_TYPE, False)
        RoofAntiSagBase1.EnableBoltAttributes(tmpRole)
        tmpSecondPoint = New DSCGEOMCOMLib.Point3dClass
        sidePlanePoint = New DSCGEOMCOMLib.Point3dClass
        If m_RailCount = 0 Then
            If IsCSection = True Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    If CheckRailFlange(tmpCS1, bottomRail, TopPoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                        GoTo SkipBottomCleat
                    End If
                    tempVec.setFrom(tmpCS1.YAxis)
                    tempVec.Normalize()
                    tempVec.Multiply(10)
                    bottomPoint7.Add(tempVec)
                    tmpSecondPoint.setFrom(bottomPoint7)
                    sidePlanePoint.setFrom(bottomPoint7)
                    tempVec.setFrom(SystemCS.ZAxis)
                    tempVec.Normalize()
                    If strutType = "SW" Then
                        tempVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 75)
                        tmpSecondPoint.Add(tempVec)
                        sidePlanePoint.setFrom(tmpSecondPoint)
                        tempVec.setFrom(SystemCS.ZAxis)
                        tempVec.Normalize()
                        tempVec.Multiply(50)

                    Else
                        tempVec.Multiply((RailData.GaugeLine2 + 50) / 2)
                    End If
                    tmpSecondPoint.Add(tempVec)
                    tempVec.Multiply(-1)
                    sidePlanePoint.Add(tempVec)
                    tempVec.setFrom(tmpCS1.YAxis)
                    tempVec.Normalize()
                    tempVec.Multiply(-5)
                    tmpSecondPoint.Add(tempVec)
                    sidePlanePoint.Add(tempVec)
                    tmpCS.setFrom(tmpCS1)
                    tmpCS.RotateCSAroundY(Math.PI / 2)
                    tmpCS.RotateCSAroundX(Math.PI / 2)
                    m_CounterFormPlateRole = ConstructionHelpers.ConstructRole(CounterformPlateRoleName & "#3" & _
                    CStr(m_RailCount) & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.STRAIGHT_BEAM_CLASS_TYPE, False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_CounterFormPlateRole)
                    counterFormPlate = ThisJoint.CreateStraightBeam(m_DBStrutData.RidgeCleatClassName, m_DBStrutData.RidgeCleatSectionName, _
                        m_CounterFormPlateRole, tmpSecondPoint, _
                        sidePlanePoint, tmpCS)
                    counterFormPlate.Material = ClampPlateMaterial
                    counterFormPlate.Coating = ClampPlateCoating
                    If ClampPlateCommodity <> "" Then
                        counterFormPlate.ItemNumber = ClampPlateCommodity
                    End If
                    counterFormPlate.Denotation = ClampPlateName
                    counterFormPlate.Note = ClampPlateOthers
                    ResultObjects.Add(counterFormPlate)
                    bottomCleatExists = True
                End If
            End If
SkipBottomCleat:
        End If
        If IsQuarterMid AndAlso m_RailCount = NumberOfRails - 2 Then
            If IsCSection = True Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    If IsEavesBeam AndAlso EavesHangerStrut Then
                        GoTo SkipClampPlatesCreation
                    End If
                    If CheckRailFlange(tmpCS1, topRail, BottomPoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                        GoTo SkipClampPlatesCreation
                    End If
                    tempVec.setFrom(tmpCS1.YAxis)
                    tempVec.Normalize()
                    tempVec.Multiply(-10)
                    topPoint7.Add(tempVec)
                    tmpSecondPoint.setFrom(topPoint7)
                    sidePlanePoint.setFrom(topPoint7)
                    tempVec.setFrom(SystemCS.ZAxis)
                    tempVec.Normalize()
                    If strutType = "SW" Then
                        tempVec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 75)
                        tmpSecondPoint.Add(tempVec)
                        sidePlanePoint.setFrom(tmpSecondPoint)
                        tempVec.setFrom(SystemCS.ZAxis)
                        tempVec.Normalize()
                        tempVec.Multiply(50)
                    Else
                        tempVec.Multiply((RailData.GaugeLine2 + 50) / 2)
                    End If

                    tmpSecondPoint.Add(tempVec)
                    tempVec.Multiply(-1)
                    sidePlanePoint.Add(tempVec)
                    tempVec.setFrom(tmpCS1.YAxis)
                    tempVec.Normalize()
                    tempVec.Multiply(5)
                    tmpSecondPoint.Add(tempVec)
                    sidePlanePoint.Add(tempVec)
                    tmpCS.setFrom(tmpCS1)
                    tmpCS.RotateCSAroundY(Math.PI / 2)
                    tmpCS.RotateCSAroundX(Math.PI / 2)
                    m_CounterFormPlateRole = ConstructionHelpers.ConstructRole(CounterformPlateRoleName & "#3" & _
                      CStr(m_RailCount) & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.STRAIGHT_BEAM_CLASS_TYPE, False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_CounterFormPlateRole)
                    topClamp = ThisJoint.CreateStraightBeam(m_DBStrutData.RidgeCleatClassName, m_DBStrutData.RidgeCleatSectionName, _
                        m_CounterFormPlateRole, tmpSecondPoint, _
                        sidePlanePoint, tmpCS)
                    topClamp.Material = ClampPlateMaterial
                    topClamp.Coating = ClampPlateCoating
                    If ClampPlateCommodity <> "" Then
                        topClamp.ItemNumber = ClampPlateCommodity
                    End If
                    topClamp.Denotation = ClampPlateName
                    topClamp.Note = ClampPlateOthers
                    ResultObjects.Add(topClamp)
                    topCleatExists = True
                End If
            End If

        End If
SkipClampPlatesCreation:

        DiagonalBrace = ThisJoint.CreateStraightBeam(className, sectionName, tempRole, bottomPoint7, topPoint7, tmpCS1)

        If DiagonalBraceType = "Standard" Then
            DiagonalBrace.Material = DiagonalBraceMaterial
            DiagonalBrace.Coating = DiagonalBraceCoating
            DiagonalBrace.Denotation = DiagonalBraceName
            DiagonalBrace.Note = DiagonalBraceOthers
            If DiagonalBraceCommodity <> "" Then DiagonalBrace.ItemNumber = DiagonalBraceCommodity
            DiagonalBrace.IsMainPart = True
            DiagonalBrace.MainPartPrefix = DiagonalBracePrefix
        Else
            DiagonalBrace.Material = DiagonalBraceHeavyMaterial
            DiagonalBrace.Coating = DiagonalBraceHeavyCoating
            DiagonalBrace.Denotation = DiagonalBraceHeavyName
            DiagonalBrace.Note = DiagonalBraceHeavyOthers
            If DiagonalBraceHeavyCommodity <> "" Then DiagonalBrace.ItemNumber = DiagonalBraceHeavyCommodity
            DiagonalBrace.IsMainPart = True
            DiagonalBrace.MainPartPrefix = DiagonalBraceHeavyPrefix
        End If
        DiagonalBrace.Assembly = LotOrPhase
        ResultObjects.Add(DiagonalBrace)

        Dim cleatPlaneBT As New DSCGEOMCOMLib.planeClass
        Dim pointBT As New DSCGEOMCOMLib.Point3dClass

        tempVec.setFrom(topPoint7.Subtract(bottomPoint7))
        tempVec.Normalize()
        tempVec.Multiply(m_DiagonalBrace.ShortenAtStart)
        pointBT.setFrom(bottomPoint7)
        pointBT.Add(tempVec)
        cleatPlaneBT.CreateFromPointAndNormal(pointBT, tempVec)
        bottomBeamShort = DiagonalBrace.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.STRAIGHT_BEAM_START, cleatPlaneBT)
        ResultObjects.Add(bottomBeamShort)

        tempVec.setFrom(topPoint7.Subtract(bottomPoint7))
        tempVec.Normalize()
        tempVec.Multiply(m_DiagonalBrace.ShortenAtEnd * -1)
        pointBT.setFrom(topPoint7)
        pointBT.Add(tempVec)
        cleatPlaneBT.CreateFromPointAndNormal(pointBT, tempVec)
        topBeamShort = DiagonalBrace.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.STRAIGHT_BEAM_END, cleatPlaneBT)
        ResultObjects.Add(topBeamShort)

        If IsQuarterMid Then
            pointBT.setFrom(topPoint7)
            tempVec.setFrom(tmpCS1.ZAxis)
            tempVec.Normalize()
            tempVec.Multiply(-m_DiagonalBrace.OffsetZ)
            pointBT.Add(tempVec)
            tmpCS.setFrom(tmpCS1)
            tmpCS.Origin = pointBT
            tmpCS.RotateCSAroundX(-Math.PI / 2)
            If topCleatExists Then
                If strutType = "SW" Then
                    tempVec.Create(0, -m_DiagonalBrace.OffsetZ, 0)
                    tmpCS.TranslateCS(tempVec)
                    tempVec.Create(0, -RailData.Height + RailData.GaugeLine1 + RailData.GaugeLine2 / 2 + 75, 0)
                    tmpCS.TranslateCS(tempVec)
                    topBolt = ThisJoint.CreateBoltInfinitMid(tmpRole, BoltsGrade, "CSK", 0, 50, 1, 2, m_DiagonalBrace.BoltsDiameter, tmpCS)
                Else
                    tempVec.Create(0, RailData.GaugeLine2 / -2, 0)
                    tmpCS.TranslateCS(tempVec)
                    topBolt = ThisJoint.CreateBoltInfinitMid(tmpRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, m_DiagonalBrace.BoltsDiameter, tmpCS)
                End If
                topBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.STEEL_BOLT_ASSEMBLE_NORMAL
                topBolt.BoltSet = BoltsAssembly
                topBolt.SetHoleTolerance(2, True)
                topBolt.BindingLengthAddition = 6
                aliases = ThisJoint.CreateObjectsArray()
                aliases.Add(DiagonalBrace)
                aliases.Add(topRail)
                aliases.Add(topClamp)
                topBolt.Connect(aliases, AstSTEELAUTOMATIONLib.eAssembleLocation.STEEL_BOLT_ASSEMBLE_NORMAL)
                ResultObjects.Add(topBolt)

                pHolePar = ThisJoint.CreateBoltHoleParameter
                pHolePar.HoleType = AstSTEELAUTOMATIONLib.eHoleType.STEEL_HOLE_COVER_PLATE
                pHolePar.HoleTolerance = 2
                pHolePar.HoleHeadDiameter = m_DiagonalBrace.BoltsDiameter * 2
                pHolePar.HoleSunkDepth = (m_DiagonalBrace.BoltsDiameter * 2 - m_DiagonalBrace.BoltsDiameter - 2) / 2
                pHolePar.HoleAlpha_e = 90.0#
                topBolt.ChangeHole(topRail, pHolePar)

                pHolePar.HoleType = AstSTEELAUTOMATIONLib.eHoleType.STEEL_HOLE_NORMAL
                pHolePar.HoleTolerance = 30 + 2 - m_DiagonalBrace.BoltsDiameter
                topBolt.ChangeHole(topClamp, pHolePar)
            Else
                If m_StrutStaggerFact < 0 AndAlso multiFactor > 0 Then
                ElseIf m_StrutStaggerFact > 0 AndAlso multiFactor < 0 Then
                ElseIf strutType = "SS" Then
                    If m_RailCount <> NumberOfRails - 2 Then GoTo SkipBrace
                End If
                topBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, tmpCS)
                topBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.STEEL_BOLT_ASSEMBLE_NORMAL
                topBolt.BoltSet = BoltsAssembly
                topBolt.SetHoleTolerance(2, True)
                topBolt.BindingLengthAddition = 6
                aliases = ThisJoint.CreateObjectsArray()
                aliases.Add(DiagonalBrace)
                aliases.Add(topRail)
                topBolt.Connect(aliases, AstSTEELAUTOMATIONLib.eAssembleLocation.STEEL_BOLT_ASSEMBLE_NORMAL)
                ResultObjects.Add(topBolt)

            End If
        End If
SkipBrace:
        If strutType = "SS" AndAlso m_RailCount > 0 Then
            If m_StrutStaggerFact > 0 AndAlso multiFactor < 0 Then
                Return DoNotCreateBrace
            ElseIf m_StrutStaggerFact < 0 AndAlso multiFactor > 0 Then

                Return DoNotCreateBrace
            End If
        End If
        pointBT.setFrom(bottomPoint7)
        tempVec.setFrom(tmpCS1.ZAxis)
        tempVec.Normalize()
        tempVec.Multiply(-m_DiagonalBrace.OffsetZ)
        pointBT.Add(tempVec)
        tmpCS.setFrom(tmpCS1)
        tmpCS.Origin = pointBT
        tmpCS.RotateCSAroundX(Math.PI / 2)
        If bottomCleatExists Then
            If strutType = "SW" Then
                tempVec.Create(0, m_DiagonalBrace.OffsetZ, 0)
                tmpCS.TranslateCS(tempVec)
                tempVec.Create(0, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 75, 0)
                tmpCS.TranslateCS(tempVec)
                bottomBolt = ThisJoint.CreateBoltInfinitMid(tmpRole, BoltsGrade, "CSK", 0, 50, 1, 2, m_DiagonalBrace.BoltsDiameter, tmpCS)
            Else
                tempVec.Create(0, RailData.GaugeLine2 / 2, 0)
                tmpCS.TranslateCS(tempVec)
                bottomBolt = ThisJoint.CreateBoltInfinitMid(tmpRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, m_DiagonalBrace.BoltsDiameter, tmpCS)
            End If
            bottomBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.STEEL_BOLT_ASSEMBLE_NORMAL
            bottomBolt.BoltSet = BoltsAssembly
            bottomBolt.SetHoleTolerance(2, True)
            bottomBolt.BindingLengthAddition = 6
            aliases = ThisJoint.CreateObjectsArray()
            aliases.Add(DiagonalBrace)
            aliases.Add(bottomRail)
            aliases.Add(counterFormPlate)
            bottomBolt.Connect(aliases, AstSTEELAUTOMATIONLib.eAssembleLocation.STEEL_BOLT_ASSEMBLE_NORMAL)
            ResultObjects.Add(bottomBolt)
            bhd = ThisJoint.CreateBoltHoleParameter
            bhd.HoleType = AstSTEELAUTOMATIONLib.eHoleType.STEEL_HOLE_COVER_PLATE
            bhd.HoleTolerance = 2
            bhd.HoleHeadDiameter = m_DiagonalBrace.BoltsDiameter * 2
            bhd.HoleSunkDepth = (m_DiagonalBrace.BoltsDiameter * 2 - m_DiagonalBrace.BoltsDiameter - 2) / 2
            bhd.HoleAlpha_e = 90.0#
            bottomBolt.ChangeHole(bottomRail, bhd)
            bhd.HoleType = AstSTEELAUTOMATIONLib.eHoleType.STEEL_HOLE_NORMAL
            bhd.HoleTolerance = 30 + 2 - m_DiagonalBrace.BoltsDiameter
            bottomBolt.ChangeHole(counterFormPlate, bhd)
        Else
            bottomBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, tmpCS)
            bottomBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.STEEL_BOLT_ASSEMBLE_NORMAL
            bottomBolt.BoltSet = BoltsAssembly
            bottomBolt.SetHoleTolerance(2, True)
            bottomBolt.BindingLengthAddition = 6
            aliases = ThisJoint.CreateObjectsArray()
            aliases.Add(DiagonalBrace)
            aliases.Add(bottomRail)
            bottomBolt.Connect(aliases, AstSTEELAUTOMATIONLib.eAssembleLocation.STEEL_BOLT_ASSEMBLE_NORMAL)
            ResultObjects.Add(bottomBolt)

        End If
        Return DoNotCreateBrace
    End Function

End Class
