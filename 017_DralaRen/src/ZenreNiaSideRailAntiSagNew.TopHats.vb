' Builds the top-hat struts that run along the system Y axis across a bay's side rails, with the
' sleeves that join their pieces and the bolts that fix them to each rail and, when enabled, to
' the eaves beam. CalculateTopHats must run first. It fills m_RelativeRailDistances with each
' rail's distance from the strut start, then splits the total length into pieces in
' m_TopHatLengths, using a 4000 limit and a 210 clearance between joints and rails.
' CreateZenreNiaTopHat reads both arrays to place the pieces end to end and to choose which piece
' each bolt group joins. GetFlangeWidth serves both by measuring a member's extent along Y.
Imports System.Runtime.InteropServices
Imports System.Math
Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2

#Region "Private Fields"
#End Region


    ''' <summary>
    ''' Places the strut line at settingOut along the system X axis, creates one beam per entry of
    ''' m_TopHatLengths, and then bolts each rail, or the eaves beam, to the piece that crosses it.
    ''' </summary>
    Private Sub CreateZenreNiaTopHat(ByVal settingOut As Double, ByVal tophatData As ColdRolledStrut)

        ' TempCS is a copy of SystemCS, so moving its origin does not disturb SystemCS, which the
        ' bolt section still uses unshifted.
        Dim TempCS As New CS3d
        TempCS.setFrom(SystemCS)
        Dim settingOutVector As New Vector3d
        Dim CSOriginPoint As New Point3d

        ' Prepare settingVector
        settingOutVector.setFrom(TempCS.XAxis)
        ' Normalizing before scaling makes the shift exactly settingOut long, whatever the axis
        ' length.
        settingOutVector.Normalize()
        settingOutVector.Multiply(settingOut)

        CSOriginPoint.setFrom(TempCS.Origin)
        CSOriginPoint.Add(settingOutVector)
        TempCS.Origin = CSOriginPoint

        ' the top point of tophat
        Dim TopPoint As New Point3d
        ' The probe starts 999 below along -Y and 3 under Height along Z, so the Y-direction axis
        ' passes through the depth of rail 0 instead of grazing its top face.
        TopPoint.Create(0, -999, RailData.Height - 3)
        TopPoint.TransformBy(TempCS.Matrix3d)
        Dim verticalAxis As New Axis
        verticalAxis.Direction.setFrom(TempCS.YAxis)
        verticalAxis.Origin.setFrom(TopPoint)
        Dim hitsBeam As Boolean = False

        Dim bottomPoint As New Point3d
        hitsBeam = verticalAxis.IntersectWithBeam(SideRails.Item(0), bottomPoint)

        If Not hitsBeam Then
            ' If the axis misses rail 0, no start point exists and the rule is cancelled.
            Throw New CancelRuleException
        End If
        TopPoint.setFrom(bottomPoint)

        settingOutVector.setFrom(TempCS.ZAxis)
        settingOutVector.Normalize()
        settingOutVector.Multiply(3)
        ' Adding 3 back along Z returns the hit point to Height level. The bolt section later
        ' subtracts 3 again to re-probe the rail.
        TopPoint.Add(settingOutVector)


        settingOutVector.setFrom(TempCS.YAxis)
        settingOutVector.Normalize()
        ' The strut starts TopHatLowerProjection below the rail-0 hit point. This matches the
        ' start used in CalculateTopHats, so the stored distances apply here.
        settingOutVector.Multiply(-TopHatLowerProjection)
        TopPoint.Add(settingOutVector)

        Dim topHatTopPoint As New Point3d
        Dim topHatBPoint As New Point3d
        topHatBPoint.setFrom(TopPoint)

        Dim topHatRefsArr As AstObjectsArr = ThisJoint.CreateObjectsArray()
        Dim tempCS1 As New CS3d
        ' Each piece starts where the previous one ended (topHatBPoint) and extends its length
        ' along Y. The pieces therefore chain with no gaps.
        For i As Integer = LBound(m_TopHatLengths) To UBound(m_TopHatLengths)
            topHatTopPoint.setFrom(topHatBPoint)
            settingOutVector.setFrom(TempCS.YAxis)
            settingOutVector.Normalize()
            settingOutVector.Multiply(m_TopHatLengths(i))
            topHatBPoint.Add(settingOutVector)
            tempCS1.setFrom(TempCS)
            ' The two quarter turns orient the section for the strut running along Y. tempCS1 is
            ' reset from TempCS on every pass, so the rotations do not accumulate.
            tempCS1.RotateCSAroundZ(PI / 2)
            tempCS1.RotateCSAroundX(-PI / 2)
            ' Appending m_RowCount and the piece index gives each piece and each sleeve its own
            ' role name.
            m_TopHatRole = ConstructionHelpers.ConstructRole(TopHatRoleName & "#12" & m_RowCount & i, eClassType.INTERNALMEMBER, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_TopHatRole)

            m_TopHatSleeveRole = ConstructionHelpers.ConstructRole(TopHatSleeveRoleName & "#13" & m_RowCount & i, eClassType.INTERNALMEMBER, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_TopHatSleeveRole)

            Dim tophatbeam As StraightBeam = ThisJoint.CreateStraightBeam(tophatData.ClassName, tophatData.SectionName, m_TopHatRole, topHatTopPoint, topHatBPoint, tempCS1)
            tophatbeam.SetBeamRefAxis(eProfRefAxis.eAuxYZAxis)
            tophatbeam.Material = TopHatMaterial
            tophatbeam.Coating = TopHatCoating
            tophatbeam.Denotation = TopHatName
            tophatbeam.Note = TopHatOthers
            ' An empty TopHatCommodity leaves the beam's own ItemNumber unchanged.
            If TopHatCommodity <> "" Then
                tophatbeam.ItemNumber = TopHatCommodity
            End If
            tophatbeam.IsMainPart = True
            tophatbeam.MainPartPrefix = TopHatPrefix
            tophatbeam.Assembly = LotOrPhase
            ResultObjects.Add(tophatbeam)

            topHatRefsArr.Add(tophatbeam)

            ' From the second piece on, a sleeve joins the previous piece (index i-1 in
            ' topHatRefsArr) to the current one.
            If (i > LBound(m_TopHatLengths)) Then
                CreateZenreNiaTopHatSleeve(topHatRefsArr.Item(i - 1), tophatbeam, tophatData)
            End If

        Next

        ' the distance from start point of top hat to the i-th rail
        Dim tempDistance(UBound(m_TopHatLengths)) As Double
        ' tempDistance(i) is the end position of piece i measured from the start. For example,
        ' lengths 4000 and 1100 give 4000 and 5100.
        For i As Integer = LBound(m_TopHatLengths) To UBound(m_TopHatLengths)
            For j As Integer = 0 To i
                tempDistance(i) = tempDistance(i) + m_TopHatLengths(j)
            Next
        Next


        'settingout from centre line of previous strut to left side of current strut
        ' from left to right.
        settingOutVector.setFrom(SystemCS.YAxis)

        tempCS1.setFrom(SystemCS)
        ' With the eaves hanger strut enabled, one extra bolt group is made for the eaves beam, at
        ' index NumberOfRails.
        Dim lastIndex As [Double] = NumberOfRails - 1


        If (IsEavesBeam AndAlso EavesHangerStrut) Then
            lastIndex = NumberOfRails
        End If


        For i As Integer = 0 To lastIndex
            ' Each bolt origin is measured afresh from the strut start, because
            ' m_RelativeRailDistances holds absolute distances from that start, not increments.
            CSOriginPoint.setFrom(TopPoint)
            Dim topHatAssembly As AstObjectsArr = ThisJoint.CreateObjectsArray()
            Dim Bsetting As Double = 0
            Dim BottompointDiff As New Point3d
            Dim settingUnitVector As New Vector3d

            ' On rail 0, the point is lowered 3 along Z to re-enter the rail depth. The origin
            ' then moves by TopHatLowerProjection plus half the flange width, which puts it at the
            ' rail's flange centre.
            If i < 1 Then
                BottompointDiff.setFrom(TopPoint)

                settingUnitVector.setFrom(SystemCS.ZAxis)
                settingUnitVector.Normalize()
                settingUnitVector.Multiply(-3)
                BottompointDiff.Add(settingUnitVector)

                Bsetting = GetFlangeWidth(SideRails.Item(i), BottompointDiff)

                settingOutVector.Normalize()
                settingOutVector.Multiply(Bsetting / 2 + TopHatLowerProjection)
                CSOriginPoint.Add(settingOutVector)

                tempCS1.Origin = CSOriginPoint

                topHatAssembly.Add(SideRails.Item(i))
                topHatAssembly.Add(topHatRefsArr.Item(0))
            ElseIf i = NumberOfRails AndAlso IsEavesBeam AndAlso EavesHangerStrut Then

                settingOutVector.Normalize()
                ' The stored eaves distance is hit + EavesBeamHeight + TopHatUpperProjection.
                ' Subtracting the projection and (height - gauge1 - gauge2) leaves hit + gauge1 +
                ' gauge2, the bolt line on the eaves beam.
                settingOutVector.Multiply(m_RelativeRailDistances(i - 1) - TopHatUpperProjection - (EavesBraceData.EavesBeamHeight - EavesBraceData.EavesBeamGaugeLine1 - EavesBraceData.EavesBeamGaugeLine2))
                CSOriginPoint.Add(settingOutVector)
                tempCS1.Origin = CSOriginPoint

                topHatAssembly = ThisJoint.CreateObjectsArray()
                topHatAssembly.Add(EavesBeam)
                topHatAssembly.Add(topHatRefsArr.Item(topHatRefsArr.Count - 1))

            ElseIf i = NumberOfRails - 1 AndAlso (Not IsEavesBeam OrElse Not EavesHangerStrut) Then
                BottompointDiff.setFrom(TopPoint)

                settingUnitVector.setFrom(SystemCS.ZAxis)
                settingUnitVector.Normalize()
                settingUnitVector.Multiply(-3)
                BottompointDiff.Add(settingUnitVector)

                Bsetting = GetFlangeWidth(SideRails.Item(i), BottompointDiff)

                settingOutVector.Normalize()
                settingOutVector.Multiply(m_RelativeRailDistances(i - 1) - TopHatUpperProjection - Bsetting / 2)
                CSOriginPoint.Add(settingOutVector)

                tempCS1.Origin = CSOriginPoint

                topHatAssembly.Add(SideRails.Item(i))
                topHatAssembly.Add(topHatRefsArr.Item(topHatRefsArr.Count - 1))
            Else
                settingOutVector.Normalize()
                ' Intermediate rails use their stored distance as it is. With the eaves hanger,
                ' the top rail also lands here, because its distance was not extended.
                settingOutVector.Multiply(m_RelativeRailDistances(i - 1))
                CSOriginPoint.Add(settingOutVector)

                tempCS1.Origin = CSOriginPoint

                topHatAssembly.Add(SideRails.Item(i))
                For j As Integer = 0 To tempDistance.GetUpperBound(0)
                    ' The first piece whose cumulative end passes the rail distance is the piece
                    ' lying across that rail. For example, with ends 4000 and 5100, a rail at 4500
                    ' bolts to piece 1.
                    If m_RelativeRailDistances(i - 1) < tempDistance(j) Then
                        topHatAssembly.Add(topHatRefsArr.Item(j))
                        Exit For
                    End If
                Next

            End If

            ' The bolt group uses the hole pitch, bolt count and diameter of the strut section,
            ' set in tempCS1 at the computed origin.
            Dim bolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, tophatData.HolesPitch_X, 0, tophatData.NumberOfBolts_X, 1, tophatData.BoltDiameter, (tempCS1))
            bolt.AssemblyLocation = eAssembleLocation.AssembleNone
            bolt.BoltSet = BoltsAssembly
            bolt.SetHoleTolerance(2, True)
            bolt.Connect(topHatAssembly)
            ResultObjects.Add(bolt)
        Next i


    End Sub

    ''' <summary>
    ''' Fills m_RelativeRailDistances with distances from the strut start to each rail centre,
    ''' measured along Y at mid-span. It then splits the last (total) distance into m_TopHatLengths.
    ''' </summary>
    Private Sub CalculateTopHats()

        Dim BPoint As New Point3d
        ' Same probe as in CreateZenreNiaTopHat, but at BaySpan / 2 and without the later 3 raise.
        ' Only the Y coordinates are used afterwards.
        BPoint.Create(BaySpan / 2, -999, RailData.Height - 3)
        BPoint.TransformBy(SystemCS.Matrix3d)

        Dim hitsBeam As Boolean = False
        ' Find downward points.
        Dim setAxis As New Axis
        setAxis.Direction.setFrom(SystemCS.YAxis)
        setAxis.Origin.setFrom(BPoint)

        Dim bottomPoint As New Point3d

        hitsBeam = setAxis.IntersectWithBeam(SideRails.Item(0), bottomPoint)

        If Not hitsBeam Then
            Throw New CancelRuleException
        End If
        BPoint.setFrom(bottomPoint)

        Dim settingOutVector As New Vector3d
        settingOutVector.setFrom(SystemCS.YAxis)
        settingOutVector.Normalize()
        settingOutVector.Multiply(-TopHatLowerProjection)
        BPoint.Add(settingOutVector)

        setAxis.Origin.setFrom(BPoint)

        settingOutVector.setFrom(SystemCS.YAxis)

        Dim BPointDiff As New Point3d
        BPointDiff.setFrom(BPoint)

        ' BPointDiff is the start in SystemCS local coordinates, so each later distance is a
        ' difference in local y.
        BPointDiff.TransformBy(SystemCS.Matrix3d.Inverse)

        ' calculating the distance between adjacent rails
        Dim i As Integer
        Dim setBeamMembers As StraightBeam
        Dim setFlangeWidth As Double
        ' When the loop ends, i equals NumberOfRails, and the branches below rely on that value.
        For i = 1 To NumberOfRails - 1
            setBeamMembers = SideRails.Item(i)


            hitsBeam = setAxis.IntersectWithBeam(setBeamMembers, bottomPoint)

            If Not hitsBeam Then
                Throw New CancelRuleException
            End If
            setFlangeWidth = GetFlangeWidth(setBeamMembers, BPoint)

            settingOutVector.Normalize()
            settingOutVector.Multiply(setFlangeWidth / 2)
            ' The stored distance runs to the rail's flange centre: the hit point plus half the
            ' width measured by GetFlangeWidth.
            bottomPoint.Add(settingOutVector)


            bottomPoint.TransformBy(SystemCS.Matrix3d.Inverse)

            ' ReDim Preserve grows the array one entry per rail, so entry i-1 belongs to rail i.
            ' Rail 0 gets no entry because it defines the start.
            ReDim Preserve m_RelativeRailDistances(i - 1)
            m_RelativeRailDistances(i - 1) = bottomPoint.y - BPointDiff.y
        Next i

        If IsEavesBeam AndAlso EavesHangerStrut Then
            ' setting out from i-th rail to upper centre line of eaves beam.
            setBeamMembers = EavesBeam


            hitsBeam = setAxis.IntersectWithBeam(setBeamMembers, bottomPoint)

            If Not hitsBeam Then
                Throw New CancelRuleException
            End If
            bottomPoint.TransformBy(SystemCS.Matrix3d.Inverse)

            ' Index i-1 (NumberOfRails-1) appends one extra entry for the eaves beam. It becomes
            ' the total length: the hit point plus beam height plus upper projection.
            ReDim Preserve m_RelativeRailDistances(i - 1)
            m_RelativeRailDistances(i - 1) = bottomPoint.y - BPointDiff.y
            'positive distance from upper centre line of eaves beam to eaves beam
            m_RelativeRailDistances(i - 1) += EavesBraceData.EavesBeamHeight + TopHatUpperProjection
        Else
            ' Without the eaves hanger, the top rail's entry (i-2) is extended by half its flange
            ' plus TopHatUpperProjection and becomes the total length. setFlangeWidth still holds
            ' the value from the last loop pass.
            m_RelativeRailDistances(i - 2) += setFlangeWidth / 2 + TopHatUpperProjection
        End If

        Dim maxDistance As Double = 4000
        ' should be re-distribute the result.

        ' Calculate the max distance, which is 4000.
        ' and also should satisfy the condiction that the mini distance of two adjacent sleeves is more than 210mm.

        If m_RelativeRailDistances(m_RelativeRailDistances.GetUpperBound(0)) <= maxDistance Then
            ' A total of 4000 or less gives a single piece.
            ReDim m_TopHatLengths(0)
            m_TopHatLengths(0) = m_RelativeRailDistances(m_RelativeRailDistances.GetUpperBound(0))
        Else
            Dim currentDistance As Double = 0
            Dim currentSetting As Double
            Dim setIndex As Integer = 0
            Dim j As Integer = 0
            Dim setSummation As Double = maxDistance
            ' setSummation is the farthest point reachable if the next piece were a full 4000. A
            ' rail beyond that reach forces a joint, and each joint must stay at least 210 clear
            ' of a rail centre.
            For i = LBound(m_RelativeRailDistances) To UBound(m_RelativeRailDistances)
                currentDistance = m_RelativeRailDistances(i)

                If (currentDistance > setSummation) Then
                    ' If new defined range just covers the current range, then first to expand the new defined range.
                    If currentDistance - 210 >= setSummation Then
                        ' A full 4000 piece is allowed only if its end lies at least 210 past the
                        ' previous rail (or past the start). Example: rails at 1800, 3600, 5100
                        ' give 3600 + 210 = 3810 ≤ 4000, so the first piece is 4000.
                        If If(i > LBound(m_RelativeRailDistances), m_RelativeRailDistances(i - 1), 0.0) + 210 <= setSummation Then
                            ReDim Preserve m_TopHatLengths(setIndex)
                            m_TopHatLengths(setIndex) = maxDistance
                            setSummation = setSummation + maxDistance
                            setIndex = setIndex + 1
                        Else
                            ReDim Preserve m_TopHatLengths(setIndex)

                            ' Otherwise the joint moves back to 210 before the previous rail.
                            ' Example: rails at 1800, 3900, 5100 give 3900 + 210 > 4000, so the
                            ' piece is 3900 - 210 = 3690, and the reach becomes 7690.
                            currentDistance = m_RelativeRailDistances(i - 1)
                            For j = LBound(m_TopHatLengths) To UBound(m_TopHatLengths)
                                currentDistance = currentDistance - m_TopHatLengths(j)
                            Next
                            m_TopHatLengths(setIndex) = currentDistance - 210
                            setSummation = 0
                            For j = LBound(m_TopHatLengths) To UBound(m_TopHatLengths)
                                setSummation = setSummation + m_TopHatLengths(j)
                            Next
                            setSummation = setSummation + maxDistance
                            setIndex = setIndex + 1
                        End If
                    Else
                        ' The rail lies within 210 beyond the reach, so the joint is set 210
                        ' before this rail. The piece is the rail distance, minus the lengths
                        ' already placed, minus 210.
                        ReDim Preserve m_TopHatLengths(setIndex)
                        For j = LBound(m_TopHatLengths) To UBound(m_TopHatLengths)
                            currentDistance = currentDistance - m_TopHatLengths(j)
                        Next
                        m_TopHatLengths(setIndex) = currentDistance - 210
                        setSummation = 0
                        For j = LBound(m_TopHatLengths) To UBound(m_TopHatLengths)
                            setSummation = setSummation + m_TopHatLengths(j)
                        Next
                        setSummation = setSummation + maxDistance
                        setIndex = setIndex + 1
                    End If
                End If
            Next

            ' Adding the rest length
            currentSetting = 0
            ' currentSetting is the part of the total that lies past the last member's bolt line.
            ' When the loop finishes, i equals the entry count, which is the top rail's index in
            ' the non-eaves case.
            If IsEavesBeam AndAlso EavesHangerStrut Then
                currentSetting = EavesBraceData.EavesBeamHeight + TopHatUpperProjection
            Else
                ' here i is the index of the top rail
                currentSetting = GetFlangeWidth(SideRails.Item(i), BPoint) / 2 + TopHatUpperProjection
            End If
            ' The last piece takes the remaining length. The split loop has already added at least
            ' one piece here, because the total exceeds the initial 4000 reach, so setIndex - 1 is
            ' valid.
            ReDim Preserve m_TopHatLengths(setIndex)
            currentDistance = m_RelativeRailDistances(m_RelativeRailDistances.GetUpperBound(0))
            setSummation = 0
            For j = LBound(m_TopHatLengths) To UBound(m_TopHatLengths)
                setSummation = setSummation + m_TopHatLengths(j)
            Next
            Dim DifferentialLength As Double = 0
            ' If the last joint would fall within 210 of the final member's bolt line, the
            ' previous piece is shortened so the joint sits exactly 210 before it. The last piece
            ' grows by the same amount.
            If (currentDistance - currentSetting - 210 < setSummation) Then
                DifferentialLength = setSummation - (currentDistance - currentSetting - 210)
                m_TopHatLengths(setIndex - 1) = m_TopHatLengths(setIndex - 1) - DifferentialLength
                m_TopHatLengths(setIndex) = currentDistance - setSummation + DifferentialLength
            Else
                m_TopHatLengths(setIndex) = currentDistance - setSummation
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the member's extent along the system Y axis at the reference point, in local units.
    ''' </summary>
    Private Function GetFlangeWidth(ByVal CRmember As StraightBeam, ByVal BtmRefPoint As Point3d) As Double

        ' Finding top hat width by measuring the flange width of supplied beam, for the point which is on the web at the supplied point.
        Dim PointDiffer As New Point3d, FlangeCheckPoint As New Point3d

        Dim verticalAxis As New Axis
        verticalAxis.Direction.setFrom(SystemCS.YAxis)
        verticalAxis.Origin.setFrom(BtmRefPoint)

        ' Intersect points for top of Rail (BPoint is 999 mm above the SysCS, hence 999 mm above the rail bottom flange).
        Dim hitsBeam As Boolean = False

        ' The first hit gives the near edge of the member along +Y.
        hitsBeam = verticalAxis.IntersectWithBeam(CRmember, FlangeCheckPoint)

        If Not hitsBeam Then
            Throw New CancelRuleException
        End If
        'Create differnce by moving toward bottom.

        PointDiffer.setFrom(FlangeCheckPoint)

        Dim settingOutVector As New Vector3d
        settingOutVector.setFrom(SystemCS.YAxis)
        settingOutVector.Normalize()
        settingOutVector.Multiply(999)
        ' Moving 999 past the near edge and probing back along -Y gives the opposite edge.
        FlangeCheckPoint.Add(settingOutVector)

        settingOutVector.Multiply(-1)
        verticalAxis.Direction.setFrom(settingOutVector)
        verticalAxis.Origin.setFrom(FlangeCheckPoint)

        hitsBeam = verticalAxis.IntersectWithBeam(CRmember, FlangeCheckPoint)

        If Not hitsBeam Then
            Throw New CancelRuleException
        End If

        PointDiffer.TransformBy(SystemCS.Matrix3d.Inverse)      ' Move the topmost Vertical Position to Bottom position, leaving the horizontal Spacing as is.
        FlangeCheckPoint.TransformBy(SystemCS.Matrix3d.Inverse)   ' Move the bottom-most Vertical position to bottom position, leaving the horizontal Spacing as is.

        ' Both points are in local coordinates, so the width is their y difference. For example,
        ' edges at y 100 and 160 give 60.
        Return FlangeCheckPoint.y - PointDiffer.y
    End Function


End Class
