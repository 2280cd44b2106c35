' Places roof anti-sag members for one purlin position and one row. There are two kinds: a rod or
' tubular strut from the current purlin to the member above it, and diagonal braces between two
' adjacent purlins. Both methods move the class's SystemCS origin along its X axis by the row's
' setting out. They then cast a line along the local Y axis to find the purlin contact points, and
' throw CancelRuleException when no intersection exists. m_PurlinCount and m_RowCount must be set
' before each call. Every created strut, bolt, hole pattern and shortening is appended to
' ResultObjects.
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports DSCGEOMCOMLib

Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "Member Variables"

#End Region

#Region "Private Subs"
#Region "Create Ultra Rod Strut"
    ''' <summary>
    ''' Builds one strut from purlin m_PurlinCount to either the next purlin or, when
    ''' IsHotRolledEaves is True, RidgeEavesBeam. It drills its end holes or bolts it and trims both
    ''' ends. Extra holes are added at the eaves purlin and the purlin at index NumberOfPurlins - 2
    ''' unless SettingOut coincides with an eaves brace setting out.
    ''' </summary>
    Private Sub CreateUltraRodStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, _
                                               ByVal StrutType As String, _
                                               Optional ByVal IsHotRolledEaves As Boolean = False)
        Dim StrutLeftPointSysCS As Point3d
        Dim StrutLeftPoint As Point3d
        Dim StrutRightPointSysCS As Point3d
        Dim PurlinIntPoint As Point3d
        Dim Purlin As StraightBeam
        Dim RidgeAdj As StraightBeam
        ' BeamSideSense flips the sign of every gauge-line Z offset below, so HookBolts puts the
        ' strut ends on the opposite gauge line.
        Dim BeamSideSense As Integer = 1

        'RodSag is used to create the Sag_Bar strut in a different side of the sandwich purlin 
        If CladdingFixing = "HookBolts" Then BeamSideSense = -1

        Dim IsValid As Boolean
        Dim StrutObj As StraightBeam
        Dim AssemblyAxis As Axis
        Dim Centre As CS3d
        Dim CutPlane As plane
        Dim Hole As Role
        Dim Holes As Hole
        Dim StartSysCS As New CS3d
        Dim StrutEndShortening As BeamShortening
        Dim StrutEndGap As Double
        Dim CutPlaneNormal As Vector3d
        Dim CutPlaneOrigin As Point3d
        Dim ContactPlaneDistance As Double

        ' Works on a copy so Me.SystemCS is untouched; the copy's origin is moved SettingOut along
        ' X to the strut's row.
        StartSysCS.setFrom(Me.SystemCS)
        CutPlaneNormal = New Vector3d
        CutPlaneOrigin = New Point3d

        CutPlaneNormal.setFrom(StartSysCS.XAxis)
        CutPlaneNormal.Normalize()
        CutPlaneNormal.Multiply(SettingOut)
        CutPlaneOrigin.setFrom(StartSysCS.Origin)
        CutPlaneOrigin.Add(CutPlaneNormal)
        StartSysCS.Origin = CutPlaneOrigin

        StrutLeftPoint = New Point3dClass
        Dim EavesIntPoint As New Point3d
        ' For a cold rolled ridge-adjacent member, the purlin collection must also hold index
        ' m_PurlinCount + 1.
        Purlin = CType(Me.Purlins.Item(Me.m_PurlinCount), StraightBeam)

        If IsHotRolledEaves Then
            RidgeAdj = Me.RidgeEavesBeam
        Else
            'if no ridge hot rolled then the one ridge adjacent is a cold rolled
            RidgeAdj = CType(Me.Purlins.Item(Me.m_PurlinCount + 1), StraightBeam)
        End If
        'Calculate Insertion Point of Strut to the purlin
        StrutLeftPoint.Create(0.0, -999999, Me.PurlinData.GaugeLine1 + Me.PurlinData.GaugeLine2 / 2.0)
        ' The start sits far down the local -Y axis at the height midway between the two gauge
        ' lines, so a line along +Y from it crosses the purlins in order.
        StrutLeftPoint.TransformBy(StartSysCS.Matrix3d)
        AssemblyAxis = New Axis
        AssemblyAxis.Direction.setFrom(StartSysCS.YAxis)
        AssemblyAxis.Origin.setFrom(StrutLeftPoint)
        IsValid = False
        PurlinIntPoint = New Point3dClass
        ' The last two flags of IntersectWithBeam are passed identically in every call in this
        ' file.
        IsValid = AssemblyAxis.IntersectWithBeam(Purlin, PurlinIntPoint, eBodyContext.eBodyContextAllFaces, True, False)

        If Not IsValid Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        StrutLeftPoint.setFrom(PurlinIntPoint)
        CutPlane = New plane
        If IsHotRolledEaves Then
            'Calculate Insertion Point of Strut to the Ridge Beam
            CutPlaneOrigin = GeometryHelpers.CrossSectionCentre(RidgeAdj, eBeamEnd.eUnknown)
            ' For a hot rolled member the end point is not intersected. It is the cross-section
            ' centre moved half the beam height back along Y, then projected onto the plane
            ' through StrutLeftPoint normal to X so both ends share one cross plane.
            CutPlaneNormal.setFrom(StartSysCS.YAxis)
            CutPlaneNormal.Normalize()
            CutPlaneNormal.Multiply(RidgeAdj.getProfType.getGeometricalData(eProfCommonData.eBeamHeight) / -2.0)
            CutPlaneOrigin.Add(CutPlaneNormal)
            CutPlane.CreateFromPointAndNormal(StrutLeftPoint, StartSysCS.XAxis)
            CutPlaneOrigin.orthoProject(CutPlane)
            EavesIntPoint.setFrom(CutPlaneOrigin)
        Else
            ' Reuses the same axis, so the second end lies on the same Y line as StrutLeftPoint.
            IsValid = AssemblyAxis.IntersectWithBeam(RidgeAdj, PurlinIntPoint, eBodyContext.eBodyContextAllFaces, True, False)

            If Not IsValid Then
                Throw New CancelRuleException("No intersection point was found.")
            End If
            EavesIntPoint.setFrom(PurlinIntPoint)
        End If
        StrutLeftPointSysCS = New Point3dClass
        StrutRightPointSysCS = New Point3dClass
        StrutLeftPointSysCS.setFrom(StrutLeftPoint)

        CutPlaneNormal.setFrom(StartSysCS.ZAxis)
        CutPlaneNormal.Normalize()
        ' Example: GaugeLine1 = 30 and GaugeLine2 = 40 give a mid height of 50. With sense 1 the
        ' left end drops to 30, and the right end below rises to 70; HookBolts swaps them.
        CutPlaneNormal.Multiply(Me.PurlinData.GaugeLine2 / -2.0 * BeamSideSense)

        StrutLeftPointSysCS.Add(CutPlaneNormal)
        StrutRightPointSysCS.setFrom(EavesIntPoint)

        If Not IsHotRolledEaves Then
            ' Only a cold rolled upper member gets the opposite offset; the hot rolled end keeps
            ' the projected point unchanged.
            CutPlaneNormal.Multiply(-1.0)
            StrutRightPointSysCS.Add(CutPlaneNormal)
        End If

        Centre = New CS3dClass

        Centre.setFrom(StartSysCS)

        ' These two quarter turns give the strut's cross-section orientation for
        ' CreateStraightBeam.
        Centre.RotateCSAroundZ(Math.PI / 2.0)
        Centre.RotateCSAroundX(Math.PI / 2.0)

        ' The role name joins the purlin and row indices directly after "#52", with no separator.
        Me.m_SagBarRole = ConstructionHelpers.ConstructRole(Me.PurlinTieModelRoleName & "#52" & CStr(Me.m_PurlinCount) & CStr(Me.m_RowCount), eClassType.eModelObject, False)
        EnableBeamAttributes(m_SagBarRole)
        StrutObj = Me.ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SagBarRole, _
                                                   StrutLeftPointSysCS, StrutRightPointSysCS, Centre)

        Hole = ConstructionHelpers.ConstructRole("Hole", eClassType.eHole, False)
        If StrutType = "ROOF_TUBULAR" Then
            'For Tube and Clevis
            ContactPlaneDistance = -StrutData.EndGap - SideAntiSagBase2.GetRailThickness(Purlin, ManufacturerName)
            'when the rodsag is a tubular strut,the strutend has an end gap shortening from the sag
            StrutEndGap = -StrutData.EndGap
            ' The tubular branch trims the start by the end gap plus the rail thickness, both
            ' negative, and the end by the negated end gap.
            StrutObj.Material = Me.TubularStrutMaterial
            StrutObj.Coating = Me.TubularStrutCoating
            StrutObj.Denotation = Me.TubularStrutName
            StrutObj.Note = Me.TubularStrutOthers
            If Me.TubularStrutCommodity <> "" Then StrutObj.ItemNumber = Me.TubularStrutCommodity
            StrutObj.IsMainPart = True
            StrutObj.MainPartPrefix = Me.TubularStrutPrefix
            StrutObj.Assembly = Me.LotOrPhase

            Centre.setFrom(StartSysCS)
            Centre.Origin = StrutLeftPointSysCS
            Centre.RotateCSAroundX(Math.PI / 2.0)

            Dim TSEndBolt As Bolt
            Dim ListOfObjects As AstObjectsArr

            'Create a bolt assembly and hole
            'if the profile is a tubular strut, with end gap
            TSEndBolt = Me.ThisJoint.CreateBoltInfinitMid(Me.m_TSBoltsRole, Me.BoltGrade, "SET SCREW", 0.0, 0.0, 1, 1, StrutData.BoltDiameter, Centre)
            TSEndBolt.AssemblyLocation = eAssembleLocation.eWeb
            TSEndBolt.BoltSet = Me.BoltAssembly
            TSEndBolt.ScrewLength = 30.0
            ' The bolt clamps the purlin and, when present, the top cleat stored for the purlin
            ' below at this row.
            ListOfObjects = Me.ThisJoint.CreateObjectsArray
            ListOfObjects.Add(Purlin)
            If Me.m_PurlinCount > 0 Then
                If Not Me.m_SRSTopCleats(Me.m_PurlinCount - 1, Me.m_RowCount) Is Nothing Then
                    ListOfObjects.Add(Me.m_SRSTopCleats(Me.m_PurlinCount - 1, Me.m_RowCount))
                End If
            End If

            TSEndBolt.Connect(ListOfObjects, eAssembleLocation.eWeb)
            Me.ResultObjects.Add(TSEndBolt)
            ' Stored per purlin and row in m_TSEndBolts for use elsewhere in the class.
            Me.m_TSEndBolts(Me.m_PurlinCount, Me.m_RowCount) = TSEndBolt

            Centre.setFrom(StartSysCS)
            Centre.Origin = StrutRightPointSysCS
            Centre.RotateCSAroundX(-Math.PI / 2.0)

            ' Only the upper member gets a hole here; the lower end is handled by the bolt. Holes
            ' are 2.0 larger than the bolt diameter.
            Holes = RidgeAdj.CreateHolePattern(Hole, eHoleType.eGenericHole, ePatternArranger.eRectangularArranger, _
                                                                      StrutData.BoltDiameter + 2.0, eBeamEnd.eEndPoint, Centre)
            Holes.SetRectangularArrangerInfo(0.0, 0.0, 1, 1)
            Me.ResultObjects.Add(Holes)
        Else
            'for threaded rod
            ContactPlaneDistance = StrutData.EndGap
            ' The threaded rod uses the positive end gap at both ends and gets plain holes in both
            ' members.
            StrutEndGap = StrutData.EndGap

            StrutObj.Material = Me.ThreadedRodMaterial
            StrutObj.Coating = Me.ThreadedRodCoating
            StrutObj.Denotation = Me.ThreadedRodName
            StrutObj.Note = Me.ThreadedRodOthers
            If Me.ThreadedRodCommodity <> "" Then StrutObj.ItemNumber = Me.ThreadedRodCommodity
            StrutObj.IsMainPart = True
            StrutObj.MainPartPrefix = Me.ThreadedRodPrefix
            StrutObj.Assembly = Me.LotOrPhase

            Centre.setFrom(StartSysCS)
            Centre.Origin = StrutLeftPointSysCS
            Centre.RotateCSAroundX(Math.PI / 2.0)

            Holes = Purlin.CreateHolePattern(Hole, eHoleType.eGenericHole, ePatternArranger.eRectangularArranger, _
                                                                      StrutData.BoltDiameter + 2.0, eBeamEnd.eEndPoint, Centre)
            Holes.SetRectangularArrangerInfo(0.0, 0.0, 1, 1)
            Me.ResultObjects.Add(Holes)

            If IsHotRolledEaves Then
                ' A hot rolled member takes its own mid-length orientation for the hole, not the
                ' row CS.
                Centre.setFrom(RidgeAdj.getSysCSMid)
                Centre.Origin = StrutRightPointSysCS
                Centre.RotateCSAroundX(Math.PI / 2.0)
            Else
                Centre.setFrom(StartSysCS)
                Centre.Origin = StrutRightPointSysCS
                Centre.RotateCSAroundX(Math.PI / 2.0)
            End If

            Holes = RidgeAdj.CreateHolePattern(Hole, eHoleType.eGenericHole, ePatternArranger.eRectangularArranger, _
                                                                      StrutData.BoltDiameter + 2.0, eBeamEnd.eEndPoint, Centre)
            Holes.SetRectangularArrangerInfo(0.0, 0.0, 1, 1)
            Me.ResultObjects.Add(Holes)
        End If

        Me.ResultObjects.Add(StrutObj)


        ' The start cut plane lies ContactPlaneDistance along the strut's start X axis from its
        ' start point. Example: EndGap 10 and rail thickness 2 put the tube's plane at -12, and
        ' the rod's at +10.
        CutPlaneNormal.setFrom(StrutObj.getSysCSStart.XAxis)
        CutPlaneNormal.Normalize()
        CutPlaneNormal.Multiply(ContactPlaneDistance)
        CutPlaneOrigin.setFrom(StrutObj.StartPoint)
        CutPlaneOrigin.Add(CutPlaneNormal)
        CutPlaneNormal.Normalize()
        CutPlane.CreateFromPointAndNormal(CutPlaneOrigin, CutPlaneNormal)
        StrutEndShortening = StrutObj.addBeamShortening(eBeamEnd.eStartPoint, CutPlane)
        Me.ResultObjects.Add(StrutEndShortening)

        ' The end cut plane is measured from the end point along the same start X axis by the
        ' negated end gap: -10 for a rod and +10 for a tube with EndGap 10.
        CutPlaneNormal.setFrom(StrutObj.getSysCSStart.XAxis)
        CutPlaneNormal.Normalize()
        CutPlaneNormal.Multiply(StrutEndGap * -1.0)
        CutPlaneOrigin.setFrom(StrutObj.EndPoint)
        CutPlaneOrigin.Add(CutPlaneNormal)
        CutPlaneNormal.Normalize()
        CutPlane.CreateFromPointAndNormal(CutPlaneOrigin, CutPlaneNormal)
        StrutEndShortening = StrutObj.addBeamShortening(eBeamEnd.eEndPoint, CutPlane)
        Me.ResultObjects.Add(StrutEndShortening)

        'If the setting out matches an eaves brace setting out there is no extra hole at the purlin,
        'otherwise extra holes are created at the eaves purlin and at the ridge adjacent purlin.

        Dim IsEavesSettingOut As Boolean = False
        Dim SumSettingOut As Double
        Dim i As Integer

        ' Running sums of the first three setting outs are compared with SettingOut. Upper setting
        ' outs apply when the eaves is hot rolled, eaves brace setting outs otherwise.
        If ((Me.m_PurlinCount = 0) AndAlso (Me.IsEavesBeam)) OrElse (IsHotRolledEaves) Then
            'for eave beam and ridge-eave beam (or when eaves is hot rolled)
            '==============================================
            SumSettingOut = 0.0
            For i = 0 To 2
                If IsHotRolledEaves Then
                    SumSettingOut += Me.m_SettingOutUpper(i)
                Else
                    SumSettingOut += Me.m_EavesBraceSettingOuts(i)
                End If

                ' Example: 500, 300 and 200 give sums 500, 800 and 1000. A SettingOut of 801 is
                ' within the 2.0 tolerance of 800 and counts as an eaves setting out.
                If Math.Abs(SettingOut - SumSettingOut) < 2.0 Then
                    IsEavesSettingOut = True
                    Exit For
                End If
            Next
        End If

        ' StrutLeftPoint here is still the mid-gauge intersection. Moving +GaugeLine2/2 therefore
        ' lands on the gauge line the strut end does not use, and HookBolts flips this just as it
        ' flipped the strut.
        If (Not IsEavesSettingOut) AndAlso (Me.m_PurlinCount = 0) Then 'eaves purlin
            Centre.setFrom(StartSysCS)
            Centre.Origin = StrutLeftPoint
            CutPlaneNormal.Create(0, 0, Me.PurlinData.GaugeLine2 / 2.0)
            If CladdingFixing = "HookBolts" Then
                CutPlaneNormal.Multiply(-1.0)
            End If
            Centre.TranslateCS(CutPlaneNormal)
            Centre.RotateCSAroundX(Math.PI / 2.0)
            Holes = Purlin.CreateHolePattern(Hole, eHoleType.eGenericHole, ePatternArranger.eRectangularArranger, _
                                                                      StrutData.BoltDiameter + 2.0, eBeamEnd.eUnknown, Centre)
            Holes.SetRectangularArrangerInfo(0.0, Me.PurlinData.GaugeLine2, 1, 1)
            Me.ResultObjects.Add(Holes)

        End If

        IsEavesSettingOut = False
        ' The flag is re-evaluated for the purlin at index NumberOfPurlins - 2, using only the
        ' upper setting outs. When IsRidgeEavesBeam is False the flag stays False.
        If (Me.m_PurlinCount = Me.NumberOfPurlins - 2) AndAlso (Me.IsRidgeEavesBeam) Then 'ridge beam

            '==============================================
            SumSettingOut = 0.0
            For i = 0 To 2
                SumSettingOut += Me.m_SettingOutUpper(i)

                If Math.Abs(SettingOut - SumSettingOut) < 2.0 Then
                    IsEavesSettingOut = True
                    Exit For
                End If
            Next
        End If

        ' No extra hole is made when the upper member is hot rolled, since that case is covered by
        ' the eaves check above.
        If (Not IsEavesSettingOut) AndAlso (Not IsHotRolledEaves) AndAlso Me.m_PurlinCount = Me.NumberOfPurlins - 2 Then
            'for a cold rolled ridge ajacent to a purlin
            Centre.setFrom(StartSysCS)
            Centre.Origin = StrutLeftPoint
            ' This offset is the opposite of the eaves-purlin one, so the hole sits on the other
            ' gauge line of the ridge-adjacent member.
            CutPlaneNormal.Create(0, 0, Me.PurlinData.GaugeLine2 / -2.0)
            If CladdingFixing = "HookBolts" Then
                CutPlaneNormal.Multiply(-1.0)
            End If
            Centre.TranslateCS(CutPlaneNormal)
            Centre.RotateCSAroundX(Math.PI / 2.0)
            'Holes at the beam web,in Ridge adjacent
            Holes = RidgeAdj.CreateHolePattern(Hole, eHoleType.eGenericHole, ePatternArranger.eRectangularArranger, _
                                                                      StrutData.BoltDiameter + 2.0, eBeamEnd.eUnknown, Centre)
            Holes.SetRectangularArrangerInfo(0.0, Me.PurlinData.GaugeLine2, 1, 1)
            Me.ResultObjects.Add(Holes)

        End If
    End Sub
