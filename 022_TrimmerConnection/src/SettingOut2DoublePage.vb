''' <summary>
''' Edits the second-section settings of a TrimmerConnectionDouble rule. Setting CurrentRule stores
''' the rule and calls UpdateDisplay, which loads joint data, copies rule values into the controls
''' and sets each control's Enabled state from the rule's flags. Each control handler writes the new
''' value back to m_ThisRule, then calls Joint.SaveData and Joint.UpdateDrivenConstruction in that
''' order. On success the handler clears the InvalidInputIndicator error on that control; on an
''' exception it shows the exception message there instead. A handler that fires before CurrentRule
''' is set fails on the null rule and reports that error the same way.
''' </summary>
Public Class SettingOut2DoublePage

    ''' <summary>
    ''' True only while UpdateDisplay is filling the controls.
    ''' </summary>
    Dim m_IsInitialising As Boolean = False
    Dim m_ThisRule As TrimmerConnectionDouble

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value
            ' A Nothing value is still stored, but UpdateDisplay is skipped, so the controls keep
            ' the previous rule's values.
            If m_ThisRule Is Nothing = True Then Exit Property
            Call UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        Try

        ' The joint loads its data into the rule before any field is read, so the controls show
        ' the values as loaded.
        m_ThisRule.Joint.LoadData(m_ThisRule)


        Sec2EndSetoutList.stringKey = m_ThisRule.SecEndSetout2
        Clearance2Text.DoubleValue = m_ThisRule.Clearance2
        EndDistance2Text.DoubleValue = m_ThisRule.EndDistance2

        UseCSK2Check.Value = m_ThisRule.UseCSKBoltSec2
        If m_ThisRule.UseCSKBoltSec2 = True Then
            UseCSK2Check.Value = True
        Else
            UseCSK2Check.Value = False
        End If
        If m_ThisRule.UseRCR = True Then
            UseRCR_Check.Value = True
        Else
            UseRCR_Check.Value = False
        End If
        If m_ThisRule.BoltInvertSec2 = True Then
            BoltInvertSec2Check.Value = True
        Else
            BoltInvertSec2Check.Value = False
        End If

        'Part 2nd trimmer
        If m_ThisRule.UseCSKBoltSec = True Then
            UseCSK2Check.Value = True
        Else
            UseCSK2Check.Value = False
        End If

        'If Web Cleat exists on W1 then disable SecEndSetout2List
        If m_ThisRule.WCPExist1 = True Then
            Sec2EndSetoutList.Enabled = False
        Else
            Sec2EndSetoutList.Enabled = True
        End If

        ' Only these three keys change the text boxes' Enabled state; any other key leaves them as
        ' they were.
        If m_ThisRule.SecEndSetout2 = "Enddiststd" Then
            Clearance2Text.Enabled = False
            EndDistance2Text.Enabled = False
        End If
        If m_ThisRule.SecEndSetout2 = "Clearance" Then
            Clearance2Text.Enabled = True
            EndDistance2Text.Enabled = False
        End If
        If m_ThisRule.SecEndSetout2 = "EnddistNonStd" Then
            Clearance2Text.Enabled = False
            EndDistance2Text.Enabled = True
        End If

        'If WCPExist2 = True, then set UseCSK2Check enabled to False
        If m_ThisRule.WCPExist2 = True Then
            UseCSK2Check.Enabled = False
        Else
            UseCSK2Check.Enabled = True
        End If

        If m_ThisRule.TalvedexExist = True AndAlso m_ThisRule.StandardCleat = True Then
            UseRCR_Check.Enabled = True
        Else
            UseRCR_Check.Enabled = False
        End If

        If m_ThisRule.UseRCR = True Then
            UseCSK2Check.Enabled = False
        Else
            UseCSK2Check.Enabled = True
        End If

        ' This overrides the two UseCSK2Check blocks above it. For example, WCPExist1 False,
        ' WCPExist2 False and UseRCR True leave the check box disabled.
        If m_ThisRule.WCPExist1 = True OrElse m_ThisRule.WCPExist2 = True OrElse m_ThisRule.UseRCR = True Then
            UseCSK2Check.Enabled = False
        Else
            UseCSK2Check.Enabled = True
        End If

        ' A countersunk bolt choice locks the invert option.
        If m_ThisRule.UseCSKBoltSec2 = True Then
            BoltInvertSec2Check.Enabled = False
        Else
            BoltInvertSec2Check.Enabled = True
        End If

        ' This is applied last and has no Else, so SwapCleatSide can only disable the check box,
        ' never enable it.
        If m_ThisRule.SwapCleatSide = True Then
            UseCSK2Check.Enabled = False
        End If

        Finally
            ' The flag is reset even if LoadData throws; the exception still reaches the caller of
            ' UpdateDisplay or CurrentRule.
            m_IsInitialising = False
        End Try

    End Sub

    Private Sub Sec2EndSetoutList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sec2EndSetoutList.SelChange

        Try
            ' The rule field changes before SaveData runs, so if saving or rebuilding throws, the
            ' rule keeps the new key while the error is shown.
            m_ThisRule.SecEndSetout2 = Sec2EndSetoutList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Sec2EndSetoutList, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(Sec2EndSetoutList, ex.Message)
        End Try

    End Sub

    Private Sub Clearance2Text_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Clearance2Text.ValueChanged

        Try
            ' CInt rounds to the nearest integer, with halves going to the even number: 2.5 gives
            ' 2 and 3.5 gives 4. A value outside the Integer range throws, and the Catch shows
            ' that message.
            m_ThisRule.Clearance2 = CInt(Clearance2Text.DoubleValue)
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Clearance2Text, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(Clearance2Text, ex.Message)
        End Try

    End Sub

    Private Sub EndDistance2Text_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndDistance2Text.ValueChanged

        Try
            ' This uses the same CInt rounding as Clearance2, so 12.5 is stored as 12.
            m_ThisRule.EndDistance2 = CInt(EndDistance2Text.DoubleValue)
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(EndDistance2Text, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(EndDistance2Text, ex.Message)
        End Try

    End Sub

    Private Sub UseCSK2Check_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseCSK2Check.ClickEvent

        Try
            ' Both countersunk flags are kept equal, which is why UpdateDisplay can read either
            ' one for this check box.
            If UseCSK2Check.Value = True Then
                m_ThisRule.UseCSKBoltSec2 = True
                m_ThisRule.UseCSKBoltSec = True
            Else
                m_ThisRule.UseCSKBoltSec2 = False
                m_ThisRule.UseCSKBoltSec = False
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(UseCSK2Check, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(UseCSK2Check, ex.Message)
        End Try

    End Sub

    Private Sub UseRCR_Check_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseRCR_Check.ClickEvent

        Try
            ' This handler does not call UpdateDisplay, so UseCSK2Check's Enabled state only
            ' reflects the new UseRCR value after the display is refreshed.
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

    Private Sub BoltInvertSec2Check_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltInvertSec2Check.ClickEvent

        Try
            ' After a change here, the joint is saved and rebuilt in the same order as the other
            ' handlers.
            If BoltInvertSec2Check.Value = True Then
                m_ThisRule.BoltInvertSec2 = True
            Else
                m_ThisRule.BoltInvertSec2 = False
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(BoltInvertSec2Check, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(BoltInvertSec2Check, ex.Message)
        End Try

    End Sub

End Class
