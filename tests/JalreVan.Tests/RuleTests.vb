Imports JalreVan

''' <summary>
''' The four LorbeViaUltra rules placed as the host places them, then the rules their results rest
''' on: the span and slope bands of the roof, the apex tie family, the wall's rows and the handing
''' and rail check of the vertical rails at a column.
''' </summary>
Public Class RuleTests

    Private Shared Function PlaceRoof(ByVal Rule As UltraRoofAntiSag, ByVal Members As List(Of StraightBeamClass)) As JointClass
        ' Rafters, purlins, the eaves beam (no cleats on it), no ridge eaves beam.
        Return Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2), Model.Cancel, Model.Abort)
    End Function

    Friend Shared Function PlaceWall(ByVal Rule As UltraSideRailAntiSag, ByVal Span As Double) As JointClass
        ' The columns, the eaves beam, three rails.
        Dim Members As List(Of StraightBeamClass) = Model.Wall(Span, 3)
        Return Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2))
    End Function

    Private Shared Function PlaceApex(ByVal Rule As UltraRoofApexTie, ByVal Width As Double) As JointClass
        ' Both purlins, no existing ties, then the rafters.
        Dim Members As List(Of StraightBeamClass) = Model.Apex(Width)
        Return Model.Place(Rule, Members(0), Members(1), Model.Abort, Members(2), Members(3))
    End Function

    Private Shared Function PlaceColumn(ByVal Rule As UltraVRatColumn, ByVal Section As String) As JointClass
        ' The column, the left rails, the right rails, the left and right eaves beams.
        Dim Members As List(Of StraightBeamClass) = Model.Column(3, Section)
        Return Model.Place(Rule, Members(0), Model.Picks(Members.Skip(1).Take(3)), Model.Picks(Members.Skip(4).Take(3)), Members(7), Members(8))
    End Function

    <Fact>
    Public Sub RoofAntiSagTiesThePurlinsAtMidSpanAndBracesTheEaves()
        Dim Rule As New UltraRoofAntiSag
        Dim Joint As JointClass = PlaceRoof(Rule, Model.Roof(6000, 4))
        Assert.Equal("ROOF_PURLINTIE", Rule.MainStrutType)
        Dim Ties As List(Of StraightBeamClass) = Model.CreatedWithSection(Joint, "C20216")
        Assert.Equal(3, Ties.Count)
        Assert.All(Ties, Sub(Tie) Assert.Equal(3000.0, Tie.StartPoint.x, 0))
        Assert.Single(Model.CreatedWithSection(Joint, "L120x80x10"))
    End Sub

    <Fact>
    Public Sub RoofAntiSagTakesRowsAndStrutsFromTheSpanAndSlopeBands()
        ' 12 m at 10 degrees: restraint struts in thirds of the bay, one per purlin gap and row.
        Dim Rule As New UltraRoofAntiSag
        Dim Struts As List(Of StraightBeamClass) = Model.CreatedWithSection(PlaceRoof(Rule, Model.Roof(12000, 4)), "C20216")
        Assert.Equal("ROOF_SRS", Rule.MainStrutType)
        Assert.Equal(New Double() {4040, 8040}, Struts.Select(Function(s) Math.Round(s.StartPoint.x)).Distinct().OrderBy(Function(x) x).ToArray())
        Assert.Equal(6, Struts.Count)
        ' 9 m at 2 degrees: purlin ties in thirds.
        Rule = New UltraRoofAntiSag
        Dim Ties As List(Of StraightBeamClass) = Model.CreatedWithSection(PlaceRoof(Rule, Model.Roof(9000, 4, 2)), "C20216")
        Assert.Equal("ROOF_PURLINTIE", Rule.MainStrutType)
        Assert.Equal(New Double() {3000, 6000}, Ties.Select(Function(s) Math.Round(s.StartPoint.x)).Distinct().OrderBy(Function(x) x).ToArray())
    End Sub

    <Theory>
    <InlineData("Tubularstrut", "CHS168.3x6.3")>
    <InlineData("Threadedrod", "M12")>
    Public Sub RoofAntiSagStrutsTheBaysBesideADiagonalBraceWithTubesOrThreadedRods(ByVal AdjacentType As String, ByVal Section As String)
        Dim Rule As New UltraRoofAntiSag
        Dim Members As List(Of StraightBeamClass) = Model.Roof(6000, 4)
        Dim Joint As JointClass = PlaceRoof(Rule, Members)
        Model.Change(Joint, Rule, "SagbarTypeAdjacentToSRS", AdjacentType)
        Model.Change(Joint, Rule, "DiagonalBracePurlinLevels", "2")
        ' Two diagonal braces in the braced bay (purlins 2 to 3), struts of the type in the bays below and above it.
        Assert.Equal(2, Model.CreatedWithSection(Joint, Section).Count)
        Assert.Equal(2, Model.CreatedWithSection(Joint, "C20216").Where(Function(b) Math.Abs(b.StartPoint.x - b.EndPoint.x) > 2000).Count)
        Assert.Equal("2,", Rule.DiagonalBracePurlinLevels)
    End Sub

    <Fact>
    Public Sub ApexTieJoinsThePurlinsWithATubularStrutAtMidSpan()
        Dim Rule As New UltraRoofApexTie
        Dim Joint As JointClass = PlaceApex(Rule, 6000)
        Assert.Equal("APEX_TS", Rule.RestraintType)
        Dim Strut As StraightBeamClass = Assert.Single(Model.CreatedWithSection(Joint, "C20216"))
        Assert.InRange(Strut.StartPoint.x, 2900.0, 3100.0)
    End Sub

    <Fact>
    Public Sub ApexTieOnAWideRoofTakesTheNonRestrainingAngleStruts()
        ' Above 10 m the accessories of the non-restraining family are used whatever the cladding.
        Dim Rule As New UltraRoofApexTie
        Dim Joint As JointClass = PlaceApex(Rule, 12000)
        Assert.Equal("Restraining", Rule.CladdingType)
        Assert.Equal("APEX_AS", Rule.RestraintType)
        Assert.Empty(Model.CreatedWithSection(Joint, "C20216"))
        Assert.Equal(3, Model.CreatedWithSection(Joint, "L80x80x8").Count)
        AssertPurlinCleatBoltsThroughTheWebs(Joint)
    End Sub

    <Fact>
    Public Sub SideRailAntiSagStrutsEachRailGapAtMidBay()
        Dim Rule As New UltraSideRailAntiSag
        Dim Joint As JointClass = PlaceWall(Rule, 6000)
        Dim Struts As List(Of StraightBeamClass) = Model.CreatedWithSection(Joint, "C20216")
        Assert.Equal(2, Struts.Count)
        Assert.All(Struts, Sub(Strut) Assert.InRange(Strut.StartPoint.x, 2900.0, 3100.0))
        ' Each strut hangs on two cleats bolted to the rails.
        Assert.Equal(4, Model.CreatedWithSection(Joint, "L100x100x10").Count)
    End Sub

    <Fact>
    Public Sub SideRailAntiSagStrutsAreCutAtTheirOwnEnds()
        Dim Joint As JointClass = PlaceWall(New UltraSideRailAntiSag, 6000)
        ' Each strut runs down from the upper rail: its start loses the end gap (12), its end the gap
        ' and the lower rail's flange (13.6).
        For Each Strut As StraightBeamClass In Model.CreatedWithSection(Joint, "C20216")
            Assert.Equal({-12.0, -13.6}, {Math.Round(Strut.StartLengthOffset, 6), Math.Round(Strut.EndLengthOffset, 6)})
        Next
    End Sub

    <Fact>
    Public Sub SideRailAntiSagWithVerticalRailsBuildsTheRailsAndPCRMembers()
        Dim Rule As New UltraSideRailAntiSag
        Dim Joint As JointClass = PlaceWall(Rule, 6000)
        Rule.PCRModelRoleName = "PCR"
        Rule("SideRailSystemType").Value = "UserDefined"
        For Line As Integer = 1 To 4
            Rule("SettingOut" & Line).Value = 1500
        Next
        Using Box As New MessageAnswers
            Model.Change(Joint, Rule, "SideRailStrutType", "VerticalRail")
        End Using
        ' Three strut lines 1500 apart in both rail gaps: PCR members on the outer two, a vertical rail between.
        Assert.Equal(4, Model.Created(Joint, "PCR").Count)
        Assert.Equal(6, Model.CreatedWithSection(Joint, "C20216").Count)
        Assert.Equal(12, Model.CreatedWithSection(Joint, "L100x100x10").Count)
    End Sub

    <Fact>
    Public Sub VerticalRailAtColumnRunsUpTheColumnOnTheHandedSide()
        Dim Rule As New UltraVRatColumn
        Dim Joint As JointClass = PlaceColumn(Rule, "C20216")
        Dim Rails As List(Of StraightBeamClass) = Model.CreatedWithSection(Joint, "C20216")
        Assert.Equal(3, Rails.Count)
        Assert.All(Rails, Sub(Rail) Assert.True(Rail.StartPoint.x < 0))
        Assert.Equal(6, Joint.Construction.OfType(Of PlateClass).Count)
        ' The fixing bolts found on the first run became inputs.
        Model.Change(Joint, Rule, "VerticalRailatColumnChangeHanding", 1)
        Rails = Model.CreatedWithSection(Joint, "C20216")
        Assert.Equal(3, Rails.Count)
        Assert.All(Rails, Sub(Rail) Assert.True(Rail.StartPoint.x > 0))
    End Sub

    <Fact>
    Public Sub VerticalRailAtColumnRefusesRailsOutsideTheUltraRange()
        Using Answers As New MessageAnswers
            Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Sub() PlaceColumn(New UltraVRatColumn, "C23220"))
            Assert.Contains(Answers.Messages, Function(Text) Text.Contains("C23220"))
        End Using
    End Sub

End Class
