Imports ObleRa

''' <summary>
''' The lattice beam: lacings between the chords at the node lines, in the order of the lines along
''' the chords, its per-node lists saved with the joint, and the node lines it refuses.
''' </summary>
Public Class LatticeBeamTests

    Private Shared Function Place(ByVal Rule As TalvedexLatticeBeam, ByVal Members As List(Of StraightBeamClass), ByVal ParamArray Nodes As StraightBeamClass()) As JointClass
        ' The top chord picked at its start, then the bottom chord and the node lines.
        Return Model.Place(Rule, New AstUIPick(Members(1), Members(1).StartPoint), Members(0), Model.Picks(Nodes))
    End Function

    Private Shared Function Ends(ByVal Lacing As StraightBeamClass) As Double()
        Return {Math.Round(Lacing.StartPoint.x), Math.Round(Lacing.StartPoint.z), Math.Round(Lacing.EndPoint.x), Math.Round(Lacing.EndPoint.z)}
    End Function

    <Fact>
    Public Sub ALatticeBeamLacesItsNodeLinesInTurnFromTheTopChord()
        Dim Members As List(Of StraightBeamClass) = Model.Lattice(0, 1500, 3000, 4500, 6000)
        Dim Rule As New TalvedexLatticeBeam
        ' The node lines picked out of their order along the chords.
        Dim Joint As JointClass = Place(Rule, Members, Members(4), Members(2), Members(6), Members(3), Members(5))

        Assert.Equal(5, Rule.NumberOfNodes)
        Dim Lacings As List(Of StraightBeamClass) = Joint.Construction.OfType(Of StraightBeamClass).Where(Function(b) b.SectionName = "SHS60x60x4").ToList()
        Assert.Equal(4, Lacings.Count)
        ' From node to node, from the top chord down and up again; each system line ends where it
        ' meets its neighbour's.
        Assert.Equal({0.0, 985.0, 1500.0, 15.0}, Ends(Lacings(0)))
        Assert.Equal({1500.0, 15.0, 3000.0, 985.0}, Ends(Lacings(1)))
        Assert.Equal({4500.0, 15.0, 6000.0, 985.0}, Ends(Lacings(3)))
        ' Both ends cut back to the inner nodes, and one weld joins chords, lacings and node lines.
        Assert.Equal(8, Joint.Construction.OfType(Of BeamShorteningClass).Count())
        Dim Weld As WeldClass = Joint.Construction.OfType(Of WeldClass).Single()
        Assert.Equal(11, Weld.ConnectedParts.Count)
        ' The node lines are trimmed to the chords' inner faces.
        Assert.Equal({50.0, 950.0}, {Math.Round(Members(2).StartPoint.z), Math.Round(Members(2).EndPoint.z)})
    End Sub

    <Fact>
    Public Sub OnBentChordsTheNodeLinesAreTrimmedToArcsAboutTheChordsCentre()
        ' Chords bent about one centre, radii 20000 and 21000, ends at x = 0 and 6000.
        Dim Center As Point3d = ASBaseLibrary.ConstructionHelpers.ConstructPoint3d(3000, 0, -20000)
        Dim Members As List(Of StraightBeamClass) = Model.Lattice(0, 1500, 3000, 4500, 6000)
        For Chord As Integer = 0 To 1
            Dim z As Double = Math.Sqrt((20000.0 + 1000 * Chord) ^ 2 - 3000.0 ^ 2) - 20000.0
            Members(Chord) = New BentBeamClass("SHS", "SHS100x100x6.3", ASBaseLibrary.ConstructionHelpers.ConstructPoint3d(0, 0, z), _
                                               ASBaseLibrary.ConstructionHelpers.ConstructPoint3d(6000, 0, z), Center, Nothing)
        Next
        Dim Joint As JointClass = Place(New TalvedexLatticeBeam, Members, Members(4), Members(2), Members(6), Members(3), Members(5))

        Assert.Equal(4, Joint.Construction.OfType(Of StraightBeamClass).Count(Function(b) b.SectionName = "SHS60x60x4"))
        ' Each end of every node line lies on the circle of its chord's inner face about the centre
        ' (20000 + 50 and 21000 - 50), so the lines end lower at the chords' ends than in their middle.
        Assert.Equal({20050.0, 20950.0}, {Math.Round(Members(2).StartPoint.DistanceTo(Center), 3), Math.Round(Members(2).EndPoint.DistanceTo(Center), 3)})
        For Each Line As StraightBeamClass In Members.Skip(3)
            Assert.Equal(Math.Round(Members(2).StartPoint.DistanceTo(Center), 3), Math.Round(Line.StartPoint.DistanceTo(Center), 3))
            Assert.Equal(Math.Round(Members(2).EndPoint.DistanceTo(Center), 3), Math.Round(Line.EndPoint.DistanceTo(Center), 3))
        Next
        Assert.True(Members(2).EndPoint.z < Members(4).EndPoint.z - 200)
    End Sub

    <Fact>
    Public Sub ALacingInsertedAtANodeIsSavedWithTheJointAndBuiltAgainOnReload()
        Dim Members As List(Of StraightBeamClass) = Model.Lattice(0, 1500, 3000, 4500)
        Dim Rule As New TalvedexLatticeBeam
        Dim Joint As JointClass = Place(Rule, Members, Members(2), Members(3), Members(4), Members(5))
        Assert.Empty(Model.Created(Joint, "Lacing_Middle"))

        ' As the second page does: the second node gets an additional lacing, saved and rebuilt.
        Dim Inserted As JointPropertyList = GetType(TalvedexLatticeBeam).GetField("m_LacingInserted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Rule)
        Inserted(2).Value = True
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Dim Additional As StraightBeamClass = Model.Created(Joint, "Lacing_Middle").Single()
        Assert.Equal("SHS50x50x4", Additional.SectionName)
        Assert.Equal(1500.0, Math.Round(Additional.StartPoint.x))

        ' A new rule reads the joint data back: the per-node list still holds the inserted lacing.
        Dim Reloaded As New TalvedexLatticeBeam
        Joint.Rule = Reloaded
        Reloaded.Joint = Joint
        Joint.LoadData(Reloaded)
        Joint.Build()
        Assert.Equal(4, Reloaded.NumberOfNodes)
        Assert.Equal(1500.0, Math.Round(Model.Created(Joint, "Lacing_Middle").Single().StartPoint.x))
    End Sub

    <Fact>
    Public Sub AnInsertedLacingTrimmedToTheChordFacesIsCutAtTheFaceOfEachEnd()
        Dim Members As List(Of StraightBeamClass) = Model.Lattice(0, 1500, 3000)
        Dim Rule As New TalvedexLatticeBeam
        Dim Joint As JointClass = Place(Rule, Members, Members(2), Members(3), Members(4))
        Dim Inserted As JointPropertyList = GetType(TalvedexLatticeBeam).GetField("m_LacingInserted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Rule)
        Inserted(2).Value = True
        Rule.TrimSystemLinesToChordFace = True
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        ' Up from the bottom chord's face to the top chord's, its start cut at the bottom face and
        ' its end at the top one.
        Dim Additional As StraightBeamClass = Model.Created(Joint, "Lacing_Middle").Single()
        Assert.Equal({1500.0, 50.0, 1500.0, 950.0}, Ends(Additional))
        Dim Cuts As List(Of BeamShorteningClass) = Joint.Construction.OfType(Of BeamShorteningClass).Where(Function(s) s.Owner Is Additional).ToList()
        Assert.Equal(50.0, Math.Round(Cuts.Single(Function(s) s.BeamEnd = eBeamEnd.kStart).cs.Origin.z))
        Assert.Equal(950.0, Math.Round(Cuts.Single(Function(s) s.BeamEnd = eBeamEnd.kEnd).cs.Origin.z))
    End Sub

    <Fact>
    Public Sub TwoNodeLinesGetTheOneLacingBetweenThem()
        Dim Members As List(Of StraightBeamClass) = Model.Lattice(0, 1500)
        Using Answers As New MessageAnswers
            Dim Joint As JointClass = Place(New TalvedexLatticeBeam, Members, Members(2), Members(3))
            Assert.Empty(Answers.Messages)
            Dim Lacing As StraightBeamClass = Joint.Construction.OfType(Of StraightBeamClass).Single(Function(b) b.SectionName = "SHS60x60x4")
            Assert.Equal({0.0, 985.0, 1500.0, 15.0}, Ends(Lacing))
        End Using
    End Sub

    <Fact>
    Public Sub ASwappedSlopeStartsTheLacingsAtTheBottomChord()
        Dim Members As List(Of StraightBeamClass) = Model.Lattice(0, 1500, 3000)
        Dim Rule As New TalvedexLatticeBeam
        Dim Joint As JointClass = Place(Rule, Members, Members(2), Members(3), Members(4))
        Rule.SwapLacingSlopeDirection = True
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Dim Lacings As List(Of StraightBeamClass) = Joint.Construction.OfType(Of StraightBeamClass).Where(Function(b) b.SectionName = "SHS60x60x4").ToList()
        Assert.Equal({0.0, 15.0, 1500.0, 985.0}, Ends(Lacings(0)))
        Assert.Equal({1500.0, 985.0, 3000.0, 15.0}, Ends(Lacings(1)))
    End Sub

    <Fact>
    Public Sub ANodeLineThatIsNoSetOutLineIsRefused()
        Dim Members As List(Of StraightBeamClass) = Model.Lattice(0, 1500)
        Members.Add(Model.Beam("SHS", "SHS60x60x4", {3000, 0, -100}, {3000, 0, 1100}))
        Dim Rule As New TalvedexLatticeBeam
        ' The warning offers to select again or to cancel: the answer is cancel.
        Using Answers As New MessageAnswers(2)
            Assert.Throws(Of CancelRuleException)(Sub() Place(Rule, Members, Members(2), Members(3), Members(4)))
            Assert.Contains(Rule.ApplicationTitle, Answers.Captions)
            ' Cancel shows no further box.
            Assert.Single(Answers.Messages)
        End Using
    End Sub
End Class
