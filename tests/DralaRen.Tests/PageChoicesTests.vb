Imports DralaRen

''' <summary>
''' The choices the ZenreNia pages offer beyond the first build: the roof's sag bars, cladding and
''' roof conditions and a cantilever, and the side rails' vertical rails and top hats up to an eaves
''' beam flush with the rails' outer face.
''' </summary>
Public Class PageChoicesTests

    <Fact>
    Public Sub RoofRestraintBuildsForEachSystemThePageOffers()
        Dim Members As List(Of StraightBeamClass) = Model.Roof(6000, 4)
        Using Box As New MessageAnswers
            For Each Choice As String() In {New String() {"SagBarType", "Threaded"}, New String() {"RoofCladdingType", "NonRestrained"}, _
                                           New String() {"RoofCladdingType", "RigidFixStrut"}, New String() {"RoofCondition", "MonoPitch"}, _
                                           New String() {"RoofCondition", "Tiled"}}
                Dim Rule As New ZenreNiaRoofAntiSag
                Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2), eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)
                Model.Change(Joint, Rule, Choice(0), Choice(1))
                ' A sag bar or strut in each of the three purlin gaps, and the eaves brace.
                Assert.Equal(4, Model.Created(Joint, "Cold_Rolled_Strut").Count + Model.Created(Joint, "Cold_Rolled_Tie").Count)
            Next
            ' Over a single rafter the purlins cantilever: threaded sag bars at half their reach.
            Dim Cantilever As JointClass = Model.Place(New ZenreNiaRoofAntiSag, Members(0), eUIErrorCodes.SelectionCancel, Model.Picks(Members.Skip(3)), Members(2), eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)
            Assert.Equal({3000.0}, Model.Created(Cantilever, "Cold_Rolled_Tie").Select(Function(t) t.StartPoint.x).Distinct())
        End Using
    End Sub

    <Fact>
    Public Sub RigidFixCantileverReachingToMinusXGetsItsStrutsHalfWayAlongTheReach()
        Dim Members As List(Of StraightBeamClass) = Model.Roof(6000, 4)
        ' Over the rafter at x = 6000 alone the purlins reach 6000 toward -x.
        Dim Rule As New ZenreNiaRoofAntiSag
        Rule.CladdingType = "RigidFixStrut"
        Using Box As New MessageAnswers
            Dim Joint As JointClass = Model.Place(Rule, Members(1), eUIErrorCodes.SelectionCancel, Model.Picks(Members.Skip(3)), eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)
            ' Rigid-fix cladding on a cantilever is not restrained: a strut in each of the three purlin
            ' gaps, bolted to the purlins at half the reach.
            Assert.Equal(3, Model.Created(Joint, "Cold_Rolled_Strut").Count)
            Assert.Equal({3000.0}, Joint.Construction.OfType(Of BoltClass).Select(Function(b) Math.Round(b.cs.Origin.x)).Distinct())
        End Using
    End Sub

    <Fact>
    Public Sub SideRailCleatsAndTopHatsReachTheEavesBeam()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        ' The eaves beam's outer face flush with the rails' (y = -297), where the top hats' probe runs.
        Members(2) = Model.Beam("CR_EB", "EB20220", {0, -243, 6501}, {6000, -243, 6501})
        Dim Rule As New ZenreNiaSideRailAntiSagNew
        Using Box As New MessageAnswers
            Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2))
            For Each Choice As String() In {New String() {"SideRailRestraintType", "Verticalrail"}, New String() {"UseTopHat", "1"}}
                ' The eaves hanger's and the eaves strut's dropped cleats have a section and a length.
                Assert.All(Joint.Construction.OfType(Of StraightBeamClass), Sub(b) Assert.True(b.SectionName <> "" AndAlso b.SysLength > 1))
                Model.Change(Joint, Rule, Choice(0), Choice(1))
            Next
            ' Top hats from below the first rail up to the eaves beam.
            Assert.Equal(6602.0, Model.Created(Joint, "Cold_Rolled_Tie").Max(Function(t) t.EndPoint.z))
            ' The sleeve over their joint lies as they do, round both, bolted to each.
            Dim Sleeve As StraightBeamClass = Model.Created(Joint, "Cold_Rolled_Tie").Single(Function(b) b.SectionName = "C20514")
            Dim TopHats As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie").Where(Function(b) b IsNot Sleeve AndAlso b.EndPoint.z > Sleeve.StartPoint.z AndAlso b.StartPoint.z < Sleeve.EndPoint.z).ToList()
            Assert.All(Model.Created(Joint, "Cold_Rolled_Tie").Where(Function(b) b IsNot Sleeve), Sub(t) Assert.True(t.cs.ZAxis.IsCodirectionalWith(Sleeve.cs.ZAxis)))
            AssertBoltedThroughSleeveAndEach(Joint, Sleeve, TopHats)
        End Using
    End Sub

    <Fact>
    Public Sub TopHatsAtAColumnAreJoinedByASleeveLyingAsTheyDoWithABoltIntoEach()
        Dim Members As List(Of StraightBeamClass) = Model.Column(3)
        ' Both eaves beams' outer faces flush with the rails' (y = -297), where the top hats' probe runs.
        Members(7) = Model.Beam("CR_EB", "EB20220", {150, -243, 6501}, {-6000, -243, 6501})
        Members(8) = Model.Beam("CR_EB", "EB20220", {-150, -243, 6501}, {6000, -243, 6501})
        Dim Rule As New ZenreNiaVCRatColumn
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Model.Picks(Members.Skip(1).Take(3)), Model.Picks(Members.Skip(4).Take(3)), Members(7), Members(8))
        Using Box As New MessageAnswers
            Model.Change(Joint, Rule, "UseTopHat", 1)
            Assert.Empty(Box.Messages)
        End Using
        ' Two top hats up to the eaves beam, and the sleeve over their joint with its section as theirs.
        Dim Parts As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie")
        Dim Sleeve As StraightBeamClass = Parts.Single(Function(b) b.SectionName = "C20514")
        Dim TopHats As List(Of StraightBeamClass) = Parts.Where(Function(b) b IsNot Sleeve).ToList()
        Assert.All(TopHats, Sub(t) Assert.True(t.cs.ZAxis.IsCodirectionalWith(Sleeve.cs.ZAxis) AndAlso t.cs.YAxis.IsCodirectionalWith(Sleeve.cs.YAxis)))
        AssertBoltedThroughSleeveAndEach(Joint, Sleeve, TopHats)
    End Sub

    <Fact>
    Public Sub SideRailTopHatsSplitAFirstRailGapLongerThanOnePiece()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 2)
        Members(2) = Model.Beam("CR_EB", "EB20220", {0, -243, 6501}, {6000, -243, 6501})
        ' The second rail 4400 above the first: the first 4000 piece ends between them.
        Members(4) = Model.Beam("CR_C", "C20216", {0, -196, 5400}, {6000, -196, 5400}, 90)
        Dim Rule As New ZenreNiaSideRailAntiSagNew
        Using Box As New MessageAnswers
            Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2))
            Model.Change(Joint, Rule, "SideRailRestraintType", "Verticalrail")
            Model.Change(Joint, Rule, "UseTopHat", 1)
            Dim TopHats As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie").Where(Function(b) b.SectionName = "C20216").ToList()
            Assert.Equal({4000.0, 1634.0}, TopHats.Select(Function(t) Math.Round(t.EndPoint.z - t.StartPoint.z)))
        End Using
    End Sub

    <Fact>
    Public Sub TopHatsAtAColumnSplitAFirstRailGapLongerThanOnePiece()
        Dim Members As List(Of StraightBeamClass) = Model.Column(2)
        Members(0) = Model.Beam("HEA", "HEA200", {0, 0, 0}, {0, 0, 6400})
        ' The second rails 4400 above the first: the first 4000 piece ends between them.
        Members(2) = Model.Beam("CR_C", "C20216", {150, -196, 5400}, {-6000, -196, 5400}, 90)
        Members(4) = Model.Beam("CR_C", "C20216", {-150, -196, 5400}, {6000, -196, 5400}, 90)
        Members(5) = Model.Beam("CR_EB", "EB20220", {150, -243, 6501}, {-6000, -243, 6501})
        Members(6) = Model.Beam("CR_EB", "EB20220", {-150, -243, 6501}, {6000, -243, 6501})
        Dim Rule As New ZenreNiaVCRatColumn
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Model.Picks(Members.Skip(1).Take(2)), Model.Picks(Members.Skip(3).Take(2)), Members(5), Members(6))
        Using Box As New MessageAnswers
            Model.Change(Joint, Rule, "UseTopHat", 1)
        End Using
        Dim TopHats As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie").Where(Function(b) b.SectionName = "C20216").ToList()
        Assert.Equal({4000.0, 1634.0}, TopHats.Select(Function(t) Math.Round(t.EndPoint.z - t.StartPoint.z)))
    End Sub

    ''' <summary>Each top hat takes the sleeve's joint bolt and a pair of its angled side bolts, and each
    ''' of the three runs from the sleeve straight into the top hat: the sleeve lies against it.</summary>
    Private Shared Sub AssertBoltedThroughSleeveAndEach(ByVal Joint As JointClass, ByVal Sleeve As StraightBeamClass, ByVal TopHats As List(Of StraightBeamClass))
        Assert.Equal(2, TopHats.Count)
        For Each TopHat As StraightBeamClass In TopHats
            Dim Bolts As List(Of BoltClass) = Joint.Construction.OfType(Of BoltClass).Where(Function(b) b.ConnectedParts.Contains(TopHat) AndAlso b.ConnectedParts.Contains(Sleeve)).ToList()
            Assert.Equal(3, Bolts.Count)
            Assert.All(Bolts, Sub(b) Assert.True(Closed(b, TopHat, Sleeve)))
        Next
    End Sub

End Class
