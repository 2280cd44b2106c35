Imports JalreVan

Partial Public Class RuleTests

    <Fact>
    Public Sub TheDiagonalBracesPageListsThePurlinLevels()
        Dim Rule As New UltraRoofAntiSag
        PlaceRoof(Rule, Model.Roof(6000, 4))
        Dim Sheet As New RulePageArrayClass
        Rule.GetUserPages(Sheet, New PropertySheetDataClass)
        Using Host As New Windows.Forms.Form
            ' Exactly one UltraRoofDiagonalBracesPage must be among the pages handed over.
            Dim Page As Windows.Forms.Control = Sheet.Cast(Of RulePage).Select(Function(p) Windows.Forms.Control.FromHandle(New IntPtr(p.hWnd))).OfType(Of UltraRoofDiagonalBracesPage).Single()
            Host.Controls.Add(Page)
            ' Both page and form are shown, because in WinForms Visible reads False while any
            ' parent is hidden.
            Page.Show()
            Host.Show()
            ' The CheckedListBox is the first child of the control found by name.
            Dim Levels As Windows.Forms.CheckedListBox = Page.Controls.Find("DbPurlinLevelsList", True)(0).Controls(0)
            Assert.True(Levels.Visible)
            ' A roof of four purlins gives three level entries.
            Assert.Equal(3, Levels.Items.Count)
        End Using
    End Sub
End Class
