' A property page that shows three check boxes for eaves hanger flags on its rule and writes each
' change back. Setting CurrentRule stores the rule, fills the controls through UpdateDisplay and
' puts a message icon beside the handing box. The three click handlers each save the rule to its
' joint, rebuild the driven construction and refresh the page. The shared m_IsInitialising flag
' keeps those handlers idle while UpdateDisplay sets values.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib


Public Class ZenreNiaSideEavesHangerPage
    Inherits ASBaseLibrary.ASPropertyPageBase
    ''' <summary>
    ''' True only while UpdateDisplay runs; Finally clears it even if loading throws.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As ZenreNiaSideRailAntiSagNew


    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value
            ' A null rule is still stored, but the refresh and icon setup are skipped because
            ' UpdateDisplay would dereference it.
            If m_ThisRule Is Nothing Then
                Return
            End If

            UpdateDisplay()

            ' The text's placeholder is filled with a carriage return, so the message shows on two
            ' lines.
            Dim s As String = DatabaseUtilities.GetGUIString(83591)
            'Change handing
            s = String.Format(s, Chr(13))

            Me.InvalidInputIndicator.SetIconAlignment(ChangeHandingCheck, ErrorIconAlignment.MiddleRight)
            Me.InvalidInputIndicator.SetError(ChangeHandingCheck, s)
            Me.InvalidInputIndicator.SetIconPadding(ChangeHandingCheck, 5)


        End Set
    End Property


    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Reloads the rule from its joint before the flags are read into the controls.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        EavesHangerStrutCheck.Value = m_ThisRule.EavesHangerStrut
        EavesBraceCleatCheck.Value = m_ThisRule.EavesBraceCleat
        ChangeHandingCheck.Value = m_ThisRule.EavesBraceCleatChangeHand

        ' The cleat box is enabled only when the strut is ticked, and handing only when both are;
        ' with strut off and cleat on, both stay disabled but keep their values.
        If EavesHangerStrutCheck.Value Then
            EavesBraceCleatCheck.Enabled = True
            If EavesBraceCleatCheck.Value Then
                ChangeHandingCheck.Enabled = True
            Else
                ChangeHandingCheck.Enabled = False
            End If
        Else
            EavesBraceCleatCheck.Enabled = False
            ChangeHandingCheck.Enabled = False
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub EavesHangerStrutCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        EavesHangerStrutCheck.ClickEvent
        If m_IsInitialising Then Return
        ' A click that leaves the flag unchanged causes no save or rebuild.
        If m_ThisRule.EavesHangerStrut = EavesHangerStrutCheck.Value Then Return
        m_ThisRule.EavesHangerStrut = EavesHangerStrutCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub



    Private Sub EavesBraceCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        EavesBraceCleatCheck.ClickEvent
        If m_IsInitialising Then Return
        If m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value Then Return
        ' Unticking the cleat keeps the stored handing flag; the refresh only disables its box.
        m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub


    Private Sub ChangeHandingCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        ChangeHandingCheck.ClickEvent
        If m_IsInitialising Then Return
        If m_ThisRule.EavesBraceCleatChangeHand = ChangeHandingCheck.Value Then Return
        m_ThisRule.EavesBraceCleatChangeHand = ChangeHandingCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub

End Class
