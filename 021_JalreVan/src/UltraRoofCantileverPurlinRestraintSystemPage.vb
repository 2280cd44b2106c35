''' <summary>
''' A property page that shows and edits the cantilever purlin restraint settings of an
''' UltraRoofAntiSag rule. Setting CurrentRule stores the rule and fills every control through
''' UpdateDisplay. Each control handler writes its one value to the rule, saves it through the
''' rule's Joint, rebuilds the driven construction, repaints the whole page and then focuses that
''' control again. All handlers share m_IsInitialising, so values that UpdateDisplay itself pushes
''' into controls are not treated as user edits.
''' </summary>
Public Class UltraRoofCantileverPurlinRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

#Region "Private Members"
    ''' <summary>
    ''' The rule being edited; CurrentRule assigns any ASRuleBase here, so the value must convert to
    ''' UltraRoofAntiSag.
    ''' </summary>
    Private m_ThisRule As UltraRoofAntiSag
    ''' <summary>
    ''' True only while UpdateDisplay is filling controls; every handler exits early while it is
    ''' set.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
#End Region

#Region "Overidden Properties"
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value

            ' A Nothing rule is stored but the page is not refreshed, so the controls keep their
            ' previous values.
            If m_ThisRule Is Nothing Then
                Exit Property
            End If
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        ' Set before the Try so that the Finally block always clears it, even when LoadData or a
        ' control assignment throws.
        m_IsInitialising = True
        Try

        ' Refreshes the rule from its joint before any property is read, so the controls show the
        ' joint's current state.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        PositionList.stringKey = m_ThisRule.CantileverPosition

        RestraintOffsetEdit.DoubleValue = m_ThisRule.CantileverOffset

        RoofConditionList.stringKey = m_ThisRule.RoofCondition
        EavesBraceCSKboltCheck.Value = m_ThisRule.EavesBraceCSKBolt
        EavesTieTypeList.stringKey = m_ThisRule.EavesBraceType
        UnderPurlinCleatGapEdit.DoubleValue = m_ThisRule.UnderPurlinCleatGap
        EavesTieTypeTopList.stringKey = m_ThisRule.EavesBraceTopType
        CladdingTypeList.stringKey = m_ThisRule.CladdingType

        ' Both controls are still loaded above; this only decides whether they can be edited,
        ' which requires an eaves beam.
        If m_ThisRule.IsEavesBeam = True Then
            EavesTieTypeList.Enabled = True
            UnderPurlinCleatGapEdit.Enabled = True
        Else
            EavesTieTypeList.Enabled = False
            UnderPurlinCleatGapEdit.Enabled = False
        End If

        ' The top tie list is editable only for a "MonoPitch" roof with a hot-rolled ridge; for
        ' example, MonoPitch with IsRidgeHotRolled False disables it.
        If m_ThisRule.RoofCondition = "MonoPitch" AndAlso m_ThisRule.IsRidgeHotRolled = True Then
            EavesTieTypeTopList.Enabled = True
        Else
            EavesTieTypeTopList.Enabled = False
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub

#End Region

#Region "Event Handlers"
    Private Sub PositionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles PositionList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If

        ' Re-selecting the current value does nothing, which avoids a needless save and rebuild.
        If m_ThisRule.CantileverPosition = PositionList.stringKey Then
            Exit Sub
        End If

        m_ThisRule.CantileverPosition = PositionList.stringKey

        ' Saving must come before UpdateDrivenConstruction so that the rebuild sees the new value;
        ' UpdateDisplay then reloads from the joint afterwards.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        PositionList.Focus()
    End Sub

    Private Sub RestraintOffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestraintOffsetEdit.ValueChanged
        If m_IsInitialising Then
            Exit Sub
        End If

        ' Exact Double comparison, so any difference, however small, triggers a save and rebuild.
        If m_ThisRule.CantileverOffset = RestraintOffsetEdit.DoubleValue Then
            Exit Sub
        End If

        m_ThisRule.CantileverOffset = RestraintOffsetEdit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        RestraintOffsetEdit.Focus()
    End Sub

    Private Sub RoofConditionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles RoofConditionList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.RoofCondition = RoofConditionList.stringKey Then
            Exit Sub
        End If

        ' A new roof condition can change whether the top tie list is enabled once UpdateDisplay
        ' runs again.
        m_ThisRule.RoofCondition = RoofConditionList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

        RoofConditionList.Focus()
    End Sub

    Private Sub EavesBraceCSKboltCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesBraceCSKboltCheck.ClickEvent
        If m_IsInitialising Then
            Exit Sub
        End If

        ' The check box state is compared directly with the rule's bolt flag.
        If m_ThisRule.EavesBraceCSKBolt = EavesBraceCSKboltCheck.Value Then
            Exit Sub
        End If

        m_ThisRule.EavesBraceCSKBolt = EavesBraceCSKboltCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        EavesBraceCSKboltCheck.Focus()
    End Sub

    Private Sub EavesTieTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesTieTypeList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.EavesBraceType = EavesTieTypeList.stringKey Then
            Exit Sub
        End If

        ' This setting only matters while IsEavesBeam is true, because that is the only case in
        ' which the list is enabled.
        m_ThisRule.EavesBraceType = EavesTieTypeList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        EavesTieTypeList.Focus()
    End Sub

    Private Sub UnderPurlinCleatGapEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnderPurlinCleatGapEdit.ValueChanged
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.UnderPurlinCleatGap = UnderPurlinCleatGapEdit.DoubleValue Then
            Exit Sub
        End If

        ' Follows the same save, rebuild and refresh order as the other handlers.
        m_ThisRule.UnderPurlinCleatGap = UnderPurlinCleatGapEdit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        UnderPurlinCleatGapEdit.Focus()
    End Sub

    Private Sub EavesTieTypeTopList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesTieTypeTopList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.EavesBraceTopType = EavesTieTypeTopList.stringKey Then
            Exit Sub
        End If

        ' The list can only raise this event while it is enabled, meaning for a monopitch roof
        ' with a hot-rolled ridge.
        m_ThisRule.EavesBraceTopType = EavesTieTypeTopList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        EavesTieTypeTopList.Focus()
    End Sub

    Private Sub CladdingTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingTypeList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.CladdingType = CladdingTypeList.stringKey Then
            Exit Sub
        End If

        ' Follows the same save, rebuild and refresh order; afterwards focus goes back to the
        ' cladding list.
        m_ThisRule.CladdingType = CladdingTypeList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
        CladdingTypeList.Focus()
    End Sub
#End Region

End Class
