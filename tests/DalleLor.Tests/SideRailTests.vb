Imports DalleLor

''' <summary>
''' The side rail restraint systems: selection of columns and rails, struts between the rails at
''' the rows of the bay and diagonal braces up to the columns.
''' </summary>
Public Class SideRailTests

    <Fact>
    Public Sub MiviraSideRailRestrainsTheRailsAtMidSpanAndBracesThemToTheColumns()
        Dim Members As List(Of StraightBeamClass) = Model.Wall("Mivira", 3)
        Dim Rule As New MiviraSideRail
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(4), Members(2), Members(3)))

        Assert.Equal(Of Object)(Members.Cast(Of Object), Joint.InputObjects.Cast(Of Object))
        Dim Struts As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Strut")
        Assert.Equal({3000.0, 3000.0}, Struts.Select(Function(s) Math.Round(s.StartPoint.x)))
        Assert.Equal({"MINELIA RS60"}, Struts.Select(Function(s) s.SectionName).Distinct())
        ' The braces start at the strut row on the lowest rail and end below the next rail at the columns.
        Dim Braces As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Diag_Tie")
        Assert.Equal({35.0, 5965.0}, Braces.Select(Function(b) Math.Round(b.EndPoint.x)).OrderBy(Function(x) x))
        Assert.True(Braces.All(Function(b) b.StartPoint.z < 1100 AndAlso b.EndPoint.z > 2700 AndAlso b.EndPoint.z < 3000))
    End Sub

    <Fact>
    Public Sub BracesGoUpEveryGapTheLevelListNamesInAnyOrder()
        Dim Members As List(Of StraightBeamClass) = Model.Wall("Mivira", 3)
        Dim Rule As New MiviraSideRail
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(2), Members(3), Members(4)))
        Rule("DiagonalBraceRailLevels").Value = "2,1"
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        ' From the strut row on the first and on the second rail.
        Dim Braces As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Diag_Tie")
        Assert.Equal({1002.0, 2998.0}, Braces.Select(Function(b) Math.Round(b.StartPoint.z)).Distinct().OrderBy(Function(z) z))
    End Sub

    <Fact>
    Public Sub JalvitixSideRailTakesThirdSpanRowsWhenThePageAsksForThem()
        Dim Members As List(Of StraightBeamClass) = Model.Wall("Jalvitix", 3)
        Dim Rule As New JalvitixSideRail
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(2), Members(3), Members(4)))
        Assert.Equal(2, Model.Created(Joint, "Cold_Rolled_Strut").Count)

        Rule("StrutSystemType").Value = "ThirdSpan"
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Dim Struts As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Strut")
        Assert.Equal({2000.0, 2000.0, 4000.0, 4000.0}, Struts.Select(Function(s) Math.Round(s.StartPoint.x)).OrderBy(Function(x) x))
        Assert.Equal({"TELROZA RS60"}, Struts.Select(Function(s) s.SectionName).Distinct())
    End Sub
End Class
