Imports Xunit.Abstractions
Public Class Explore
    Private ReadOnly Output As ITestOutputHelper
    Public Sub New(ByVal o As ITestOutputHelper)
        Output = o
    End Sub
    Private Sub Dump(ByVal Rule As IRule, ByVal Answers As Object())
        Dim Joint As JointClass = Nothing
        Try
            Joint = New JointClass
            Joint.Rule = Rule
            Rule.Joint = Joint
            Dim UI As New AstUIClass(Answers)
            Rule.Query(UI)
            Output.WriteLine("prompts " & String.Join(",", UI.Prompts))
            Joint.Build()
        Catch ex As Exception
            Output.WriteLine(ex.ToString)
        End Try
        For Each o As Object In Joint.Construction
            Dim b As StraightBeamClass = TryCast(o, StraightBeamClass)
            If b IsNot Nothing Then
                Output.WriteLine(o.ToString & String.Format(" ({0:0},{1:0},{2:0})-({3:0},{4:0},{5:0})", b.StartPoint.x, b.StartPoint.y, b.StartPoint.z, b.EndPoint.x, b.EndPoint.y, b.EndPoint.z))
            Else
                Output.WriteLine(o.ToString)
            End If
        Next
        Output.WriteLine("created " & Joint.CreatedObjects.Count)
    End Sub
    <Fact> Public Sub Roof()
        Dim M = Model.Roof(6000, 4)
        Dump(New DralaRen.ZenreNiaRoofAntiSag, {M(0), M(1), Model.Picks(M.Skip(3)), M(2), eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort})
    End Sub
    <Fact> Public Sub Side()
        Dim M = Model.Wall(6000, 3)
        Dump(New DralaRen.ZenreNiaSideRailAntiSagNew, {M(0), M(1), Model.Picks(M.Skip(3)), M(2)})
    End Sub
    <Fact> Public Sub Apex()
        Dim M = Model.Apex(6000)
        Dump(New DralaRen.ZenreNiaRoofApexTie, {M(0), M(1), eUIErrorCodes.InputAbort, M(2), M(3)})
    End Sub
    <Fact> Public Sub VCR()
        Dim M = Model.Column(3)
        Dump(New DralaRen.ZenreNiaVCRatColumn, {M(0), Model.Picks(M.Skip(1).Take(3)), Model.Picks(M.Skip(4).Take(3)), M(7), M(8)})
    End Sub
End Class
