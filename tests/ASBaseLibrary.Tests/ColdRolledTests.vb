''' <summary>
''' The cold-rolled rule bases driven as the host drives them: the answers to the prompts queued,
''' Query, then the joint's build. The roof: two IPE300 rafters 6000 apart, sloping up y at 10
''' degrees, with Z20216 purlins across them every 1500 along the slope.
''' </summary>
Public Class ColdRolledTests

    Private Shared ReadOnly Slope As Double = 10.0 * Math.PI / 180.0
    Private ReadOnly Model As New JointClass

    Shared Sub New()
        TestRule.RegisterInstallation()
    End Sub

    Private Function Beam(ByVal SectionClass As String, ByVal SectionName As String, ByVal Start() As Double, ByVal Finish() As Double, ByVal Up() As Double) As StraightBeam
        Dim CS As CS3d = Model.GetUCS()
        CS.ZAxis = ConstructionHelpers.ConstructVector3d(Up(0), Up(1), Up(2))
        Return Model.CreateStraightBeam(SectionClass, SectionName, Model.CreateRole("Member"), ConstructionHelpers.ConstructPoint3d(Start(0), Start(1), Start(2)), _
                                        ConstructionHelpers.ConstructPoint3d(Finish(0), Finish(1), Finish(2)), CS)
    End Function

    Private Function Normal() As Double()
        Return New Double() {0, -Math.Sin(Slope), Math.Cos(Slope)}
    End Function

    Private Function Rafter(ByVal X As Double) As StraightBeam
        Return Beam("IPE", "IPE300", New Double() {X, 0, 0}, New Double() {X, 9000 * Math.Cos(Slope), 9000 * Math.Sin(Slope)}, Normal())
    End Function

    ''' <summary>
    ''' A purlin At along the slope, sitting on the rafters (its centre 150 + 101 above their axis).
    ''' </summary>
    Private Function Purlin(ByVal At As Double, Optional ByVal Section As String = "Z20216") As StraightBeam
        Dim Lift As Double = 150 + 101
        Dim Y As Double = At * Math.Cos(Slope) - Lift * Math.Sin(Slope)
        Dim Z As Double = At * Math.Sin(Slope) + Lift * Math.Cos(Slope)
        Return Beam("CR_Z", Section, New Double() {-200, Y, Z}, New Double() {6200, Y, Z}, Normal())
    End Function

    Private Shared Function Build(ByVal Rule As ASRuleBase, ByVal ParamArray Answers() As Object) As JointClass
        Dim Joint As New JointClass
        Rule.Joint = Joint
        Joint.Rule = Rule
        Rule.Query(New AstUIClass(Answers))
        Joint.Build()
        Return Joint
    End Function

    <Fact>
    Public Sub TheRoofIsFoundSortedAndMeasured()
        Dim First As StraightBeam = Rafter(0)
        Dim Second As StraightBeam = Rafter(6000)
        Dim Low As StraightBeam = Purlin(500), Middle As StraightBeam = Purlin(2000), High As StraightBeam = Purlin(3500)
        Dim Eaves As StraightBeam = Beam("CR_EB", "EB20220", New Double() {-200, -300, 250}, New Double() {6200, -300, 250}, Normal())
        Dim Rule As New TestRoofRule
        ' The second rafter is picked first; the purlins out of order.
        Build(Rule, Second, First, New Object() {Middle, High, Low}, Eaves, eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)

        Assert.Same(First, Rule.Rafter1)
        Assert.Same(Second, Rule.Rafter2)
        Assert.False(Rule.IsCantilever)
        Assert.Equal(3, Rule.NumberOfPurlins)
        Assert.Same(Low, Rule.Purlins(0))
        Assert.Same(Middle, Rule.Purlins(1))
        Assert.Same(High, Rule.Purlins(2))
        Assert.True(Rule.IsEavesBeam)
        Assert.False(Rule.IsBottomEavesHotRolled)
        Assert.False(Rule.IsRidgeEavesBeam)
        Assert.Equal(10.0, Rule.RoofSlope, 6)
        Assert.Equal(6000.0, Rule.RoofBaySpan, 6)
        Dim CS As CS3d = Rule.SystemCS
        Assert.Equal({1.0, 0.0, 0.0}, {Math.Round(CS.XAxis.x, 9), Math.Round(CS.XAxis.y, 9), Math.Round(CS.XAxis.z, 9)})
        Assert.Equal(Math.Sin(Slope), CS.YAxis.z, 9)
        Assert.Equal(Math.Cos(Slope), CS.ZAxis.z, 9)
        ' On the first rafter, on top of it (150 above its axis) under the lowest purlin.
        Dim Origin As Point3d = ConstructionHelpers.ConstructPoint3d(CS.Origin)
        Assert.Equal(0.0, Origin.x, 6)
        Assert.Equal(0.0, Origin.DistanceTo(ConstructionHelpers.ConstructPoint3d(0, 500 * Math.Cos(Slope) - 150 * Math.Sin(Slope), 500 * Math.Sin(Slope) + 150 * Math.Cos(Slope))), 6)
        ' The purlin standard and the eaves beam's standard.
        Assert.Equal("ZenreNia_Z200", Rule.PurlinData.StandardKEY)
        Assert.Equal(66.0, Rule.PurlinData.GaugeLine1)
        Assert.Equal(70.0, Rule.PurlinData.GaugeLine2)
        Assert.Equal("ZenreNia_EB200", Rule.EavesBrace.KEY)
    End Sub

    <Fact>
    Public Sub ACantileverAMixedBayAndTheTemplateOfTheSection()
        Dim Only As StraightBeam = Rafter(0)
        Dim Rule As New TestRoofRule
        ' Escape at the second rafter: a cantilever reaching 6200 beyond the rafter; the template
        ' row of Z23220 gives the third-span system.
        Build(Rule, Only, eUIErrorCodes.InputAbort, New Object() {Purlin(2000, "Z23220"), Purlin(500, "Z23220")}, eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort)
        Assert.True(Rule.IsCantilever)
        Assert.Equal("Cantilever", Rule.RoofCondition)
        Assert.Equal(6200.0, Rule.RoofBaySpan, 6)
        Assert.Same(Only, Rule.Rafter2)
        Assert.Equal("ThirdSpan", Rule.RoofSystemType)
        Assert.Equal({6200.0 / 3, 6200.0 / 3, 0.0}, {Rule.SettingOut2, Rule.SettingOut3, Rule.SettingOut4})
        Assert.Equal(232.0, Rule.PurlinData.Height)

        Dim Mixed As New TestRoofRule
        Assert.Throws(Of CancelRuleException)(Sub() Build(Mixed, Rafter(0), Rafter(6000), New Object() {Purlin(500), Purlin(2000, "Z23220")}, _
                                                          eUIErrorCodes.InputAbort, eUIErrorCodes.InputAbort))
    End Sub

    <Fact>
    Public Sub StrutAndEavesBraceDataComeFromTheAccessoriesTables()
        Dim Strut As New ColdRolledStrut
        RoofAntiSagBase1.GetStrutData("ZenreNia_Z200_RS", Strut)
        Assert.Equal({"C20216", "Cold rolled C", "L80x80x8", "L100x100x10"}, {Strut.SectionName, Strut.ClassName, Strut.Cleat.SectionName, Strut.RidgeCleatSectionName})
        Assert.Equal({12.0, 70.0, 150.0}, {Strut.BoltDiameter, Strut.HolesPitch_X, Strut.Cleat.Lenght})
        Assert.Equal(2, Strut.NumberOfBolts_Y)
        Assert.Throws(Of CancelRuleException)(Sub() RoofAntiSagBase1.GetStrutData("NoSuchStrut", Strut))

        Dim Brace As New EavesBrace
        Brace.KEY = "ZenreNia_EB200"
        RoofAntiSagBase1.GetEavesBraceData(Brace, "Standard_2")
        Assert.Equal({"L120x80x10", "L100x100x10", "L80x80x8"}, {Brace.TieSectionName, Brace.BottomCleatSectionName, Brace.StiffenerSectionName})
        Assert.Equal(170.0, Brace.BottomCleatLength)
        Assert.Throws(Of CancelRuleException)(Sub() RoofAntiSagBase1.GetEavesBraceData(Brace, "NoSuchType"))
    End Sub

    <Fact>
    Public Sub SideRailsAreSortedBottomUpBetweenTheColumns()
        Dim Column1 As StraightBeam = Beam("HEA", "HEA200", New Double() {0, 0, 0}, New Double() {0, 0, 6000}, New Double() {1, 0, 0})
        Dim Column2 As StraightBeam = Beam("HEA", "HEA200", New Double() {7000, 0, 0}, New Double() {7000, 0, 6000}, New Double() {1, 0, 0})
        Dim Rails(2) As StraightBeam
        For Index As Integer = 0 To 2
            Rails(Index) = Beam("CR_C", "C20216", New Double() {7100, -200, 1000 + 1800 * Index}, New Double() {-100, -200, 1000 + 1800 * Index}, New Double() {0, 0, 1})
        Next
        Dim Rule As New TestSideRule
        Build(Rule, Column2, Column1, New Object() {Rails(2), Rails(0), Rails(1)}, eUIErrorCodes.InputAbort)
        Assert.Equal(3, Rule.NumberOfRails)
        Assert.Equal({Rails(0), Rails(1), Rails(2)}, {Rule.SideRails(0), Rule.SideRails(1), Rule.SideRails(2)})
        Assert.Same(Column1, Rule.Support1)
        Assert.Equal(7000.0, Rule.BaySpan, 6)
        Assert.Equal(1.0, Rule.SystemCS.XAxis.x, 9)
        Assert.Equal(1.0, Rule.SystemCS.YAxis.z, 9)
        ' On the lowest rail's face on the -z side (z is -y here, from the columns to the rails; the rails are 64 wide across the wall).
        Assert.Equal(0.0, ConstructionHelpers.ConstructPoint3d(Rule.SystemCS.Origin).DistanceTo(ConstructionHelpers.ConstructPoint3d(0, -168, 1000)), 6)
        Assert.Equal("ZenreNia_C200", Rule.RailData.StandardKEY)
        Assert.False(Rule.IsEavesBeam)
        Assert.Equal(1.6, SideAntiSagBase2.GetRailThickness(Rails(0), "ZenreNia"))
    End Sub

    <Fact>
    Public Sub TheApexTieSeesBothSlopesAndTheBayWidth()
        ' Two purlins either side of a ridge at y 0, each on a 10 degree slope falling away from it.
        Dim Left As StraightBeam = Beam("CR_Z", "Z20216", New Double() {0, -400, 2000}, New Double() {6000, -400, 2000}, New Double() {0, -Math.Sin(Slope), Math.Cos(Slope)})
        Dim Right As StraightBeam = Beam("CR_Z", "Z20216", New Double() {0, 400, 2000}, New Double() {6000, 400, 2000}, New Double() {0, Math.Sin(Slope), Math.Cos(Slope)})
        Dim Rafter1 As StraightBeam = Beam("IPE", "IPE300", New Double() {5000, -3000, 1400}, New Double() {5000, 0, 1900}, New Double() {0, 0, 1})
        Dim Rafter2 As StraightBeam = Beam("IPE", "IPE300", New Double() {1000, -3000, 1400}, New Double() {1000, 0, 1900}, New Double() {0, 0, 1})
        Dim Rule As New TestApexRule
        Build(Rule, Left, Right, eUIErrorCodes.InputAbort, Rafter1, Rafter2)
        Assert.Equal(0, Rule.NumberOfExistingItems)
        Assert.Equal(4000.0, Rule.RoofWidth, 6)
        Assert.Equal(10.0, Rule.RoofSlope1, 6)
        ' Both systems climb towards the ridge with z up, so x runs one way on each side; they start
        ' at the rafter at the low x end of the first.
        Assert.Equal({1.0, -1.0}, {Math.Round(Rule.SystemCS1.XAxis.x, 9), Math.Round(Rule.SystemCS2.XAxis.x, 9)})
        Assert.True(Rule.SystemCS1.YAxis.y > 0 AndAlso Rule.SystemCS2.YAxis.y < 0 AndAlso Rule.SystemCS2.ZAxis.z > 0)
        Assert.Equal({1000.0, 1000.0}, {Math.Round(Rule.SystemCS1.Origin.x, 6), Math.Round(Rule.SystemCS2.Origin.x, 6)})
        Assert.Equal("ZenreNia_Z200", Rule.PurlinData.StandardKEY)
    End Sub
