Imports JalreVan

Partial Public Class RuleTests

    ''' <summary>
    ''' How far along the member's system line from its start the point lies.
    ''' </summary>
    Private Shared Function Along(ByVal Member As StraightBeamClass, ByVal Point As Point3d) As Double
        Dim Direction As Vector3d = Member.EndPoint.Subtract(Member.StartPoint)
        Direction.Normalize()
        Return Point.Subtract(Member.StartPoint).DotProduct(Direction)
    End Function

    ''' <summary>
    ''' Where the member's physical start and end lie along its system line.
    ''' </summary>
    Private Shared Function PhysicalEnds(ByVal Member As StraightBeamClass) As Double()
        Return New Double() {-Member.StartLengthOffset, Member.SysLength + Member.EndLengthOffset}
    End Function

    ''' <summary>
    ''' Each restraint strut's holes lie as far in from its cut start as from its cut end (90: end gap
    ''' and cleat rotation, the start's rail thickness cut off with it).
    ''' </summary>
    <Fact>
    Public Sub RoofRestraintStrutHolesLieAsFarInFromEitherEnd()
        Dim Rule As New UltraRoofAntiSag
        Dim Joint As JointClass = PlaceRoof(Rule, Model.Roof(12000, 4))
        Assert.Equal("ROOF_SRS", Rule.MainStrutType)
        Dim Holes As List(Of HoleClass) = Joint.Construction.OfType(Of HoleClass).Where(Function(h) TypeOf h.Owner Is StraightBeamClass AndAlso CType(h.Owner, StraightBeamClass).SectionName = "C20216").ToList()
        Assert.NotEmpty(Holes)
        For Each Strut As StraightBeamClass In Holes.Select(Function(h) CType(h.Owner, StraightBeamClass)).Distinct()
            Dim Ends() As Double = PhysicalEnds(Strut)
            Dim Positions As List(Of Double) = Holes.Where(Function(h) h.Owner Is Strut).SelectMany(Function(h) h.HoleCenters.Cast(Of Point3d)).Select(Function(p) Along(Strut, p)).OrderBy(Function(s) s).ToList()
            Assert.Equal(2, Positions.Count)
            Assert.Equal(90.0, Positions(0) - Ends(0), 6)
            Assert.Equal(90.0, Ends(1) - Positions(1), 6)
        Next
    End Sub

    ''' <summary>
    ''' Each purlin tie reaches as far past the purlin hole at its start as at its end, and each end's
    ''' notch lies in the tie, as far from that end as the other's from its own.
    ''' </summary>
    <Fact>
    Public Sub RoofPurlinTieEndsAndNotchesMirrorEachOther()
        Dim Rule As New UltraRoofAntiSag
        Dim Joint As JointClass = PlaceRoof(Rule, Model.Roof(6000, 4))
        Dim Ties As List(Of StraightBeamClass) = Model.CreatedWithSection(Joint, "C20216")
        Assert.Equal(3, Ties.Count)
        For Each Tie As StraightBeamClass In Ties
            Assert.True(Tie.StartLengthOffset > 0)
            Assert.Equal(Tie.StartLengthOffset, Tie.EndLengthOffset, 6)
            Dim Ends() As Double = PhysicalEnds(Tie)
            Dim Notches As List(Of BeamContourNotchClass) = Joint.Construction.OfType(Of BeamContourNotchClass).Where(Function(n) n.Owner Is Tie).ToList()
            Dim AtStart As List(Of Double) = CType(Notches.Single(Function(n) n.BeamEnd = eBeamEnd.kStart).Contour, Point3dArray).Cast(Of Point3d).Select(Function(p) Along(Tie, p) - Ends(0)).ToList()
            Dim AtEnd As List(Of Double) = CType(Notches.Single(Function(n) n.BeamEnd = eBeamEnd.kEnd).Contour, Point3dArray).Cast(Of Point3d).Select(Function(p) Ends(1) - Along(Tie, p)).ToList()
            Assert.True(AtStart.Min() >= -0.000001 AndAlso AtEnd.Min() >= -0.000001)
            Assert.Equal(AtStart.Min(), AtEnd.Min(), 6)
            Assert.Equal(AtStart.Max(), AtEnd.Max(), 6)
        Next
    End Sub

    ''' <summary>
    ''' Each diagonal brace is cut back at its end as at its start, not lengthened past its top point.
    ''' </summary>
    <Fact>
    Public Sub RoofDiagonalBracesAreCutBackAtBothEnds()
        Dim Rule As New UltraRoofAntiSag
        Dim Joint As JointClass = PlaceRoof(Rule, Model.Roof(6000, 4))
        Model.Change(Joint, Rule, "DiagonalBracePurlinLevels", "2")
        Dim Braces As List(Of StraightBeamClass) = Model.CreatedWithSection(Joint, "C20216").Where(Function(b) Math.Abs(b.StartPoint.x - b.EndPoint.x) > 2000).ToList()
        Assert.Equal(2, Braces.Count)
        For Each Brace As StraightBeamClass In Braces
            Assert.True(Brace.StartLengthOffset < 0)
            Assert.Equal(Brace.StartLengthOffset, Brace.EndLengthOffset, 6)
        Next
    End Sub
End Class
