' Property page that binds a strut-system rule to form controls. Assigning CurrentRule loads the
' joint's data into the rule and copies StrutSystemType, four setting-out values and CladdingType
' into the controls. Each change handler writes the new value back to the rule, saves it to the
' joint and updates the driven construction. Every handler except the cladding one then redisplays
' the page. m_IsInitialising silences the handlers while the page fills its own controls.
' CurrentRule must be set before any handler runs, because every handler reads it.
Imports ASBaseLibrary

Public Class StrutSystemPage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' While True, change handlers return at once, so loading values into controls never writes
    ''' them back to the rule.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    '*******************************************************************
    ' Routine:	  CurrentRule
    '
    ' Description:    Used to assign the Rule instance to this page
    '*******************************************************************
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                ' *** Reset the window
                m_CurrentRule = Value
                ' A Nothing rule leaves the page untouched and skips the display update.
                If m_CurrentRule Is Nothing Then Exit Property
                m_IsInitialising = True

                ' Update the display
                UpdateThisFormDisplay()

                m_IsInitialising = False
            Catch ex As Exception
                Throw ex
            End Try
        End Set
        Get
            Return m_CurrentRule

        End Get
    End Property

    '*********************************************************************************
    ' Routine:    UpdateThisFormDisplay()
    '
    ' Description: Loads the Rule Object and connects the form controls to the Rule
    '*********************************************************************************
    Private Sub UpdateThisFormDisplay()
        Dim Params As System.Windows.Forms.CreateParams = CreateParams()
        Dim ControlForm As Form = Parent

        m_IsInitialising = True

        ' The joint's stored data is loaded into the rule first, so the controls show saved values
        ' rather than stale ones.
        CurrentRule.Joint.LoadData(CurrentRule)
        StrutSystemTypeList.stringKey = CurrentRule("StrutSystemType").Value
        SettingOut1Edit.DoubleValue = CurrentRule("SettingOut1").Value
        SettingOut2Edit.DoubleValue = CurrentRule("SettingOut2").Value
        SettingOut3Edit.DoubleValue = CurrentRule("SettingOut3").Value
        SettingOut4Edit.DoubleValue = CurrentRule("SettingOut4").Value
        ' Edits 3 and 4 start disabled. Only the UserDefined branch re-enables edit 3, so edit 4
        ' is never editable. Example: with UserDefined, edits 1–3 are enabled; with any other
        ' type, edits 1–4 are all disabled.
        SettingOut3Edit.Enabled = False
        SettingOut4Edit.Enabled = False
        CladdingRestraintList.stringKey = CurrentRule("CladdingType").Value
        If StrutSystemTypeList.stringKey = "UserDefined" Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
        End If

        m_IsInitialising = False
    End Sub

    Private Sub StrutSystemTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles StrutSystemTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        ' Reselecting the stored type does nothing, which avoids a needless save and rebuild.
        If StrutSystemTypeList.stringKey = CurrentRule("StrutSystemType").Value Then Exit Sub

        ' Order matters: the rule is changed, then saved to the joint, then the construction is
        ' rebuilt, then the page is redisplayed to match the new type's enabled state.
        CurrentRule("StrutSystemType").Value = StrutSystemTypeList.stringKey
        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateThisFormDisplay()
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        Try
            If m_IsInitialising Then Exit Sub
            ' All three editable offsets at zero is rejected. The catch below shows string 83555
            ' and redisplays the page, restoring the stored value. Example: with edits 2 and 3 at
            ' 0, typing 0 into edit 1 reverts it to its previous rule value.
            If SettingOut1Edit.DoubleValue = 0 AndAlso SettingOut2Edit.DoubleValue = 0 AndAlso SettingOut3Edit.DoubleValue = 0 Then
                Throw New Exception(GeneralHelpers.DatabaseUtilities.GetGUIString(83555))
            End If
            ' An unchanged value exits early, before any save or rebuild.
            If SettingOut1Edit.DoubleValue = CurrentRule("SettingOut1").Value Then Exit Sub

            CurrentRule("SettingOut1").Value = SettingOut1Edit.DoubleValue
            CurrentRule.Joint.SaveData(CurrentRule)
            CurrentRule.Joint.UpdateDrivenConstruction()
            UpdateThisFormDisplay()
            ' This clears any error mark on the control after a successful change.
            InvalidInputIndicator.SetError(sender, "")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
            UpdateThisFormDisplay()
            ' Focus goes back to the control that raised the error.
            sender.Focus()
        End Try
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        Try
            If m_IsInitialising Then Exit Sub
            If SettingOut1Edit.DoubleValue = 0 AndAlso SettingOut2Edit.DoubleValue = 0 AndAlso SettingOut3Edit.DoubleValue = 0 Then
                Throw New Exception(GeneralHelpers.DatabaseUtilities.GetGUIString(83555))
            End If
            If SettingOut2Edit.DoubleValue = CurrentRule("SettingOut2").Value Then Exit Sub

            CurrentRule("SettingOut2").Value = SettingOut2Edit.DoubleValue
            CurrentRule.Joint.SaveData(CurrentRule)
            CurrentRule.Joint.UpdateDrivenConstruction()
            UpdateThisFormDisplay()
            InvalidInputIndicator.SetError(sender, "")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
            UpdateThisFormDisplay()
            sender.Focus()
        End Try
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
        Try
            If m_IsInitialising Then Exit Sub
            If SettingOut1Edit.DoubleValue = 0 AndAlso SettingOut2Edit.DoubleValue = 0 AndAlso SettingOut3Edit.DoubleValue = 0 Then
                ' Focus is moved before the throw; the catch block refocuses the sender as well.
                SettingOut3Edit.Focus()
                Throw New Exception(GeneralHelpers.DatabaseUtilities.GetGUIString(83555))
            End If
            If SettingOut3Edit.DoubleValue = CurrentRule("SettingOut3").Value Then Exit Sub

            CurrentRule("SettingOut3").Value = SettingOut3Edit.DoubleValue
            CurrentRule.Joint.SaveData(CurrentRule)
            CurrentRule.Joint.UpdateDrivenConstruction()
            UpdateThisFormDisplay()
            InvalidInputIndicator.SetError(sender, "")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
            UpdateThisFormDisplay()
            sender.Focus()
        End Try
    End Sub

    Private Sub CladdingRestraintList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingRestraintList.SelChange
        If m_IsInitialising Then Exit Sub
        ' Unlike the other handlers, this one saves and rebuilds but does not redisplay the page.
        If CladdingRestraintList.stringKey = CurrentRule("CladdingType").Value Then Exit Sub

        CurrentRule("CladdingType").Value = CladdingRestraintList.stringKey
        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    Public Overrides Sub SetControlResourceStrings()
        ' The picture is chosen by resource id rather than by a file or image.
        StrutSystemPicture.Key = 20955
    End Sub
End Class
