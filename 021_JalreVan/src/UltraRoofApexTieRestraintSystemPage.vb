' Shows an apex tie rule's settings on a property page and writes each user edit back to the rule.
' Assigning CurrentRule casts the rule and calls UpdateDisplay. UpdateDisplay reloads the rule
' from its joint, copies the values into the controls and enables or disables controls by system
' type, restraint type and existing item count. Each change handler does nothing during a refresh
' or when the value is unchanged. Otherwise it stores the value, saves the rule to the joint,
' rebuilds the driven construction, refreshes the page and refocuses the control. The shared
' m_IsInitialising flag stops the handlers from reacting to values that UpdateDisplay sets itself.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGeomCOMLib


Public Class UltraRoofApexTieRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' UpdateDisplay sets this flag while it fills the controls, so the change events raised by
    ''' those assignments do not write back or start another rebuild. The Finally block clears it
    ''' even if loading fails.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As UltraRoofApexTie
    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal rule As ASRuleBase)
            ' CType throws if the rule is some other rule type. A Nothing rule is accepted, but
            ' the display is left untouched.
            m_ThisRule = CType(rule, UltraRoofApexTie)
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        Try

        ' The rule is reloaded from the joint before anything is shown, so the controls reflect
        ' the joint's stored data rather than stale field values.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        TypeList.stringKey = m_ThisRule.ApexSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        SettingOut5Edit.DoubleValue = m_ThisRule.SettingOut5
        CladdingTypeList.stringKey = m_ThisRule.CladdingType
        CladdingFixingList.stringKey = m_ThisRule.CladdingFixing
        MirrorApexTieCheck.Value = m_ThisRule.MirrorApexTie
        ' SettingOut5 is displayed but can never be edited, and no handler writes it back.
        SettingOut5Edit.Enabled = False

        ' Only the UserDefined system type lets the user edit the first four setting-out values.
        ' For any other key they are read-only.
        If TypeList.stringKey = "UserDefined" Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True
            SettingOut4Edit.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False
            SettingOut4Edit.Enabled = False
        End If


        'disable all edits if number of items > 0
        If (m_ThisRule.NumberOfExistingItems > 0) Then
            TypeList.Enabled = False
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False
            SettingOut4Edit.Enabled = False
            CladdingTypeList.Enabled = False

        Else
            ' With no existing items, only the type and cladding lists are re-enabled. The
            ' setting-out edits keep the state chosen by the UserDefined test above.
            TypeList.Enabled = True
            CladdingTypeList.Enabled = True
        End If

        ' The APEX_AS restraint type allows mirroring and locks the fixing list. Every other
        ' restraint type does the reverse.
        If (m_ThisRule.RestraintType = "APEX_AS") Then
            MirrorApexTieCheck.Enabled = True
            CladdingFixingList.Enabled = False
        Else
            MirrorApexTieCheck.Enabled = False
            CladdingFixingList.Enabled = True
        End If
        ' This runs after the restraint test so that existing items override the fixing list being
        ' enabled there. The mirror check is not affected by the item count.
        If (m_ThisRule.NumberOfExistingItems > 0) Then
            CladdingFixingList.Enabled = False
        End If
        Finally
            m_IsInitialising = False
        End Try

    End Sub
    Private Sub TypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeList.SelChange

        If m_IsInitialising Then Exit Sub
        ' Skipping an unchanged key avoids a save and rebuild when the same entry is picked again.
        If m_ThisRule.ApexSystemType = TypeList.stringKey Then Exit Sub


        m_ThisRule.ApexSystemType = TypeList.stringKey
        ' The rule is saved before the rebuild so the construction uses the new value.
        ' UpdateDisplay then reloads from the joint, which may change enabled states.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        ' Focus is restored after the refresh, which may have changed enabled states on the page.
        TypeList.Focus()
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        ' The doubles are compared exactly, so any difference at all triggers a save and rebuild.
        If m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue Then Exit Sub

        m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        SettingOut1Edit.Focus()

    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue Then Exit Sub

        m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        SettingOut2Edit.Focus()
    End Sub

    Private Sub CladdingTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.CladdingType = CladdingTypeList.stringKey Then Exit Sub


        m_ThisRule.CladdingType = CladdingTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        CladdingTypeList.Focus()
    End Sub

    Private Sub CladdingFixingList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingFixingList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.CladdingFixing = CladdingFixingList.stringKey Then Exit Sub


        m_ThisRule.CladdingFixing = CladdingFixingList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        CladdingFixingList.Focus()
    End Sub

    Private Sub MirrorApexTieCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles MirrorApexTieCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        ' A click that leaves the check value the same as the rule's does nothing.
        If m_ThisRule.MirrorApexTie = MirrorApexTieCheck.Value Then Exit Sub


        m_ThisRule.MirrorApexTie = MirrorApexTieCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        MirrorApexTieCheck.Focus()
    End Sub

    ''' <summary>
    ''' Same save, rebuild and refresh sequence as the other setting-out edits, applied to
    ''' SettingOut4.
    ''' </summary>
    Private Sub SettingOut4Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut4Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut4 = SettingOut4Edit.DoubleValue Then Exit Sub

        m_ThisRule.SettingOut4 = SettingOut4Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        SettingOut4Edit.Focus()
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue Then Exit Sub

        m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        SettingOut3Edit.Focus()
    End Sub
End Class
