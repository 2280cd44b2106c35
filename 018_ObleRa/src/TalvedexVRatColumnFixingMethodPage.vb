' Shows a rule's fixing method, handing, offset and opposite-hole options on a property page, and
' writes user edits back to it. Assigning CurrentRule fills the controls through UpdateDisplay.
' Each control handler stores the new value on the rule, saves it through the rule's Joint,
' updates driven construction and then redraws. The m_IsInitialising flag is shared by all of
' them: UpdateDisplay sets it while it assigns control values, so the handlers ignore the change
' events those assignments raise.
Imports ASBaseLibrary

Public Class TalvedexVRatColumnFixingMethodPage

    Inherits ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay is writing to controls; every handler exits early while it is
    ''' set.
    ''' </summary>
    Dim m_IsInitialising As Boolean = False
    Private m_ThisRule As TalvedexVRatColumn


    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value
            ' A Nothing rule is stored but the controls are left unchanged.
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Reloads the rule from its joint first, so the controls show the joint's saved state
        ' rather than stale rule fields.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        FixingMethodList.stringKey = m_ThisRule.VRatColumnFixingMethod
        ChangeHandingCheck.Value = m_ThisRule.VRatColumnChangeHanding
        OffsetEdit.DoubleValue = m_ThisRule.VRatColumnOffset
        OppositeHolesOnColumnCheck.Value = m_ThisRule.VRCCreateOppositeHolesOnColumn
        OppositeHolesOnEavesBeamCheck.Value = m_ThisRule.VRCCreateOppositeHolesOnEavesBeam


        ' The offset is editable only for FinPlate or ColumnCleat.
        If m_ThisRule.VRatColumnFixingMethod = "FinPlate" OrElse m_ThisRule.VRatColumnFixingMethod = "ColumnCleat" Then
            OffsetEdit.Enabled = True
        Else
            OffsetEdit.Enabled = False
        End If

        ' FinPlate disables both hole options, ColumnCleat enables only column holes, and any
        ' other method, such as RailCleat3, enables only eaves-beam holes.
        If m_ThisRule.VRatColumnFixingMethod = "FinPlate" Then
            OppositeHolesOnColumnCheck.Enabled = False
            OppositeHolesOnEavesBeamCheck.Enabled = False
        ElseIf m_ThisRule.VRatColumnFixingMethod = "ColumnCleat" Then
            OppositeHolesOnColumnCheck.Enabled = True
            OppositeHolesOnEavesBeamCheck.Enabled = False
        Else
            OppositeHolesOnColumnCheck.Enabled = False
            OppositeHolesOnEavesBeamCheck.Enabled = True
        End If

        Finally
            ' Clearing the flag in Finally keeps the handlers working even if LoadData throws.
            m_IsInitialising = False
        End Try

    End Sub

    Private Sub FixingMethodList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixingMethodList.SelChange
        If m_IsInitialising Then Exit Sub
        ' An unchanged value skips a redundant save and rebuild.
        If m_ThisRule.VRatColumnFixingMethod = FixingMethodList.stringKey Then Exit Sub
        If m_ThisRule.VRatColumnFixingFace = "Narrow" AndAlso FixingMethodList.stringKey = "RailCleat3" Then
            ' Resetting the list here may raise SelChange again, but the check above then exits
            ' because the values already match.
            FixingMethodList.stringKey = m_ThisRule.VRatColumnFixingMethod
            Exit Sub
        End If
        m_ThisRule.VRatColumnFixingMethod = FixingMethodList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Me.UpdateDisplay()
    End Sub

    Private Sub ChangeHandingCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeHandingCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.VRatColumnChangeHanding = ChangeHandingCheck.Value Then Exit Sub
        m_ThisRule.VRatColumnChangeHanding = ChangeHandingCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Me.UpdateDisplay()
    End Sub

    Private Sub OffsetEdit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffsetEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        ' The same pattern as the other handlers, here comparing the offset as a Double.
        If m_ThisRule.VRatColumnOffset = OffsetEdit.DoubleValue Then Exit Sub
        m_ThisRule.VRatColumnOffset = OffsetEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Me.UpdateDisplay()
    End Sub

    Private Sub OppositeHolesOnColumnCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OppositeHolesOnColumnCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.VRCCreateOppositeHolesOnColumn = OppositeHolesOnColumnCheck.Value Then Exit Sub
        m_ThisRule.VRCCreateOppositeHolesOnColumn = OppositeHolesOnColumnCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Me.UpdateDisplay()
    End Sub

    Private Sub OppositeHolesOnEavesBeamCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OppositeHolesOnEavesBeamCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        ' Only enabled for methods other than FinPlate and ColumnCleat, but the handler itself
        ' does not check the method.
        If m_ThisRule.VRCCreateOppositeHolesOnEavesBeam = OppositeHolesOnEavesBeamCheck.Value Then Exit Sub
        m_ThisRule.VRCCreateOppositeHolesOnEavesBeam = OppositeHolesOnEavesBeamCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Me.UpdateDisplay()
    End Sub
End Class
