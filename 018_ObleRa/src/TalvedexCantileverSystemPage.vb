''' <summary>
''' Shows a TalvedexRoofAntiSag rule's cantilever position and restraint offset, and writes edits
''' back to the rule. Setting CurrentRule stores the rule and fills the controls through
''' UpdateDisplay, which first reloads the rule from its joint. Each change handler writes one value
''' to the rule, saves it to the joint, rebuilds the driven construction and refreshes the controls
''' again. m_IsInitialising stops those refreshes from re-entering the handlers.
''' </summary>
Public Class TalvedexCantileverSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set while UpdateDisplay fills the controls, so their change events do not save and rebuild.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TalvedexRoofAntiSag

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = Value
            ' Value must be a TalvedexRoofAntiSag, or this implicit conversion fails. Nothing
            ' leaves the controls as they were.
            m_ThisRule = Value
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Loading from the joint first lets the controls show what the joint has saved.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        CantiLeverPositionList.stringKey = m_ThisRule.CantileverPosition
        CantiLeverRestraintOffsetEdit.DoubleValue = m_ThisRule.CantileverOffset
        ' The position is chosen only when both sides are stubs.
        CantiLeverPositionList.Enabled = m_ThisRule.IsCantileverLeftStub AndAlso m_ThisRule.IsCantileverRightStub

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub CantiLeverPositionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CantiLeverPositionList.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.CantileverPosition = CantiLeverPositionList.stringKey Then Exit Sub
        m_ThisRule.CantileverPosition = CantiLeverPositionList.stringKey
        ' Saving comes before the rebuild so the construction uses the new value. The refresh then
        ' reloads that value from the joint.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub CantiLeverRestraintOffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CantiLeverRestraintOffsetEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.CantileverOffset = CantiLeverRestraintOffsetEdit.DoubleValue Then Exit Sub
        m_ThisRule.CantileverOffset = CantiLeverRestraintOffsetEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
