Imports System.Windows.Forms
Imports DalleLor

''' <summary>
''' The property pages the rules hand to the host's property sheet after a placement.
''' </summary>
Public Class PagesTests

    ''' <summary>
    ''' Each call builds a fresh page array and a fresh sheet; Sheet is ByRef so the caller can read
    ''' the prompt and bitmap the rule wrote, and the pages come back in the order they were added.
    ''' </summary>
    Private Shared Function Pages(ByVal Rule As IRule, ByRef Sheet As PropertySheetDataClass) As List(Of RulePage)
        Dim Added As New RulePageArrayClass
        Sheet = New PropertySheetDataClass
        Rule.GetUserPages(Added, Sheet)
        Return Added.Cast(Of RulePage).ToList()
    End Function

    ''' <summary>
    ''' Finds a control by its Name among the children of the window behind the page's handle.
    ''' </summary>
    Private Shared Function Shown(ByVal Page As RulePage, ByVal ControlName As String) As Control
        Return Control.FromHandle(New IntPtr(Page.hWnd)).Controls(ControlName)
    End Function

    <Fact>
    Public Sub TheRoofAndSideRailPagesShowTheBuiltRows()
        Dim Roof As List(Of StraightBeamClass) = Model.Roof("Mivira", 6000, 3)
        Dim RoofRule As New MiviraRoofAntiSag
        Model.Place(RoofRule, Roof(0), Roof(1), Model.Picks(Roof(3), Roof(4), Roof(5)), Roof(2))
        Dim Sheet As PropertySheetDataClass = Nothing
        Dim RoofPages As List(Of RulePage) = Pages(RoofRule, Sheet)
        ' The roof rule gives three pages in this order, and the sheet takes the rule's own prompt
        ' and bitmap.
        Assert.Equal({83815, 83909, 83936}, RoofPages.Select(Function(p) p.title))
        Assert.Equal({83907, 20970}, {Sheet.SheetPrompt, Sheet.FirstPageBitmap})
        ' The first page shows the 2000 setting-out built for the 6000 bay.
        Assert.Equal(2000.0, CType(Shown(RoofPages(0), "SettingOut1Edit"), AxASTCONTROLSLib.AxAstUnitControl).DoubleValue)
        Assert.Equal("Standard", CType(Shown(RoofPages(0), "RoofConditionList"), AxASTCONTROLSLib.AxAstComboTableControl).stringKey)

        Dim Wall As List(Of StraightBeamClass) = Model.Wall("Jalvitix", 3)
        Dim SideRule As New JalvitixSideRail
        Model.Place(SideRule, Wall(0), Wall(1), Model.Picks(Wall(2), Wall(3), Wall(4)))
        Dim SidePages As List(Of RulePage) = Pages(SideRule, Sheet)
        Assert.Equal({83771, 83901, 83915}, SidePages.Select(Function(p) p.title))
        ' The 6000 wall bay shows its mid-span 3000 on the side rail rule's first page.
        Assert.Equal(3000.0, CType(Shown(SidePages(0), "SettingOut1Edit"), AxASTCONTROLSLib.AxAstUnitControl).DoubleValue)

        ' The apex tie's sheet is titled with the maker's prompt.
        Dim Apex As List(Of StraightBeamClass) = Model.Apex("Mivira", 6000, "MINELIA TIE12")
        Dim ApexRule As New ApexTieMinelia
        ' SelectionCancel is given in place of existing ties, so the rafters are picked.
        Model.Place(ApexRule, Apex(0), Apex(1), eUIErrorCodes.SelectionCancel, Apex(2), Apex(3))
        ' Only the sheet is checked here, and the returned pages are dropped.
        Pages(ApexRule, Sheet)
        Assert.Equal(83250, Sheet.SheetPrompt)
    End Sub
End Class
