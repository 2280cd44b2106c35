Imports DalleLor

''' <summary>
''' The apex ties: two purlins facing each other across the ridge, then the existing ties of the
''' maker or two rafters; a tie (two end ties welded to a cross member) at each tie position.
''' </summary>
Public Class ApexTieTests

    ''' <summary>
    ''' The x of each tie built (the cross members run across the ridge), in order.
    ''' </summary>
    Private Shared Function TiePositions(ByVal Joint As JointClass, ByVal Section As String) As Double()
        Dim Ties As List(Of StraightBeamClass) = Joint.Construction.OfType(Of StraightBeamClass).Where(Function(b) b.SectionName = Section).ToList()
        Assert.Equal(0, Ties.Count Mod 3)
        Return Ties.Where(Function(b) Math.Abs(b.StartPoint.z - b.EndPoint.z) < 1).Select(Function(b) Math.Round(b.StartPoint.x)).OrderBy(Function(x) x).ToArray()
    End Function

    <Fact>
    Public Sub ApexTieMineliaTiesThePurlinsAtMidSpanBetweenTheRafters()
        Dim Members As List(Of StraightBeamClass) = Model.Apex("Mivira", 6000, "MINELIA TIE12")
        Dim Rule As New ApexTieMinelia
        ' No existing ties picked: the rafters are asked for.
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), eUIErrorCodes.SelectionCancel, Members(2), Members(3))

        Assert.Equal(eDesignSystemExist.kDSNotExist, Rule("DesignSystemExist").Value)
        Assert.Equal(Of Object)(Members.Take(4).Cast(Of Object), Joint.InputObjects.Cast(Of Object))
        ' Half the hole pitch (70) off the mid span, on the Left placement's side.
        Assert.Equal({3035.0}, TiePositions(Joint, "MINELIA TIE12"))
        ' Round holes in both purlins, the three bars of the tie welded together.
        Assert.Equal(2, Joint.Construction.OfType(Of HoleClass).Count)
        Dim Weld As WeldClass = Joint.Construction.OfType(Of WeldClass).Single()
        Assert.Equal(3, Weld.ConnectedParts.Count)
        Assert.Equal("Galvanised", Joint.Construction.OfType(Of StraightBeamClass).First.Coating)
    End Sub

    <Fact>
    Public Sub ApexTieTelrozaTiesThePurlinsWhereTheExistingTiesAre()
        Dim Members As List(Of StraightBeamClass) = Model.Apex("Jalvitix", 6000, "TELROZA TIE12")
        Dim Rule As New ApexTieTelroza
        ' Of the picked beams only the maker's ties count.
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(4), Members(2), Members(5)))

        Assert.Equal(eDesignSystemExist.kDSExist, Rule("DesignSystemExist").Value)
        Assert.Equal(4, Joint.InputObjects.Count)
        ' Left of the existing ties by the placement offset.
        Assert.Equal({1430.0, 2930.0}, TiePositions(Joint, "TELROZA TIE12"))
        ' Square holes are cut as notches.
        Assert.Empty(Joint.Construction.OfType(Of HoleClass))
        Assert.NotEmpty(Joint.Construction.OfType(Of BeamContourNotchClass))
    End Sub

    ''' <summary>
    ''' Each end tie (75 long) gets the sag bar's end detail at its purlin end, as a sag bar's start
    ''' gets it: cut 32 back into the bar, its notch from 23.5 beyond the end to 42 into the bar.
    ''' </summary>
    <Fact>
    Public Sub EndTiesAreCutAndNotchedBackIntoTheBarAtThePurlin()
        Dim Members As List(Of StraightBeamClass) = Model.Apex("Mivira", 6000, "MINELIA TIE12")
        Dim Joint As JointClass = Model.Place(New ApexTieMinelia, Members(0), Members(1), eUIErrorCodes.SelectionCancel, Members(2), Members(3))
        Dim Legs As List(Of StraightBeamClass) = Joint.Construction.OfType(Of StraightBeamClass).Where(Function(b) Math.Abs(b.StartPoint.z - b.EndPoint.z) >= 1).ToList()
        Assert.Equal(2, Legs.Count)
        For Each Leg As StraightBeamClass In Legs
            Dim Along As Vector3d = Leg.EndPoint.Subtract(Leg.StartPoint)
            Along.Normalize()
            ' How far a point lies into the bar from its end.
            Dim Into As Func(Of Point3d, Double) = Function(P) Math.Round(Leg.EndPoint.Subtract(P).DotProduct(Along), 2)
            Assert.Equal(32.0, Into(Leg.PhysicalCSEnd.Origin))
            Dim Notch As BeamContourNotchClass = Joint.Construction.OfType(Of BeamContourNotchClass).Single(Function(N) N.Owner Is Leg)
            Dim Depths As List(Of Double) = CType(Notch.Contour, AugPolygon3dClass).Vertices.Cast(Of Point3d).Select(Into).ToList()
            Assert.Equal({-23.5, 42.0}, {Depths.Min, Depths.Max})
        Next
    End Sub

    <Fact>
    Public Sub TiePositionsFollowThePlacementChosenOnThePage()
        Dim Members As List(Of StraightBeamClass) = Model.Apex("Mivira", 6000, "MINELIA TIE12")
        Dim Rule As New ApexTieMinelia
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), eUIErrorCodes.SelectionCancel, Members(2), Members(3))

        Rule("ApexSystemType").Value = "ThirdSpan"
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Assert.Equal({2035.0, 4035.0}, TiePositions(Joint, "MINELIA TIE12"))

        ' User defined: the second setting-out is a gap from the first tie, the rest of the span is shown.
        Rule("ApexSystemType").Value = "UserDefined"
        Rule("SettingOut1").Value = 1000.0
        Rule("SettingOut2").Value = 2000.0
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Assert.Equal({1035.0, 3035.0}, TiePositions(Joint, "MINELIA TIE12"))
        Assert.Equal(3000.0, Rule("SettingOut3").Value)
    End Sub
End Class
