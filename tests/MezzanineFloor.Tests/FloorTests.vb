' The rules database connection is made on first use, so the tests run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The three mezzanine floor rules placed as the host places them: two corner picks of a 3000 x 6000
''' box at level 3000, then a build. Floor beams span the 6000 side and are set out along the 3000 side.
''' </summary>
Public Class FloorTests

    Shared Sub New()
        Try
            DotNetRoots.AstRegistry.registerInstallation()
        Catch ex As IO.IOException
            ' Another test process wrote the same settings at the same moment.
        End Try
    End Sub

    Private Shared Function Pt(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Point3d
        Dim P As New Point3dClass
        P.Create(X, Y, Z)
        Return P
    End Function

    ''' <summary>Query with the two corner picks, the given property values, then the host's build.</summary>
    Friend Shared Function Place(ByVal Rule As Mezzanine_Floor.MezzFloor, ByVal Length As Double, ParamArray Settings() As Object) As JointClass
        Dim Joint As New JointClass
        Rule.Joint = Joint
        Joint.Rule = Rule
        Rule.Query(New AstUIClass(New Object() {Pt(0, 0, 3000), Pt(Length, 6000, 3000)}))
        For Index As Integer = 0 To Settings.Length - 1 Step 2
            Rule(CStr(Settings(Index))).Value = Settings(Index + 1)
        Next
        Joint.Build()
        Return Joint
    End Function

    Friend Shared Function Beams(ByVal Joint As JointClass, ByVal Role As String) As List(Of StraightBeamClass)
        Return Joint.Construction.OfType(Of StraightBeamClass)().Where(Function(B) B.RoleObject.Name.StartsWith(Role)).ToList()
    End Function

    Private Shared Function Xs(ByVal Floor As List(Of StraightBeamClass)) As Double()
        Return Floor.Select(Function(B) Math.Round(B.StartPoint.x, 3)).ToArray()
    End Function

    <Fact>
    Public Sub OverSailFloorSetsOutPairsOfBeamsTiedAtMidSpan()
        Dim Joint As JointClass = Place(New Mezzanine_Floor.MezzFloorOverSail, 3000, "TiePositions", "MidSpan")
        Dim Floor As List(Of StraightBeamClass) = Beams(Joint, "Cold_Rolled_Floorbeam")
        ' Start gap 50, start centres 500, then 600 within and between pairs.
        Assert.Equal(New Double() {50, 550, 1150, 1750, 2350, 2950}, Xs(Floor))
        For Each B As StraightBeamClass In Floor
            Assert.Equal("MINELIA C16032", B.SectionName)
            Assert.Equal(6000.0, B.SysLength, 6)
            ' Beam top 160 plus the standard vertical offset 20 above the picked level.
            Assert.Equal(3180.0, B.StartPoint.z, 6)
        Next
        Assert.Equal(6000.0, Floor(1).StartPoint.y, 6)
        Dim Ties As List(Of StraightBeamClass) = Beams(Joint, "Cold_Rolled_Tie")
        Assert.Equal(3, Ties.Count)
        ' 500 + 2 x 25 projection + 2 x 32.5 offset = 615, made up to the next standard rod of 700.
        Assert.Equal(700.0, Ties(0).SysLength, 6)
        Assert.Equal(300.0, (Ties(0).StartPoint.x + Ties(0).EndPoint.x) / 2, 6)
        Assert.Equal(3000.0, Ties(0).StartPoint.y, 6)
        Dim Holes As List(Of HoleClass) = Joint.Construction.OfType(Of HoleClass)().ToList()
        Assert.Equal(6, Holes.Count)
        Assert.All(Holes, Sub(H) Assert.Equal(2, H.Count))
        Assert.Same(Floor(0), Holes(0).Owner)
        Assert.Same(Floor(1), Holes(1).Owner)
        Assert.Equal(Joint.Construction.Count, Joint.CreatedObjects.Count)
    End Sub

    <Fact>
    Public Sub BothTieHoleRowsOfATwoRowStandardLieInTheBeam()
        Dim Joint As JointClass = Place(New Mezzanine_Floor.MezzFloorOverSail, 3000, "TiePositions", "MidSpan")
        ' C16032 ties in the top of its two hole rows 80 apart: 40 below the beam top at 3180, the
        ' second row 80 lower, both in the 160 deep beam.
        Assert.All(Beams(Joint, "Cold_Rolled_Tie"), Sub(T) Assert.Equal(3140.0, T.StartPoint.z, 6))
        Dim Holes As List(Of HoleClass) = Joint.Construction.OfType(Of HoleClass)().ToList()
        Assert.NotEmpty(Holes)
        For Each H As HoleClass In Holes
            Dim Rows() As Double = {H.HoleCenters(0).z, H.HoleCenters(1).z}
            Array.Sort(Rows)
            Assert.Equal(3060.0, Rows(0), 6)
            Assert.Equal(3140.0, Rows(1), 6)
        Next
    End Sub

    <Fact>
    Public Sub APageChangeRebuildsTheWholeFloorWithTheSameRule()
        Dim Rule As New Mezzanine_Floor.MezzFloorOverSail
        Dim Joint As JointClass = Place(Rule, 3000, "TiePositions", "MidSpan")
        ' As the Parameters page does: the new start gap is saved, then the joint rebuilt.
        Rule("StartGap").Value = 100.0
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
        Assert.Equal(New Double() {100, 600, 1200, 1800, 2400, 3000}, Xs(Beams(Joint, "Cold_Rolled_Floorbeam")))
        Dim Ties As List(Of StraightBeamClass) = Beams(Joint, "Cold_Rolled_Tie")
        Assert.Equal(New String() {"Cold_Rolled_Tie#1", "Cold_Rolled_Tie#2", "Cold_Rolled_Tie#3"}, Ties.Select(Function(T) T.RoleObject.Name).ToArray())
        Assert.Equal(350.0, (Ties(0).StartPoint.x + Ties(0).EndPoint.x) / 2, 6)
    End Sub

    <Fact>
    Public Sub DirectFixFloorPutsTheBeamTopsAtTheCornerLevel()
        Dim Joint As JointClass = Place(New Mezzanine_Floor.MezzFloorDirect, 3000, "VerticalOffset", 500.0)
        Dim Floor As List(Of StraightBeamClass) = Beams(Joint, "Cold_Rolled_Floorbeam")
        Assert.Equal(6, Floor.Count)
        Assert.All(Floor, Sub(B) Assert.Equal(3160.0, B.StartPoint.z, 6))
        ' Without tie positions neither holes nor ties are made.
        Assert.Equal(6, Joint.Construction.Count)
        Assert.Equal("S390GD", Floor(0).Material)
    End Sub

    <Fact>
    Public Sub InsetFloorTakesTheUserOffsetAndTheCleatGauge()
        Dim Joint As JointClass = Place(New Mezzanine_Floor.MezzFloorInset, 3000, "VerticalOffset", -100.0)
        Dim Floor As List(Of StraightBeamClass) = Beams(Joint, "Cold_Rolled_Floorbeam")
        Assert.Equal(6, Floor.Count)
        Assert.All(Floor, Sub(B) Assert.Equal(2900.0, B.StartPoint.z, 6))
        ' Equal cleat holes: the gauge 30 plus the beam thickness 3.2 replace half the width.
        Assert.All(Floor, Sub(B) Assert.Equal(-33.2, B.BeamOffsetX, 6))
        Dim Plain As JointClass = Place(New Mezzanine_Floor.MezzFloorInset, 3000, "AdjEqCleatHoles", 0)
        Assert.All(Beams(Plain, "Cold_Rolled_Floorbeam"), Sub(B) Assert.Equal(-32.5, B.BeamOffsetX, 6))
    End Sub

    <Fact>
    Public Sub AnUnpairedLastBeamIsMirroredAndGetsAnOddTie()
        Dim Joint As JointClass = Place(New Mezzanine_Floor.MezzFloorOverSail, 2400, "TiePositions", "MidSpan", "OddTiePosition", "Offset")
        Dim Floor As List(Of StraightBeamClass) = Beams(Joint, "Cold_Rolled_Floorbeam")
        Assert.Equal(New Double() {50, 550, 1150, 1750, 2350}, Xs(Floor))
        Assert.True(Floor(4).CrossSectionMirrored)
        Assert.Equal(32.5, Floor(4).BeamOffsetX, 6)
        Assert.Equal(1, CType(Joint.Rule, Mezzanine_Floor.MezzFloor)("OddTieExists").Value)
        Dim Ties As List(Of StraightBeamClass) = Beams(Joint, "Cold_Rolled_Tie")
        Assert.Equal(3, Ties.Count)
        ' The odd tie stands off the tie line by the single beam tie offset, to the left.
        Assert.Equal(2900.0, Ties(2).StartPoint.y, 6)

        ' Without an odd tie position the odd beam gets its holes but no tie.
        Dim NoOdd As JointClass = Place(New Mezzanine_Floor.MezzFloorOverSail, 2400, "TiePositions", "MidSpan")
        Assert.Equal(2, Beams(NoOdd, "Cold_Rolled_Tie").Count)
    End Sub

    <Fact>
    Public Sub ALoneFirstBeamIsTiedOnTheStartCentresAndThePairAfterIt()
        Dim Joint As JointClass = Place(New Mezzanine_Floor.MezzFloorOverSail, 3000, "TiePositions", "MidSpan", "FirstBeamOrientation", 1, "OddTiePosition", "Offset")
        Assert.Equal(New Double() {50, 550, 1150, 1750, 2350, 2950}, Xs(Beams(Joint, "Cold_Rolled_Floorbeam")))
        Dim Ties As List(Of StraightBeamClass) = Beams(Joint, "Cold_Rolled_Tie")
        ' The lone beam at 50 is tied to 550 (start centres 500), the first pair is 550 and 1150.
        Assert.Equal(300.0, (Ties(0).StartPoint.x + Ties(0).EndPoint.x) / 2, 6)
        Assert.Equal(850.0, (Ties(1).StartPoint.x + Ties(1).EndPoint.x) / 2, 6)
    End Sub

    <Fact>
    Public Sub EquispacedFloorsUseThePairCentresBetweenPairs()
        Dim Pairs As JointClass = Place(New Mezzanine_Floor.MezzFloorOverSail, 3000, "CenBTWpairs", 900.0)
        Assert.Equal(New Double() {50, 550, 1450, 2050, 2950}, Xs(Beams(Pairs, "Cold_Rolled_Floorbeam")))
        Dim Equal As JointClass = Place(New Mezzanine_Floor.MezzFloorOverSail, 3000, "CenBTWpairs", 900.0, "IsEquispaced", 1)
        Assert.Equal(New Double() {50, 550, 1150, 1750, 2350, 2950}, Xs(Beams(Equal, "Cold_Rolled_Floorbeam")))
    End Sub

    <Fact>
    Public Sub SquareHoleStandardsCutNotchesAndMakeNoTies()
        Dim Joint As JointClass = Place(New Mezzanine_Floor.MezzFloorOverSail, 3000, "BeamProfile", "MINELIA C20020", "TiePositions", "ThirdSpan")
        Assert.Empty(Beams(Joint, "Cold_Rolled_Tie"))
        Dim Notches As List(Of BeamContourNotchClass) = Joint.Construction.OfType(Of BeamContourNotchClass)().ToList()
        ' Three pairs, two tie lines each, one square hole in each beam.
        Assert.Equal(12, Notches.Count)
        Assert.Empty(Joint.Construction.OfType(Of HoleClass)())
    End Sub

    <Fact>
    Public Sub ASectionMissingFromTheSupportTableCancelsTheBuild()
        Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Function() Place(New Mezzanine_Floor.MezzFloorDirect, 3000, "BeamProfile", "C20216"))
    End Sub

    <Fact>
    Public Sub APageShowsARejectedNegativeValueAndTheRuleKeepsItsOwn()
        Dim Rule As New Mezzanine_Floor.MezzFloorOverSail
        Dim Joint As JointClass = Place(Rule, 3000)
        Dim Pages As New RulePageArrayClass
        Dim Sheet As New PropertySheetDataClass
        Rule.GetUserPages(Pages, Sheet)
        Assert.Equal(83247, Sheet.SheetPrompt)
        Assert.Equal(New Integer() {83216, 83401, 83217, 83218}, Pages.Cast(Of RulePage)().Select(Function(P) P.title).ToArray())
        Dim Page As Form = CType(Control.FromHandle(New IntPtr(Pages(1).hWnd)), Form)
        Dim Edit As Control = Page.Controls.Find("StartCentresEdit", True)(0)
        Assert.Equal("500", Edit.Controls(0).Text)
        ' The user types a negative centre distance and leaves the box.
        Edit.Controls(0).Text = "-100"
        Edit.GetType().GetMethod("Commit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Edit, Nothing)
        Dim Indicator As ErrorProvider = CType(GetType(ASBaseLibrary.ASPropertyPageBase).GetField("InvalidInputIndicator", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Page), ErrorProvider)
        Assert.Contains("StartCentres", Indicator.GetError(Edit))
        Assert.Equal(500.0, Rule("StartCentres").Value)
        Assert.Equal(1, Joint.BuildCount)
    End Sub

    <Fact>
    Public Sub TheFloorPageShowsTheStoredSetOutFromTheOtherEnd()
        Dim Rule As New Mezzanine_Floor.MezzFloorOverSail
        Place(Rule, 3000, "SOFromOtherEnd", 1)
        Dim Pages As New RulePageArrayClass
        Rule.GetUserPages(Pages, New PropertySheetDataClass)
        Dim Page As Form = CType(Control.FromHandle(New IntPtr(Pages(0).hWnd)), Form)
        Assert.True(CType(Page.Controls.Find("SOFromOtherEndCheck", True)(0), AxASTCONTROLSLib.AxAstCheckBoxControl).Value)
    End Sub

End Class
