Imports DalleLor

''' <summary>
''' A diagonal brace too flat for the minimum angle is reported in an information box, and the rest
''' of the restraint is built.
''' </summary>
Public Class BraceAngleMessageTests

    <Fact>
    Public Sub AMidSpanBayReportsTheFlatBraceAndBuildsItsStruts()
        Dim Members As List(Of StraightBeamClass) = Model.Roof("Mivira", 6000, 3)
        Dim Rule As New MiviraRoofAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(3), Members(4), Members(5)), Members(2), eUIErrorCodes.SelectionCancel)
        Using Box As New MessageAnswers
            Rule("RoofSystemType").Value = "MidSpan"
            Joint.SaveData(Rule)
            Joint.UpdateDrivenConstruction()
            Assert.Equal({"No diagonal brace fits above purlin 1: its angle must not be under 30 degrees. No diagonal brace is drawn there."}, Box.Messages)
        End Using
        Assert.Equal({3000.0, 3000.0}, Model.Created(Joint, "Cold_Rolled_Strut").Select(Function(s) Math.Round(s.StartPoint.x)))
    End Sub

    <Fact>
    Public Sub OnlyTheBracedLevelThatIsTooFlatIsReported()
        ' The third purlin 3500 above the second: a brace up to it is steep enough.
        Dim Members As List(Of StraightBeamClass) = Model.Roof("Mivira", 6000, 2)
        Members.Add(Model.Beam("MIVIRA_Z", "MZ20216", Model.OnRoof(0, 6500, 251), Model.OnRoof(6000, 6500, 251), 10))
        Dim Rule As New MiviraRoofAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(3), Members(4), Members(5)), Members(2), eUIErrorCodes.SelectionCancel)
        Using Box As New MessageAnswers
            Rule("RoofSystemType").Value = "MidSpan"
            Rule("DiagonalBracePurlinLevels").Value = "1,2"
            Joint.SaveData(Rule)
            Joint.UpdateDrivenConstruction()
            Assert.Equal({"No diagonal brace fits above purlin 1: its angle must not be under 30 degrees. No diagonal brace is drawn there."}, Box.Messages)
        End Using
    End Sub

End Class
