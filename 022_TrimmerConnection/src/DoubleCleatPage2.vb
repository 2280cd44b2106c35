''' <summary>
''' Property page that shows and edits the second-cleat settings of a TrimmerConnectionDouble rule:
''' profile class and size, the swap-orientation flag and the secondary back mark. Setting
''' CurrentRule stores the rule, registers the accepted angle profile classes on the profile list,
''' then calls UpdateDisplay, which reloads the rule from its joint and copies its values into the
''' controls. Each control handler writes its value back to the rule, saves it through the joint,
''' rebuilds driven construction and redisplays. The m_IsInitialising flag, set only while
''' UpdateDisplay runs, keeps these handlers from writing back values that the display itself is
''' loading.
''' </summary>
Public Class DoubleCleatPage2
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' True only inside UpdateDisplay; each change handler exits early while it is set, so loading
    ''' the controls never triggers a save and rebuild.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TrimmerConnectionDouble
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)

            ' The value is assigned before the null check, so a Nothing rule still replaces the
            ' previous one but skips the profile setup and display.
            m_ThisRule = Value

            If m_ThisRule Is Nothing Then Return

            '****Set default accepted profile******
            CleatProfileList.AppendAcceptedClass("Angle_eq BS EN10210-2 1990")
            CleatProfileList.AppendAcceptedClass("Angle_uneq BS EN10210-2 1990")
            CleatProfileList.AppendAcceptedClass("Advance UKA Equal")
            CleatProfileList.AppendAcceptedClass("Advance UKA Unequal")
            CleatProfileList.AppendAcceptedClass("INDIAN IS Equal Angle")
            CleatProfileList.AppendAcceptedClass("INDIAN IS Unequal Angle")
            CleatProfileList.AppendAcceptedClass("INDIAN IS Bulb Angle")
            CleatProfileList.AppendAcceptedClass("Angle_eq nach DIN")
            CleatProfileList.AppendAcceptedClass("WINKEL_eq_KALT nach Voest")
            CleatProfileList.AppendAcceptedClass("Angle_uneq nach DIN")
            CleatProfileList.AppendAcceptedClass("WINKEL_uneq_KALT nach Voest")
            CleatProfileList.AppendAcceptedClass("AS-NZS Angle - CF")
            CleatProfileList.AppendAcceptedClass("AS-NZS Equal Angle")
            CleatProfileList.AppendAcceptedClass("AS-NZS Unequal Angle")
            CleatProfileList.AppendAcceptedClass("ICHA CA")
            CleatProfileList.AppendAcceptedClass("ICHA Rolled L")
            CleatProfileList.AppendAcceptedClass("China Angle eq")
            CleatProfileList.AppendAcceptedClass("China Angle uneq")
            CleatProfileList.AppendAcceptedClass("JIS_Angle_eq")
            CleatProfileList.AppendAcceptedClass("JIS_Angle_uneq")
            CleatProfileList.AppendAcceptedClass("Korea Angles")
            CleatProfileList.AppendAcceptedClass("Korea Unequal Angle")
            CleatProfileList.AppendAcceptedClass("L equal Rom")
            CleatProfileList.AppendAcceptedClass("IMCA Angle Equal")
            CleatProfileList.AppendAcceptedClass("IMCA Angle Unequal")
            CleatProfileList.AppendAcceptedClass("Lnr wg PN")
            CleatProfileList.AppendAcceptedClass("Lr wg PN")
            CleatProfileList.AppendAcceptedClass("RUS_L8509-93")
            CleatProfileList.AppendAcceptedClass("RUS_L8510-86")
            CleatProfileList.AppendAcceptedClass("SA_Angle_equal")
            CleatProfileList.AppendAcceptedClass("SA_Angle_unequal")
            CleatProfileList.AppendAcceptedClass("AISC Angle equal")
            CleatProfileList.AppendAcceptedClass("AISC Angle unequal")
            CleatProfileList.AppendAcceptedClass("CISC Angle equal")
            CleatProfileList.AppendAcceptedClass("CISC Angle unequal")

            UpdateDisplay()

        End Set
    End Property
    Public Overrides Sub UpdateDisplay()
        ' The Finally block clears the flag even if loading throws, so the handlers are not left
        ' disabled.
        m_IsInitialising = True
        Try
        ' The rule is refreshed from its joint first, so the controls show saved data rather than
        ' stale rule fields.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        CleatProfileList.CurrentClass = m_ThisRule.TrimmerCleatClass2
        CleatProfileList.CurrentSection = m_ThisRule.TrimmerCleatSize2
        SwapCleatOrientCheck.Value = m_ThisRule.SwapCleatOrient2
        BackMarkSecondaryText.DoubleValue = m_ThisRule.BackMarkSecondary2

        ' A standard cleat locks all three controls; otherwise the profile and back mark are
        ' editable, and swap orientation is enabled only when IsEqualAngle2 is false.
        If m_ThisRule.StandardCleat = True Then
            CleatProfileList.Enabled = False
            SwapCleatOrientCheck.Enabled = False
            BackMarkSecondaryText.Enabled = False
        Else
            CleatProfileList.Enabled = True
            BackMarkSecondaryText.Enabled = True
            If m_ThisRule.IsEqualAngle2 Then
                SwapCleatOrientCheck.Enabled = False
            Else
                SwapCleatOrientCheck.Enabled = True
            End If
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub CleatProfileList_ProfileChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CleatProfileList.ProfileChanged
        ' The change came from UpdateDisplay loading the list, not from the user.
        If m_IsInitialising = True Then Exit Sub
        m_ThisRule.TrimmerCleatClass2 = CleatProfileList.CurrentClass
        m_ThisRule.TrimmerCleatSize2 = CleatProfileList.CurrentSection
        ' Save first so UpdateDrivenConstruction builds from the new profile, then redisplay so
        ' flags such as IsEqualAngle2 reflect the newly chosen section.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SwapCleatOrientCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwapCleatOrientCheck.ClickEvent
        If m_IsInitialising = True Then Exit Sub
        ' An unchanged value returns early, avoiding a needless save and rebuild.
        If m_ThisRule.SwapCleatOrient2 = SwapCleatOrientCheck.Value Then Exit Sub
        m_ThisRule.SwapCleatOrient2 = SwapCleatOrientCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
    Private Sub BackMarkSecondaryText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackMarkSecondaryText.ValueChanged
        If m_IsInitialising = True Then Exit Sub
        ' Exact Double comparison: only a bit-identical value skips the save, so any other
        ' difference, however small, triggers a rebuild.
        If m_ThisRule.BackMarkSecondary2 = BackMarkSecondaryText.DoubleValue Then Exit Sub
        m_ThisRule.BackMarkSecondary2 = BackMarkSecondaryText.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
End Class
