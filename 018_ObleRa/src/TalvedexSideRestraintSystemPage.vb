''' <summary>
''' Shows the settings of one TalvedexSideRailAntiSag rule and writes edits back to it. Setting
''' CurrentRule stores the rule and fills every control through UpdateDisplay, which first reloads
''' the rule from its joint. Each control handler returns early while the display is being filled or
''' when the value is unchanged. Otherwise it stores the new value on the rule, saves the joint
''' data, rebuilds the driven construction and redraws the page, so enabled states follow the new
''' values.
''' </summary>
Public Class TalvedexSideRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set while UpdateDisplay fills the controls, so their change events do not save and rebuild.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' The same rule as m_CurrentRule, typed so the handlers can reach its properties; the handlers
    ''' expect it to be set.
    ''' </summary>
    Private m_ThisRule As TalvedexSideRailAntiSag

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = Value
            ' An implicit narrowing conversion from ASRuleBase, which fails at run time if the
            ' value is some other rule type.
            m_ThisRule = Value
            ' A Nothing rule sets both fields to Nothing and leaves the controls showing whatever
            ' they held before.
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' Finally clears the flag even when LoadData or a control throws, so later edits are not
        ' silently ignored.
        Try
        ' Reloads the rule's values from the joint before the controls read them, so the page
        ' shows what was last saved.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        StrutTypeList.stringKey = m_ThisRule.SideRailRestraintType
        SystemTypeList.stringKey = m_ThisRule.SideRailSystemType
        SystemSettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SystemSettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SystemSettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SystemSettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        FlushWebList.stringKey = m_ThisRule.SideRailFlushWeb
        UseTurnedSRSCheck.Value = m_ThisRule.UseTurnedSRS
        ' Setting-outs 1 to 3 are typed in only for a user-defined system; the fourth is shown only.
        SystemSettingOut1Edit.Enabled = SystemTypeList.stringKey = "UserDefined"
        SystemSettingOut2Edit.Enabled = SystemSettingOut1Edit.Enabled
        SystemSettingOut3Edit.Enabled = SystemSettingOut1Edit.Enabled
        SystemSettingOut4Edit.Enabled = False
        ' Flush webs apply to C sections only.
        FlushWebList.Enabled = m_ThisRule.IsCSection

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub StrutTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles StrutTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        ' Re-selecting the current key returns here, so it causes no save or rebuild.
        If m_ThisRule.SideRailRestraintType = StrutTypeList.stringKey Then Exit Sub
        m_ThisRule.SideRailRestraintType = StrutTypeList.stringKey
        ' Saving comes before UpdateDrivenConstruction so the rebuild sees the new type.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' Redrawing refreshes the enabled states. For example, picking "UserDefined" as the system
        ' type enables setting-outs 1 to 3.
        UpdateDisplay()
    End Sub

    Private Sub SystemTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideRailSystemType = SystemTypeList.stringKey Then Exit Sub
        m_ThisRule.SideRailSystemType = SystemTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SystemSettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemSettingOut1Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        ' This is an exact Double comparison, so typing the same number again does nothing.
        If m_ThisRule.SettingOut1 = SystemSettingOut1Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut1 = SystemSettingOut1Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SystemSettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemSettingOut2Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut2 = SystemSettingOut2Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut2 = SystemSettingOut2Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SystemSettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemSettingOut3Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut3 = SystemSettingOut3Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut3 = SystemSettingOut3Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SystemSettingOut4Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemSettingOut4Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut4 = SystemSettingOut4Edit.DoubleValue Then Exit Sub
        ' The rule is updated in the same way as the other setting-outs, even though UpdateDisplay
        ' always leaves this edit disabled.
        m_ThisRule.SettingOut4 = SystemSettingOut4Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub FlushWebList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlushWebList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideRailFlushWeb = FlushWebList.stringKey Then Exit Sub
        m_ThisRule.SideRailFlushWeb = FlushWebList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub UseTurnedSRSCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseTurnedSRSCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        ' The check box reports through ClickEvent but follows the same compare, save, rebuild and
        ' redraw order as the lists.
        If m_ThisRule.UseTurnedSRS = UseTurnedSRSCheck.Value Then Exit Sub
        m_ThisRule.UseTurnedSRS = UseTurnedSRSCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
