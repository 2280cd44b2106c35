''' <summary>
''' A property page that shows the side diagonal brace settings of a TalvedexSideRailAntiSag rule
''' and writes each user edit back to it. Setting CurrentRule fills the rail level list and calls
''' UpdateDisplay, which reloads the rule from its joint, copies its values into the controls and
''' enables only the controls that apply. Every change handler follows the same order: skip while
''' initialising or when the value is unchanged, store it on the rule, save to the joint, rebuild
''' the driven construction, then refresh so the enabled states follow the new value.
''' </summary>
Public Class TalvedexSideDiagonalBracesPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set while UpdateDisplay fills the controls, so their change events do not save and rebuild.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' Holds the same object as m_CurrentRule, typed so the page can read and write the brace
    ''' properties directly.
    ''' </summary>
    Private m_ThisRule As TalvedexSideRailAntiSag

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = Value
            m_ThisRule = Value
            ' With no rule, the level list is not filled and UpdateDisplay is not called, because
            ' UpdateDisplay dereferences m_ThisRule.
            If m_ThisRule Is Nothing Then Exit Property
            ' One level a rail gap: a brace may start above any rail but the top one.
            For I As Integer = 1 To m_ThisRule.NumberOfRails - 1
                DbRailLevelsList.AddItems(GeneralHelpers.DatabaseUtilities.GetUPSString(83905) & " " & I)
            Next
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Refreshes the rule from its joint before any control reads it, so the page shows the
        ' saved state.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        DbDesignRuleCheck.Value = m_ThisRule.DiagonalBraceUseDesingRule
        TopFixingLeftList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingLeft
        BoltPositionXLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXLeft
        TopFixingEqualBothSidesCheck.Value = m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides
        TopFixingRightList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingRight
        BoltPositionXRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXRight
        ' The braced levels travel as one string; Nothing or an empty string means no level is
        ' braced, which is what IsBraced tests below.
        DbRailLevelsList.Levels = m_ThisRule.DiagonalBraceRailLevels
        ' The design rule chooses the levels itself; the fixings apply once a level is braced, the
        ' right side's only when it differs from the left, and a bolt position only to a
        ' non-standard rail cleat.
        DbRailLevelsList.Enabled = Not m_ThisRule.DiagonalBraceUseDesingRule
        ' For example, Levels = "" disables both fixing lists, the equal-sides check and both bolt
        ' edits.
        Dim IsBraced As Boolean = m_ThisRule.DiagonalBraceRailLevels IsNot Nothing AndAlso m_ThisRule.DiagonalBraceRailLevels <> ""
        TopFixingLeftList.Enabled = IsBraced
        TopFixingEqualBothSidesCheck.Enabled = IsBraced
        TopFixingRightList.Enabled = IsBraced AndAlso Not m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides
        BoltPositionXLeftEdit.Enabled = IsBraced AndAlso m_ThisRule.SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard"
        ' This chains off the right list's enabled state, so ticking equal both sides disables the
        ' right bolt edit even when the right fixing is RailCleatNonStandard.
        BoltPositionXRightEdit.Enabled = TopFixingRightList.Enabled AndAlso m_ThisRule.SideDiagonalBraceTopFixingRight = "RailCleatNonStandard"

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub DbDesignRuleCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles DbDesignRuleCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        ' Comparing with the rule first means a click that leaves the value as it was does no save
        ' or rebuild.
        If m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value Then Exit Sub
        m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value
        ' SaveData must come before UpdateDisplay, because UpdateDisplay reloads the rule from the
        ' joint and would otherwise overwrite the new value.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Choosing or leaving RailCleatNonStandard changes whether the left bolt edit is enabled after
    ''' the refresh.
    ''' </summary>
    Private Sub TopFixingLeftList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopFixingLeftList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey Then Exit Sub
        m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub BoltPositionXLeftEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltPositionXLeftEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        ' The doubles are compared exactly, so any difference at all in the edit's value causes a
        ' save and rebuild.
        If m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue Then Exit Sub
        m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub TopFixingEqualBothSidesCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopFixingEqualBothSidesCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value Then Exit Sub
        ' Ticking this disables the right fixing list and, through it, the right bolt edit once
        ' UpdateDisplay runs.
        m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub TopFixingRightList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopFixingRightList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey Then Exit Sub
        m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub BoltPositionXRightEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltPositionXRightEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue Then Exit Sub
        m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub DbRailLevelsList_ChangeCompleted() Handles DbRailLevelsList.ChangeCompleted
        ' This is the only handler that also returns when no rule is set; the levels are compared
        ' and stored as one whole string.
        If m_IsInitialising OrElse m_ThisRule Is Nothing Then Exit Sub
        If m_ThisRule.DiagonalBraceRailLevels = DbRailLevelsList.Levels Then Exit Sub
        m_ThisRule.DiagonalBraceRailLevels = DbRailLevelsList.Levels
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
