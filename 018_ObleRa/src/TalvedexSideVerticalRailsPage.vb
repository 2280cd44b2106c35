''' <summary>
''' Shows a side-rail anti-sag rule's vertical-rail fixing face and swap-first-type flag, and writes
''' user edits back to the rule's joint. Assigning CurrentRule stores the rule and fills the
''' controls through UpdateDisplay. Each change handler returns early while the controls are being
''' filled or when the value has not changed. Otherwise it sets the rule value, saves the joint,
''' rebuilds the driven construction and redisplays, which also decides again whether the swap
''' checkbox is enabled.
''' </summary>
Public Class TalvedexSideVerticalRailsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set while UpdateDisplay fills the controls, so their change events do not save and rebuild.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TalvedexSideRailAntiSag

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = Value
            ' This is a narrowing assignment, so a rule that is not a TalvedexSideRailAntiSag
            ' raises an InvalidCastException here.
            m_ThisRule = Value
            ' A Nothing rule leaves the controls showing their previous values.
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        m_ThisRule.Joint.LoadData(m_ThisRule)

        VerticalRailFixingFaceList.stringKey = m_ThisRule.VerticalRailFixingFace
        SwapFirstTypeCheck.Value = m_ThisRule.SwapFirstType
        ' Which type comes first matters only when the fixing faces alternate.
        SwapFirstTypeCheck.Enabled = m_ThisRule.VerticalRailFixingFace = "Alternate"

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub VerticalRailFixingFaceList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailFixingFaceList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.VerticalRailFixingFace = VerticalRailFixingFaceList.stringKey Then Exit Sub
        m_ThisRule.VerticalRailFixingFace = VerticalRailFixingFaceList.stringKey
        ' Saving must come before UpdateDisplay, because UpdateDisplay begins by loading from the
        ' joint.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SwapFirstTypeCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwapFirstTypeCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SwapFirstType = SwapFirstTypeCheck.Value Then Exit Sub
        m_ThisRule.SwapFirstType = SwapFirstTypeCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
