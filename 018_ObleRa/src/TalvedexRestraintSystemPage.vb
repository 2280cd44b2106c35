' Shows a roof anti-sag restraint rule's settings in the page's controls and writes each user edit
' back to the rule. Assigning CurrentRule caches the rule and calls UpdateDisplay. UpdateDisplay
' reloads the rule from its Joint, copies the values into the controls, then enables or disables
' them by roof type, cleat counts, roof condition, cladding type and slope. Every change handler
' follows the same path: store the value, save it to the Joint, rebuild the driven construction,
' then redisplay. The shared m_IsInitialising flag keeps handlers from reacting to UpdateDisplay's
' own writes to the controls.
Imports AstSTEELAUTOMATIONLib

Public Class TalvedexRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    Private m_ThisRule As TalvedexRoofAntiSag
    ''' <summary>
    ''' True only while UpdateDisplay is filling the controls, so the change events raised by those
    ''' writes are ignored rather than written back into the rule and redisplayed again.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = Value
            ' Implicit narrowing cast: a rule that is not an TalvedexRoofAntiSag throws here, and
            ' Nothing clears both fields before the early exit.
            m_ThisRule = Value
            If m_CurrentRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        ' The flag is raised before the Try and cleared in Finally, so an exception while loading
        ' or writing controls cannot leave every handler muted.
        m_IsInitialising = True
        Try

        ' Refreshes the rule's fields from the Joint before they are read into the controls.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' Both lists start enabled; the blocks below run in order and each may switch them off
        ' again, so the last block that applies decides.
        SagBarTypeList.Enabled = True
        CladdingTypeList.Enabled = True
        TypeList.stringKey = m_ThisRule.RoofSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        RoofConditionList.stringKey = m_ThisRule.RoofCondition
        SagBarTypeList.stringKey = m_ThisRule.SagbarType
        CladdingTypeList.stringKey = m_ThisRule.CladdingType
        EavesBraceCSKboltCheck.Value = m_ThisRule.EavesBeamCSKbolt
        SettingOut4Edit.Enabled = False

        ' The setting-out edits can be changed only for the "UserDefined" type when neither cleat
        ' count is above zero; SettingOut4 stays disabled in every case.
        If TypeList.stringKey = "UserDefined" AndAlso 0 >= m_ThisRule.NumberOfLowerEbCleats AndAlso 0 >= m_ThisRule.NumberOfUpperEbCleats Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True

            TypeList.Enabled = True
            EavesBraceCSKboltCheck.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False

            ' Any positive cleat count locks the type list and the bolt check box, e.g. lower 2
            ' and upper 0 disables both.
            If (0 < m_ThisRule.NumberOfLowerEbCleats) OrElse (0 < m_ThisRule.NumberOfUpperEbCleats) Then
                TypeList.Enabled = False
                EavesBraceCSKboltCheck.Enabled = False
            Else
                TypeList.Enabled = True
                EavesBraceCSKboltCheck.Enabled = True
            End If

        End If

        ' A "Tiled" roof disables both lists.
        If m_ThisRule.RoofCondition = "Tiled" Then
            CladdingTypeList.Enabled = False
            SagBarTypeList.Enabled = False
        Else
            CladdingTypeList.Enabled = True
            If Not SagBarTypeList.Enabled Then SagBarTypeList.Enabled = True
        End If

        If m_ThisRule.CladdingType = "Restrained" Then
            If Not m_ThisRule.RoofCondition = "Tiled" Then
                SagBarTypeList.Enabled = True
            End If
        Else
            SagBarTypeList.Enabled = False
        End If

        ' Applied last, so it overrides the earlier blocks: slope 30 disables both lists even for
        ' restrained, untiled roofs, while slopes of exactly 5 or 25 leave them as set above.
        If m_ThisRule.RoofSlope < 5 OrElse m_ThisRule.RoofSlope > 25 Then
            SagBarTypeList.Enabled = False
            CladdingTypeList.Enabled = False
        End If

        Finally
            m_IsInitialising = False
        End Try

    End Sub

    Private Sub TypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeList.SelChange
        If m_IsInitialising Then Exit Sub

        ' An unchanged key exits early, so no redundant save or rebuild happens; a new type can
        ' change which edits are enabled, so the page is redisplayed.
        If m_ThisRule.RoofSystemType = TypeList.stringKey Then Exit Sub
        m_ThisRule.RoofSystemType = TypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        If m_IsInitialising Then Exit Sub

        ' Exact Double comparison: only an identical value skips the save and rebuild.
        If m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue Then Exit Sub
        m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub RoofConditionList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoofConditionList.SelChange
        If m_IsInitialising Then Exit Sub
        ' Roof condition drives the enabling of both lists, which is why the redisplay that
        ' follows is needed.
        If m_ThisRule.RoofCondition = RoofConditionList.stringKey Then Exit Sub

        m_ThisRule.RoofCondition = RoofConditionList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    Private Sub SagBarTypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SagBarTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SagbarType = SagBarTypeList.stringKey Then Exit Sub

        m_ThisRule.SagbarType = SagBarTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    Private Sub CladdingTypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CladdingTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        ' Cladding type decides whether the sag bar list is enabled, so the page must be
        ' redisplayed after the save.
        If m_ThisRule.CladdingType = CladdingTypeList.stringKey Then Exit Sub

        m_ThisRule.CladdingType = CladdingTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    Private Sub EavesBraceCSKboltCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesBraceCSKboltCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        ' Handled on ClickEvent rather than on a value change, with the same unchanged-value early
        ' exit as the other handlers.
        If m_ThisRule.EavesBeamCSKbolt = EavesBraceCSKboltCheck.Value Then Exit Sub

        m_ThisRule.EavesBeamCSKbolt = EavesBraceCSKboltCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

End Class
