' Shows the restraint settings of a roof anti-sag rule and writes user edits back to it. Setting
' CurrentRule stores the rule and a typed view of it, then UpdateDisplay loads the joint data and
' copies each rule value into its control. It also enables or disables controls from the roof
' system type, roof condition, cladding type, slope and cleat counts. Each change handler ignores
' changes made while the display is being filled and values equal to the stored one. Otherwise it
' stores the new value, saves the joint, updates driven construction and refreshes the display.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Public Class ZenreNiaRestraintSystemPage
    Inherits ASPropertyPageBase

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' True while UpdateDisplay runs, so the handlers that fire when it assigns control values do
    ''' not treat those assignments as user edits and save them back.
    ''' </summary>
    Private m_IsInitialising As Boolean = False


    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                m_CurrentRule = Value
                ' Same object as m_CurrentRule seen as ZenreNiaRoofAntiSag; a rule of any other
                ' type fails this conversion.
                m_ThisRule = m_CurrentRule

                ' A null rule leaves the controls untouched, since UpdateDisplay would fail on
                ' CurrentRule.Joint.
                If Not m_CurrentRule Is Nothing Then UpdateDisplay()

            Catch ex As Exception
                Throw ex
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Handlers read and write fields through this view but save through CurrentRule.Joint, so both
    ''' must refer to the same rule object.
    ''' </summary>
    Private m_ThisRule As ZenreNiaRoofAntiSag

    Public Overrides Sub UpdateDisplay()

        ' The Finally block clears this flag even if loading or an assignment throws, so the
        ' handlers are not left muted.
        m_IsInitialising = True
        Try

        ' Loads joint data into the rule before its fields are read, so the controls reflect any
        ' earlier construction update.
        CurrentRule.Joint.LoadData(CurrentRule)

        ' These lists start enabled and the tests below can only disable them, with later tests
        ' overriding earlier ones.
        RestraintSagBarTypeList.Enabled = True
        SystemCladdingTypeList.Enabled = True

        RestraintTypeList.stringKey = m_ThisRule.RoofSystemType

        SystemSettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SystemSettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SystemSettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3

        SystemRoofConditionList.stringKey = m_ThisRule.RoofCondition

        RestraintSagBarTypeList.stringKey = m_ThisRule.SagbarType
        SystemCladdingTypeList.stringKey = m_ThisRule.CladdingType


        ' Only the "UserDefined" system type unlocks setting-out 1 and 2 for editing.
        If (RestraintTypeList.stringKey = "UserDefined") Then
            SystemSettingOut1Edit.Enabled = True
            SystemSettingOut2Edit.Enabled = True
        Else
            SystemSettingOut1Edit.Enabled = False
            SystemSettingOut2Edit.Enabled = False
            SystemSettingOut3Edit.Enabled = False
        End If

        ' The sag bar list stays enabled only for a Standard roof with Restrained cladding. For
        ' example, Standard with any other cladding key, or a MonoPitch roof, disables it.
        If (SystemRoofConditionList.stringKey = "Standard") Then
            If (SystemCladdingTypeList.stringKey = "Restrained") Then
                RestraintSagBarTypeList.Enabled = True
            Else
                RestraintSagBarTypeList.Enabled = False
            End If
        Else
            RestraintSagBarTypeList.Enabled = False
        End If

        ' Any lower or upper Eb cleat locks the restraint type and all three setting-out edits,
        ' overriding the UserDefined branch above.
        If (m_ThisRule.NumberOfLowerEbCleats > 0) OrElse _
            (m_ThisRule.NumberOfUpperEbCleats > 0) Then
            RestraintTypeList.Enabled = False
            SystemSettingOut1Edit.Enabled = False
            SystemSettingOut2Edit.Enabled = False
            SystemSettingOut3Edit.Enabled = False
        Else
            RestraintTypeList.Enabled = True
        End If


        ' Tiled roofs lock the cladding list. MonoPitch and Standard roofs lock it only when the
        ' slope exceeds 25, so a slope of 30 disables it and a slope of 25 leaves it enabled.
        If (SystemRoofConditionList.stringKey = "Tiled") Then
            SystemCladdingTypeList.Enabled = False
        ElseIf ((SystemRoofConditionList.stringKey = "MonoPitch") OrElse (SystemRoofConditionList.stringKey = "Standard")) Then
            If (m_ThisRule.RoofSlope > 25) Then
                SystemCladdingTypeList.Enabled = False
            Else
                SystemCladdingTypeList.Enabled = True
            End If
        Else
            SystemCladdingTypeList.Enabled = True
        End If

        ' This test runs last so a steep roof wins: a slope of 26 disables both lists even for a
        ' Standard, Restrained roof.
        If (m_ThisRule.RoofSlope > 25) Then
            RestraintSagBarTypeList.Enabled = False
            SystemCladdingTypeList.Enabled = False
        End If

        Finally
            m_IsInitialising = False
        End Try

    End Sub


    Private Sub RestraintTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles RestraintTypeList.SelChange
        ' This skips events raised by UpdateDisplay's own assignments, and the next line skips
        ' unchanged values, so saving and rebuilding happen only on a real user change.
        If m_IsInitialising = True Then Exit Sub
        If RestraintTypeList.stringKey = m_ThisRule.RoofSystemType Then Exit Sub

        m_ThisRule.RoofSystemType = RestraintTypeList.stringKey

        ' The rule is saved through the joint before driven construction is updated. The display
        ' is then redrawn, since the new value can change which controls are enabled.
        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub

    Private Sub SystemSettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles SystemSettingOut1Edit.ValueChanged
        If m_IsInitialising = True Then Exit Sub
        ' This is an exact Double comparison, so re-entering the stored value causes no save.
        If m_ThisRule.SettingOut1 = SystemSettingOut1Edit.DoubleValue Then Exit Sub

        m_ThisRule.SettingOut1 = SystemSettingOut1Edit.DoubleValue

        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub

    Private Sub SystemSettingOut2Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemSettingOut2Edit.ValueChanged
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.SettingOut2 = SystemSettingOut2Edit.DoubleValue Then Exit Sub

        m_ThisRule.SettingOut2 = SystemSettingOut2Edit.DoubleValue

        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub

    Private Sub SystemSettingOut3Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemSettingOut3Edit.ValueChanged
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.SettingOut3 = SystemSettingOut3Edit.DoubleValue Then Exit Sub

        m_ThisRule.SettingOut3 = SystemSettingOut3Edit.DoubleValue

        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub

    Private Sub SystemRoofConditionList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemRoofConditionList.SelChange
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.RoofCondition = SystemRoofConditionList.stringKey Then Exit Sub

        ' A new roof condition can change whether the cladding and sag bar lists are enabled,
        ' which the closing UpdateDisplay applies.
        m_ThisRule.RoofCondition = SystemRoofConditionList.stringKey

        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub


    Private Sub RestraintSagBarTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles RestraintSagBarTypeList.SelChange
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.SagbarType = RestraintSagBarTypeList.stringKey Then Exit Sub

        m_ThisRule.SagbarType = RestraintSagBarTypeList.stringKey

        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub


    Private Sub SystemCladdingTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles SystemCladdingTypeList.SelChange
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.CladdingType = SystemCladdingTypeList.stringKey Then Exit Sub

        ' On a Standard roof the cladding choice decides whether the sag bar list is enabled after
        ' the refresh.
        m_ThisRule.CladdingType = SystemCladdingTypeList.stringKey

        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub

End Class
