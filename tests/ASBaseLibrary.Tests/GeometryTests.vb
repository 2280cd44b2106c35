''' <summary>
''' Lines meeting the body of an IPE300 beam 1000 long along x (section 150 wide in y, 300 high in z).
''' </summary>
Public Class GeometryTests

    ''' <summary>
    ''' Each call builds its own joint, so no test shares a beam with another; the beam runs from
    ''' the origin to x 1000 in that joint's UCS.
    ''' </summary>
    Private Shared Function MakeBeam() As StraightBeam
        Dim Joint As New JointClass
        Return Joint.CreateStraightBeam("IPE", "IPE300", Joint.CreateRole("Beam"), ConstructionHelpers.ConstructPoint3d(0, 0, 0), _
                                        ConstructionHelpers.ConstructPoint3d(1000, 0, 0), Joint.GetUCS())
    End Function

    <Fact>
    Public Sub AnAxisMeetsTheTopOfTheBodyOrOfItsInfiniteExtension()
        Dim Beam As StraightBeam = MakeBeam()
        Dim Hit As Point3d = Nothing
        ' The axis starts 1000 above mid length and points down, so it first meets the top of the
        ' 300-high section at half its height, z 150.
        Dim Down As New ASBaseLibrary.Axis(ConstructionHelpers.ConstructVector3d(0, 0, -1), ConstructionHelpers.ConstructPoint3d(500, 0, 1000))
        Assert.True(Down.IntersectWithBeam(Beam, Hit))
        Assert.Equal({500.0, 0.0, 150.0}, {Hit.x, Hit.y, Hit.z})

        Dim PastTheEnd As New ASBaseLibrary.Axis(ConstructionHelpers.ConstructVector3d(0, 0, -1), ConstructionHelpers.ConstructPoint3d(1500, 0, 1000))
        ' At x 1500 the axis passes 500 beyond the beam's end, so the normal body is missed. The
        ' infinite body, extended along x, is still met at its top, z 150.
        Assert.False(PastTheEnd.IntersectWithBeam(Beam, Hit, eBodyContext.kNormal, True, False))
        Assert.True(PastTheEnd.IntersectWithBeam(Beam, Hit, eBodyContext.eInfiniteBody, True, False))
        Assert.Equal(1500.0, Hit.x)
        Assert.Equal(150.0, Hit.z)
    End Sub

    <Fact>
    Public Sub ABodyBehindTheOriginIsMetThereAndOneAheadFirst()
        Dim Beam As StraightBeam = MakeBeam()
        Dim Hit As Point3d = Nothing
        ' The origin lies above the body and the axis points up, away from it, yet the top at z
        ' 150 is still returned.
        Assert.True(GeometryHelpers.IntersectionOfAxisAndBody(ConstructionHelpers.ConstructPoint3d(500, 0, 1000), ConstructionHelpers.ZAxis, Beam, Hit))
        Assert.Equal(150.0, Hit.z)
        ' From z 0, inside the body, the default call again gives the top at 150; with the last
        ' two flags set, the bottom at -150 is returned instead.
        Assert.True(GeometryHelpers.IntersectionOfAxisAndBody(ConstructionHelpers.ConstructPoint3d(500, 0, 0), ConstructionHelpers.ZAxis, Beam, Hit))
        Assert.Equal(150.0, Hit.z)
        Assert.True(GeometryHelpers.IntersectionOfAxisAndBody(ConstructionHelpers.ConstructPoint3d(500, 0, 0), ConstructionHelpers.ZAxis, Beam, Hit, eBodyContext.kNormal, True, True))
        Assert.Equal(-150.0, Hit.z)
        Assert.Equal(0.0, GeometryHelpers.CrossSectionCentre(Beam, eBeamEnd.kEnd).DistanceTo(ConstructionHelpers.ConstructPoint3d(1000, 0, 0)), 6)
    End Sub

    <Fact>
    Public Sub RectangularHolesAreCentredOnTheOriginOfTheirSystem()
        Dim Joint As New JointClass
        Dim Rule As New TestRule(2)
        Rule.Joint = Joint
        Rule.CreateObjects()
        Dim Beam As StraightBeam = Joint.CreateStraightBeam("IPE", "IPE300", Joint.CreateRole("Beam"), ConstructionHelpers.ConstructPoint3d(0, 0, 0), _
                                                            ConstructionHelpers.ConstructPoint3d(1000, 0, 0), Joint.GetUCS())
        Dim HoleCS As New CS3d
        HoleCS.setFrom(Joint.GetUCS())
        HoleCS.Origin = ConstructionHelpers.ConstructPoint3d(500, 0, 150)
        ' The outline below bears out holes 20 long in x and 10 in y, with two of them 100 apart
        ' and centred on x 500. That puts their centres at 450 and 550, so Holes(1) spans 540 to
        ' 560 in x and -5 to 5 in y.
        Dim Holes As AstObjectsArr = CreateASObjects.CreateRectangularHoles(Beam, HoleCS, 20, 10, 2, 1, 100, 50)
        Assert.Equal(2, Holes.Count)
        Dim Outline As Point3dArray = CType(Holes(1), BeamContourNotchClass).Contour
        Assert.Equal({540.0, 560.0, 560.0, 540.0}, {Outline(0).x, Outline(1).x, Outline(2).x, Outline(3).x})
        Assert.Equal({-5.0, -5.0, 5.0, 5.0}, {Outline(0).y, Outline(1).y, Outline(2).y, Outline(3).y})
    End Sub
End Class
