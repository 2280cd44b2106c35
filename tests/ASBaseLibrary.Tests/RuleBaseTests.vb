''' <summary>
''' The rule base: property registration and validation, saving through the joint, the defaults and
''' template tables of the rules database, and the property pages.
''' </summary>
Public Class RuleBaseTests

    <Fact>
    Public Sub PropertiesAreFoundWithoutCaseAndRejectedValuesKeepTheOldOne()
        Dim Rule As New TestRule(2)
        ' The lowercase key reaches the property registered as StartGap, because the indexer looks
        ' keys up without regard to case.
        Rule("startgap").Value = 120.0
        Assert.Equal(120.0, Rule("StartGap").Value)
        ' StartGap carries NonNegativeValidation, so -1.0 is refused with an ArgumentException
        ' whose message names the property.
        Dim Rejected As ArgumentException = Assert.Throws(Of ArgumentException)(Sub() Rule("StartGap").Value = -1.0)
        Assert.Contains("StartGap", Rejected.Message)
        ' Reading through Values shows that the refused write left the stored 120.0 in place.
        Assert.Equal(120.0, Rule.Values("StartGap").Value)
        ' NumericValidation on VerticalOffset refuses a string that is not a number.
        Assert.Throws(Of ArgumentException)(Sub() Rule("VerticalOffset").Value = "high")
        ' A negative number is accepted for VerticalOffset, and a value set through Attributes is
        ' read back by the indexer.
        Rule.Attributes("VerticalOffset").Value = -40.0
        Assert.Equal(-40.0, Rule("VerticalOffset").Value)
        ' An unknown key throws KeyNotFoundException.
        Assert.Throws(Of KeyNotFoundException)(Function() Rule("NoSuchKey"))
    End Sub

    <Fact>
    Public Sub ReloadGivesBackTheSavedPropertiesOfTheStoredVersion()
        Dim Joint As New JointClass
        Dim Saved As New TestRule(1)
        Saved.Joint = Joint
        Saved("StartGap").Value = 75.0
        ' Saved is a version 1 rule, while AddedInVersion2 is registered for version 2.
        Saved("AddedInVersion2").Value = 99
        Saved("BeamMaterial").Value = "S235"
        Joint.SaveData(Saved)

        Dim Loaded As New TestRule(2)
        Loaded.Joint = Joint
        Joint.LoadData(Loaded)
        ' StartGap, persistent since version 1, is restored; AddedInVersion2 keeps its registered
        ' 7, and the Dynamic BeamMaterial comes back as its default.
        Assert.Equal(75.0, Loaded("StartGap").Value)
        Assert.Equal(7, Loaded("AddedInVersion2").Value)
        Assert.Equal("-", Loaded("BeamMaterial").Value)
    End Sub

    <Fact>
    Public Sub CreateObjectsFillsTheNotSavedPropertiesFromTheDefaultsTable()
        Dim Rule As New TestRule(2)
        Dim Joint As New JointClass
        Rule.Joint = Joint
        Joint.Rule = Rule
        Joint.Build()
        ' BeamMaterial is not saved, so it takes S390GD from the defaults table, while the
        ' persistent TieCoating keeps its registered value.
        Assert.Equal("S390GD", Rule("BeamMaterial").Value)
        Assert.Equal("-", Rule("TieCoating").Value)
        Assert.True(Rule.Status.IsFirstRun)
        ' Only the first build sets IsFirstRun; a later Query makes the next build a first run
        ' again.
        Joint.Build()
        Assert.False(Rule.Status.IsFirstRun)
        Rule.Query(New AstUIClass)
        Joint.Build()
        Assert.True(Rule.Status.IsFirstRun)
    End Sub

    <Fact>
    Public Sub TheTemplateRowOfTheSelectedProfilesFillsTheInputs()
        Dim Rule As New TestRule(2)
        Rule("MainMember").Value = "IPE#IPE300"
        Rule("SecondaryMember").Value = "CR_C#C20216"
        Rule.CheckTemplateTable()
        ' The row for this pair of profiles sets Clearance, StandardCleat and TrimmerCleatSize,
        ' while OffsetCleat keeps its registered 5.0.
        Assert.Equal(10, Rule("Clearance").Value)
        Assert.Equal(True, Rule("StandardCleat").Value)
        Assert.Equal("L80x80x8", Rule("TrimmerCleatSize").Value)
        Assert.Equal(5.0, Rule("OffsetCleat").Value)

        Dim Other As New TestRule(2)
        Other("MainMember").Value = "IPE#IPE400"
        Other("SecondaryMember").Value = "CR_C#C20216"
        Other.CheckTemplateTable()
        ' With IPE400 as the main member, Clearance keeps its registered 0.
        Assert.Equal(0, Other("Clearance").Value)
    End Sub

    <Fact>
    Public Sub PagesGetTheRuleAndShowItsValuesAfterEachBuild()
        Dim Rule As New TestRule(2)
        Rule.Joint = New JointClass
        Dim Page As New CountingPage
        Rule.Dialogs.MainTitle = 83247
        Rule.Dialogs.FirstPageBitmap = 20442
        Rule.Dialogs.Add(Page, 83216)
        Rule.Dialogs.UpdateDisplays()
        ' Before GetUserPages hands the page its rule, UpdateDisplays leaves the page untouched.
        Assert.Equal(0, Page.Updates)

        Dim Pages As New RulePageArrayClass
        Dim Sheet As New PropertySheetDataClass
        Rule.GetUserPages(Pages, Sheet)
        ' GetUserPages copies the dialog title and the first bitmap onto the sheet and adds one
        ' page carrying the title given to Add.
        Assert.Equal(83247, Sheet.SheetPrompt)
        Assert.Equal(20442, Sheet.FirstPageBitmap)
        Assert.Equal(1, Pages.Count)
        Assert.Equal(83216, Pages(0).title)
        Assert.Same(Rule, Page.CurrentRule)
        Rule.Dialogs.UpdateDisplays()
        Assert.Equal(1, Page.Updates)
    End Sub
End Class
