Imports DralaRen

''' <summary>
''' The ZenreNia roof restraint on rigid-fix cladding: a strut between each two purlins, welded to
''' an L80 cleat bolted to each purlin.
''' </summary>
Public Class RigidFixStrutTests

    ''' <summary>
    ''' Each cleat reaches along the purlin from its point to the strut (a leg's length on), so the
    ''' strut stands against both its cleats, and the cleat's bolts into the purlin run through the
    ''' middle of its leg.
    ''' </summary>
    <Fact>
    Public Sub TheStrutStandsAgainstItsCleatsWithTheBoltsThroughThem()
        Dim Members As List(Of StraightBeamClass) = Model.Roof(6000, 4)
        Dim Rule As New ZenreNiaRoofAntiSag
        Using Box As New MessageAnswers
            Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2), eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)
            Model.Change(Joint, Rule, "RoofCladdingType", "RigidFixStrut")
            Dim Struts As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Strut").Where(Function(s) s.SectionName = "C20216").ToList()
            Assert.Equal(3, Struts.Count)
            For Each Strut As StraightBeamClass In Struts
                Dim Weld As WeldClass = Joint.Construction.OfType(Of WeldClass).Single(Function(w) w.ConnectedParts.Contains(Strut))
                Dim Cleats As List(Of StraightBeamClass) = Weld.ConnectedParts.OfType(Of StraightBeamClass).Where(Function(c) c.SectionName = "L80x80x8").ToList()
                Assert.Equal(2, Cleats.Count)
                For Each Cleat As StraightBeamClass In Cleats
                    Dim Body As Extents = Cleat.getAstModeler().GeomExtens
                    Assert.Equal(Strut.getAstModeler().GeomExtens.MinPoint.x, Body.MaxPoint.x, 6)
                    For Each Bolt As BoltClass In Joint.Construction.OfType(Of BoltClass).Where(Function(b) b.ConnectedParts.Contains(Cleat))
                        Assert.Equal((Body.MinPoint.x + Body.MaxPoint.x) / 2, Bolt.cs.Origin.x, 6)
                    Next
                Next
            Next
        End Using
    End Sub

End Class
