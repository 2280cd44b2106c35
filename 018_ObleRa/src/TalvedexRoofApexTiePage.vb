''' <summary>
''' Edits an apex-tie rule through a property page. Setting CurrentRule stores the rule and fills
''' the controls through UpdateDisplay. Each control's change handler writes its new value to the
''' rule, saves the rule through its joint and rebuilds the driven construction. It then refreshes
''' the page, so the enabled states follow the new values. While the refresh fills the controls,
''' m_IsInitialising is raised, which makes every handler return at once.
''' </summary>
Public Class TalvedexRoofApexTiePage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set while UpdateDisplay fills the controls, so their change events do not save and rebuild.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TalvedexRoofApexTie

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            ' The rule is kept twice: in the base class's m_CurrentRule and in the typed field the
            ' handlers read.
            m_CurrentRule = Value
            m_ThisRule = Value
            ' Assigning Nothing clears the typed rule and skips the refresh, so the controls keep
            ' showing the previous values.
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' Finally lowers the flag even if loading or a control assignment throws; if it stayed
        ' set, every later edit would be ignored.
        Try
        ' The joint reloads the rule's stored values first, so the controls show saved data rather
        ' than stale in-memory values.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        RestraintTypeList.stringKey = m_ThisRule.ApexSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        CladdingTypeList.stringKey = m_ThisRule.CladdingType
        MirrorApexTieCheck.Value = m_ThisRule.MirrorApexTie
        ' Setting-outs are typed in only for a user-defined system; existing ties lock the system,
        ' its setting-outs and the cladding. Only a non-restrained cladding can be mirrored.
        SettingOut1Edit.Enabled = RestraintTypeList.stringKey = "UserDefined" AndAlso m_ThisRule.NumberOfExistingItems = 0
        SettingOut2Edit.Enabled = SettingOut1Edit.Enabled
        SettingOut3Edit.Enabled = SettingOut1Edit.Enabled
        RestraintTypeList.Enabled = m_ThisRule.NumberOfExistingItems = 0
        CladdingTypeList.Enabled = RestraintTypeList.Enabled
        ' This reads the cladding key just written to the list, so it matches the rule's current
        ' cladding.
        MirrorApexTieCheck.Enabled = CladdingTypeList.stringKey <> "Restrained"

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub RestraintTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestraintTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        ' Reselecting the current item does nothing, which avoids a needless save and rebuild.
        If m_ThisRule.ApexSystemType = RestraintTypeList.stringKey Then Exit Sub
        m_ThisRule.ApexSystemType = RestraintTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        ' Saving comes before the rebuild, so the construction is rebuilt from the new value.
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' The refresh runs after the rebuild, so NumberOfExistingItems reflects the new ties when
        ' the locks are reapplied.
        UpdateDisplay()
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        ' The comparison is exact Double equality, so any difference in the typed value triggers a
        ' save and rebuild.
        If m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub CladdingTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.CladdingType = CladdingTypeList.stringKey Then Exit Sub
        m_ThisRule.CladdingType = CladdingTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub MirrorApexTieCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles MirrorApexTieCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.MirrorApexTie = MirrorApexTieCheck.Value Then Exit Sub
        m_ThisRule.MirrorApexTie = MirrorApexTieCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
