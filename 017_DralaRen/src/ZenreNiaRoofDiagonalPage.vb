''' <summary>
''' Property page that edits the diagonal brace settings of a ZenreNiaRoofAntiSag rule. Assigning
''' CurrentRule caches the typed rule, fills the purlin level list and calls UpdateDisplay, which
''' copies rule values into the controls. The check box and list handlers write a changed value back
''' to the rule, save it through its Joint, rebuild the driven construction and refresh the display.
''' m_IsInitialising is raised during UpdateDisplay so that control events fired by its own
''' assignments are ignored.
''' </summary>
Public Class ZenreNiaRoofDiagonalPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay is pushing rule values into controls; every edit handler exits
    ''' early while it is set.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As ZenreNiaRoofAntiSag

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal value As ASBaseLibrary.ASRuleBase)
            Try
                m_CurrentRule = value
                ' The rule must be a ZenreNiaRoofAntiSag, or this conversion throws at run time.
                m_ThisRule = value

                ' m_ThisRule is already assigned here, so a Nothing value leaves both fields
                ' cleared.
                If m_CurrentRule Is Nothing Then Exit Property

                Dim numberOfPurlins As Long = m_ThisRule.NumberOfPurlins
                ' One entry per gap between purlins: with NumberOfPurlins = 4, items 1, 2 and 3
                ' are added.
                For i As Integer = 1 To numberOfPurlins - 1
                    DbPurlinLevelsList.AddItems(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetUPSString(83905) & " " & i)
                Next

                UpdateDisplay()
            Catch exc As Exception
                Throw exc
            End Try
        End Set

    End Property

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        Try

        ' Joint data is loaded into the rule before its properties are read below.
        CurrentRule.Joint.LoadData(CurrentRule)

        ' When the design rule is on, the level list is disabled and cannot be edited.
        If m_ThisRule.DiagonaBraceDesingRule = True Then
            DbDesignRuleCheck.Value = True
            DbPurlinLevelsList.Enabled = False
        Else
            DbDesignRuleCheck.Value = False
            DbPurlinLevelsList.Enabled = True
        End If

        ' A "-" value is replaced by an empty string, and that empty string is written back to the
        ' rule itself.
        If m_ThisRule.DiagonalBracePurlinLevels = "-" Then
            m_ThisRule.DiagonalBracePurlinLevels = ""
        End If
        Me.DbPurlinLevelsList.Levels = m_ThisRule.DiagonalBracePurlinLevels

        DbTypeList.stringKey = m_ThisRule.DiagonalBraceType

        DbProfileList.stringKey = m_ThisRule.DiagonalBraceProfile

        Finally
            ' Runs even if loading throws, so later user edits are not ignored.
            m_IsInitialising = False
        End Try

    End Sub

    Private Sub ZenreNiaRoofDiagonalPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Clicking the page outside the list hides its drop-down.
        DbPurlinLevelsList.ListVisible = False
    End Sub


    Private Sub DbDesignRuleCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DbDesignRuleCheck.ClickEvent

        If m_IsInitialising = True Then Exit Sub

        If Me.DbDesignRuleCheck.Value = True Then
            m_ThisRule.DiagonaBraceDesingRule = True
        Else
            m_ThisRule.DiagonaBraceDesingRule = False
        End If

        CurrentRule.Joint.SaveData(CurrentRule)

        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()

    End Sub


    Private Sub DbTypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DbTypeList.SelChange

        If m_IsInitialising = True Then Exit Sub

        ' Leaving when the value is unchanged avoids a redundant save and rebuild.
        If m_ThisRule.DiagonalBraceType = DbTypeList.stringKey Then Exit Sub

        m_ThisRule.DiagonalBraceType = DbTypeList.stringKey

        CurrentRule.Joint.SaveData(CurrentRule)

        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()

    End Sub

    Private Sub DbPurlinLevelsList_ChangeCompleted() Handles DbPurlinLevelsList.ChangeCompleted

        If CurrentRule Is Nothing Then Exit Sub
        If DbPurlinLevelsList Is Nothing Then Exit Sub
        If m_IsInitialising = True Then Exit Sub

        If m_ThisRule.DiagonalBracePurlinLevels = DbPurlinLevelsList.Levels Then Exit Sub
        m_ThisRule.DiagonalBracePurlinLevels = DbPurlinLevelsList.Levels

        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    Private Sub DbProfileList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DbProfileList.SelChange

        If m_IsInitialising = True Then Exit Sub

        If m_ThisRule.DiagonalBraceProfile = DbProfileList.stringKey Then Exit Sub

        m_ThisRule.DiagonalBraceProfile = DbProfileList.stringKey

        ' This is the same object as CurrentRule, since both fields are set from the same value.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

End Class
