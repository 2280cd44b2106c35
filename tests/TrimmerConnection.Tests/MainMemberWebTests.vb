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

    ''' <summary>
    ''' The cleats, and the packing plates of countersunk bolts, lie off the web's faces (y = ±0.8)
    ''' on their trimmer's side, and every bolt that joins one runs through it: the single trimmer's,
    ''' with plates, and the double's on both sides of the web.
    ''' </summary>
    <Fact>
    Public Sub TheCleatsLieOnTheTrimmersSideOfTheWebWithTheirBoltsThroughThem()
        For Each Joint As JointClass In New JointClass() {
            Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {Main(), Beam("CR_C", "C20216", 50, 4000)}),
            Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {Main(), Beam("CR_C", "C20216", 50, 4000)},
                  "UseCSKBoltMain", True, "UseCSKBoltSec", True, "HPlateThickness", 3.0, "HPlateWidth", 60.0),
            Place(New Global.TrimmerConnection.TrimmerConnectionDouble, 2, New Object() {Main(), Beam("CR_C", "C20216", 50, 4000), Beam("CR_C", "C20216", -4000, -50)})}
            For Each Part As AstObjectClass In Joint.Construction.Where(Function(O) TypeOf O Is StraightBeamClass OrElse TypeOf O Is PlateClass)
                Dim Body As Extents = CType(Part, Object).getAstModeler().GeomExtens
                Assert.True(Body.MinPoint.y >= 0.799999 OrElse Body.MaxPoint.y <= -0.799999)
                Assert.All(Bolts(Joint).Where(Function(B) B.ConnectedParts.Contains(Part)), Sub(B) Assert.True(Through(B, Part)))
            Next
        Next
    End Sub
End Class
