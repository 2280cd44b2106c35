' A property page that shows a roof restraint rule's stored values in its controls and writes user
' edits back to that rule. Assigning CurrentRule loads the joint's data into the rule, fills the
' controls with UpdateThisPageDisplay, then sets the stagger position and valley enablement with
' UpdateDisplay. Each change handler returns early while m_IsInitialising is set and when the
' value is unchanged. Otherwise it stores the new value, saves the rule through its joint and asks
' the joint to update driven construction. The flag is raised around every programmatic fill so
' that control events fired by the fill do not write back into the rule.
Option Strict Off
Option Explicit On
Imports AstSTEELAUTOMATIONLib
Public Class MineliaRoofRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase
    '==========================================================================

    ' Dialog variables

    '==========================================================================


    Private m_IsInitialising As Boolean

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    '==========================================================================

    ' Class Methods

    '==========================================================================

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Set(ByVal NewRule As ASBaseLibrary.ASRuleBase)
            ' Any exception while loading the page is shown to the user in a message box and is
            ' not passed on to the caller.
            Try

                ' Save the reference
                m_CurrentRule = NewRule

                ' A Nothing rule is still stored and returned by Get, but the controls keep
                ' whatever they showed before.
                If m_CurrentRule Is Nothing Then Exit Property

                ' Now update the display

                UpdateThisPageDisplay()

                ' This runs second because it reads RoofConditionList, which UpdateThisPageDisplay
                ' has just set from the rule.
                UpdateDisplay()

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End Set
        Get
            Return m_CurrentRule

        End Get
    End Property
    ' Update the dialog display

    Private Sub UpdateThisPageDisplay()

        m_IsInitialising = True

        ' Loads the joint's stored data into the rule first, so the Values read below reflect it.
        m_CurrentRule.Joint.LoadData(m_CurrentRule)

        RestraintSystemTypeList.stringKey = m_CurrentRule.Values("RoofSystemType").Value

        SettingOut1Edit.DoubleValue = m_CurrentRule.Values("SettingOut1").Value

        SettingOut2Edit.DoubleValue = m_CurrentRule.Values("SettingOut2").Value

        SettingOut3Edit.DoubleValue = m_CurrentRule.Values("SettingOut3").Value

        ' SettingOut3 is display-only on this page; no path here enables it, whatever the system
        ' type.
        SettingOut3Edit.Enabled = False

        RoofConditionList.stringKey = m_CurrentRule.Values("RoofCondition").Value

        ' ValleyCondition is held as 1 or 0; any value other than 1 leaves the box unchecked.
        If m_CurrentRule.Values("ValleyCondition").Value = 1 Then

            ValleyConditionCheck.Value = True

        Else

            ValleyConditionCheck.Value = False

        End If

        CladdingTypeTypeList.stringKey = m_CurrentRule.Values("CladdingType").Value

        ' Only the "UserDefined" system type lets the user type setting-out distances. Every other
        ' type shows the stored values read-only.
        If RestraintSystemTypeList.stringKey = "UserDefined" Then

            SettingOut1Edit.Enabled = True

            SettingOut2Edit.Enabled = True

        Else

            SettingOut1Edit.Enabled = False

            SettingOut2Edit.Enabled = False

            SettingOut3Edit.Enabled = False

        End If

        m_IsInitialising = False

    End Sub

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        Try

        RestraintStaggerPositionList.stringKey = m_CurrentRule.Values("RestraintStaggerPosition").Value

        ' The valley check is only editable for "Standard" and "MonoPitch" roofs. For other keys
        ' it is disabled but keeps its value.
        If RoofConditionList.stringKey = "Standard" OrElse RoofConditionList.stringKey = "MonoPitch" Then

            ValleyConditionCheck.Enabled = True

        Else

            ValleyConditionCheck.Enabled = False

        End If


        Finally
            ' Finally clears the flag even when a value lookup throws, so later user edits are not
            ' ignored.
            m_IsInitialising = False
        End Try

    End Sub

    Private Sub RestraintSystemTypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestraintSystemTypeList.SelChange
        If m_IsInitialising Then Exit Sub

        ' Skipping an unchanged key avoids a needless save and rebuild of driven construction.
        If m_CurrentRule.Values("RoofSystemType").Value = RestraintSystemTypeList.stringKey Then Exit Sub

        m_CurrentRule.Values("RoofSystemType").Value = RestraintSystemTypeList.stringKey

        m_CurrentRule.Joint.SaveData(m_CurrentRule)

        ' The page is refreshed here because the new system type decides which setting-out edits
        ' are enabled.
        UpdateThisPageDisplay()

        m_CurrentRule.Joint.UpdateDrivenConstruction()

    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        If m_IsInitialising Then Exit Sub

        ' With Option Strict Off the stored value is compared late-bound. For example, a stored
        ' 150 and an edit showing 150 are equal, so nothing is saved.
        If m_CurrentRule.Values("SettingOut1").Value = SettingOut1Edit.DoubleValue Then Exit Sub

        m_CurrentRule.Values("SettingOut1").Value = SettingOut1Edit.DoubleValue

        m_CurrentRule.Joint.SaveData(m_CurrentRule)

        m_CurrentRule.Joint.UpdateDrivenConstruction()

        ' Refreshing after the rebuild makes the controls show the values LoadData reads back from
        ' the joint.
        UpdateThisPageDisplay()

    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        If m_IsInitialising Then Exit Sub

        If m_CurrentRule.Values("SettingOut2").Value = SettingOut2Edit.DoubleValue Then Exit Sub

        m_CurrentRule.Values("SettingOut2").Value = SettingOut2Edit.DoubleValue

        m_CurrentRule.Joint.SaveData(m_CurrentRule)

        m_CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateThisPageDisplay()

    End Sub

    Private Sub RestraintTypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CladdingTypeTypeList.SelChange
        If m_IsInitialising Then Exit Sub

        If m_CurrentRule.Values("CladdingType").Value = CladdingTypeTypeList.stringKey Then Exit Sub

        m_CurrentRule.Values("CladdingType").Value = CladdingTypeTypeList.stringKey

        m_CurrentRule.Joint.SaveData(m_CurrentRule)

        m_CurrentRule.Joint.UpdateDrivenConstruction()

        UpdateThisPageDisplay()

    End Sub

    Private Sub SagBarStaggerPositionList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestraintStaggerPositionList.SelChange
        If m_IsInitialising Then Exit Sub

        If m_CurrentRule.Values("RestraintStaggerPosition").Value = RestraintStaggerPositionList.stringKey Then Exit Sub

        m_CurrentRule.Values("RestraintStaggerPosition").Value = RestraintStaggerPositionList.stringKey

        m_CurrentRule.Joint.SaveData(m_CurrentRule)

        m_CurrentRule.Joint.UpdateDrivenConstruction()

    End Sub


    Private Sub RoofConditionList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoofConditionList.SelChange
        If m_IsInitialising Then Exit Sub

        If m_CurrentRule.Values("RoofCondition").Value = RoofConditionList.stringKey Then Exit Sub

        m_CurrentRule.Values("RoofCondition").Value = RoofConditionList.stringKey

        m_CurrentRule.Joint.SaveData(m_CurrentRule)

        m_CurrentRule.Joint.UpdateDrivenConstruction()

    End Sub

    Private Sub ValleyConditionCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ValleyConditionCheck.ClickEvent


        If m_IsInitialising Then Exit Sub

        ' These two guards exit when the box already matches the stored flag. For example, stored
        ' 0 with the box now ticked passes both guards, and the code below writes 1.
        If m_CurrentRule.Values("ValleyCondition").Value = 1 AndAlso ValleyConditionCheck.Value = True Then Exit Sub
        If m_CurrentRule.Values("ValleyCondition").Value = 0 AndAlso ValleyConditionCheck.Value = False Then Exit Sub

        If ValleyConditionCheck.Value = True Then

            m_CurrentRule.Values("ValleyCondition").Value = 1

        ElseIf ValleyConditionCheck.Value = False Then

            m_CurrentRule.Values("ValleyCondition").Value = 0

        End If

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub
    Public Overloads Overrides Sub SetControlResourceStrings()

        ' Assigns the page's picture by resource key.
        RestraintSystemPicture.Key = 20971

    End Sub
End Class
