Imports System.Windows.Forms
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
        ' The struts' end cleats lie on the rails' flanges: every bolt into a rail meets its cleat's
        ' leg next to the flange.
        Dim Rails As StraightBeamClass() = {Members(2), Members(3), Members(4)}
        For Each Bolt As BoltClass In Joint.Construction.OfType(Of BoltClass).Where(Function(b) Rails.Any(Function(r) b.ConnectedParts.Contains(r)))
            For Each Cleat As StraightBeamClass In Bolt.ConnectedParts.OfType(Of StraightBeamClass).Where(Function(c) c.SectionName = "L80x80x8")
                For Each Mid As Point3d In Bolt.MidPoints
                    Assert.Contains(Enumerable.Range(-10, 21), Function(t) InSection(Cleat, Mid.x + Bolt.Normal.x * t, Mid.y + Bolt.Normal.y * t, Mid.z + Bolt.Normal.z * t))
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub TheStrutsAreBoltedThroughTheRailsGaugeLines()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        Dim Joint As JointClass = Model.Place(New TalvedexSideRailAntiSag, Members(0), Members(1), Model.Picks(Members(2), Members(3), Members(4)), Members(5))
        ' The rails' web of 202 at y = -196 has its gauge lines 66 and 136 from its edge, 35 either
        ' side of its middle: every strut cleat's pair of bolts into a rail goes through them.
        Dim Rails As StraightBeamClass() = {Members(2), Members(3), Members(4)}
        Dim Bolts As List(Of BoltClass) = Joint.Construction.OfType(Of BoltClass).Where(Function(b) Rails.Any(Function(r) b.ConnectedParts.Contains(r))).ToList()
        Assert.NotEmpty(Bolts)
        For Each Bolt As BoltClass In Bolts
            Assert.Equal({-231.0, -161.0}, Bolt.MidPoints.Cast(Of Point3d).Select(Function(p) Math.Round(p.y)).OrderBy(Function(y) y))
        Next
    End Sub

    ''' <summary>
    ''' The rule placed on the wall's columns, rails and eaves beam, then rebuilt without the eaves
    ''' hanger, its diagonal braces by the design rule or by the levels ticked on the page.
    ''' </summary>
    Private Shared Function PlaceWithoutHanger(ByVal Rule As TalvedexSideRailAntiSag, ByVal Members As List(Of StraightBeamClass), ByVal UseDesignRule As Boolean) As JointClass
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(2), Members(3), Members(4)), Members(5))
        Rule.EavesHangerStrut = False
        Rule.DiagonalBraceUseDesingRule = UseDesignRule
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Return Joint
    End Function

    <Fact>
    Public Sub WithoutTheEavesHangerTheLowestGapIsBracedDiagonallyToTheColumns()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        Dim Rule As New TalvedexSideRailAntiSag
        Dim Joint As JointClass = PlaceWithoutHanger(Rule, Members, True)
        Assert.Equal(2, Model.Created(Joint, "Cold_Rolled_Strut").Count)
        ' The design rule braces the lowest gap: from the strut row on the first rail up to the
        ' columns at the second.
        Dim Braces As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Diag_Tie")
        Assert.Equal("1,", Rule.DiagonalBraceRailLevels)
        Assert.Equal({35.0, 5965.0}, Braces.Select(Function(b) Math.Round(b.EndPoint.x)).OrderBy(Function(x) x))
        Assert.All(Braces, Sub(b) Assert.Equal({1001.0, 2999.0}, {Math.Round(b.StartPoint.z), Math.Round(b.EndPoint.z)}))
        Assert.DoesNotContain(Joint.Construction.OfType(Of BoltClass), Function(b) b.ConnectedParts.Contains(Members(5)))
    End Sub

    <Fact>
    Public Sub ALevelTickedInTheOpenedLevelListOfTheDiagonalBracesPageGetsItsBraces()
        Dim Rule As New TalvedexSideRailAntiSag
        Dim Joint As JointClass = PlaceWithoutHanger(Rule, Model.Wall(6000, 3), False)

        ' The page as the host shows it: by its window, in a property sheet.
        Dim Pages As New RulePageArrayClass
        Rule.GetUserPages(Pages, New PropertySheetDataClass)
        Dim Page As Control = Pages.Cast(Of RulePage).Select(Function(p) Control.FromHandle(New IntPtr(p.hWnd))).OfType(Of TalvedexSideDiagonalBracesPage).Single()
        Using Sheet As New Form
            Sheet.Controls.Add(Page)
            Page.Show()
            Sheet.Show()
            Dim Levels As DiagonalBraceLevelList = Page.Controls("DbRailLevelsList")
            Dim Others As List(Of Control) = Page.Controls.Cast(Of Control).Where(Function(c) c IsNot Levels).ToList()
            ' Closed, the list is one row between the controls around it.
            Assert.DoesNotContain(Others, Function(c) c.Bounds.IntersectsWith(Levels.Bounds))

            ' Opened, every level is listed in front, where a click ticks it.
            Levels.ListVisible = True
            Dim List As CheckedListBox = Levels.Controls.OfType(Of CheckedListBox).Single()
            For Index As Integer = 0 To List.Items.Count - 1
                Dim Item As Drawing.Rectangle = List.GetItemRectangle(Index)
                Assert.InRange(Item.Bottom, 0, List.ClientSize.Height)
                Assert.Same(Levels, Page.GetChildAtPoint(Page.PointToClient(List.PointToScreen(New Drawing.Point(Item.X + 5, Item.Bottom - 2)))))
            Next
            List.SetItemChecked(1, True)
            Application.DoEvents()

            ' The rule rebuilt with its braces from the second rail up to the third.
            Assert.Equal("2,", Rule.DiagonalBraceRailLevels)
            Dim Braces As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Diag_Tie")
            Assert.Equal(2, Braces.Count)
            Assert.All(Braces, Sub(b) Assert.Equal({3001.0, 4999.0}, {Math.Round(b.StartPoint.z), Math.Round(b.EndPoint.z)}))

            ' Focus elsewhere on the page closes it again.
            Page.Controls("TopFixingLeftList").Focus()
            Assert.False(Levels.ListVisible)
            Assert.DoesNotContain(Others, Function(c) c.Bounds.IntersectsWith(Levels.Bounds))
        End Using
    End Sub
End Class
