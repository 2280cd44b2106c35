Imports ObleRa

''' <summary>
''' The side-rail rule: struts between the rails at the setting-outs of the bay and the eaves hanger
''' up to the eaves beam.
''' </summary>
Public Class SideRailTests

    <Fact>
    Public Sub SideRailsGetStrutsBetweenThemAtMidSpanAndAnEavesHanger()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        Dim Rule As New TalvedexSideRailAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(3), Members(2), Members(4)), Members(5))
        ' The rails' section gives the restraint type from the template table.
        Assert.Equal("RCR", Rule.SideRailRestraintType)
        Assert.False(Rule.IsCSection)
        Assert.Equal({3000.0, 3000.0}, {Rule.SettingOut1, Rule.SettingOut2})

        Dim Struts As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Strut")
        Assert.Equal(3, Struts.Count)
        Assert.All(Struts, Sub(s) Assert.Equal("C20216", s.SectionName))
        ' Rail to rail from web to web, and the hanger from the top rail to the eaves beam.
        Assert.Equal({1001.0, 2999.0, 3001.0, 4999.0, 4999.0, 6799.0}, Struts.SelectMany(Function(s) {Math.Round(s.StartPoint.z), Math.Round(s.EndPoint.z)}).OrderBy(Function(z) z))
        Assert.Contains(Joint.Construction.OfType(Of BoltClass), Function(b) b.ConnectedParts.Contains(Members(5)))
    End Sub

    <Fact>
    Public Sub WithoutTheEavesHangerTheLowestGapIsBracedDiagonallyToTheColumns()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        Dim Rule As New TalvedexSideRailAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(2), Members(3), Members(4)), Members(5))
        Rule.EavesHangerStrut = False
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Assert.Equal(2, Model.Created(Joint, "Cold_Rolled_Strut").Count)
        ' The design rule braces the lowest gap: from the strut row on the first rail up to the
        ' columns at the second.
        Dim Braces As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Diag_Tie")
        Assert.Equal("1,", Rule.DiagonalBraceRailLevels)
        Assert.Equal({35.0, 5965.0}, Braces.Select(Function(b) Math.Round(b.EndPoint.x)).OrderBy(Function(x) x))
        Assert.All(Braces, Sub(b) Assert.Equal({1001.0, 2999.0}, {Math.Round(b.StartPoint.z), Math.Round(b.EndPoint.z)}))
        Assert.DoesNotContain(Joint.Construction.OfType(Of BoltClass), Function(b) b.ConnectedParts.Contains(Members(5)))
    End Sub
End Class
