' Shows and edits the diagonal brace settings of an UltraRoofAntiSag rule. Setting CurrentRule
' fills the purlin level list and calls UpdateDisplay, which reloads the rule from its joint and
' copies the values into the controls while m_IsInitialising is set. Each change handler ignores
' events raised during that refresh or carrying an unchanged value. Otherwise it writes the value
' into the rule, saves it through the joint, rebuilds the driven construction, refreshes the page
' and returns focus to the control.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Public Class UltraRoofDiagonalBracesPage
    Inherits ASPropertyPageBase
    ''' <summary>
    ''' The rule behind CurrentRule; every handler reads and writes through it and its Joint.
    ''' </summary>
    Private m_ThisRule As UltraRoofAntiSag

    'this flag allows us to error check inputs so we don't save database
    'info before the OCX is fully created
    Private m_IsInitialising As Boolean = False

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Dim j As Integer
            m_ThisRule = Value
            If m_ThisRule Is Nothing Then Exit Property
            ' One entry per gap between purlins: with NumberOfPurlins = 4, j runs 1 to 3 and adds
            ' three labelled entries; with one purlin or none, the loop adds nothing.
            For j = 1 To m_ThisRule.NumberOfPurlins - 1
                DbPurlinLevelsList.AddItems(CType(GeneralHelpers.DatabaseUtilities, DSCODBCCOMLib.IOdbcUtils).GetUPSString(83905) & " " & j)
            Next
            UpdateDisplay()

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        ' Raised before any control is written, so the change events fired by the assignments
        ' below return early instead of saving; the Finally block clears it even if loading
        ' throws.
        m_IsInitialising = True
        Try

        ' Reloads the rule from the joint first, so the controls show the stored values rather
        ' than whatever the rule held.
        DirectCast(m_ThisRule.Joint, IJoint).LoadData(DirectCast(m_ThisRule, IRule))
        DbDesignRuleCheck.Value = m_ThisRule.DiagonalBraceUseDesingRule

        DbPurlinLevelsList.Levels = m_ThisRule.DiagonalBracePurlinLevels
        DiagonalBraceConnectionList.stringKey = m_ThisRule.DiagonalBraceConnection
        SettingOutXEdit.DoubleValue = m_ThisRule.DiagonalBraceSetOutX
        SettingOutYEdit.DoubleValue = m_ThisRule.DiagonalBraceSetOutY

        ' When the design rule is in use, purlin levels cannot be chosen by hand.
        If DbDesignRuleCheck.Value Then
            DbPurlinLevelsList.Enabled = False
        Else
            DbPurlinLevelsList.Enabled = True
        End If

        ' Set-out distances only apply to the "Rafter" connection; any other key disables both
        ' edits.
        If DiagonalBraceConnectionList.stringKey = "Rafter" Then
            SettingOutXEdit.Enabled = True
            SettingOutYEdit.Enabled = True
        Else
            SettingOutXEdit.Enabled = False
            SettingOutYEdit.Enabled = False
        End If

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub UltraRoofDiagonalBracesPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Clicking the page background closes the purlin level dropdown.
        DbPurlinLevelsList.ListVisible = False
    End Sub

    Private Sub DbDesignRuleCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DbDesignRuleCheck.ClickEvent
        If m_IsInitialising Then Exit Sub

        ' An unchanged value skips the save and the construction rebuild.
        If m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value Then Exit Sub

        'all handled by UpdateDisplay -- but just in case ...
        m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value

        ' Save comes before the rebuild so the driven construction uses the new value, and
        ' UpdateDisplay then reloads what the joint actually stored.
        DirectCast(m_ThisRule.Joint, IJoint).SaveData(DirectCast(m_ThisRule, IRule))
        DirectCast(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
        UpdateDisplay()

        DbDesignRuleCheck.Focus()
    End Sub

    Private Sub DbPurlinLevelsList_ChangeCompleted() Handles DbPurlinLevelsList.ChangeCompleted
        ' This handler also guards against a missing rule or list, since it can fire before
        ' CurrentRule is set.
        If CurrentRule Is Nothing Then Exit Sub
        If DbPurlinLevelsList Is Nothing Then Exit Sub
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.DiagonalBracePurlinLevels = DbPurlinLevelsList.Levels Then Exit Sub

        'all handled by UpdateDisplay -- but just in case ...
        m_ThisRule.DiagonalBracePurlinLevels = DbPurlinLevelsList.Levels

        DirectCast(m_ThisRule.Joint, IJoint).SaveData(DirectCast(m_ThisRule, IRule))
        DirectCast(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
        UpdateDisplay()

        DbPurlinLevelsList.Focus()

    End Sub

    Private Sub DiagonalBraceConnectionList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiagonalBraceConnectionList.SelChange
        If m_IsInitialising Then Exit Sub

        'compare the stringkey
        If m_ThisRule.DiagonalBraceConnection = DiagonalBraceConnectionList.stringKey Then Exit Sub

        'all handled by UpdateDisplay -- but just in case ...
        m_ThisRule.DiagonalBraceConnection = DiagonalBraceConnectionList.stringKey

        DirectCast(m_ThisRule.Joint, IJoint).SaveData(DirectCast(m_ThisRule, IRule))
        DirectCast(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
        UpdateDisplay()

        DiagonalBraceConnectionList.Focus()
    End Sub

    Private Sub SettingOutXEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutXEdit.ValueChanged
        If m_IsInitialising Then Exit Sub

        ' Exact Double comparison, so only a truly identical value is skipped.
        If m_ThisRule.DiagonalBraceSetOutX = SettingOutXEdit.DoubleValue Then Exit Sub

        'all handled by UpdateDisplay -- but just in case ...
        m_ThisRule.DiagonalBraceSetOutX = SettingOutXEdit.DoubleValue

        DirectCast(m_ThisRule.Joint, IJoint).SaveData(DirectCast(m_ThisRule, IRule))
        DirectCast(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
        UpdateDisplay()

        ' Focus returns to the edit after the refresh.
        SettingOutXEdit.Focus()
    End Sub

    Private Sub SettingOutYEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutYEdit.ValueChanged
        If m_IsInitialising Then Exit Sub

        ' Same exact comparison as the X edit, for the Y set-out.
        If m_ThisRule.DiagonalBraceSetOutY = SettingOutYEdit.DoubleValue Then Exit Sub

        'all handled by UpdateDisplay -- but just in case ...
        m_ThisRule.DiagonalBraceSetOutY = SettingOutYEdit.DoubleValue

        DirectCast(m_ThisRule.Joint, IJoint).SaveData(DirectCast(m_ThisRule, IRule))
        DirectCast(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
        UpdateDisplay()

        SettingOutYEdit.Focus()
    End Sub
End Class
