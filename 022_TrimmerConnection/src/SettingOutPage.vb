''' <summary>
''' Property page that shows a TrimmerConnection rule's setting-out options and writes each user
''' edit back to that rule. Assigning CurrentRule stores the rule and calls UpdateDisplay, which
''' loads the joint's data, copies the rule's values into the controls and enables or disables them
''' from the rule's flags and CleatMatch. Each control handler copies its value into the rule, saves
''' the rule through its Joint, calls UpdateDrivenConstruction and then resets or sets the error on
''' that control. Only the swap-cleat handler redraws the page afterwards, and it uses
''' m_IsInitialising to ignore clicks raised while UpdateDisplay runs.
''' </summary>
Public Class SettingOutPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay fills the controls, so the swap-cleat handler can ignore a
    ''' click event raised during that fill.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' Rule being edited; it is Nothing until CurrentRule is set, and every handler dereferences it
    ''' without a check.
    ''' </summary>
    Private m_ThisRule As TrimmerConnection

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            ' CType throws if the value is not a TrimmerConnection; a Nothing value is stored and
            ' the display is left as it was.
            m_ThisRule = CType(Value, TrimmerConnection)

            If m_ThisRule Is Nothing Then
                Exit Property
            End If

            UpdateDisplay()

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Joint.LoadData runs with the rule before any value is read, so the controls show the
        ' state after that load rather than what the page last wrote.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        SecEndSetoutList.stringKey = m_ThisRule.SecEndSetout
        ClearanceText.DoubleValue = m_ThisRule.Clearance
        EndDistanceText.DoubleValue = m_ThisRule.EndDistance
        UseCSKMainCheck.Value = m_ThisRule.UseCSKBoltMain
        UseCSKSecCheck.Value = m_ThisRule.UseCSKBoltSec
        UseRCR_Check.Value = m_ThisRule.UseRCR
        BoltInvertMain_Check.Value = m_ThisRule.BoltInvertMain
        BoltInvertSec_Check.Value = m_ThisRule.BoltInvertSec
        SwapCleatCheck.Value = m_ThisRule.SwapCleatSide
        ' When WCPExist is True the setout list is disabled, and the non-standard and clearance
        ' branches below then skip, leaving both text boxes in their earlier enabled state.
        If m_ThisRule.WCPExist = True Then
            SecEndSetoutList.Enabled = False
        Else
            SecEndSetoutList.Enabled = True
        End If
        ' "Enddiststd" disables both text boxes whatever the list's state. For example,
        ' SecEndSetout "Clearance" with WCPExist False enables ClearanceText and disables
        ' EndDistanceText.
        If m_ThisRule.SecEndSetout = "Enddiststd" Then
            EndDistanceText.Enabled = False
            ClearanceText.Enabled = False
        End If
        If SecEndSetoutList.Enabled = True And m_ThisRule.SecEndSetout = "EnddistNonStd" Then
            ClearanceText.Enabled = False
            EndDistanceText.Enabled = True
        End If
        If SecEndSetoutList.Enabled = True And m_ThisRule.SecEndSetout = "Clearance" Then
            ClearanceText.Enabled = True
            EndDistanceText.Enabled = False
        End If
        If CleatMatch.CskMainExist = True Then
            UseCSKMainCheck.Enabled = True
        Else
            UseCSKMainCheck.Enabled = False
        End If
        ' Four conditions can disable the secondary countersunk box: CskSecExist False,
        ' SwapCleatSide True, UseRCR True or WCPExist True. The later checks only ever disable it,
        ' so any one of them wins.
        If CleatMatch.CskSecExist = True Then
            If m_ThisRule.SwapCleatSide = True Then
                UseCSKSecCheck.Enabled = False
            Else
                UseCSKSecCheck.Enabled = True
            End If
        Else
            UseCSKSecCheck.Enabled = False
        End If
        ' RCR is offered only when both TalvedexExist and StandardCleat are True.
        If m_ThisRule.TalvedexExist = True And m_ThisRule.StandardCleat = True Then
            UseRCR_Check.Enabled = True
        Else
            UseRCR_Check.Enabled = False
        End If
        If m_ThisRule.UseRCR = True Then
            UseCSKSecCheck.Enabled = False
        End If
        If m_ThisRule.WCPExist = True Then
            UseCSKSecCheck.Enabled = False
        End If
        ' A countersunk bolt on a side disables that side's invert option, e.g. UseCSKBoltMain
        ' True disables BoltInvertMain_Check.
        If m_ThisRule.UseCSKBoltMain = True Then
            BoltInvertMain_Check.Enabled = False
        Else
            BoltInvertMain_Check.Enabled = True
        End If
        If m_ThisRule.UseCSKBoltSec = True Then
            BoltInvertSec_Check.Enabled = False
        Else
            BoltInvertSec_Check.Enabled = True
        End If

        Finally
            ' The Finally block resets the flag even if LoadData or a control assignment throws,
            ' so later swap-cleat clicks are not silently ignored.
            m_IsInitialising = False
        End Try

    End Sub

    Private Sub SecEndSetoutList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecEndSetoutList.SelChange
        Try
            ' The selected key is written to the rule unchanged; if the assignment, save or
            ' rebuild throws, the message is shown against the list instead of propagating.
            m_ThisRule.SecEndSetout = SecEndSetoutList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            ' On success, the error on this control is reset with an empty message.
            InvalidInputIndicator.SetError(SecEndSetoutList, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(SecEndSetoutList, ex.Message)
        End Try
    End Sub

    Private Sub ClearanceText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearanceText.ValueChanged
        Try
            ' The value is written as it stands; if the assignment, save or rebuild throws, the
            ' message is shown against ClearanceText.
            m_ThisRule.Clearance = ClearanceText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(ClearanceText, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(ClearanceText, ex.Message)
        End Try
    End Sub

    Private Sub EndDistanceText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndDistanceText.ValueChanged
        Try
            m_ThisRule.EndDistance = EndDistanceText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(EndDistanceText, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(EndDistanceText, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This handler does not call UpdateDisplay, so BoltInvertMain_Check's enabled state, which
    ''' depends on this value, is recomputed only on the next UpdateDisplay.
    ''' </summary>
    Private Sub UseCSKMainCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCSKMainCheck.ClickEvent
        Try
            If UseCSKMainCheck.Value = True Then
                m_ThisRule.UseCSKBoltMain = True
            Else
                m_ThisRule.UseCSKBoltMain = False
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(UseCSKMainCheck, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(UseCSKMainCheck, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' As with the main check, BoltInvertSec_Check's enabled state changes only on the next
    ''' UpdateDisplay.
    ''' </summary>
    Private Sub UseCSKSecCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCSKSecCheck.ClickEvent
        Try
            If UseCSKSecCheck.Value = True Then
                m_ThisRule.UseCSKBoltSec = True
            Else
                m_ThisRule.UseCSKBoltSec = False
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(UseCSKSecCheck, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(UseCSKSecCheck, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' UseRCR affects whether UseCSKSecCheck is enabled, but that is recomputed only by
    ''' UpdateDisplay.
    ''' </summary>
    Private Sub UseRCR_Check_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseRCR_Check.ClickEvent
        Try
            If UseRCR_Check.Value = True Then
                m_ThisRule.UseRCR = True
            Else
                m_ThisRule.UseRCR = False
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(UseRCR_Check, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(UseRCR_Check, ex.Message)
        End Try
    End Sub

    Private Sub BoltInvertMain_Check_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoltInvertMain_Check.ClickEvent
        Try
            If BoltInvertMain_Check.Value = True Then
                m_ThisRule.BoltInvertMain = True
            Else
                m_ThisRule.BoltInvertMain = False
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(BoltInvertMain_Check, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(BoltInvertMain_Check, ex.Message)
        End Try
    End Sub

    Private Sub BoltInvertSec_Check_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoltInvertSec_Check.ClickEvent
        Try
            If BoltInvertSec_Check.Value = True Then
                m_ThisRule.BoltInvertSec = True
            Else
                m_ThisRule.BoltInvertSec = False
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(BoltInvertSec_Check, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(BoltInvertSec_Check, ex.Message)
        End Try
    End Sub

    Private Sub SwapCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles SwapCleatCheck.ClickEvent
        ' Ignores clicks raised while UpdateDisplay sets the check box from the rule.
        If m_IsInitialising = True Then
            Exit Sub
        End If
        ' Returns when the box already matches the rule, so a click that changes nothing does not
        ' save or rebuild the joint.
        If m_ThisRule.SwapCleatSide = SwapCleatCheck.Value Then
            Exit Sub
        End If
        Try
            m_ThisRule.SwapCleatSide = SwapCleatCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(SwapCleatCheck, "")
            ' The page is redrawn because UseCSKSecCheck's enabled state depends on SwapCleatSide;
            ' UpdateDisplay reloads through LoadData first, so the page reflects the joint after
            ' the save.
            UpdateDisplay()
        Catch ex As Exception
            InvalidInputIndicator.SetError(SwapCleatCheck, ex.Message)
        End Try
    End Sub
End Class
