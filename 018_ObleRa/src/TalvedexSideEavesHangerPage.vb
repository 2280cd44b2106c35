''' <summary>
''' A property page for the eaves hanger options of a TalvedexSideRailAntiSag rule: the hanger
''' strut, its brace cleat, the cleat handing and countersunk bolts. Setting CurrentRule to a rule
''' calls UpdateDisplay, which reloads the rule from its joint, copies the four flags into check
''' boxes and enables each dependent option only when its parent is ticked. Each check box handler
''' skips while initialising or when the flag is unchanged, stores the flag, saves to the joint,
''' rebuilds the driven construction and refreshes the page.
''' </summary>
Public Class TalvedexSideEavesHangerPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set while UpdateDisplay fills the controls, so their change events do not save and rebuild.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' Holds the same object as m_CurrentRule, typed so the eaves hanger flags can be read and
    ''' written directly.
    ''' </summary>
    Private m_ThisRule As TalvedexSideRailAntiSag

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = Value
            m_ThisRule = Value
            ' UpdateDisplay dereferences the rule, so it runs only when a rule is set.
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Reloading first makes the check boxes show the values saved on the joint.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        EavesHangerStrutCheck.Value = m_ThisRule.EavesHangerStrut
        EavesBraceCleatCheck.Value = m_ThisRule.EavesBraceCleat
        ChangeHandingCheck.Value = m_ThisRule.EavesBraceCleatChangeHand
        CounterSunkBoltsCheck.Value = m_ThisRule.CounterSunkBolts
        ' The cleat and its bolts belong to the eaves hanger strut; the handing to the cleat.
        EavesBraceCleatCheck.Enabled = m_ThisRule.EavesHangerStrut
        CounterSunkBoltsCheck.Enabled = m_ThisRule.EavesHangerStrut
        ' For example, strut ticked and cleat unticked leaves the cleat and bolt checks enabled
        ' but the handing check disabled.
        ChangeHandingCheck.Enabled = m_ThisRule.EavesHangerStrut AndAlso m_ThisRule.EavesBraceCleat

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub EavesHangerStrutCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesHangerStrutCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.EavesHangerStrut = EavesHangerStrutCheck.Value Then Exit Sub
        ' Unticking the strut disables the three dependent checks but leaves their flags on the
        ' rule unchanged.
        m_ThisRule.EavesHangerStrut = EavesHangerStrutCheck.Value
        ' Saving before UpdateDisplay matters, because UpdateDisplay reloads the rule from the
        ' joint.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub EavesBraceCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesBraceCleatCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value Then Exit Sub
        ' Toggling the cleat is what enables or disables the handing check after the refresh.
        m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub ChangeHandingCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeHandingCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.EavesBraceCleatChangeHand = ChangeHandingCheck.Value Then Exit Sub
        m_ThisRule.EavesBraceCleatChangeHand = ChangeHandingCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub CounterSunkBoltsCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles CounterSunkBoltsCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.CounterSunkBolts = CounterSunkBoltsCheck.Value Then Exit Sub
        m_ThisRule.CounterSunkBolts = CounterSunkBoltsCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
