Imports DralaRen

''' <summary>
''' The four ZenreNia rules placed as the host places them: roof restraint, apex tie, side-rail
''' restraint and vertical rails at a column, with the branches they rest on.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Rounds each beam's start x to a whole number, drops repeats and sorts ascending, so several
    ''' bars in one row count as one position: three ties starting at 2999.6, 3000.2 and 3000 give
    ''' {3000}. Counts are checked separately.
    ''' </summary>
    Private Shared Function Xs(ByVal Beams As List(Of StraightBeamClass)) As Double()
        Return Beams.Select(Function(b) Math.Round(b.StartPoint.x)).Distinct().OrderBy(Function(x) x).ToArray()
    End Function

    <Fact>
    Public Sub RoofRestraintPutsSagBarsAndEavesBracesInTheRowsAndKeepsItsSystem()
        ' The answers go in order: the first two members, every member from the fourth on as one
        ' multi-pick, the third member, then two aborted prompts.
        Dim Members As List(Of StraightBeamClass) = Model.Roof(6000, 4)
        Dim Rule As New ZenreNiaRoofAntiSag
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2), eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)

        ' A standard bay of 6000: one row at mid-span, a sag bar in each of the three purlin gaps
        ' and an eaves brace from the eaves beam to the first purlin.
        Assert.Equal({3000.0}, Xs(Model.Created(Joint, "Cold_Rolled_Tie")))
        ' Xs merged the ties into one position, so this count is what shows a tie in each of the
        ' three purlin gaps.
        Assert.Equal(3, Model.Created(Joint, "Cold_Rolled_Tie").Count)
        ' The eaves brace is the only strut, so a single strut means one brace for the one row.
        Assert.Single(Model.Created(Joint, "Cold_Rolled_Strut"))
        ' Equal counts mean the build's created objects match the rule's result list one for one.
        Assert.Equal(Rule.ResultObjects.Count, Joint.CreatedObjects.Count)

        ' The third-span system, chosen on the page, gives two rows.
        Model.Change(Joint, Rule, "RoofSystemType", "ThirdSpan")
        ' The 6000 bay split in thirds puts rows at 2000 and 4000.
        Assert.Equal({2000.0, 4000.0}, Xs(Model.Created(Joint, "Cold_Rolled_Tie")))
        ' The strut count follows the rows: one eaves brace each, so two here against one at
        ' mid-span.
        Assert.Equal(2, Model.Created(Joint, "Cold_Rolled_Strut").Count)

        ' The saved joint data gives a new rule the same system.
        Dim Reloaded As New ZenreNiaRoofAntiSag
        Reloaded.Joint = Joint
        ' LoadData fills the fresh rule from the joint's stored data. The checks below therefore
        ' show that the page choice and the purlin count of 4 were saved with the joint, not held
        ' only by the first rule object.
        Joint.LoadData(Reloaded)
        Assert.Equal("ThirdSpan", Reloaded.RoofSystemType)
        Assert.Equal(4, Reloaded.NumberOfPurlins)
    End Sub

    <Fact>
    Public Sub RoofWithoutEavesBeamGetsNoEavesBraces()
        Dim Members As List(Of StraightBeamClass) = Model.Roof(6000, 4)
        ' The eaves-beam answer is replaced by an abort and only five answers are given, so the
        ' rule has no eaves beam to brace to.
        Dim Joint As JointClass = Model.Place(New ZenreNiaRoofAntiSag, Members(0), Members(1), Model.Picks(Members.Skip(3)), eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)
        ' Ties in the purlin gaps are unaffected; only the eaves brace, the strut, goes.
        Assert.Equal(3, Model.Created(Joint, "Cold_Rolled_Tie").Count)
        Assert.Empty(Model.Created(Joint, "Cold_Rolled_Strut"))
    End Sub

    Private Shared Function PlaceApex(ByVal Rule As ZenreNiaRoofApexTie, ByVal Width As Double) As JointClass
        Dim Members As List(Of StraightBeamClass) = Model.Apex(Width)
        ' The answers are both purlins, an aborted third prompt, then the two remaining members.
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), eUIErrorCodes.InputAbort, Members(2), Members(3))
        ' Every apex test that uses this helper runs on the Standard system.
        Model.Change(Joint, Rule, "ApexSystemType", "Standard")
        Return Joint
    End Function

    <Fact>
    Public Sub ApexTieRestrainsTheMiddleOfTheBayWithWeldedBars()
        Dim Rule As New ZenreNiaRoofApexTie
        Dim Joint As JointClass = PlaceApex(Rule, 6000)
        Assert.Equal("AR", Rule.RestraintType)
        ' Two bars welded to the purlins and the tie between them, at mid-width.
        Dim Bars As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie")
        ' Two welded bars plus the tie between them give three.
        Assert.Equal(3, Bars.Count)
        Assert.Equal({2975.0}, Xs(Bars))
        Assert.NotEmpty(Joint.Construction.OfType(Of WeldClass))
    End Sub

    <Fact>
    Public Sub ApexTieRowsFollowTheWidthBands()
        Dim Rule As New ZenreNiaRoofApexTie
        Dim Joint As JointClass = PlaceApex(Rule, 9000)
        ' The 9000 width is split into three setting-outs of 3000.
        Assert.Equal({3000.0, 3000.0, 3000.0}, {Rule.SettingOut1, Rule.SettingOut2, Rule.SettingOut3})
        ' Rows lie at 2975 and 5975, each 25 short of 3000 and 6000, the same shift as the 2975 of
        ' the 6000 case.
        Assert.Equal({2975.0, 5975.0}, Xs(Model.Created(Joint, "Cold_Rolled_Tie")))
    End Sub

    <Fact>
    Public Sub ApexTieOnNonRestrainedCladdingIsABoltedRigidTie()
        Dim Rule As New ZenreNiaRoofApexTie
        Dim Joint As JointClass = PlaceApex(Rule, 6000)
        ' Changing only the cladding rebuilds the same joint as a bolted tie: no ties, two
        ' accessories, one strut and six bolts.
        Model.Change(Joint, Rule, "CladdingType", "NonRestrained")
        Assert.Equal("AN", Rule.RestraintType)
        Assert.Empty(Model.Created(Joint, "Cold_Rolled_Tie"))
        Assert.Equal(2, Model.Created(Joint, "Cold_Rolled_Acc").Count)
        Assert.Single(Model.Created(Joint, "Cold_Rolled_Strut"))
        Assert.Equal(6, Joint.Construction.OfType(Of BoltClass).Count)
        AssertPurlinCleatBoltsThroughTheWebs(Joint)
    End Sub

    <Fact>
    Public Sub SideRailsGetSagBarsAtMidBayAndAnEavesHanger()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        Dim Rule As New ZenreNiaSideRailAntiSagNew
        ' The answers are the first two members, the rails from the fourth member on, then the
        ' third member as the eaves beam.
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2))
        Assert.Equal("Sagbar", Rule.SideRailRestraintType)
        Assert.True(Rule.IsCSection)
        ' A pair of sag bars in each of the two rail gaps, and the hanger up to the eaves beam.
        Dim Ties As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie")
        ' Two pairs of sag bars (4) plus the eaves hanger (1) make five.
        Assert.Equal(5, Ties.Count)
        ' The highest tie end, at z 6390, is where the hanger reaches the eaves beam.
        Assert.Equal(6390.0, Math.Round(Ties.Max(Function(t) t.EndPoint.z)))
        Assert.Equal({3000.0}, Xs(Ties.Where(Function(t) t.SectionName = "C20216").ToList()))
    End Sub

    <Fact>
    Public Sub SideRailBayOf7200TakesThreeSpacings()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(7200, 3)
        Dim Rule As New ZenreNiaSideRailAntiSagNew
        Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2))
        ' The 7200 bay is taken as three spacings of 2400; the fourth setting-out stays 0.
        Assert.Equal({2400.0, 2400.0, 2400.0, 0.0}, {Rule.SettingOut1, Rule.SettingOut2, Rule.SettingOut3, Rule.SettingOut4})
        ' Rows sit at the running totals of the spacings: 2400, then 2400 + 2400 = 4800.
        Assert.Equal({2400.0, 4800.0}, Xs(Model.Created(Joint, "Cold_Rolled_Tie").Where(Function(t) t.SectionName = "C20216").ToList()))
    End Sub

    <Fact>
    Public Sub SideRailsWithoutEavesBeamAreBracedToTheColumnsBelowTheTopRail()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        Dim Rule As New ZenreNiaSideRailAntiSagNew
        Using Box As New MessageAnswers
            ' With the eaves-beam answer aborted, MessageAnswers collects whatever messages the
            ' rule shows while it builds.
            Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), eUIErrorCodes.InputAbort)
            ' Without an eaves beam the rule picks rail level 2 for braces on its own.
            Assert.Equal("2,", Rule.DiagonalBraceRailLevels)
            ' A brace runs more than 1000 in x, which sorts the diagonals from the sag bars.
            Dim Braces As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie").Where(Function(b) Math.Abs(b.EndPoint.x - b.StartPoint.x) > 1000).ToList()
            ' The braces end at x 0 and 6000, the two ends of the bay.
            Assert.Equal({0.0, 6000.0}, Braces.Select(Function(b) Math.Round(b.EndPoint.x)).OrderBy(Function(x) x))
        End Using
    End Sub

    <Fact>
    Public Sub SideRailLevelTickedOnThePageGetsAngleBracesWithinTheDefaultAngles()
        Dim Members As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        Dim Rule As New ZenreNiaSideRailAntiSagNew
        Using Box As New MessageAnswers
            Dim Joint As JointClass = Model.Place(Rule, Members(0), Members(1), Model.Picks(Members.Skip(3)), Members(2))
            ' With the design rule switched off (0), the level string set next decides which rail
            ' levels get braces.
            Model.Change(Joint, Rule, "DiagonalBraceUseDesingRule", 0)
            Model.Change(Joint, Rule, "DiagonalBraceRailLevels", "2,")
            ' The braces from the second rail to the third, at about 32 degrees, lie between 27.5 and 47.5.
            Assert.Equal({27.5, 47.5}, {Rule.MinAngleOfDiagonalBrace, Rule.MaxAngleOfDiagonalBrace})
            ' The braces are built without any message being shown.
            Assert.Empty(Box.Messages)
            Dim Braces As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie").Where(Function(b) Math.Abs(b.EndPoint.x - b.StartPoint.x) > 1000).ToList()
            Assert.Equal({"L80x80x8", "L80x80x8"}, Braces.Select(Function(b) b.SectionName))
        End Using
    End Sub

    Private Shared Function PlaceColumn(ByVal Rule As ZenreNiaVCRatColumn) As JointClass
        Dim Members As List(Of StraightBeamClass) = Model.Column(3)
        ' The answers are the column, the second to fourth members as left rails, the fifth to
        ' seventh as right rails, then the eighth and ninth members.
        Return Model.Place(Rule, Members(0), Model.Picks(Members.Skip(1).Take(3)), Model.Picks(Members.Skip(4).Take(3)), Members(7), Members(8))
    End Function

    <Fact>
    Public Sub VerticalRailsRunUpTheColumnOnFinPlates()
        Dim Rule As New ZenreNiaVCRatColumn
        Dim Joint As JointClass = PlaceColumn(Rule)
        Assert.True(Rule.IsCSection)
        Dim Rails As List(Of StraightBeamClass) = Model.Created(Joint, "Cold_Rolled_Tie")
        ' One rail in each gap between the left rails and up to the eaves beam.
        Assert.Equal(3, Rails.Count)
        ' All three rails share x -70; after the handing change they move to +70.
        Assert.Equal({-70.0}, Xs(Rails))
        ' Six plates and six welds across three rails make two of each per rail.
        Assert.Equal(6, Joint.Construction.OfType(Of PlateClass).Count)
        Assert.Equal(6, Joint.Construction.OfType(Of WeldClass).Count)
        ' Handed, they run on the right rails.
        Model.Change(Joint, Rule, "VerticalRailatColumnChangeHanding", 1)
        Assert.Equal({70.0}, Xs(Model.Created(Joint, "Cold_Rolled_Tie")))
    End Sub

    <Fact>
    Public Sub RailCleatFixingWithoutCleatBoltsFallsBackToFinPlates()
        Dim Rule As New ZenreNiaVCRatColumn
        Dim Joint As JointClass = PlaceColumn(Rule)
        ' The input count is taken before the change so the fallback can be shown to add no
        ' inputs.
        Dim Inputs As Integer = Joint.InputObjects.Count
        Using Box As New MessageAnswers
            Model.Change(Joint, Rule, "VerticalRailatColumnFixingMethod", "RailCleat")
            ' No rail carries a cleat bolt here, so RailCleat fixing cannot proceed and the rule
            ' shows this message.
            Assert.Contains(Box.Messages, Function(m) m.StartsWith("Existing Rail Cleat bolts are not found"))
        End Using
        ' The method is put back to FinPlate, and the six fin plates are rebuilt.
        Assert.Equal("FinPlate", Rule.VCRatColumnFixingMethod)
        Assert.Equal(Inputs, Joint.InputObjects.Count)
        Assert.Equal(6, Joint.Construction.OfType(Of PlateClass).Count)
    End Sub

    ''' <summary>
    ''' A bolt of the existing rail cleat through the member at (x, y, z), its axis vertical.
    ''' </summary>
    Private Shared Function CleatBolt(ByVal Member As StraightBeamClass, ByVal x As Double, ByVal y As Double, ByVal z As Double) As BoltClass
        Dim Axes As New CS3d
        Axes.Origin = ASBaseLibrary.ConstructionHelpers.ConstructPoint3d(x, y, z)
        Dim Bolt As New BoltClass("8.8", "SET", 0, 0, 1, 1, 12, Axes)
        Dim Parts As New AstObjectsArrClass
        Parts.Add(Member)
        ' The bolt is connected to the member alone; callers ignore the returned bolt.
        Bolt.Connect(Parts)
        Return Bolt
    End Function

    <Fact>
    Public Sub RailCleatFixingTakesTheCleatBoltsIntoTheInputsOnTheFirstRunOnly()
        Dim Members As List(Of StraightBeamClass) = Model.Column(3)
        For Each Rail As StraightBeamClass In Members.Skip(1).Take(3)
            ' One bolt is placed on each left rail, at the rail's start height.
            CleatBolt(Rail, -35, -196, Rail.StartPoint.z)
        Next
        ' A fourth bolt goes on the eighth member.
        CleatBolt(Members(7), -35, -196, Members(7).StartPoint.z)
        Dim Rule As New ZenreNiaVCRatColumn
        Dim Joint As New JointClass
        Joint.Rule = Rule
        Rule.Joint = Joint
        ' The joint is built by hand instead of through Model.Place, so the fixing method can be
        ' RailCleat before the first Build ever runs.
        Rule.Query(New AstUIClass(New Object() {Members(0), Model.Picks(Members.Skip(1).Take(3)), Model.Picks(Members.Skip(4).Take(3)), Members(7), Members(8)}))
        Rule.VCRatColumnFixingMethod = "RailCleat"
        Using Box As New MessageAnswers
            Joint.Build()
            ' No message appears, so the bolts were found.
            Assert.Empty(Box.Messages)
        End Using
        Assert.Equal("RailCleat", Rule.VCRatColumnFixingMethod)
        ' Twelve inputs are the nine answered members plus three of the four bolts.
        Assert.Equal(12, Joint.InputObjects.Count)
        Assert.Equal(3, Joint.InputObjects.OfType(Of BoltClass).Count)
        Joint.UpdateDrivenConstruction()
        ' A rebuild keeps twelve inputs, so the bolts are taken in on the first run only and not
        ' added again.
        Assert.Equal(12, Joint.InputObjects.Count)
        Assert.Equal(3, Model.Created(Joint, "Cold_Rolled_Tie").Count)
        ' With rail-cleat fixing no fin plates are made.
        Assert.Empty(Joint.Construction.OfType(Of PlateClass))
    End Sub

    ''' <summary>
    ''' The pages the rule hands to the host's property sheet, and their prompt ids.
    ''' </summary>
    Private Shared Function Pages(ByVal Rule As IRule) As List(Of Windows.Forms.Control)
        Dim Sheet As New RulePageArrayClass
        Rule.GetUserPages(Sheet, New PropertySheetDataClass)
        ' Each RulePage gives a window handle, and Control.FromHandle maps it back to the .NET
        ' page control so its type and child controls can be checked.
        Return Sheet.Cast(Of RulePage).Select(Function(p) Windows.Forms.Control.FromHandle(New IntPtr(p.hWnd))).ToList()
    End Function

    <Fact>
    Public Sub PropertySheetsShowEachRulesPagesWithItsValues()
        Dim Roof As List(Of StraightBeamClass) = Model.Roof(6000, 4)
        Dim RoofRule As New ZenreNiaRoofAntiSag
        Dim Joint As JointClass = Model.Place(RoofRule, Roof(0), Roof(1), Model.Picks(Roof.Skip(3)), Roof(2), eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)
        Model.Change(Joint, RoofRule, "RoofSystemType", "ThirdSpan")
        Dim Shown As List(Of Windows.Forms.Control) = Pages(RoofRule)
        Assert.Equal({"ZenreNiaRestraintSystemPage", "ZenreNiaEavesTiePage", "ZenreNiaRoofDiagonalPage"}, Shown.Select(Function(p) p.GetType().Name))
        Dim SystemList As AxASTCONTROLSLib.AxAstComboTableControl = Shown(0).Controls.OfType(Of AxASTCONTROLSLib.AxAstComboTableControl).First(Function(c) c.Name = "RestraintTypeList")
        ' The combo's key shows the value the rule holds after the change, not the default.
        Assert.Equal("ThirdSpan", SystemList.stringKey)

        Dim Wall As List(Of StraightBeamClass) = Model.Wall(6000, 3)
        Dim SideRule As New ZenreNiaSideRailAntiSagNew
        Model.Place(SideRule, Wall(0), Wall(1), Model.Picks(Wall.Skip(3)), Wall(2))
        ' The counts tell the rules apart: the side-rail rule gives four pages, the column rule
        ' three, the apex rule one.
        Assert.Equal(4, Pages(SideRule).Count)
        Dim Column As New ZenreNiaVCRatColumn
        PlaceColumn(Column)
        Assert.Equal(3, Pages(Column).Count)
        Dim Apex As New ZenreNiaRoofApexTie
        PlaceApex(Apex, 6000)
        Assert.Equal({"ZenreNiaRoofApexPage"}, Pages(Apex).Select(Function(p) p.GetType().Name))
    End Sub
End Class
