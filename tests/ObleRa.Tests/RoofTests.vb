Imports ObleRa

''' <summary>
''' The roof rules: RoundLok sag bars between the purlins with the eaves brace, and the apex ties
''' across the ridge.
''' </summary>
Public Class RoofTests

    <Fact>
    Public Sub ARoofBayGetsRoundLokSagBarsAtMidSpanAndAnEavesBrace()
        Dim Members As List(Of StraightBeamClass) = Model.Roof(5000, 3)
        Dim Rule As New TalvedexRoofAntiSag
        ' Rafters, purlins out of order, the eaves beam (no cleats), no ridge eaves beam.
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(5), Members(3), Members(4)), Members(2), _
                                              eUIErrorCodes.SelectionCancel, eUIErrorCodes.InputAbort)
        Assert.Equal("MidSpan", Rule.RoofSystemType)
        Assert.Equal({2500.0, 2500.0}, {Rule.SettingOut1, Rule.SettingOut2})

        ' One sag bar in each gap between the purlins, at mid-span.
        Dim SagBars As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie")
        Assert.Equal(2, SagBars.Count)
        Assert.All(SagBars, Sub(b) Assert.Equal("MET RoundLok 16", b.SectionName))
        Assert.All(SagBars, Sub(b) Assert.Equal(2500.0, Math.Round(b.StartPoint.x)))
        ' The eaves brace runs from a cleat bolted to the eaves beam up to the first purlin.
        Dim Brace As StraightBeamClass = Model.Created(Joint, "Cold_Rolled_Strut").Single(Function(b) b.SectionName = "L120x80x10")
        Assert.True(Brace.EndPoint.y > Members(3).StartPoint.y - 100)
        Assert.Contains(Joint.Construction.OfType(Of BoltClass), Function(b) b.ConnectedParts.Contains(Members(2)))
    End Sub

    <Fact>
    Public Sub AThirdSpanSystemPutsTwoRowsOfSagBarsIntoEachGap()
        Dim Members As List(Of StraightBeamClass) = Model.Roof(5000, 3)
        Dim Rule As New TalvedexRoofAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(3), Members(4), Members(5)), Members(2), _
                                              eUIErrorCodes.SelectionCancel, eUIErrorCodes.InputAbort)
        Rule.RoofSystemType = "ThirdSpan"
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Dim SagBars As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie")
        Assert.Equal({1667.0, 1667.0, 3333.0, 3333.0}, SagBars.Select(Function(b) Math.Round(b.StartPoint.x)).OrderBy(Function(x) x))
        Assert.Equal(2, Model.Created(Joint, "Cold_Rolled_Strut").Count)
    End Sub

    <Fact>
    Public Sub AnApexTieIsARoundLokTieAndABoltedStrutForNonRestrainedCladding()
        Dim Members As List(Of StraightBeamClass) = Model.Apex(6000)
        Dim Rule As New TalvedexRoofApexTie
        ' Both purlins, no existing ties, then the rafters that span the roof.
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), eUIErrorCodes.InputAbort, Members(2), Members(3))
        Assert.Equal("AR", Rule.RestraintType)
        Dim Tie As StraightBeamClass = Model.Created(Joint, "Cold_Rolled_Tie").Single()
        Assert.Equal("MET RoundLok 16", Tie.SectionName)
        Assert.Equal(2960.0, Math.Round(Tie.StartPoint.x))
        Assert.Equal(2, Joint.Construction.OfType(Of HoleClass).Count())

        ' Non-restrained cladding, as the page sets it: cleats bolted to each purlin and a welded strut.
        Rule.CladdingType = "NonRestrained"
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Assert.Equal("AN", Rule.RestraintType)
        Assert.Equal("MET SA60", Model.Created(Joint, "Cold_Rolled_Strut").Single().SectionName)
        Assert.Equal(2, Model.Created(Joint, "Cold_Rolled_Acc").Count)
        Assert.Equal(2, Joint.Construction.OfType(Of BoltClass).Count())
        Assert.Empty(Model.Created(Joint, "Cold_Rolled_Tie"))
        ' Each cleat's bolts into its purlin run through the cleat's leg lying on the purlin's web:
        ' just behind the web (4 mm back along the bolt, within the 8 mm leg) lies the leg.
        For Each Cleat As StraightBeamClass In Model.Created(Joint, "Cold_Rolled_Acc")
            Dim Bolt As BoltClass = Joint.Construction.OfType(Of BoltClass).Single(Function(b) b.ConnectedParts.Contains(Cleat))
            For Each Mid As Point3d In Bolt.MidPoints
                Assert.True(InSection(Cleat, Mid.x - Bolt.Normal.x * 4, Mid.y - Bolt.Normal.y * 4, Mid.z - Bolt.Normal.z * 4))
            Next
        Next
        AssertPurlinCleatBoltsThroughTheWebs(Joint)
    End Sub
End Class
