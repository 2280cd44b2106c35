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
    ''' <summary>
    ''' The single trimmer's cleat lies inside the channel with its leg on the web: the trimmer
    ''' bolts run through the web (1.6) straight into the leg (8).
    ''' </summary>
    <Fact>
    Public Sub TheSingleTrimmersBoltsRunThroughItsWebIntoTheCleat()
        Dim Trimmer As StraightBeamClass = Beam("CR_C", "C20216", 50, 4000)
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {Main(), Trimmer})
        Assert.True(Closed(Bolts(Joint).Single(Function(B) B.ConnectedParts.Contains(Trimmer)), Trimmer, Assert.Single(Parts(Joint, "L80x80x8"))))
    End Sub

    ''' <summary>
    ''' The double's trimmer bolts run through each trimmer's web into its cleat's leg, and the
    ''' main member's bolts through one cleat, the Z's web and the other cleat.
    ''' </summary>
    <Fact>
    Public Sub TheDoublesBoltsRunThroughTheWebsIntoTheCleats()
        Dim MainMember As StraightBeamClass = Main()
        Dim Trimmers As StraightBeamClass() = {Beam("CR_C", "C20216", 50, 4000), Beam("CR_C", "C20216", -4000, -50)}
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnectionDouble, 2, New Object() {MainMember, Trimmers(0), Trimmers(1)})
        Dim Cleats As List(Of StraightBeamClass) = Parts(Joint, "L80x80x8")
        For Each Trimmer As StraightBeamClass In Trimmers
            Dim Bolt As BoltClass = Bolts(Joint).Single(Function(B) B.ConnectedParts.Contains(Trimmer))
            Assert.True(Closed(Bolt, Trimmer, Cleats.Single(Function(C) Bolt.ConnectedParts.Contains(C))))
        Next
        Assert.True(Closed(Bolts(Joint).Single(Function(B) B.ConnectedParts.Contains(MainMember)), Cleats(0), MainMember, Cleats(1)))
    End Sub

    ''' <summary>
    ''' The base cleat stands on the back of the member's web at its end: the member bolts run
    ''' through the web into the cleat's leg, at either end and with the cleat swapped.
    ''' </summary>
    <Fact>
    Public Sub TheBaseCleatsBoltsRunThroughTheMembersWebIntoTheCleat()
        For Each Swap As Boolean In {False, True}
            Dim Member As StraightBeamClass = Beam("CR_C", "C20216", 0, 4000)
            Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnectionBaseCleat, 2, New Object() {New AstUIPick(Member, Pt(3000, 3900, 2899))}, "SwapCleatSide", Swap)
            Assert.True(Closed(Bolts(Joint).Single(Function(B) B.ConnectedParts.Contains(Member)), Member, Assert.Single(Parts(Joint, "L80x80x8"))))
        Next
    End Sub
End Class