End Class

''' <summary>
''' Rules of the test on the cold-rolled bases, set up as the manufacturers' rules set them up.
''' </summary>
Friend Class TestRoofRule
    Inherits RoofAntiSagBase1


    Public Sub New()
        ManufacturerName = "ZenreNia"
        DefaultsTableName = "UK2_DFT_ZenreNiaCRAccessories"
        TemplateTableName = "UK2_TPT_ZenreNiaRoofAntiSag"
        SupplyProperties()
        IsLowerEavesStiffenerSelectionRequired = True
        m_EavesBraceCleats = New String() {"HIS EB20"}
    End Sub

    Public ReadOnly Property EavesBrace() As EavesBrace
        Get
            Return m_EavesBrace
        End Get
    End Property
End Class

Friend Class TestSideRule
    Inherits SideAntiSagBase2

    Public Sub New()
        ManufacturerName = "ZenreNia"
        DefaultsTableName = "UK2_DFT_ZenreNiaCRAccessories"
        TemplateTableName = "UK2_TPT_ZenreNiaSideAntiSag"
        SupplyProperties()
    End Sub
End Class

Friend Class TestApexRule
    Inherits RoofApexTieBase1

    Public Sub New()
        ManufacturerName = "ZenreNia"
        DefaultsTableName = "UK2_DFT_ZenreNiaCRAccessories"
        SupplyProperties()
    End Sub
End Class
