Imports JalreVan

Partial Public Class RuleTests

    ''' <summary>
    ''' The column's outer flange face is at y = -95 and the rails reach out to y = -297, whichever
    ''' rails are picked as the left ones: the fin plates stand out from that face with their bolts.
    ''' </summary>
    <Fact>
    Public Sub VerticalRailFinPlatesStandOutFromTheColumnFaceWithTheirBolts()
        For Each Swapped As Boolean In {False, True}
            Dim Members As List(Of StraightBeamClass) = Model.Column(3)
            Dim Sides() As Object = {Model.Picks(Members.Skip(1).Take(3)), Model.Picks(Members.Skip(4).Take(3)), Members(7), Members(8)}
            If Swapped Then Sides = {Sides(1), Sides(0), Sides(3), Sides(2)}
            Dim Joint As JointClass = Model.Place(New UltraVRatColumn, Members(0), Sides(0), Sides(1), Sides(2), Sides(3))
            Assert.All(Joint.Construction.OfType(Of PlateClass), Sub(Plate) Assert.Equal(-95.0, Plate.getAstModeler().GeomExtens.MaxPoint.y, 6))
            Assert.All(Joint.Construction.OfType(Of BoltClass), Sub(Bolt) Assert.InRange(Bolt.cs.Origin.y, -298.0, -95.0))
        Next
    End Sub

    <Fact>
    Public Sub VerticalRailFinPlateBoltsStandOnePitchApart()
        Dim Members As List(Of StraightBeamClass) = Model.Column(3)
        Dim Joint As JointClass = Model.Place(New UltraVRatColumn, Members(0), Model.Picks(Members.Skip(1).Take(3)), Model.Picks(Members.Skip(4).Take(3)), Members(7), Members(8))
        ' Each plate's two bolts 20 apart out from the column face, both within the rail's 202 depth.
        For Each Bolt As BoltClass In Joint.Construction.OfType(Of BoltClass)
            Dim Points As Point3dArray = Bolt.MidPoints
            Assert.Equal({-277.0, -257.0}, {Math.Round(Points(0).y, 6), Math.Round(Points(1).y, 6)}.OrderBy(Function(y) y))
        Next
    End Sub
End Class
