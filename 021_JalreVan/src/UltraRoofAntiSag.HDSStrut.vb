' Builds one roof anti-sag strut between two neighbouring purlins. A line along the local Y axis,
' shifted along X by SettingOut, is intersected with purlin m_PurlinCount and purlin m_PurlinCount
' + 1, and the two hit points anchor every other part. A cleat is placed at each hit and the strut
' is laid between them and trimmed by shortening planes. The strut is then welded to both cleats,
' the cleats are bolted to the purlins, and matching hole pairs are cut, with each created object
' added to ResultObjects. Bolts are kept in m_StrutFixingBolts by row and purlin, so a later call
' for the next purlin in the same row can reuse the bolt made at this call's second purlin.
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers

Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "Struts"

    ''' <summary>
    ''' Creates the cleats, strut, weld, bolts and holes for the bay that starts at purlin
    ''' m_PurlinCount in row m_RowCount. It throws CancelRuleException if the Y-direction line
    ''' misses either purlin, and nothing is added to ResultObjects before both hits are found.
    ''' </summary>
    Private Sub CreateUltraRoofHDSStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut)
        Dim fileSysCS As CS3d
        Dim originPoint As Point3d
        Dim FaceVector As Vector3d

        ' set the CS in the center of flange strut
        fileSysCS = New CS3d
        ' The working frame is a copy of SystemCS with its origin moved SettingOut along its own X
        ' axis, and every later offset is measured along this frame's axes.
        Call fileSysCS.setFrom(SystemCS)
        FaceVector = New Vector3d
        originPoint = New Point3d
        Call FaceVector.setFrom(fileSysCS.XAxis)
        Call FaceVector.Normalize()
        Call FaceVector.Multiply(SettingOut)
        Call originPoint.setFrom(fileSysCS.Origin)
        Call originPoint.Add(FaceVector)
        fileSysCS.Origin = originPoint

        ' enter in strut
        Dim CleatFirstPoint As Point3d
        Dim CleatSecondPoint As Point3d
        Dim StrutStartPoint As Point3d

        StrutStartPoint = New Point3d
        Dim intersectionAxis As Axis
        Dim CleatBeam As StraightBeam
        Dim PurlinBeam1 As StraightBeam
        Dim PurlinFaceOrigin As New Point3d

        PurlinBeam1 = Purlins.Item(m_PurlinCount)
        Dim PurlinBeam2 As StraightBeam = Purlins.Item(m_PurlinCount + 1)
        Dim IsIntersected As Boolean
        ' set the start strut point
        Call StrutStartPoint.Create(0.0#, -999999.0#, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2.0#)
        Call StrutStartPoint.TransformBy(fileSysCS.Matrix3d)

        intersectionAxis = New Axis
        Call intersectionAxis.Direction.setFrom(fileSysCS.YAxis)
        Call intersectionAxis.Origin.setFrom(StrutStartPoint)

        IsIntersected = False
        Dim tempIntersectionPoint As New Point3d
        ' The same axis is tested against both purlins, so both hits lie on one line parallel to
        ' the frame's Y axis.
        IsIntersected = intersectionAxis.IntersectWithBeam(PurlinBeam1, tempIntersectionPoint, eBodyContext.EBC_NORMAL, True, False)

        If IsIntersected = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        ' From here on StrutStartPoint is the hit on the first purlin and PurlinFaceOrigin is the
        ' hit on the second, and all later geometry refers to these two points.
        Call StrutStartPoint.setFrom(tempIntersectionPoint)
        IsIntersected = intersectionAxis.IntersectWithBeam(PurlinBeam2, tempIntersectionPoint, eBodyContext.EBC_NORMAL, True, False)
        If IsIntersected = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        Call PurlinFaceOrigin.setFrom(tempIntersectionPoint)

        Dim RaftingFaceReversed As Boolean = False

        Dim IsPurlinBottomFlange As Boolean = True
        CleatFirstPoint = New Point3d
        CleatSecondPoint = New Point3d
        ' locate the cleat
        Dim RailThickness As Double = SideAntiSagBase2.GetRailThickness(PurlinBeam1, ManufacturerName)
        ' The first cleat point is the first hit, plus RailThickness along Y, minus Cleat.Offset
        ' along X, plus half of Cleat.Lenght along Z. For example, with Lenght = 100 the point
        ' lies 50 above the hit.
        Call CleatFirstPoint.setFrom(StrutStartPoint)
        Call FaceVector.setFrom(fileSysCS.YAxis)
        Call FaceVector.Normalize()
        Call FaceVector.Multiply(RailThickness)
        Call CleatFirstPoint.Add(FaceVector)
        Call FaceVector.setFrom(fileSysCS.XAxis)
        Call FaceVector.Normalize()
        Call FaceVector.Multiply(-StrutData.Cleat.Offset)
        Call CleatFirstPoint.Add(FaceVector)

        Call FaceVector.setFrom(fileSysCS.ZAxis)
        Call FaceVector.Normalize()
        Call FaceVector.Multiply(StrutData.Cleat.Lenght / 2)
        Call CleatFirstPoint.Add(FaceVector)

        ' second point of the cleat
        Call CleatSecondPoint.setFrom(CleatFirstPoint)
        ' FaceVector still holds +Lenght/2 along Z, so multiplying by -2 turns it into -Lenght.
        ' With Lenght = 100 the second point is 50 below the hit, which centres the cleat on the
        ' hit in Z.
        Call FaceVector.Multiply(-2.0#)
        Call CleatSecondPoint.Add(FaceVector)

        Dim CleatCS As CS3d
        CleatCS = New CS3d
        Call CleatCS.setFrom(fileSysCS)

        ' These two quarter turns set the first cleat's section orientation; the second cleat gets
        ' its own frame further down.
        Call CleatCS.RotateCSAroundY(Math.PI / 2)
        Call CleatCS.RotateCSAroundX(-Math.PI / 2)

        ' The role name joins the purlin and row counters so that each bay's cleat gets its own
        ' role string.
        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName & "#8" & m_PurlinCount & m_RowCount, eClassType.CLASS_STRAIGHTBEAM, False)
        EnableBeamAttributes(m_StrutEndCleatRole)

        CleatBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, CleatFirstPoint, CleatSecondPoint, CleatCS)
        CleatBeam.SetBeamRefAxis(eProfRefAxis.ECRA_SIDE)
        CleatBeam.Material = SRSEndCleatEndCleatMaterial
        CleatBeam.Coating = SRSEndCleatCoating
        CleatBeam.Denotation = SRSEndCleatName
        CleatBeam.Note = SRSEndCleatOthers
        ' ItemNumber is only set when a commodity text is given, so an empty setting keeps the
        ' beam's default.
        If SRSEndCleatCommodity <> "" Then CleatBeam.ItemNumber = SRSEndCleatCommodity
        ResultObjects.Add(CleatBeam)

        Dim BaseCleatPlane As New plane
        ' A plane through the second hit with normal Y is used to carry the first cleat's end
        ' points over to the second purlin.
        Call BaseCleatPlane.CreateFromPointAndNormal(PurlinFaceOrigin, fileSysCS.YAxis)

        ' Projection keeps each point's X and Z but replaces its Y with that of the second hit, so
        ' the RailThickness offset used for the first cleat is not carried over.
        Call CleatFirstPoint.orthoProject(BaseCleatPlane)
        Call CleatSecondPoint.orthoProject(BaseCleatPlane)

        Call CleatCS.setFrom(fileSysCS)

        ' m_RowCount is appended twice so that this role string differs from the first cleat's
        ' role in the same bay.
        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName & "#8" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.CLASS_STRAIGHTBEAM, False)
        EnableBeamAttributes(m_StrutEndCleatRole)

        Call CleatCS.RotateCSAroundZ(-Math.PI / 2)

        ' The end points are passed in reverse order compared with the first cleat, and the frame
        ' is turned -90 degrees about Z, so the second cleat is oriented differently from the
        ' first.
        Dim Cleat2 As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, CleatSecondPoint, CleatFirstPoint, CleatCS)
        Cleat2.SetBeamRefAxis(eProfRefAxis.ECRA_SIDE)
        Cleat2.Material = SRSEndCleatEndCleatMaterial
        Cleat2.Coating = SRSEndCleatCoating
        Cleat2.Denotation = SRSEndCleatName
        Cleat2.Note = SRSEndCleatOthers
        If SRSEndCleatCommodity <> "" Then Cleat2.ItemNumber = SRSEndCleatCommodity
        ResultObjects.Add(Cleat2)

        ' enter in strut
        Dim Strut As StraightBeam
        Dim RailProfHeight As Double

        ' The first cleat's profile width is read back from the created beam, so the first cleat
        ' must exist before the strut is placed.
        RailProfHeight = CleatBeam.getProfType().getGeometricalData(eProfCommonData.WIDTH)

        Call CleatFirstPoint.setFrom(StrutStartPoint)
        Call FaceVector.setFrom(fileSysCS.XAxis)
        Call FaceVector.Normalize()
        Call FaceVector.Multiply(StrutData.Cleat.Offset - RailProfHeight)
        Call FaceVector.Multiply(-1.0#)
        Call CleatFirstPoint.Add(FaceVector)

        Call CleatSecondPoint.setFrom(PurlinFaceOrigin)
        Call CleatSecondPoint.Add(FaceVector)

        ' new strut offset
        Call FaceVector.setFrom(fileSysCS.ZAxis)
        Call FaceVector.Normalize()
        ' Both strut ends are shifted along Z by StrutData.Offset, which keeps the strut parallel
        ' to the line between the two hits.
        Call FaceVector.Multiply(StrutData.Offset)
        Call CleatFirstPoint.Add(FaceVector)
        Call CleatSecondPoint.Add(FaceVector)
        Call CleatCS.setFrom(fileSysCS)
        Call CleatCS.RotateCSAroundZ(Math.PI / 2)

        m_StrutRole = ConstructRole(SRSModelRoleName & "#31" & m_PurlinCount & m_RowCount, eClassType.CLASS_STRAIGHTBEAM, False)
        EnableBeamAttributes(m_StrutRole)

        ' Section names containing "145" (case-insensitive) get an extra -90 degree turn about X
        ' and are built from the second purlin towards the first. For that reason the start and
        ' end shortenings below swap ends in this branch.
        If InStr(StrutData.SectionName, "145", CompareMethod.Text) > 0 Then
            Call CleatCS.RotateCSAroundX(-Math.PI / 2)
            Strut = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_StrutRole, CleatSecondPoint, CleatFirstPoint, CleatCS)
            Strut.SetBeamRefAxis(StrutData.PointRefFactor)
            ' strut start shortening
            Call FaceVector.setFrom(fileSysCS.YAxis)
            Call FaceVector.Normalize()
            ' At the end built from the first hit, the cut plane sits RailThickness + EndGap along
            ' +Y from the strut point. For example, a thickness of 2 and a gap of 5 put the plane
            ' 7 in.
            Call FaceVector.Multiply(RailThickness + StrutData.EndGap)
            Call originPoint.setFrom(Strut.EndPoint)
            Call originPoint.Add(FaceVector)
            Call BaseCleatPlane.CreateFromPointAndNormal(originPoint, fileSysCS.YAxis)
            Dim strutShortStart As BeamShortening = Strut.addBeamShortening(eBeamEnd.EB_END, BaseCleatPlane)
            ResultObjects.Add(strutShortStart)
            ' strut end shortening
            Call FaceVector.setFrom(fileSysCS.YAxis)
            Call FaceVector.Normalize()
            ' At the end near the second purlin, the cut plane sits EndGap back along -Y.
            Call FaceVector.Multiply(StrutData.EndGap * -1.0#)
            Call originPoint.setFrom(Strut.StartPoint)
            Call originPoint.Add(FaceVector)
            Call BaseCleatPlane.CreateFromPointAndNormal(originPoint, fileSysCS.YAxis)
            Dim strutShorEnd As BeamShortening = Strut.addBeamShortening(eBeamEnd.EB_START, BaseCleatPlane)
            ResultObjects.Add(strutShorEnd)
        Else
            ' Built from the first hit to the second, so the start shortening here uses StartPoint
            ' and the end shortening uses EndPoint.
            Strut = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_StrutRole, CleatFirstPoint, CleatSecondPoint, CleatCS)
            Strut.SetBeamRefAxis(StrutData.PointRefFactor)
            ' strut start shortening
            Call FaceVector.setFrom(fileSysCS.YAxis)
            Call FaceVector.Normalize()
            Call FaceVector.Multiply(RailThickness + StrutData.EndGap)
            Call originPoint.setFrom(Strut.StartPoint)
            Call originPoint.Add(FaceVector)
            Call BaseCleatPlane.CreateFromPointAndNormal(originPoint, fileSysCS.YAxis)
            Dim strutShortStart As BeamShortening = Strut.addBeamShortening(eBeamEnd.EB_START, BaseCleatPlane)
            ResultObjects.Add(strutShortStart)
            ' strut end shortening
            Call FaceVector.setFrom(fileSysCS.YAxis)
            Call FaceVector.Normalize()
            Call FaceVector.Multiply(StrutData.EndGap * -1.0#)
            Call originPoint.setFrom(Strut.EndPoint)
            Call originPoint.Add(FaceVector)
            Call BaseCleatPlane.CreateFromPointAndNormal(originPoint, fileSysCS.YAxis)
            Dim strutShorEnd As BeamShortening = Strut.addBeamShortening(eBeamEnd.EB_END, BaseCleatPlane)
            ResultObjects.Add(strutShorEnd)
        End If

        Strut.Material = SRSMaterial
        Strut.Coating = SRSCoating
        Strut.Denotation = SRSName
        Strut.Note = SRSOthers
        If SRSCommodity <> "" Then Strut.ItemNumber = SRSCommodity
        ' Only the strut is flagged as main part with a prefix and assembly; the cleats are not.
        Strut.IsMainPart = True
        Strut.MainPartPrefix = SRSPrefix
        Strut.Assembly = LotOrPhase

        ResultObjects.Add(Strut)

        Dim WeldCentralPoint As New Point3d
        ' At this point originPoint is the origin of the last shortening plane, which lies at the
        ' second-purlin end in either branch, so the weld is placed there.
        Call WeldCentralPoint.setFrom(originPoint)

        Dim StrutWeldArray As AstObjectsArr
        StrutWeldArray = ThisJoint.CreateObjectsArray()
        StrutWeldArray.Add(Strut)
        StrutWeldArray.Add(CleatBeam)
        StrutWeldArray.Add(Cleat2)

        Dim UltraRoofWeld1 As Weld
        ' weld the strut to both cleats
        UltraRoofWeld1 = ThisJoint.CreateWeld(m_WeldRole, CType(UpperWeldType, eWeldType), UpperWeldSize, WeldCentralPoint, fileSysCS)
        UltraRoofWeld1.AssemblyLocation = eAssembleLocation.EASS_UP
        ' first seam
        Call UltraRoofWeld1.ChangeSeamType(eWeldSeam.EWS_FIRST, CType(UpperWeldType, eWeldType), CType(UpperWeldShape, eWeldSurface), CType(UpperWeldPreparation, eWeldSeamExecType), UpperWeldSize, LowerWeldUpperDist)
        ' second seam
        Call UltraRoofWeld1.ChangeSeamType(eWeldSeam.EWS_SECOND, CType(LowerWeldType, eWeldType), CType(LowerWeldShape, eWeldSurface), CType(LowerWeldPreparation, eWeldSeamExecType), LowerWeldSize, LowerWeldUpperDist)
        Call UltraRoofWeld1.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        Call UltraRoofWeld1.Connect(StrutWeldArray, eAssembleLocation.EASS_UP)
        ResultObjects.Add(UltraRoofWeld1)

        ' add the strut bolts
        Dim CleatToPurlinBoltsArray As AstObjectsArr
        Dim NumberOfBolts_Y As Integer
        Dim StrutBolt1 As Bolt
        CleatToPurlinBoltsArray = ThisJoint.CreateObjectsArray()
        ' The first bolt group always includes the first cleat; the purlin is only added when a
        ' new bolt is created.
        CleatToPurlinBoltsArray.Add(CleatBeam)

        NumberOfBolts_Y = StrutData.NumberOfBolts_Y

        Call CleatCS.setFrom(fileSysCS)
        ' The bolt frame is centred on the first purlin hit and turned about X so that the pattern
        ' lies in that purlin's face.
        CleatCS.Origin = StrutStartPoint

        Call CleatCS.RotateCSAroundX(Math.PI / 2)
        Call originPoint.setFrom(CleatCS.Origin)
        Call originPoint.TransformBy(SystemCS.Matrix3d.Inverse)

        ' check the strut bolts existences
        Dim StrutCS As New Point3d
        If m_StrutFixingBolts(m_RowCount, m_PurlinCount) IsNot Nothing Then Call StrutCS.setFrom(m_StrutFixingBolts(m_RowCount, m_PurlinCount).cs.Origin)

        Call StrutCS.TransformBy(SystemCS.Matrix3d.Inverse)

        ' A new bolt is made if none is stored for this row and purlin, or if the stored bolt is
        ' not within GaugeLine2 of this hit according to IsBoltsNearBy.
        If (m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing) OrElse _
             Not (IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_PurlinCount), StrutStartPoint, PurlinData.GaugeLine2)) Then

            ' The bolt pattern uses HolesPitch_X and GaugeLine2 as pitches with NumberOfBolts_X by
            ' NumberOfBolts_Y bolts, centred on CleatCS.
            StrutBolt1 = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, _
                                                         BoltGrade, BoltType, _
                                                        StrutData.HolesPitch_X, _
                                                        PurlinData.GaugeLine2, _
                                                        StrutData.NumberOfBolts_X, _
                                                        NumberOfBolts_Y, _
                                                       StrutData.BoltDiameter, CleatCS)
            StrutBolt1.AssemblyLocation = eAssembleLocation.EASS_DOWN ' must be a down bolt
            StrutBolt1.BoltSet = BoltAssembly
            StrutBolt1.SetHoleTolerance(2.0, True)
            ' The new bolt is stored before it is connected, so later checks for this row and
            ' purlin find it.
            m_StrutFixingBolts(m_RowCount, m_PurlinCount) = StrutBolt1
            CleatToPurlinBoltsArray.Add(PurlinBeam1)
            Call StrutBolt1.Connect(CleatToPurlinBoltsArray, eAssembleLocation.EASS_DOWN)

            ResultObjects.Add(StrutBolt1)

        Else
            ' Reusing the stored bolt connects it only to this cleat, because the array holds just
            ' CleatBeam here. The stored bolt is not added to ResultObjects a second time.
            StrutBolt1 = m_StrutFixingBolts(m_RowCount, m_PurlinCount)
            Call StrutBolt1.Connect(CleatToPurlinBoltsArray, eAssembleLocation.EASS_DOWN)
        End If

        '*******************************************
        ' add the strut bolts on the second cleat
        '*******************************************
        Call CleatCS.setFrom(fileSysCS)
        CleatCS.Origin = PurlinFaceOrigin
        NumberOfBolts_Y = StrutData.NumberOfBolts_Y
        Call CleatCS.RotateCSAroundX(Math.PI / 2)

        Dim StrutBolt2 As Bolt
        ' The bolt at the second purlin is always newly created, with the same pattern settings as
        ' the first bolt.
        StrutBolt2 = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, _
                                                         BoltGrade, BoltType, _
                                                         StrutData.HolesPitch_X, _
                                                         PurlinData.GaugeLine2, _
                                                         StrutData.NumberOfBolts_X, _
                                                         NumberOfBolts_Y, _
                                                         StrutData.BoltDiameter, CleatCS)

        StrutBolt2.AssemblyLocation = eAssembleLocation.EASS_DOWN ' must be a down bolt
        StrutBolt2.BoltSet = BoltAssembly
        StrutBolt2.SetHoleTolerance(2.0, True)

        CleatToPurlinBoltsArray = ThisJoint.CreateObjectsArray()

        CleatToPurlinBoltsArray.Add(Cleat2)
        CleatToPurlinBoltsArray.Add(PurlinBeam2)

        ' Storing this bolt at m_PurlinCount + 1 overwrites any earlier entry in that slot. It is
        ' the entry that the next bay's check at its first purlin will find.
        m_StrutFixingBolts(m_RowCount, m_PurlinCount + 1) = StrutBolt2

        Call StrutBolt2.Connect(CleatToPurlinBoltsArray, eAssembleLocation.EASS_DOWN)

        ResultObjects.Add(StrutBolt2)

        Call CleatCS.setFrom(fileSysCS)
        Call FaceVector.setFrom(fileSysCS.YAxis)
        Call FaceVector.Normalize()
        ' The hole origin is the first hit, plus (RailThickness + StrutData.CSRotation) along Y,
        ' minus Cleat.Offset along X, with the frame then turned about Y.
        Call FaceVector.Multiply(RailThickness + StrutData.CSRotation)
        Call originPoint.setFrom(StrutStartPoint)
        Call originPoint.Add(FaceVector)
        Call FaceVector.setFrom(fileSysCS.XAxis)
        Call FaceVector.Normalize()
        Call FaceVector.Multiply(-StrutData.Cleat.Offset)
        Call originPoint.Add(FaceVector)
        CleatCS.Origin = originPoint

        Call CleatCS.RotateCSAroundY(Math.PI / 2)

        Dim HoleRole As Role = ConstructRole("Hole", eClassType.CLASS_HOLE, False)
        Dim HolePatternOnStrut As Hole
        ' Each hole pattern is a 2 by 1 row of round holes of diameter BoltDiameter + 2.
        ' StrutData.Cleat.Rotation is used as the spacing along the first direction, with zero
        ' spacing along the second.
        HolePatternOnStrut = Strut.CreateHolePattern(HoleRole, eHoleType.EHT_ROUND, ePatternArranger.EPA_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.EB_START, CleatCS)
        HolePatternOnStrut.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0.0#, 2, 1)
        ResultObjects.Add(HolePatternOnStrut)

        Dim CleatAHolePattern As Hole
        ' The same frame is used on the first cleat as on the strut, so the two hole pairs line
        ' up.
        CleatAHolePattern = CleatBeam.CreateHolePattern(HoleRole, eHoleType.EHT_ROUND, ePatternArranger.EPA_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.EB_START, CleatCS)
        CleatAHolePattern.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0.0#, 2, 1)
        ResultObjects.Add(CleatAHolePattern)

        Call originPoint.setFrom(PurlinFaceOrigin)
        Call FaceVector.setFrom(fileSysCS.YAxis)
        Call FaceVector.Normalize()
        Call FaceVector.Multiply(StrutData.CSRotation * -1.0#)
        Call originPoint.Add(FaceVector)
        Call FaceVector.setFrom(fileSysCS.XAxis)
        Call FaceVector.Normalize()
        Call FaceVector.Multiply(-StrutData.Cleat.Offset)
        Call originPoint.Add(FaceVector)
        ' This is the mirror of the first hole origin for the PurlinBeam2 end: -CSRotation along Y
        ' and -Cleat.Offset along X from the second purlin hit.
        CleatCS.Origin = originPoint

        ' CleatCS keeps the Y turn applied for the first hole pair, so only its origin moves to
        ' the second purlin end and the hole orientation stays the same.
        Dim StrutBHolePattern As Hole = Strut.CreateHolePattern(HoleRole, eHoleType.EHT_ROUND, ePatternArranger.EPA_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.EB_START, CleatCS)
        StrutBHolePattern.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0.0#, 2, 1)
        ResultObjects.Add(StrutBHolePattern)

        ' This pattern matches the strut's second hole pair on the second cleat, using the same
        ' frame and the same spacing.
        Dim CleatBHolePattern As Hole = Cleat2.CreateHolePattern(HoleRole, eHoleType.EHT_ROUND, ePatternArranger.EPA_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.EB_START, CleatCS)
        CleatBHolePattern.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0.0#, 2, 1)
        ResultObjects.Add(CleatBHolePattern)

    End Sub

#End Region

End Class
