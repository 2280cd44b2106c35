' The rules database connection is made on first use, so the tests run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The three trimmer connection rules placed as the host places them: a Z20216 main member along x
''' at level 2899 and C20216 trimmers along y with their tops flush with it, picked in the rules'
''' order, then a build.
''' </summary>
Public Class TrimmerTests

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

    Private Shared Function Beam(ByVal SectionClass As String, ByVal Section As String, ByVal Y1 As Double, ByVal Y2 As Double) As StraightBeamClass
        Return New StraightBeamClass(SectionClass, Section, Pt(3000, Y1, 2899), Pt(3000, Y2, 2899), Nothing)
    End Function

    Private Shared Function Main() As StraightBeamClass
        Return New StraightBeamClass("CR_Z", "Z20216", Pt(0, 0, 2899), Pt(6000, 0, 2899), Nothing)
    End Function

    ''' <summary>Query with the picks (Answer: the button the user presses in a message box), the
    ''' property values, then the host's build.</summary>
    Private Shared Function Place(ByVal Rule As ASBaseLibrary.ASRuleBase, ByVal Answer As Integer, ByVal Picks() As Object, ParamArray Settings() As Object) As JointClass
        Dim Joint As New JointClass
        Rule.Joint = Joint
        Joint.Rule = Rule
        Using User As New MessageBoxAnswer(Answer)
            Rule.Query(New AstUIClass(Picks))
        End Using
        For Index As Integer = 0 To Settings.Length - 1 Step 2
            Rule(CStr(Settings(Index))).Value = Settings(Index + 1)
        Next
        Joint.Build()
        Return Joint
    End Function

    Private Shared Function Parts(ByVal Joint As JointClass, ByVal Section As String) As List(Of StraightBeamClass)
        Return Joint.Construction.OfType(Of StraightBeamClass)().Where(Function(B) B.SectionName = Section).ToList()
    End Function

    Private Shared Function Bolts(ByVal Joint As JointClass) As List(Of BoltClass)
        Return Joint.Construction.OfType(Of BoltClass)().ToList()
    End Function

    ''' <summary>Whether every bolt of the pattern runs through the body of the part (a beam or a
    ''' plate), across the bolts' axis.</summary>
    Private Shared Function Through(ByVal Bolt As BoltClass, ByVal Part As Object) As Boolean
        Dim Body As Extents = Part.getAstModeler().GeomExtens
        Dim Low As Point3d = Body.MinPoint, High As Point3d = Body.MaxPoint
        For Index As Integer = 0 To Bolt.MidPoints.Count - 1
            Dim P As Point3d = Bolt.MidPoints(Index)
            If (Math.Abs(Bolt.Normal.x) < 0.5 AndAlso (P.x < Low.x - 0.000001 OrElse P.x > High.x + 0.000001)) OrElse _
               (Math.Abs(Bolt.Normal.y) < 0.5 AndAlso (P.y < Low.y - 0.000001 OrElse P.y > High.y + 0.000001)) OrElse _
               (Math.Abs(Bolt.Normal.z) < 0.5 AndAlso (P.z < Low.z - 0.000001 OrElse P.z > High.z + 0.000001)) Then Return False
        Next
        Return True
    End Function

    <Fact>
    Public Sub SingleTrimmerIsCleatedAndBoltedToTheMainMember()
        Dim MainMember As StraightBeamClass = Main()
        Dim Trimmer As StraightBeamClass = Beam("CR_C", "C20216", 50, 4000)
        Dim Rule As New Global.TrimmerConnection.TrimmerConnection
        Dim Joint As JointClass = Place(Rule, 2, New Object() {MainMember, Trimmer})
        ' The template row of the two sections gave the inputs.
        Assert.Equal(True, Rule("StandardCleat").Value)
        Assert.Equal(10, Rule("Clearance").Value)
        Dim Cleat As StraightBeamClass = Assert.Single(Parts(Joint, "L80x80x8"))
        Assert.Equal("S390GD", Cleat.Material)
        Assert.Equal(170.0, Cleat.SysLength, 6)
        Assert.Single(Joint.Construction.OfType(Of BeamShorteningClass)(), Function(S) S.Owner Is Trimmer)
        Dim Pair As List(Of BoltClass) = Bolts(Joint)
        Assert.Equal(2, Pair.Count)
        Assert.All(Pair, Sub(B) Assert.Equal(2, B.NumberOfBolts))
        Assert.Contains(MainMember, Pair(0).ConnectedParts)
        Assert.Contains(Cleat, Pair(0).ConnectedParts)
        Assert.Contains(Trimmer, Pair(1).ConnectedParts)
        Assert.Equal(Joint.Construction.Count, Joint.CreatedObjects.Count)
    End Sub

    <Fact>
    Public Sub BaseCleatIsMadeAtThePickedEndWithACountersunkFixing()
        Dim Member As StraightBeamClass = Beam("CR_C", "C20216", 0, 4000)
        Dim Rule As New Global.TrimmerConnection.TrimmerConnectionBaseCleat
        Dim AtStart As JointClass = Place(Rule, 2, New Object() {New AstUIPick(Member, Pt(3000, 100, 2899))})
        Assert.Equal(1, Rule("m_BeamEnd").Value)
        Dim Cleat As StraightBeamClass = Assert.Single(Parts(AtStart, "L80x80x8"))
        ' The cleat stands at the member's end, within the depth of the section (202 about 2899).
        Assert.InRange(Cleat.StartPoint.y, 0, 100)
        Assert.Equal(170.0, Cleat.SysLength, 6)
        Assert.InRange(Cleat.StartPoint.z, 2798, 3000)
        Assert.InRange(Cleat.EndPoint.z, 2798, 3000)
        Assert.Equal(1, CInt(Assert.Single(AtStart.Construction.OfType(Of BeamShorteningClass)()).BeamEnd))
        Dim Fixing As BoltClass = Bolts(AtStart).Single(Function(B) B.Holes.ContainsKey(Cleat))
        Assert.Equal(eHoleType.CounterSunk, Fixing.Holes(Cleat).HoleType)

        ' Its property sheet, the formed end page showing the template's keys, disabled.
        Dim Pages As New RulePageArrayClass
        Rule.GetUserPages(Pages, New PropertySheetDataClass)
        Assert.Equal(New Integer() {91013, 91032, 91024, 71082, 83477}, Pages.Cast(Of RulePage)().Select(Function(P) P.title).ToArray())
        Dim FormedEnd As Control = Control.FromHandle(New IntPtr(Pages(2).hWnd)).Controls.Find("AutoformDirList", False)(0)
        Assert.False(FormedEnd.Enabled)
        Assert.Equal("AutoformOut", CType(FormedEnd, AxASTCONTROLSLib.AxAstComboTableControl).stringKey)

        Dim Other As New Global.TrimmerConnection.TrimmerConnectionBaseCleat
        Dim AtEnd As JointClass = Place(Other, 2, New Object() {New AstUIPick(Member, Pt(3000, 3900, 2899))})
        Assert.Equal(2, Other("m_BeamEnd").Value)
        Assert.Equal(2, CInt(Assert.Single(AtEnd.Construction.OfType(Of BeamShorteningClass)()).BeamEnd))
    End Sub

    ''' <summary>
    ''' The rules step into the member from its end: the base cleat at the picked end bolts through
    ''' the member, cut back to its end distance beyond the bolts, and through the cleat; a trimmer
    ''' ends clear of the main member's web (gauge 45 less end distance 30 from its face at 0.8).
    ''' </summary>
    <Fact>
    Public Sub MembersAreCutAndBoltedInsideTheirConnectedEnd()
        Dim Member As StraightBeamClass = Beam("CR_C", "C20216", 0, 4000)
        Dim AtEnd As JointClass = Place(New Global.TrimmerConnection.TrimmerConnectionBaseCleat, 2, New Object() {New AstUIPick(Member, Pt(3000, 3900, 2899))})
        Dim Cleat As StraightBeamClass = Assert.Single(Parts(AtEnd, "L80x80x8"))
        Dim Fixing As BoltClass = Bolts(AtEnd).Single(Function(B) B.ConnectedParts.Contains(Member))
        Assert.True(Through(Fixing, Member) AndAlso Through(Fixing, Cleat))
        Assert.Equal(3985.0, Member.PhysicalCSEnd.Origin.y, 6)

        Dim Trimmer As StraightBeamClass = Beam("CR_C", "C20216", 50, 4000)
        Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {Main(), Trimmer})
        Assert.Equal(15.8, Trimmer.PhysicalCSStart.Origin.y, 6)
    End Sub

    <Fact>
    Public Sub DoubleTrimmerCleatsBothTrimmersAndBoltsThroughTheMainMember()
        Dim MainMember As StraightBeamClass = Main()
        Dim First As StraightBeamClass = Beam("CR_C", "C20216", 50, 4000)
        Dim Second As StraightBeamClass = Beam("CR_C", "C20216", -4000, -50)
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnectionDouble, 2, New Object() {MainMember, First, Second})
        Dim Cleats As List(Of StraightBeamClass) = Parts(Joint, "L80x80x8")
        Assert.Equal(2, Cleats.Count)
        Assert.True(Cleats(0).StartPoint.y > 0 AndAlso Cleats(1).StartPoint.y < 0)
        Dim Cut As List(Of IAstObject) = Joint.Construction.OfType(Of BeamShorteningClass)().Select(Function(S) S.Owner).ToList()
        Assert.Equal(New IAstObject() {First, Second}, Cut)
        Assert.Equal(3, Bolts(Joint).Count)
        Assert.Single(Bolts(Joint), Function(B) B.ConnectedParts.Contains(MainMember))
    End Sub

    <Fact>
    Public Sub AnInvalidTrimmerIsOfferedForAnotherPickOrCancelsThePlacement()
        Dim MainMember As StraightBeamClass = Main()
        Dim HotRolled As StraightBeamClass = Beam("IPE", "IPE200", 50, 4000)
        Dim Trimmer As StraightBeamClass = Beam("CR_C", "C20216", 50, 4000)
        Dim UI As New AstUIClass(New Object() {MainMember, HotRolled, Trimmer})
        Dim Rule As New Global.TrimmerConnection.TrimmerConnection
        Rule.Joint = New JointClass
        Using User As New MessageBoxAnswer(1)
            Rule.Query(UI)
            Assert.Equal("The selected member IPE200 is not a cold-rolled section." & vbCrLf & "Do you want to select another member?", Assert.Single(User.Messages))
        End Using
        Assert.Equal(New Integer() {83501, 83502, 83502}, UI.Prompts.ToArray())
        Assert.Equal(New Object() {MainMember, Trimmer}, Rule.Joint.InputObjects.Cast(Of Object)().ToArray())

        Dim Declined As New Global.TrimmerConnection.TrimmerConnection
        Declined.Joint = New JointClass
        Using User As New MessageBoxAnswer(2)
            Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Sub() Declined.Query(New AstUIClass(New Object() {MainMember, HotRolled, Trimmer})))
        End Using
        Assert.Equal(0, Declined.Joint.InputObjects.Count)
    End Sub

    <Fact>
    Public Sub CleatMatchTakesTheCleatOfTheTrimmerSectionAndLength()
        Global.TrimmerConnection.CleatMatch.getCleat(Main(), Beam("CR_C", "C23220", 50, 4000), "long")
        Assert.Equal("L100x100x10", Global.TrimmerConnection.CleatMatch.SectionName)
        Assert.Equal("L", Global.TrimmerConnection.CleatMatch.ClassName)
        Assert.Equal(46.0, Global.TrimmerConnection.CleatMatch.GaugeLineWeb1)
        Assert.Equal(186.0, Global.TrimmerConnection.CleatMatch.GaugeLineWeb2)
        Assert.Equal(16.0, Global.TrimmerConnection.CleatMatch.BoltWebDia)
        Assert.Equal(55.0, Global.TrimmerConnection.CleatMatch.CltGuageLineFlang)
        Assert.Equal(2.0, Global.TrimmerConnection.CleatMatch.SecMemThick)
        Assert.Equal("none", Global.TrimmerConnection.CleatMatch.PlateName)
        Assert.Equal(3.0, Global.TrimmerConnection.CleatMatch.PPThickness)
        Global.TrimmerConnection.CleatMatch.getCleat(Main(), Beam("CR_C", "C20216", 50, 4000), "short")
        Assert.Equal("L80x80x8", Global.TrimmerConnection.CleatMatch.SectionName)
        Assert.Equal(12.0, Global.TrimmerConnection.CleatMatch.BoltWebDia)
    End Sub

    <Fact>
    Public Sub AWallChannelGetsAWeldedFormedEndInsteadOfACleat()
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {Main(), Beam("HIS", "HIS WCP", 50, 4000)})
        Assert.Empty(Parts(Joint, "L80x80x8"))
        Assert.Single(Parts(Joint, "HIS FE"))
        Assert.Single(Joint.Construction.OfType(Of WeldClass)())
    End Sub

    <Fact>
    Public Sub CountersunkBoltsAddPackingPlates()
        Dim Plain As JointClass = Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {Main(), Beam("CR_C", "C20216", 50, 4000)})
        Assert.Empty(Plain.Construction.OfType(Of PlateClass)())
        Assert.All(Bolts(Plain), Sub(B) Assert.Equal("SET", B.BoltType))
        Dim Sunk As JointClass = Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {Main(), Beam("CR_C", "C20216", 50, 4000)}, _
                                       "UseCSKBoltMain", True, "UseCSKBoltSec", True, "HPlateThickness", 3.0, "HPlateWidth", 60.0)
        Assert.Equal(2, Sunk.Construction.OfType(Of PlateClass)().Count())
        Assert.All(Bolts(Sunk), Sub(B) Assert.Equal("CSK", B.BoltType))
        Assert.All(Bolts(Sunk), Sub(B) Assert.Single(B.ConnectedParts.OfType(Of PlateClass)()))
    End Sub

    ''' <summary>
    ''' The double's packing plates of countersunk trimmer bolts lie about their bolts, as the
    ''' single's do.
    ''' </summary>
    <Fact>
    Public Sub TheDoublesPackingPlatesLieAboutTheirBolts()
        Dim Trimmers As StraightBeamClass() = {Beam("CR_C", "C20216", 50, 4000), Beam("CR_C", "C20216", -4000, -50)}
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnectionDouble, 2, New Object() {Main(), Trimmers(0), Trimmers(1)}, _
                                        "UseCSKBoltSec", True, "UseCSKBoltSec2", True, "HPlateThickness", 3.0, "HPlateWidth", 60.0, "HPlateEndDistance", 25.0)
        For Each Trimmer As StraightBeamClass In Trimmers
            Dim Bolt As BoltClass = Bolts(Joint).Single(Function(B) B.ConnectedParts.Contains(Trimmer))
            Assert.True(Through(Bolt, Bolt.ConnectedParts.OfType(Of PlateClass)().Single()))
        Next
    End Sub

    ''' <summary>
    ''' A trimmer of another depth than the main member, its top flush, is refused: the user declines
    ''' another pick.
    ''' </summary>
    <Fact>
    Public Sub ATrimmerOfAnotherDepthThanTheMainMemberIsRefused()
        Dim Rule As New Global.TrimmerConnection.TrimmerConnection
        Rule.Joint = New JointClass
        Using User As New MessageBoxAnswer(2)
            Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Sub() Rule.Query(New AstUIClass(New Object() {Main(), New StraightBeamClass("CR_C", "C23220", Pt(3000, 50, 2914), Pt(3000, 4000, 2914), Nothing)})))
        End Using
    End Sub

    ''' <summary>
    ''' With the cleat swapped and the main bolts inverted and countersunk, the main bolts still run
    ''' through the cleat; the holes of the packing plates take the plate hole less the bolt.
    ''' </summary>
    <Fact>
    Public Sub CountersunkMainBoltsKeepToTheCleatAndThePlateHoles()
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {Main(), Beam("CR_C", "C20216", 50, 4000)}, _
                                        "SwapCleatSide", True, "BoltInvertMain", True, "UseCSKBoltMain", True, "HPlateThickness", 3.0, "HPlateWidth", 60.0)
        Dim MainBolt As BoltClass = Bolts(Joint).Single(Function(B) B.BoltType = "CSK")
        Assert.True(Through(MainBolt, Assert.Single(Parts(Joint, "L80x80x8"))))

        Dim Larger As JointClass = Place(New Global.TrimmerConnection.TrimmerConnection, 2, New Object() {New StraightBeamClass("CR_Z", "Z23220", Pt(0, 0, 2899), Pt(6000, 0, 2899), Nothing), Beam("CR_C", "C23220", 50, 4000)}, _
                                         "UseCSKBoltMain", True, "UseCSKBoltSec", True, "HPlateThickness", 3.0, "HPlateWidth", 70.0, "HPlateHoleDia", 18.0)
        Dim PlateHoles As List(Of IBoltHoleDefinition) = Bolts(Larger).SelectMany(Function(B) B.Holes.Where(Function(H) TypeOf H.Key Is PlateClass).Select(Function(H) H.Value)).ToList()
        Assert.Equal(2, PlateHoles.Count)
        Assert.All(PlateHoles, Sub(H) Assert.Equal(2.0, H.HoleTolerance))
    End Sub

    ''' <summary>
    ''' The base cleat of a wall channel with countersunk bolts asked for is a formed end, and the
    ''' fixing bolts take the fixing bolt assembly.
    ''' </summary>
    <Fact>
    Public Sub TheBaseCleatOfAWallChannelWithCountersunkBoltsTakesItsFixingBoltSettings()
        Dim Member As StraightBeamClass = Beam("HIS", "HIS WCP", 0, 4000)
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnectionBaseCleat, 2, New Object() {New AstUIPick(Member, Pt(3000, 100, 2899))}, _
                                        "UseCSKBoltSec", True, "BoltFixingAssembly", "Nut Washer")
        Assert.Single(Parts(Joint, "HIS FE"))
        Dim Fixing As BoltClass = Bolts(Joint).Single(Function(B) Not B.ConnectedParts.Contains(Member))
        Assert.Equal("Nut Washer", Fixing.BoltSet)
    End Sub
End Class
