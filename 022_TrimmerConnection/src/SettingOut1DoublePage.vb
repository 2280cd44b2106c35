' Shows the end setout, clearance, end distance, bolt and cleat settings of a
' TrimmerConnectionDouble rule and writes user edits back to it. Assigning CurrentRule stores the
' rule and calls UpdateDisplay, which reloads the rule from its joint, fills the controls and
' works out which controls are enabled. Each control handler copies its control's value into the
' rule, saves the rule to the joint with SaveData, and then calls UpdateDrivenConstruction.
' Exceptions from these steps are caught and reported against the control through
' InvalidInputIndicator instead of being passed on.
Imports ASBaseLibrary
Public Class SettingOut1DoublePage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay runs. The Finally block resets it, so an exception there
    ''' cannot leave it set. Only the swap-cleat handler reads it.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' The rule being edited. Every handler dereferences it without a check, so CurrentRule must be
    ''' set to a non-null rule before any control event fires.
    ''' </summary>
    Private m_ThisRule As TrimmerConnectionDouble


    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_ThisRule = Value
            ' A null rule is stored, but UpdateDisplay is skipped because it dereferences the
            ' rule.
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property


    ''' <summary>
    ''' Calls LoadData before reading any field, so the controls show the joint's current data.
    ''' Several blocks assign the same control property, and the last assignment wins, so the order
    ''' of the blocks decides the final state.
    ''' </summary>
    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try

        'load rule data into the jointr
        m_ThisRule.Joint.LoadData(m_ThisRule)


        'Initialise each control with its corresponding value from the jointr

        Sec1EndSetoutList.stringKey = m_ThisRule.SecEndSetout1

        Clearance1Text.DoubleValue = m_ThisRule.Clearance1
        EndDistance1Text.DoubleValue = m_ThisRule.EndDistance1

        SwapCleatCheck.Value = m_ThisRule.SwapCleatSide

        UseCSK1Check.Value = m_ThisRule.UseCSKBoltSec

        If m_ThisRule.UseCSKBoltSec = True Then
            UseCSK1Check.Value = True
        Else
            UseCSK1Check.Value = False
        End If

        If m_ThisRule.UseRCR = True Then
            UseRCR_Check.Value = True
        Else
            UseRCR_Check.Value = False
        End If

        If m_ThisRule.BoltInvertMain1 = True Then
            BoltInvertMainCheck.Value = True
        Else
            BoltInvertMainCheck.Value = False
        End If

        If m_ThisRule.BoltInvertSec1 = True Then
            BoltInvertSec1Check.Value = True
        Else
            BoltInvertSec1Check.Value = False
        End If
        ' This runs after the UseCSKBoltSec assignments above, so the checkbox ends up showing
        ' UseCSKBoltSec2. The click handler always sets both flags together.
        If m_ThisRule.UseCSKBoltSec2 = True Then
            UseCSK1Check.Value = True
        Else
            UseCSK1Check.Value = False
        End If

        If m_ThisRule.WCPExist1 Then
            Sec1EndSetoutList.Enabled = False
        Else
            Sec1EndSetoutList.Enabled = True
        End If

        ' The setout key decides which numeric box can be edited. Enddiststd disables both boxes,
        ' Clearance enables only the clearance box, and EnddistNonStd enables only the
        ' end-distance box. Any other key leaves both boxes as they were.
        If m_ThisRule.SecEndSetout1 = "Enddiststd" Then
            Clearance1Text.Enabled = False
            EndDistance1Text.Enabled = False
        End If

        If m_ThisRule.SecEndSetout1 = "Clearance" Then
            Clearance1Text.Enabled = True
            EndDistance1Text.Enabled = False
        End If

        If m_ThisRule.SecEndSetout1 = "EnddistNonStd" Then
            Clearance1Text.Enabled = False
            EndDistance1Text.Enabled = True
        End If

        If m_ThisRule.WCPExist1 Then
            UseCSK1Check.Enabled = False
        Else
            UseCSK1Check.Enabled = True
        End If

        ' Enabled only when both TalvedexExist and StandardCleat are set.
        If m_ThisRule.TalvedexExist = True AndAlso m_ThisRule.StandardCleat = True Then
            UseRCR_Check.Enabled = True
        Else
            UseRCR_Check.Enabled = False
        End If

        ' The WCPExist1 block that follows overwrites the enabled state set here, and
        ' SwapCleatSide can afterwards only switch it off. For example, WCPExist1 False, UseRCR
        ' True and SwapCleatSide False leave the box enabled.
        If m_ThisRule.UseRCR Then
            UseCSK1Check.Enabled = False
        Else
            UseCSK1Check.Enabled = True
        End If

        If m_ThisRule.WCPExist1 = True Then
            UseCSK1Check.Enabled = False
        Else
            UseCSK1Check.Enabled = True
        End If

        ' A countersunk secondary bolt disables the secondary invert option.
        If m_ThisRule.UseCSKBoltSec = True Then
            BoltInvertSec1Check.Enabled = False
        Else
            BoltInvertSec1Check.Enabled = True
        End If
        If m_ThisRule.SwapCleatSide Then
            UseCSK1Check.Enabled = False
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub


    Private Sub Sec1EndSetoutList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sec1EndSetoutList.SelChange
        Try

            ' Each handler stores the value, saves the rule into the joint, and only then calls
            ' UpdateDrivenConstruction, so the rebuild runs after the joint holds the new value.
            m_ThisRule.SecEndSetout1 = Sec1EndSetoutList.stringKey

            'Save data in the jointr
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()


            ' On success the control gets an empty message. On failure it gets the exception text,
            ' and the exception is not rethrown.
            InvalidInputIndicator.SetError(Sec1EndSetoutList, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Sec1EndSetoutList, ex.Message)
        End Try

    End Sub

    Private Sub Clearance1Text_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clearance1Text.ValueChanged
        Try


            m_ThisRule.Clearance1 = Clearance1Text.DoubleValue

            'Save data in the jointr
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(Clearance1Text, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Clearance1Text, ex.Message)
        End Try
    End Sub

    Private Sub EndDistance1Text_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndDistance1Text.ValueChanged
        Try

            m_ThisRule.EndDistance1 = EndDistance1Text.DoubleValue

            'Save data in the jointr
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(EndDistance1Text, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(EndDistance1Text, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The single checkbox sets both countersunk flags to the same value.
    ''' </summary>
    Private Sub UseCSK1Check_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCSK1Check.ClickEvent
        Try

            If UseCSK1Check.Value = True Then
                m_ThisRule.UseCSKBoltSec = True
                m_ThisRule.UseCSKBoltSec2 = True
            Else
                m_ThisRule.UseCSKBoltSec = False
                m_ThisRule.UseCSKBoltSec2 = False
            End If

            'Save data in the jointr
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(UseCSK1Check, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(UseCSK1Check, ex.Message)
        End Try
    End Sub

    Private Sub UseRCR_Check_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseRCR_Check.ClickEvent
        Try

            ' The rule flag simply mirrors the checkbox state. This handler does not recompute
            ' which controls are enabled.
            If UseRCR_Check.Value = True Then
                m_ThisRule.UseRCR = True
            Else
                m_ThisRule.UseRCR = False
            End If

            'Save data in the jointr
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(UseRCR_Check, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(UseRCR_Check, ex.Message)
        End Try
    End Sub

    Private Sub BoltInvertMainCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoltInvertMainCheck.ClickEvent
        Try

            ' Copies the main-member invert checkbox into the rule before saving.
            If BoltInvertMainCheck.Value = True Then
                m_ThisRule.BoltInvertMain1 = True
            Else
                m_ThisRule.BoltInvertMain1 = False
            End If

            'Save data in the jointr
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(BoltInvertMainCheck, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(BoltInvertMainCheck, ex.Message)
        End Try
    End Sub

    Private Sub BoltInvertSec1Check_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoltInvertSec1Check.ClickEvent
        Try

            ' Copies the secondary invert checkbox into the rule before saving.
            If BoltInvertSec1Check.Value = True Then
                m_ThisRule.BoltInvertSec1 = True
            Else
                m_ThisRule.BoltInvertSec1 = False
            End If

            'Save data in the jointr
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(BoltInvertSec1Check, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(BoltInvertSec1Check, ex.Message)
        End Try
    End Sub

    Private Sub SwapCleatCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwapCleatCheck.ClickEvent
        ' UpdateDisplay sets SwapCleatCheck.Value. This guard makes any ClickEvent raised while it
        ' runs return at once, including during the UpdateDisplay call made below.
        If m_IsInitialising Then Exit Sub

        ' Skips the save and the rebuild when the rule already holds the checkbox value.
        If m_ThisRule.SwapCleatSide = SwapCleatCheck.Value Then Exit Sub

        ' The rule is updated outside the Try, so it keeps the new value even if the save or
        ' rebuild fails.
        m_ThisRule.SwapCleatSide = SwapCleatCheck.Value

        Try
            'Save data in the jointr
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            ' Unlike the other handlers, this one redisplays the page. That reloads through
            ' LoadData and recomputes the enabled states, since SwapCleatSide decides whether
            ' UseCSK1Check can be enabled.
            UpdateDisplay()

            InvalidInputIndicator.SetError(SwapCleatCheck, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(SwapCleatCheck, ex.Message)
        End Try

    End Sub

End Class
