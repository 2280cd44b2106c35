''' <summary>
''' The direct-fix floor sits on the picked level: its floor beams are set out on their top face, the
''' coordinate system raised by their depth.
''' </summary>
Public Class FloorBeamLevelTests

    <Fact>
    Public Sub DirectFixBeamsStandOnThePickedLevel()
        Dim Joint As JointClass = FloorTests.Place(New Mezzanine_Floor.MezzFloorDirect, 3000)
        Dim Floor As List(Of StraightBeamClass) = FloorTests.Beams(Joint, "Cold_Rolled_Floorbeam")
        Assert.NotEmpty(Floor)
        ' C16032: 160 deep, its middle 80 above the picks' level 3000.
        Assert.All(Floor, Sub(B) Assert.Equal(3080.0, B.PhysicalCSMid.Origin.z, 6))
    End Sub

End Class
