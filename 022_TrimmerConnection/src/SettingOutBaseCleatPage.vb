' Property page that shows a TrimmerConnectionBaseCleat rule's settings and writes edits back to
' it. Assigning CurrentRule stores the rule and calls UpdateDisplay. UpdateDisplay pulls values
' through the rule's Joint, copies them into the controls, and decides which controls are enabled
' from the rule's flags. Each control's change or click handler copies its new value onto the same
' rule. It then calls the Joint's SaveData and UpdateDrivenConstruction in that order, and reports
' any exception beside that control through InvalidInputIndicator.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Public Class SettingOutBaseCleatPage
    Inherits ASPropertyPageBase
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' Holds the rule set through CurrentRule; UpdateDisplay and every handler read and write
    ''' through this one reference.
    ''' </summary>
    Private m_ThisRule As TrimmerConnectionBaseCleat

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            ' Value is converted implicitly to TrimmerConnectionBaseCleat, so assigning a rule of
            ' another type throws InvalidCastException here.
            m_ThisRule = Value
            ' A Nothing rule is stored, but the controls keep whatever they showed before.
            If (m_ThisRule Is Nothing) Then
                Exit Property
            End If
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        ' The flag stays true for the whole refresh, and the Finally block resets it even if
        ' loading or a control assignment throws; such exceptions still reach the caller.
        m_IsInitialising = True
        Try
        'AST values
        m_ThisRule.Joint.LoadData(m_ThisRule)
        'Page specific
        SecEndSetoutList.stringKey = m_ThisRule.SecEndSetout
        ClearanceText.DoubleValue = m_ThisRule.Clearance
        EndDistanceText.DoubleValue = m_ThisRule.EndDist_Base
        UseCSKCheck.Value = m_ThisRule.UseCSKBoltSec

        If (m_ThisRule.UseRCR = True) Then
            UseRCR_Check.Value = True
        Else
            UseRCR_Check.Value = False
        End If
        ' The RCR option is offered only when both TalvedexExist and StandardCleat are true.
        If (m_ThisRule.TalvedexExist = True AndAlso m_ThisRule.StandardCleat = True) Then
            UseRCR_Check.Enabled = True
        Else
            UseRCR_Check.Enabled = False
        End If
        ' This enabled state is provisional; the WCPExist block below always overwrites it.
        If (m_ThisRule.UseRCR = True) Then
            UseCSKCheck.Enabled = False
        Else
            UseCSKCheck.Enabled = True
        End If

        If m_ThisRule.BoltInvert Then
            BoltInvertCheck.Value = True
        Else
            BoltInvertCheck.Value = False
        End If
        VerbackmarkText.DoubleValue = m_ThisRule.VerticalBackMark

        If (m_ThisRule.WCPExist = True) Then
            SecEndSetoutList.Enabled = False
        Else
            SecEndSetoutList.Enabled = True
        End If

        If (m_ThisRule.WCPExist = False) Then
            ' Reads UseRCR_Check.Enabled, so this block must stay after the one that sets it. For
            ' example, WCPExist false, SwapCleatSide false, UseRCR true and StandardCleat false
            ' leaves UseCSKCheck enabled.
            If ((m_ThisRule.SwapCleatSide) OrElse (m_ThisRule.UseRCR = True AndAlso UseRCR_Check.Enabled)) Then
                UseCSKCheck.Enabled = False
            Else
                UseCSKCheck.Enabled = True
            End If
        Else
            UseCSKCheck.Enabled = False
        End If

        ' Each of the three keys picks which of EndDistanceText and ClearanceText is editable. Any
        ' other key leaves both in the enabled state they already had.
        If (m_ThisRule.SecEndSetout = "Enddiststd") Then
            EndDistanceText.Enabled = False
            ClearanceText.Enabled = False
        End If
        If (m_ThisRule.SecEndSetout = "EnddistNonStd") Then
            EndDistanceText.Enabled = True
            ClearanceText.Enabled = False
        End If
        If (m_ThisRule.SecEndSetout = "Clearance") Then
            EndDistanceText.Enabled = False
            ClearanceText.Enabled = True
        End If

        ' Reads UseCSKCheck.Enabled as finally set above, so this must stay after that block. Bolt
        ' inversion is editable only when UseCSKBoltSec is false and UseCSKCheck is disabled.
        If (m_ThisRule.UseCSKBoltSec = True OrElse UseCSKCheck.Enabled = True) Then
            BoltInvertCheck.Enabled = False
        Else
            BoltInvertCheck.Enabled = True
        End If

        If m_ThisRule.StandardCleat = True Then
            VerbackmarkText.Enabled = False
        Else
            VerbackmarkText.Enabled = True
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub SecEndSetoutList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecEndSetoutList.SelChange
        Try
            'Page specific
            m_ThisRule.SecEndSetout = SecEndSetoutList.stringKey
            ' Every handler keeps this order: write the rule, call SaveData, then call
            ' UpdateDrivenConstruction. A throw at any step skips the later steps and shows the
            ' message on that control.
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            ' An empty message clears any error shown earlier for this control.
            InvalidInputIndicator.SetError(SecEndSetoutList, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(SecEndSetoutList, ex.Message)
        End Try
    End Sub

    Private Sub ClearanceText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearanceText.ValueChanged
        Try
            'Page specific
            m_ThisRule.Clearance = CInt(ClearanceText.DoubleValue)
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(ClearanceText, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(ClearanceText, ex.Message)
        End Try
    End Sub

    Private Sub EndDistanceText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndDistanceText.ValueChanged
        Try
            'Page specific
            m_ThisRule.EndDist_Base = CInt(EndDistanceText.DoubleValue)
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(EndDistanceText, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(EndDistanceText, ex.Message)
        End Try
    End Sub

    Private Sub UseCSKCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCSKCheck.ClickEvent
        Try
            ' Mirrors the check state onto the rule's flag; the RCR and bolt invert handlers
            ' follow the same pattern.
            If UseCSKCheck.Value Then
                m_ThisRule.UseCSKBoltSec = True
            Else
                m_ThisRule.UseCSKBoltSec = False
            End If

            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(UseCSKCheck, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(UseCSKCheck, ex.Message)
        End Try
    End Sub

    Private Sub UseRCR_Check_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseRCR_Check.ClickEvent
        Try
            If UseRCR_Check.Value Then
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

    Private Sub BoltInvertCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoltInvertCheck.ClickEvent
        Try
            If BoltInvertCheck.Value Then
                m_ThisRule.BoltInvert = True
            Else
                m_ThisRule.BoltInvert = False
            End If

            m_ThisRule.Joint.SaveData(m_ThisRule)


            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(BoltInvertCheck, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(BoltInvertCheck, ex.Message)
        End Try
    End Sub

    Private Sub VerbackmarkText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerbackmarkText.ValueChanged
        Try
            'Page specific
            m_ThisRule.VerticalBackMark = VerbackmarkText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(VerbackmarkText, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(VerbackmarkText, ex.Message)
        End Try
    End Sub

End Class
