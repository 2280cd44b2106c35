Partial Public Class TrimmerTests

    ''' <summary>
    ''' The Z20216 main member's web is 1.6 thick about its axis (y = 0), its flanges reach to y = ±32.
    ''' </summary>
    <Fact>
    Public Sub TheCleatIsBoltedOnTheWebOfAZMainMember()
        Dim MainMember As StraightBeamClass = Main()
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {MainMember, Beam("CR_C", "C20216", 50, 4000)})
        Assert.Equal(0.8, Bolts(Joint).Single(Function(B) B.ConnectedParts.Contains(MainMember)).cs.Origin.y, 6)
        Assert.Equal(0.8, Assert.Single(Parts(Joint, "L80x80x8")).StartPoint.y, 6)
    End Sub
End Class