#End Region

#Region "Create Ultra diagonal bracing"
    '	~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '   Summary:        Creates diagonal bracing between the current purlin and the next one
    '   ~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '   Arguments:      Setting outs of the previous, current and next row
    '	~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '	Returns:        True if brace strut is created, False otherwise
    '   ~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private Overloads Function CreateUltraDiagonalBrace(ByVal PreSettingOut As Double, ByVal SettingOut As Double, _
                                                            ByVal PostSettingOut As Double) As Boolean
    'Note: Eaves brace which is under purlin has its own settingout measured from outside edge of eave 

        If (m_PurlinCount = 0) AndAlso (Me.IsEavesBeam) AndAlso (Me.EavesBraceTopType = "UnderPurlin") Then
            ' These shifts apply only for an under-purlin eaves brace on the eaves purlin. Each
            ' setting out moves by 100 where a row's SRS offset state differs from its
            ' neighbour's.
            If Me.m_IsSRSOffset(CInt(m_RowCount)) Then
                SettingOut += 100.0
            End If
            If m_RowCount > 0 Then
                If Me.m_IsSRSOffset(CInt(m_RowCount)) AndAlso Not Me.m_IsSRSOffset(CInt(m_RowCount - 1)) Then
                    PreSettingOut += 100.0
                End If
            ElseIf Me.m_IsSRSOffset(CInt(m_RowCount)) Then
                PreSettingOut += 100.0
            End If
            ' Indexes m_IsSRSOffset at m_RowCount + 1, so that array must extend one row past the
            ' current one. When only the current row is offset, the next row's setting out moves
            ' back by 100.
            If Me.m_IsSRSOffset(CInt(m_RowCount + 1)) Then
                If Not Me.m_IsSRSOffset(CInt(m_RowCount)) Then
                    PostSettingOut += 100.0
                End If
            ElseIf Me.m_IsSRSOffset(CInt(m_RowCount)) Then
                PostSettingOut -= 100.0
            End If
        End If
        Dim StrutPointSysCS As New CS3d
        Dim StrutPoint As Point3d
        Dim InPoint As Point3d
        Dim DiagLine As Axis
        Dim IsValid As Boolean
        'Check if required:
        Dim IsPreRequired As Boolean
        Dim IsPostRequired As Boolean
        Dim IsSplit As Boolean
        Dim NoRowsRequired As Integer


        StrutPointSysCS.setFrom(Me.SystemCS)

        Dim CutPlaneNormal As New Vector3d
        Dim NewOrigin As New Point3d

        CutPlaneNormal.setFrom(StrutPointSysCS.XAxis)
        CutPlaneNormal.Normalize()
        CutPlaneNormal.Multiply(SettingOut)
        NewOrigin.setFrom(StrutPointSysCS.Origin)
        NewOrigin.Add(CutPlaneNormal)
        StrutPointSysCS.Origin = NewOrigin

        ' Row count used for the split decision; the eaves purlin may use m_NumberOfFirstRows
        ' instead.
        NoRowsRequired = Me.NumberOfRows
        If m_IsFirstRowDifferent AndAlso m_PurlinCount = 0 Then 'An eaves purlin can have a different number of rows
            NoRowsRequired = Me.m_NumberOfFirstRows
        End If

        StrutPoint = New Point3dClass
        Dim StrutPointAux As New Point3d
        ' Starts far along +Y at GaugeLine1 plus the cleat offset of m_DiagonalBrace. The current
        ' purlin's hit is the lower brace point.
        StrutPoint.Create(0, 99999, Me.PurlinData.GaugeLine1 + Me.m_DiagonalBrace.Cleat.Offset)
        StrutPoint.TransformBy(StrutPointSysCS.Matrix3d)
        DiagLine = New Axis
        DiagLine.Direction.setFrom(StrutPointSysCS.YAxis)
        DiagLine.Origin.setFrom(StrutPoint)
        IsValid = False
        InPoint = New Point3dClass
        IsValid = DiagLine.IntersectWithBeam(Me.Purlins.Item(Me.m_PurlinCount), InPoint, eBodyContext.eBodyContextAllFaces, True, False)

        If Not IsValid Then
            Throw New CancelRuleException()
        End If

        StrutPoint.setFrom(InPoint)

        StrutPointAux.setFrom(StrutPoint)


        DiagLine.Direction.setFrom(StrutPointSysCS.YAxis)
        DiagLine.Direction.Multiply(-1.0)
        DiagLine.Origin.setFrom(StrutPointAux)
        ' From that point the line runs back along -Y to find the next purlin, giving the upper
        ' brace point at the same height.
        IsValid = DiagLine.IntersectWithBeam(Me.Purlins.Item(Me.m_PurlinCount + 1), InPoint, eBodyContext.eBodyContextAllFaces, True, False)

        If Not IsValid Then
            Throw New CancelRuleException()
        End If

        StrutPointAux.setFrom(InPoint)

        IsPreRequired = False
        IsPostRequired = False
        IsSplit = False

        'DEFINE AND CREATE STRUTS
        'middle row only will have real split beam
        If (Me.m_RowCount + 1) < ((NoRowsRequired + 1) / 2) Then
            ' Rows are 1-based here, and the midpoint (NoRowsRequired + 1) / 2 is a Double. For 5
            ' rows, rows 1–2 get a pre brace, row 3 gets both, and rows 4–5 get a post brace; only
            ' rows 1 and 5 are unsplit. For 4 rows the midpoint 2.5 is never hit, so rows 1–2 take
            ' pre and rows 3–4 take post.
            If (Me.m_RowCount + 1) > 1 Then
                'if number of rows is equal to 2 then isSplit=False, if Me.m_rowCount =0 purlin end erection
                IsSplit = True
                'each other row contains a 100% of an strut, not a half
            End If
            IsPreRequired = CreateUltraSingleBrace(-1, PreSettingOut, StrutPoint, StrutPointAux, IsSplit)
        ElseIf (Me.m_RowCount + 1) > ((NoRowsRequired + 1) / 2) Then
            ' The last row is not split.
            If (Me.m_RowCount + 1) <> (NoRowsRequired) Then
                'if 3 rows , the halfplace will be clamped with the middle row.
                IsSplit = True
                'each other row contains a 100% of an strut, not a half
            End If
            IsPostRequired = CreateUltraSingleBrace(1, PostSettingOut, StrutPoint, StrutPointAux, IsSplit)
        Else
            ' The middle row exists only for an odd count. A single row gets both braces unsplit.
            If NoRowsRequired > 1 Then
                'if 3 rows , the halfplace will be clamped with the middle row.
                IsSplit = True
                'each other row contains a 100% of an strut, not a half
            End If
            IsPreRequired = CreateUltraSingleBrace(-1, PreSettingOut, StrutPoint, StrutPointAux, IsSplit)
            IsPostRequired = CreateUltraSingleBrace(1, PostSettingOut, StrutPoint, StrutPointAux, IsSplit)
        End If

        ' Returns True if CreateUltraSingleBrace created at least one brace.
        If IsPreRequired OrElse IsPostRequired Then Return True

        Return False
    End Function
#End Region
#End Region

End Class
