' Builds one strut between the current side rail and its neighbour, which is the next entry in
' SideRails or, for an eaves hanger, the eaves beam. It also adds the strut's end cuts, holes,
' bolts and, for eaves hangers, a dropped end cleat. A copy of SystemCS is moved along its X axis
' by the setting-out distance, and a line along its Y axis is intersected with both members to
' find the strut ends. Every created object is appended to ResultObjects. m_RailCount and
' m_RowCount pick the rails and array slots. Cleats stored earlier per row are bolted through when
' present, and the eaves bolt is saved per row for later use.
Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2
#Region "Private Variables"
    'Relinquish handles===========================================================
    '==============================================================================

    '==============================================================================
#End Region


#Region "Methods"

    ''' <summary>
    ''' Throws CancelRuleException when the bracing line misses either member. SideRails must hold
    ''' index m_RailCount, and also m_RailCount + 1 unless IsEavesHanger is set.
    ''' </summary>
    Private Sub CreateUltraSideTubularStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False, Optional ByVal IsTubular As Boolean = True)

        Dim StartPoint As Point3d
        Dim EndPoint As Point3d

        Dim CurrentRail As StraightBeam
        Dim TubularBeamShortening1 As BeamShortening
        Dim TSCut1 As Double
        Dim TubularBeamShortening2 As BeamShortening
        Dim RotatedBeamRole As Role

        ' Works on a copy, so SystemCS itself is not moved. Its origin is shifted SettingOut units
        ' along the normalised X axis.
        Dim sCS As New CS3d
        sCS.setFrom(SystemCS)

        Dim VectorObj As New Vector3d
        Dim PointObj As New Point3d
        VectorObj.setFrom(sCS.XAxis)
        VectorObj.Normalize()
        VectorObj.Multiply(SettingOut)
        PointObj.setFrom(sCS.Origin)
        PointObj.Add(VectorObj)
        sCS.Origin = PointObj


        Dim SSCS As CS3d
        Dim t3d As Point3d


        t3d = New Point3d
        Dim i3d As Point3d = New Point3d

        CurrentRail = SideRails(m_RailCount)
        Dim tmpNeigbourRail As StraightBeam

        If IsEavesHanger Then
            tmpNeigbourRail = EavesBeam
            ' For the eaves case the line sits a full GaugeLine2 above GaugeLine1, for example 50
            ' + 100 = 150. It is lowered by half a gauge further down, so both cases end at the
            ' same height.
            t3d.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        Else
            tmpNeigbourRail = SideRails(m_RailCount + 1)
            ' With GaugeLine1 = 50 and GaugeLine2 = 100 the line sits at local Z = 100, midway
            ' between the two gauge lines.
            t3d.Create(0, -999999, RailData.GaugeLine1 + (RailData.GaugeLine2 / 2))
        End If

        ' Converts the local point, far on the negative Y side, into world coordinates before the
        ' axis is built.
        t3d.TransformBy(sCS.Matrix3d)

        'Bracing Axis
        Dim BracingAxisSTEEL As New Axis
        BracingAxisSTEEL.Direction.setFrom(sCS.YAxis)
        BracingAxisSTEEL.Origin.setFrom(t3d)

        Dim IsBeamInterrsect As Boolean = False

        Dim iPoint As New Point3d

        ' The first hit on the current rail becomes the strut start reference t3d, and iPoint is
        ' then reused for the neighbour.
        IsBeamInterrsect = BracingAxisSTEEL.IntersectWithBeam(CurrentRail, iPoint, eBodyContext.kNormal, True, False)

        If Not IsBeamInterrsect Then Throw (New CancelRuleException("No intersection point was found."))

        t3d.setFrom(iPoint)

        IsBeamInterrsect = BracingAxisSTEEL.IntersectWithBeam(tmpNeigbourRail, iPoint, eBodyContext.kNormal, True, False)
        If Not IsBeamInterrsect Then Throw (New CancelRuleException("No intersection point was found."))

        '------------------------------------------------------------------------
        '--  Temporary Bracing End point
        '------------------------------------------------------------------------

        i3d.setFrom(iPoint)


        ' Drops both eaves points by GaugeLine2 / 2, from 150 to 100 in the example, so later
        ' offsets apply equally to both cases.
        If IsEavesHanger Then
            VectorObj.setFrom(sCS.ZAxis)
            VectorObj.Normalize()
            VectorObj.Multiply(RailData.GaugeLine2 / -2)
            t3d.Add(VectorObj)
            i3d.Add(VectorObj)
        End If

        StartPoint = New Point3d
        EndPoint = New Point3d

        ' Both strut ends are raised GaugeLine2 / 2 from the reference points, for example from
        ' 100 to 150, onto the upper gauge line. t3d and i3d stay at mid-gauge for holes and
        ' bolts.
        StartPoint.setFrom(t3d)
        VectorObj.setFrom(sCS.ZAxis)
        VectorObj.Normalize()
        VectorObj.Multiply(RailData.GaugeLine2 / 2)
        StartPoint.Add(VectorObj)

        EndPoint.setFrom(i3d)
        EndPoint.Add(VectorObj)

        SSCS = New CS3d

        SSCS.setFrom(sCS)


        '>>Strut------------------------------------------------------------

        m_TSRole = ConstructRole(TubularStrutModelRoleName & "#9" & m_RailCount & m_RowCount, eClassType.kBeamStraightClass, False)
        ' Enables beam attributes on the strut role just built from the role name, rail index and
        ' row index.
        RoofAntiSagBase1.EnableBeamAttributes(m_TSRole)

        Dim RailStrut As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, _
        m_TSRole, StartPoint, EndPoint, SSCS)


        ' The start cut adds the rail thickness to the end gap. With EndGap = 10 and a thickness
        ' of 3, TSCut1 = -13.
        TSCut1 = (-StrutData.EndGap - GetRailThickness(CurrentRail, ManufacturerName))
        Dim TSCut2 As Double



        If IsEavesHanger Then

            TSCut2 = -StrutData.EndGap

            '------------------------------------------------------------------------
            '-- Set Bracing End point Shifted
            '------------------------------------------------------------------------

            PointObj.setFrom(EndPoint)

            ' The eaves strut end is pulled back along -Y by Cleat.Rotation. The cleat hole below
            ' uses the same Y offset, so the two stay aligned.
            VectorObj.setFrom(sCS.YAxis)
            VectorObj.Normalize()
            VectorObj.Multiply(-StrutData.Cleat.Rotation)
            PointObj.Add(VectorObj)

            RailStrut.EndPoint = PointObj

            '------------------------------------------------------------------------------------------------


        Else
            TSCut2 = -StrutData.EndGap

        End If

        RailStrut.Material = TubularStrutMaterial
        RailStrut.Coating = TubularStrutCoating
        RailStrut.Denotation = TubularStrutName
        RailStrut.Note = TubularStrutOthers

        ' ItemNumber is only written when a commodity value is given.
        If TubularStrutCommodity <> ("") Then
            RailStrut.ItemNumber = TubularStrutCommodity
        End If

        RailStrut.IsMainPart = True
        RailStrut.MainPartPrefix = TubularStrutPrefix
        RailStrut.Assembly = LotOrPhase

        ResultObjects.Add(RailStrut)


        '>>Beam shortening at start-----------------------------------------
        VectorObj.setFrom(RailStrut.getSysCSStart.XAxis)
        ' The plane passes through t3d moved TSCut1 along the strut's X axis, for example 13 units
        ' against it. t3d differs from StartPoint only along Z, which is perpendicular to the
        ' strut, so the plane is the same as one through StartPoint.
        VectorObj.Normalize()
        VectorObj.Multiply(TSCut1)
        PointObj.setFrom(t3d)
        PointObj.Add(VectorObj)
        VectorObj.Normalize()
        Dim CutPlane As New plane
        CutPlane.CreateFromPointAndNormal(PointObj, VectorObj)
        TubularBeamShortening1 = RailStrut.addBeamShortening(eBeamEnd.kStart, CutPlane)
        ResultObjects.Add(TubularBeamShortening1)

        '>>Beam shortening at End--------------------------------------------

        VectorObj.setFrom(RailStrut.getSysCSStart.XAxis)
        ' TSCut2 is negated, so the end plane sits EndGap units past EndPoint along the strut's X
        ' axis. For example, EndGap = 10 puts it 10 units beyond the end point.
        VectorObj.Normalize()
        VectorObj.Multiply(TSCut2 * -1)
        PointObj.setFrom(RailStrut.EndPoint)
        PointObj.Add(VectorObj)
        VectorObj.Normalize()
        CutPlane.CreateFromPointAndNormal(PointObj, VectorObj)
        TubularBeamShortening2 = RailStrut.addBeamShortening(eBeamEnd.kEnd, CutPlane)
        ResultObjects.Add(TubularBeamShortening2)
        '----------------------------------------------------------------------
        RotatedBeamRole = ConstructRole("Hole", eClassType.kConnectionHoleBeamClass, False)
        '--------------------------------------------------------------------------------
        '  Define Start pattern order
        '--------------------------------------------------------------------------------
        Dim PatternOrder As Integer = 2
        ' Resets orientation and any earlier translation before placing the rail hole pattern at
        ' t3d.
        SSCS.setFrom(sCS)
        SSCS.Origin = t3d

        ' On the first rail the pattern origin drops GaugeLine2 / 2, from mid-gauge to GaugeLine1,
        ' and PatternOrder becomes 1 instead of 2.
        If m_RailCount = 0 Then
            PatternOrder = 1
            VectorObj.Create(0, 0, RailData.GaugeLine2 / -2)
            SSCS.TranslateCS(VectorObj)
        End If
        SSCS.RotateCSAroundX(Math.PI / 2)

        ' Rail holes are skipped for eaves hangers unless there is only one rail. They are also
        ' skipped on rail 1 when m_IsBottomCSK is set.
        If Not IsEavesHanger OrElse (NumberOfRails = 1) Then
            If Not (m_RailCount = 1 AndAlso m_IsBottomCSK) Then
                Dim tmpHole As Hole = CurrentRail.CreateHolePattern(RotatedBeamRole, eHoleType.kHGeneric, ePatternArranger.kHLinear, StrutData.BoltDiameter + 2, eBeamEnd.kEnd, SSCS)
                tmpHole.SetRectangularArrangerInfo(0, RailData.GaugeLine2, 1, PatternOrder)
                ResultObjects.Add(tmpHole)
            End If
        End If

        ' When the neighbour is the last rail in SideRails, it also gets a two-position pattern at
        ' i3d. No other call creates holes in it.
        If m_RailCount = NumberOfRails - 2 Then
            SSCS.Origin = i3d
            Dim RotatedBeamRole1 As Hole = tmpNeigbourRail.CreateHolePattern(RotatedBeamRole, eHoleType.kHGeneric, ePatternArranger.kHLinear, StrutData.BoltDiameter + 2, eBeamEnd.kEnd, SSCS)
            RotatedBeamRole1.SetRectangularArrangerInfo(0, RailData.GaugeLine2, 1, 2)
            ResultObjects.Add(RotatedBeamRole1)
        End If

        ' For the rail two below the last one with m_IsTopCSK set, the neighbour gets a single
        ' hole. It is moved GaugeLine2 / 2 along the rotated system's Y axis.
        If m_RailCount = NumberOfRails - 3 AndAlso m_IsTopCSK Then
            SSCS.Origin = i3d
            VectorObj.Create(0, RailData.GaugeLine2 / 2, 0)
            SSCS.TranslateCS(VectorObj)
            Dim RotatedBeamRole1 As Hole = tmpNeigbourRail.CreateHolePattern(RotatedBeamRole, eHoleType.kHGeneric, ePatternArranger.kHLinear, StrutData.BoltDiameter + 2, eBeamEnd.kEnd, SSCS)
            RotatedBeamRole1.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(RotatedBeamRole1)
        End If

        ' A field bolt is placed for the first rail and for eaves struts when IsTubular is false.
        ' It is also placed in the two bottom-CSK cases, rail 1 outside eaves and an eaves hanger
        ' with two rails.
        If m_RailCount = 0 OrElse (IsEavesHanger AndAlso Not IsTubular) OrElse (m_RailCount = 1 AndAlso m_IsBottomCSK AndAlso Not IsEavesHanger) _
        OrElse (IsEavesHanger AndAlso NumberOfRails = 2 AndAlso m_IsBottomCSK) Then

            ' The bolt sits at the strut's upper gauge height, t3d plus GaugeLine2 / 2. SSCS keeps
            ' the rotation applied above.
            PointObj.setFrom(t3d)
            VectorObj.setFrom(sCS.ZAxis)
            VectorObj.Normalize()
            VectorObj.Multiply(RailData.GaugeLine2 / 2)
            PointObj.Add(VectorObj)
            SSCS.Origin = PointObj

            '----------- GENERATION OF WAST/FIELD BOLTS------------
            Dim FieldBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_TSBoltsRole, BoltsGrade, _
            "SET SCREW", 0, 0, 1, 1, StrutData.BoltDiameter, SSCS)

            FieldBolt.AssemblyLocation = eAssembleLocation.kAsmToBeErected
            FieldBolt.BoltSet = BoltsAssembly
            FieldBolt.ScrewLength = 30

            ' The bolt always joins the current rail. It also joins the eaves under-cleat or the
            ' CSK strut top cleat for this row, but only when that cleat was stored earlier.
            Dim CObjs As AstObjectsArr = ThisJoint.CreateObjectsArray
            CObjs.Add(CurrentRail)
            If IsEavesHanger AndAlso Not m_EavesHangerUnderCleats(m_RowCount) Is Nothing Then CObjs.Add(m_EavesHangerUnderCleats(m_RowCount))
            If m_RailCount = 1 AndAlso m_IsBottomCSK AndAlso Not m_CSKStrutTopCleats(m_RowCount) Is Nothing Then CObjs.Add(m_CSKStrutTopCleats(m_RowCount))

            FieldBolt.Connect(CObjs, eAssembleLocation.kAsmToBeErected)

            ResultObjects.Add(FieldBolt)
        End If
        '------------End of bolt generation-------------------------

        'Eaves Setting Out Strut
        If IsEavesHanger Then
            '----------- GENERATION OF END CLEAT ON STRUT -------------------------------------------
            Dim StrutEndCleat As StraightBeam

            ' For a cleat, Z is measured from i3d at mid-gauge. Adding Height - GaugeLine1 -
            ' GaugeLine2 / 2 - EavesBeamGaugeLine3 brings it to Height - EavesBeamGaugeLine3, plus
            ' CSRotation.
            SSCS.setFrom(sCS)
            SSCS.Origin = i3d

            VectorObj.Create(-StrutData.Cleat.Offset, 0, RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - EavesBraceData.EavesBeamGaugeLine3 + StrutData.CSRotation)
            SSCS.TranslateCS(VectorObj)

            StartPoint.setFrom(SSCS.Origin)


            ' The cleat runs Cleat.Lenght downward along local Z from that point.
            EndPoint.setFrom(StartPoint)
            VectorObj.setFrom(sCS.ZAxis)
            VectorObj.Normalize()
            VectorObj.Multiply(-StrutData.Cleat.Lenght)

            EndPoint.Add(VectorObj)

            ' These two quarter turns orient the cleat section, and the bottom-right reference
            ' axis then fixes its placement.
            SSCS.RotateCSAroundY(-Math.PI / 2)
            SSCS.RotateCSAroundX(-Math.PI / 2)

            ' VB evaluates + before &, so the name carries the number m_RailCount + 1 rather than
            ' the text of m_RailCount followed by "1".
            m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount + 1 & m_RowCount, eClassType.kBeamStraightClass, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

            StrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, _
            m_StrutEndCleatRole, StartPoint, EndPoint, SSCS)
            StrutEndCleat.SetBeamRefAxis(eProfRefAxis.kBottomRight)

            StrutEndCleat.Material = EndCleatMaterial
            StrutEndCleat.Coating = EndCleatCoating
            StrutEndCleat.Denotation = EndCleatName
            StrutEndCleat.Note = EndCleatOthers

            If EndCleatCommodity <> ("") Then
                StrutEndCleat.ItemNumber = EndCleatCommodity
            End If

            ResultObjects.Add(StrutEndCleat)

            ' The hole origin uses the same -Cleat.Rotation shift as the strut end. It is
            ' StrutData.Offset lower than the cleat start height.
            SSCS.setFrom(sCS)
            SSCS.Origin = i3d
            '>>Cut on start or End-----------------------------------------
            VectorObj.Create(0, -StrutData.Cleat.Rotation, RailData.Height - RailData.GaugeLine1 - _
            (RailData.GaugeLine2 / 2) - EavesBraceData.EavesBeamGaugeLine3 + StrutData.CSRotation - StrutData.Offset)

            SSCS.TranslateCS(VectorObj)
            SSCS.RotateCSAroundX(-Math.PI / 2)

            With StrutEndCleat

                'Hole in Strut End by Eaves cable
                Dim EndCleatHole As Hole = StrutEndCleat.CreateHolePattern(RotatedBeamRole, eHoleType.kHEvenHole, _
                ePatternArranger.kHLinear, StrutData.BoltDiameter + 2, eBeamEnd.kEndUnknown, SSCS)
                EndCleatHole.SetRectangularArrangerInfo(0, 0, 1, 1)
                ' The hole is slotted along its Y axis, with a slot length of Cleat.CSRotation.
                EndCleatHole.SetHoleSlotLength(StrutData.Cleat.CSRotation)
                EndCleatHole.SetHoleSlotDirection(eAxisDirection.kYAxis)
                ResultObjects.Add(EndCleatHole)


            End With
            '----------- GENERATION OF BOLT ON EAVES STRUT------------
            SSCS.setFrom(sCS)
            SSCS.Origin = i3d

            ' The bolt sits at local height Height - EavesBeamGaugeLine3 above the setting-out
            ' origin. It has no CSRotation term.
            VectorObj.Create(0, 0, RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - EavesBraceData.EavesBeamGaugeLine3)

            SSCS.TranslateCS(VectorObj)
            SSCS.RotateCSAroundX(-Math.PI / 2)
            Dim ObjArr As AstObjectsArr = ThisJoint.CreateObjectsArray
            ' The bolt connects the end cleat to the neighbour member, which is the eaves beam in
            ' this branch.
            ObjArr.Add(StrutEndCleat)
            ObjArr.Add(tmpNeigbourRail)

            Dim EavesStrutBolt As Bolt
            EavesStrutBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
            0, 0, 1, 1, StrutData.BoltDiameter, SSCS)


            EavesStrutBolt.AssemblyLocation = eAssembleLocation.kAsmToBeErected
            EavesStrutBolt.BoltSet = BoltsAssembly
            ' A hole tolerance of 2 is set. The hole patterns above likewise use BoltDiameter + 2.
            EavesStrutBolt.SetHoleTolerance(2, True)
            EavesStrutBolt.Connect(ObjArr, eAssembleLocation.kAsmToBeErected)

            ' The bolt is stored in m_EavesHangerBolt for this row, overwriting any earlier bolt
            ' in that slot.
            ResultObjects.Add(EavesStrutBolt)
            'Store Eaves Hanger Bolts/////////////////////////////////
            m_EavesHangerBolt(m_RowCount) = EavesStrutBolt
        End If


        '------------End of bolt generation-------------------------


    End Sub


#End Region

End Class
