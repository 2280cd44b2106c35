''' <summary>
''' Shows the eaves-brace settings of an UltraRoofAntiSag rule in this page's controls and writes
''' the user's edits back to the rule. Setting CurrentRule fills the controls through UpdateDisplay,
''' which first reloads the rule from its Joint and then decides which controls are enabled. Each
''' control handler ignores events raised while m_IsInitialising is set, as well as values that
''' already match the rule. Otherwise it stores the new value, saves the rule through its Joint,
''' asks the Joint to update driven construction, and calls UpdateDisplay again so the enabled
''' states follow the change. Handlers rely on CurrentRule having been given a rule first.
''' </summary>
Public Class UltraRoofEavesBracePage
    Inherits ASBaseLibrary.ASPropertyPageBase
    ''' <summary>
    ''' Holds the rule being edited; the CurrentRule setter assigns its base-typed value here, so
    ''' that value must be an UltraRoofAntiSag.
    ''' </summary>
    Private m_ThisRule As UltraRoofAntiSag
    ''' <summary>
    ''' True only while UpdateDisplay writes into the controls, so the change events those writes
    ''' raise return at once instead of saving and redisplaying again.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)

            m_ThisRule = Value
            ' A Nothing rule clears the reference but leaves the controls showing the previous
            ' rule's values.
            If m_ThisRule Is Nothing Then Return
            UpdateDisplay()
            Return
        End Set
    End Property
    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Reloading from the Joint first means the controls show the Joint's saved state rather
        ' than any stale fields on the rule.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        TypeList.stringKey = m_ThisRule.EavesBraceSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut4
        SettingOut5Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut5
        EavesBraceCSKboltCheck.Value = m_ThisRule.EavesBraceCSKBolt
        EavesTieTypeList.stringKey = m_ThisRule.EavesBraceType
        UnderPurlinCleatGapEdit.DoubleValue = m_ThisRule.UnderPurlinCleatGap
        EavesTieTypeTopList.stringKey = m_ThisRule.EavesBraceTopType
        StiffenerCleatCheck.Value = m_ThisRule.EavesBraceSiffener
        ' The stiffener check starts enabled only when the CSK bolt is ticked; the cleat test
        ' below can still turn it off.
        StiffenerCleatCheck.Enabled = EavesBraceCSKboltCheck.Value
        ShopAssemblyForUnderPurlinCheck.Value = m_ThisRule.ShopAssemblyForUnderPurlinCleat

        ' SettingOut5 is shown but never editable, and it has no change handler on this page.
        SettingOut5Edit.Enabled = False

        ' Setting-out values are editable only for a "UserDefined" system with no eaves-brace
        ' cleats at all. For example, "UserDefined" with NumberOfLowerEbCleats = 2 falls to the
        ' Else branch, and all four edits are disabled.
        If (TypeList.stringKey = "UserDefined") AndAlso (m_ThisRule.NumberOfLowerEbCleats <= 0) AndAlso (m_ThisRule.NumberOfUpperEbCleats <= 0) Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True
            SettingOut4Edit.Enabled = True
            TypeList.Enabled = True
            EavesBraceCSKboltCheck.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False
            SettingOut4Edit.Enabled = False

            ' If either cleat count is above zero, the system type, bolt and stiffener choices are
            ' locked too. With both counts at zero, only the setting-out edits stay locked.
            If (m_ThisRule.NumberOfLowerEbCleats > 0) OrElse (m_ThisRule.NumberOfUpperEbCleats > 0) Then
                TypeList.Enabled = False
                EavesBraceCSKboltCheck.Enabled = False
                StiffenerCleatCheck.Enabled = False
            Else
                TypeList.Enabled = True
                EavesBraceCSKboltCheck.Enabled = True
            End If
        End If

        ' The gap and shop-assembly options apply only to the "UnderPurlin" tie type; for any
        ' other key they are disabled but keep their values.
        If m_ThisRule.EavesBraceType = "UnderPurlin" Then
            UnderPurlinCleatGapEdit.Enabled = True
            ShopAssemblyForUnderPurlinCheck.Enabled = True
        Else
            UnderPurlinCleatGapEdit.Enabled = False
            ShopAssemblyForUnderPurlinCheck.Enabled = False
        End If

        ' The top tie type can be chosen only for a "MonoPitch" roof whose ridge is hot rolled.
        If (m_ThisRule.RoofCondition = "MonoPitch") AndAlso m_ThisRule.IsRidgeHotRolled Then
            EavesTieTypeTopList.Enabled = True
        Else
            EavesTieTypeTopList.Enabled = False
        End If
        Finally
            ' Clearing the flag in Finally matters: if loading or a control write throws, leaving
            ' it True would make every handler ignore user input from then on.
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub TypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeList.SelChange
        If m_IsInitialising Then Return
        ' Skipping an unchanged key avoids a needless save and construction update when the list
        ' re-raises its current selection.
        If m_ThisRule.EavesBraceSystemType = TypeList.stringKey Then Return
        m_ThisRule.EavesBraceSystemType = TypeList.stringKey
        ' Saving must come before UpdateDrivenConstruction and UpdateDisplay, because
        ' UpdateDisplay reloads the rule from the Joint and would otherwise overwrite the new
        ' value.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' Redisplaying can enable or disable other controls, for example the setting-out edits
        ' when the type becomes or stops being "UserDefined".
        UpdateDisplay()
        ' Returns focus to the control the user just changed after the redisplay.
        TypeList.Focus()
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        If m_IsInitialising Then Return
        ' The comparison is exact on Double, so any different value, however small, triggers a
        ' save and rebuild.
        If m_ThisRule.EavesBraceSettingOut1 = SettingOut1Edit.DoubleValue Then Return
        m_ThisRule.EavesBraceSettingOut1 = SettingOut1Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        SettingOut1Edit.Focus()
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        If m_IsInitialising Then Return
        If m_ThisRule.EavesBraceSettingOut2 = SettingOut2Edit.DoubleValue Then Return
        m_ThisRule.EavesBraceSettingOut2 = SettingOut2Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        SettingOut2Edit.Focus()
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
        If m_IsInitialising Then Return
        If m_ThisRule.EavesBraceSettingOut3 = SettingOut3Edit.DoubleValue Then Return
        m_ThisRule.EavesBraceSettingOut3 = SettingOut3Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        SettingOut3Edit.Focus()
    End Sub

    Private Sub EavesBraceCSKboltCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EavesBraceCSKboltCheck.ClickEvent
        If m_IsInitialising Then Return
        ' Changing the bolt option also changes whether the stiffener check is enabled once the
        ' display is refreshed.
        If m_ThisRule.EavesBraceCSKBolt = EavesBraceCSKboltCheck.Value Then Return
        m_ThisRule.EavesBraceCSKBolt = EavesBraceCSKboltCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        EavesBraceCSKboltCheck.Focus()
    End Sub

    Private Sub EavesTieTypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EavesTieTypeList.SelChange
        If m_IsInitialising Then Return
        ' Choosing or leaving "UnderPurlin" here enables or disables the under-purlin gap and
        ' shop-assembly controls on redisplay.
        If m_ThisRule.EavesBraceType = EavesTieTypeList.stringKey Then Return
        m_ThisRule.EavesBraceType = EavesTieTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        EavesTieTypeList.Focus()
    End Sub

    Private Sub UnderPurlinCleatGapEdit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnderPurlinCleatGapEdit.ValueChanged
        If m_IsInitialising Then Return
        If m_ThisRule.UnderPurlinCleatGap = UnderPurlinCleatGapEdit.DoubleValue Then Return
        m_ThisRule.UnderPurlinCleatGap = UnderPurlinCleatGapEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        UnderPurlinCleatGapEdit.Focus()
    End Sub

    Private Sub EavesTieTypeTopList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EavesTieTypeTopList.SelChange
        If m_IsInitialising Then Return
        If m_ThisRule.EavesBraceTopType = EavesTieTypeTopList.stringKey Then Return
        m_ThisRule.EavesBraceTopType = EavesTieTypeTopList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        EavesTieTypeTopList.Focus()
    End Sub

    Private Sub StiffenerCleatCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StiffenerCleatCheck.ClickEvent
        If m_IsInitialising Then Return
        ' Only reachable while the check is enabled, that is, with the CSK bolt ticked and no
        ' cleats present.
        If m_ThisRule.EavesBraceSiffener = StiffenerCleatCheck.Value Then Return
        m_ThisRule.EavesBraceSiffener = StiffenerCleatCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        StiffenerCleatCheck.Focus()
    End Sub

    Private Sub SettingOut4Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut4Edit.ValueChanged
        If m_IsInitialising Then Return
        If m_ThisRule.EavesBraceSettingOut4 = SettingOut4Edit.DoubleValue Then Return
        m_ThisRule.EavesBraceSettingOut4 = SettingOut4Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        SettingOut4Edit.Focus()
    End Sub

    Private Sub ShopAssemblyForUnderPurlinCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShopAssemblyForUnderPurlinCheck.ClickEvent
        If m_IsInitialising Then Return
        If m_ThisRule.ShopAssemblyForUnderPurlinCleat = ShopAssemblyForUnderPurlinCheck.Value Then Return
        m_ThisRule.ShopAssemblyForUnderPurlinCleat = ShopAssemblyForUnderPurlinCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' The redisplay reloads the rule from the Joint, so the checkbox shows whatever value the
        ' save kept.
        UpdateDisplay()
    End Sub
End Class
