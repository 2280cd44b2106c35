' Shows an apex-tie rule's settings in list, edit and check controls, and writes user changes back
' to the rule. Setting CurrentRule stores the rule and refreshes every control from it. Each
' control handler copies its own value into the rule, saves through the rule's joint, rebuilds the
' driven construction and redraws the page. The shared m_IsInitialising flag makes every handler
' ignore the control events raised while the page is being refreshed.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Public Class ZenreNiaRoofApexPage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' This is True only while UpdateDisplay writes into the controls, so handlers do not save the
    ''' rule's own values straight back.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As ZenreNiaRoofApexTie

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value
            ' A Nothing rule leaves the controls as they are, because UpdateDisplay uses
            ' m_ThisRule without checking it.
            If m_ThisRule Is Nothing Then Return
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' The joint reloads the rule before its values reach the controls. The Finally block
        ' clears the flag even if loading or a control assignment throws.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        RestraintTypeList.stringKey = m_ThisRule.ApexSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3

        CladdingTypeList.stringKey = m_ThisRule.CladdingType
        MirrorApexTieCheck.Value = m_ThisRule.MirrorApexTie

        ' Setting-out 1 and 2 can be edited only for the "UserDefined" system type.
        ' SettingOut3Edit's enabled state is never changed here.
        If RestraintTypeList.stringKey = "UserDefined" Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
        End If

        ' With one or more existing items, type, cladding and setting-out 1 and 2 are all locked.
        ' With zero items the lists unlock, but setting-out 1 and 2 keep the state set by the type
        ' check above.
        If m_ThisRule.NumberOfExistingItems > 0 Then
            RestraintTypeList.Enabled = False
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            CladdingTypeList.Enabled = False
        Else
            RestraintTypeList.Enabled = True
            CladdingTypeList.Enabled = True
        End If

        ' The mirror option is unavailable for "Restrained" cladding.
        If CladdingTypeList.stringKey = "Restrained" Then
            MirrorApexTieCheck.Enabled = False
        Else
            MirrorApexTieCheck.Enabled = True
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub RestraintTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestraintTypeList.SelChange
        If m_IsInitialising Then Return
        ' If the value already matches, the handler returns early and skips a needless save and
        ' rebuild.
        If m_ThisRule.ApexSystemType = RestraintTypeList.stringKey Then Return
        m_ThisRule.ApexSystemType = RestraintTypeList.stringKey

        ' The rule is saved before the construction update. The display then reloads, so the
        ' enabled states follow the new type.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        If m_IsInitialising Then Return

        ' This is an exact Double comparison, so any difference at all triggers a save and
        ' rebuild.
        If m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue Then Return
        m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        If m_IsInitialising Then Return

        If m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue Then Return
        m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub CladdingTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingTypeList.SelChange
        If m_IsInitialising Then Return

        If m_ThisRule.CladdingType = CladdingTypeList.stringKey Then Return
        m_ThisRule.CladdingType = CladdingTypeList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' The refresh can switch MirrorApexTieCheck on or off, depending on the new cladding.
        UpdateDisplay()
    End Sub

    Private Sub MirrorApexTieCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles MirrorApexTieCheck.ClickEvent
        If m_IsInitialising Then Return

        If m_ThisRule.MirrorApexTie = MirrorApexTieCheck.Value Then Return

        m_ThisRule.MirrorApexTie = MirrorApexTieCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
