Imports DalleLor

''' <summary>
''' The roof restraint systems: selection of rafters, purlins and eaves beam, restraint rows from
''' the span standard, struts between the purlins, diagonal braces to the rafters and eaves ties.
''' </summary>
Public Class RoofAntiSagTests

    ''' <summary>
    ''' Returns the distinct section names in order of first appearance, so a one-element result
    ''' means every beam shares that section.
    ''' </summary>
    Private Shared Function Sections(ByVal Beams As List(Of StraightBeamClass)) As String()
        Return Beams.Select(Function(b) b.SectionName).Distinct().ToArray()
    End Function

    <Fact>
    Public Sub MiviraRoofRestrainsAThirdSpanBayWithStrutsBracesAndEavesTies()
        Dim Members As List(Of StraightBeamClass) = Model.Roof("Mivira", 6000, 3)
        Dim Rule As New MiviraRoofAntiSag
        ' The purlins are picked out of order, and SelectionCancel answers the prompt that follows
        ' the eaves beam.
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(5), Members(3), Members(4)), Members(2), eUIErrorCodes.SelectionCancel)

        ' Rafters, eaves beam, then the purlins sorted up the roof.
        Assert.Equal(Of Object)(Members.Cast(Of Object), Joint.InputObjects.Cast(Of Object))
        ' The rule's flags are read back as integers: three purlins, an eaves beam and no ridge
        ' eaves beam.
        Assert.Equal({3, 1, 0}, {CInt(Rule("NumberOfPurlins").Value), CInt(Rule("IsEavesBeam").Value), CInt(Rule("IsRidgeEavesBeam").Value)})
        ' A 6000 bay of 10 degrees takes the third span rule of the standard.
        Assert.Equal({2000.0, 2000.0, 2000.0}, {Rule("SettingOut1").Value, Rule("SettingOut2").Value, Rule("SettingOut3").Value})

        Dim Struts As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Strut")
        ' Three purlins leave two gaps, so each of the two rows, at 2000 and at 4000, takes two
        ' struts.
        Assert.Equal(4, Struts.Count)
        Assert.Equal({"MINELIA RS60"}, Sections(Struts))
        Assert.Equal({2000.0, 2000.0, 4000.0, 4000.0}, Struts.Select(Function(s) Math.Round(s.StartPoint.x)).OrderBy(Function(x) x))

        ' The braces run in the lowest purlin gap from the rows to the rafters.
        Dim Braces As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Diag_Tie")
        ' Each brace ends 35 inside its rafter, the rafters lying at x = 0 and x = 6000.
        Assert.Equal({35.0, 5965.0}, Braces.Select(Function(b) Math.Round(b.EndPoint.x)).OrderBy(Function(x) x))

        ' An eaves tie at each row, between fixing brackets on the eaves beam and the first purlin.
        Dim Ties As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie")
        Assert.Equal(2, Ties.Count)
        Dim Brackets As List(Of StraightBeamClass) = Joint.Construction.OfType(Of StraightBeamClass).Where(Function(b) b.SectionName = "MINELIA FB50").ToList()
        ' Each tie takes two fixing brackets, one on the eaves beam and one on the first purlin.
        Assert.Equal(4, Brackets.Count)
        Dim EavesBolt As BoltClass = Joint.Construction.OfType(Of BoltClass).First(Function(b) b.ConnectedParts.Contains(Members(2)))
        ' The bolt through the eaves beam holds one of those brackets as its second connected
        ' part.
        Assert.Contains(EavesBolt.ConnectedParts(1), Brackets)
        ' The rule's result list is the same instance as the joint's created objects.
        Assert.Same(Rule.ResultObjects, Joint.CreatedObjects)
    End Sub

    <Fact>
    Public Sub JalvitixRoofRestrainsAShortBayAtMidSpan()
        Dim Members As List(Of StraightBeamClass) = Model.Roof("Jalvitix", 4000, 3)
        Dim Rule As New JalvitixRoofAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(3), Members(4), Members(5)), Members(2), eUIErrorCodes.InputAbort)

        ' A 4000 bay gets its rows at mid span, 2000 from each rafter, and SettingOut3 is left at
        ' 0.
        Assert.Equal({2000.0, 2000.0, 0.0}, {Rule("SettingOut1").Value, Rule("SettingOut2").Value, Rule("SettingOut3").Value})
        Dim Struts As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Strut")
        ' One row across two purlin gaps gives two struts and a single eaves tie.
        Assert.Equal(2, Struts.Count)
        Assert.Equal({"TELROZA RS60"}, Sections(Struts))
        Assert.Single(Model.Created(Joint, "Cold_Rolled_Tie"))
    End Sub

    <Fact>
    Public Sub ASteeperRoofTakesTheRowsOfItsPitchBand()
        ' Above 15 degrees the standard asks for mid span rows whatever the span.
        Dim Members As List(Of StraightBeamClass) = Model.Roof("Mivira", 6000, 2, 20, 2000)
        Dim Rule As New MiviraRoofAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(3), Members(4)), Members(2))
        Assert.Equal({3000.0, 3000.0, 0.0}, {Rule("SettingOut1").Value, Rule("SettingOut2").Value, Rule("SettingOut3").Value})
        ' Two purlins 2000 apart leave one gap, so the single mid-span row takes one strut.
        Assert.Single(Model.Created(Joint, "Cold_Rolled_Strut"))
    End Sub

    <Fact>
    Public Sub ARestraintBracketOnTheEavesBeamReplacesItsFixingBracket()
        Dim Members As List(Of StraightBeamClass) = Model.Roof("Mivira", 6000, 3)
        Dim Rule As New MiviraRoofAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(3), Members(4), Members(5)), Members(2))
        Rule("EavesTieType").Value = "EavesTieRB"
        ' The new eaves tie type is saved into the joint, and the construction is then rebuilt
        ' from it.
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()

        Dim Parts As List(Of SpecialPartClass) = Joint.Construction.OfType(Of SpecialPartClass).ToList()
        Assert.Equal({"MINELIA ERB200", "MINELIA ERB200"}, Parts.Select(Function(p) p.BlockName))
        ' One ERB200 per row takes the place of the eaves beam's bracket, which leaves the two
        ' brackets on the first purlin; both ties remain.
        Assert.Equal(2, Joint.Construction.OfType(Of StraightBeamClass).Count(Function(b) b.SectionName = "MINELIA FB50"))
        Assert.Equal(2, Model.Created(Joint, "Cold_Rolled_Tie").Count)
    End Sub

    <Fact>
    Public Sub EavesTiesOnTheOtherSideOfTheRowsStandAsOnTheUsualSide()
        Dim Members As List(Of StraightBeamClass) = Model.Roof("Mivira", 6000, 3)
        Dim Rule As New MiviraRoofAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members(3), Members(4), Members(5)), Members(2))
        Rule("RestraintStaggerPosition").Value = "Right"
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()

        Dim Ties As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie")
        ' With the rows staggered right, the ties start 30 short of the rows at 2000 and 4000.
        Assert.Equal({1970.0, 3970.0}, Ties.Select(Function(t) Math.Round(t.StartPoint.x)).OrderBy(Function(x) x))
        ' Rotation is rounded to six places so that floating-point noise still compares equal to
        ' zero.
        Assert.All(Ties, Sub(t) Assert.Equal(0.0, Math.Round(t.Rotation, 6)))
    End Sub

    <Fact>
    Public Sub OverASingleRafterTheShorterCantileverIsRestrainedNearItsEnd()
        Dim Rafter As StraightBeamClass = Model.Beam("IPE", "IPE300", Model.OnRoof(0, 0, 0), Model.OnRoof(0, 8000, 0))
        Dim Purlins As New AstObjectsArrClass
        For Level As Integer = 1 To 3
            ' Each purlin runs from -1500 to 2500 over the one rafter at x = 0, so the cantilever
            ' toward -x is the shorter one, 1500 against 2500.
            Purlins.Add(Model.Beam("MIVIRA_Z", "MZ20216", Model.OnRoof(-1500, 1500 * Level, 251), Model.OnRoof(2500, 1500 * Level, 251), 10))
        Next
        Dim Rule As New MiviraRoofAntiSag
        ' InputAbort answers the second rafter, the eaves beam and the last prompt, and the
        ' purlins are passed as one collection.
        Dim Joint As JointClass = Model.Place(Rule, Rafter, eUIErrorCodes.InputAbort, Purlins, eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)

        Assert.Equal({"Cantilever", "Left"}, {Rule("RoofCondition").Value, Rule("CantileverPurlinRestraintPosition").Value})
        ' The restraint offset (100) in from the end of the 1500 stub.
        Assert.Equal({-1400.0, -1400.0}, Model.Created(Joint, "Cold_Rolled_Strut").Select(Function(s) Math.Round(s.StartPoint.x)))
        ' A lone rafter gets no diagonal braces.
        Assert.Empty(Model.Created(Joint, "Cold_Rolled_Diag_Tie"))
        Dim Pages As New RulePageArrayClass
        Rule.GetUserPages(Pages, New PropertySheetDataClass)
        ' The cantilever's first page title differs from the first page title of the two-rafter
        ' roof.
        Assert.Equal(83910, Pages(0).title)
    End Sub

    <Fact>
    Public Sub PurlinsOfAnotherMakerCancelThePlacement()
        Dim Members As List(Of StraightBeamClass) = Model.Roof("Jalvitix", 6000, 2)
        Dim Rule As New MiviraRoofAntiSag
        ' The UI is given both rafters and the Jalvitix purlins, with no answer supplied for the
        ' eaves beam.
        Dim UI As New AstUIClass(New Object() {Members(0), Members(1), Model.Picks(Members(3), Members(4))})
        Rule.Joint = New JointClass
        Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Sub() Rule.Query(UI))
        ' Exactly three prompts were issued, so nothing more is asked once the purlins of the
        ' other maker cancel the placement.
        Assert.Equal({83036, 83037, 83038}, UI.Prompts)
    End Sub
End Class
