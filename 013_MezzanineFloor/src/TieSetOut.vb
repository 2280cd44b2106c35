' Binds the tie set-out fields of a MezzFloor rule to this property page. Assigning CurrentRule
' copies the rule's items into the controls and then calls UpdateDisplay, which loads the rule's
' joint data and sets which controls are shown or editable. Each change handler writes its
' control's value back to the matching rule item, saves the joint data and rebuilds the driven
' construction. Handlers and UpdateDisplay use m_ThisRule directly, so the rule must be assigned
' before they run; any failure is caught and reported rather than raised.
Option Explicit On 

Public Class TieSetOut
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' The rule being edited; holds Nothing until CurrentRule is set with a MezzFloor.
    ''' </summary>
    Private m_ThisRule As MezzFloor

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Properties "
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return (m_ThisRule)
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                ' A value that is not a MezzFloor makes CType throw, so the catch reports it and
                ' m_ThisRule keeps its earlier rule. A Nothing value leaves the page without a
                ' rule and skips every step below.
                m_ThisRule = CType(Value, MezzFloor)
                If m_ThisRule Is Nothing Then Exit Property
                ' Picks the page bitmap from the floor type; any other type leaves the key
                ' unchanged.
                Select Case m_ThisRule.FloorType
                    Case eMezzanineFloorTypes.kMezzOverSail
                        Me.PageBmp.Key = 20445
                    Case eMezzanineFloorTypes.kMezzDirect
                        Me.PageBmp.Key = 20435
                    Case eMezzanineFloorTypes.kMezzInset
                        Me.PageBmp.Key = 20440
                End Select

                ' The rule item names used here must match those written back by the change
                ' handlers below.
                Me.TiePositionsList.stringKey = CStr(m_ThisRule.Item("TiePositions").Value)
                Me.Setout1_UDEdit.DoubleValue = CDbl(m_ThisRule.Item("Setout1-UD").Value)
                Me.Setout2_UDEdit.DoubleValue = CDbl(m_ThisRule.Item("Setout2-UD").Value)
                Me.Setout3_UDEdit.DoubleValue = CDbl(m_ThisRule.Item("Setout3-UD").Value)

                Me.NoOfContSpansEdit.IntegerValue = CInt(m_ThisRule.Item("NoOfContSpans").Value)

                ' Runs after the controls hold the rule's values, because the enable chain reads
                ' the set-out controls rather than the rule.
                UpdateDisplay()
            Catch ex As System.Exception
                ASBaseLibrary.GeneralHelpers.AsBaseAcadCommandPrompt(ex.Message)
            End Try
        End Set
    End Property
#End Region

#Region "Overrides"

    Public Overrides Sub UpdateDisplay()
        Try
            ' Refreshes the joint from the rule before the display is rebuilt.
            m_ThisRule.Joint.LoadData(m_ThisRule)

            ' The continuous spans field is hidden for inset floors and shown for the other types.
            If m_ThisRule.FloorType = eMezzanineFloorTypes.kMezzInset Then
                Me.NoOfContSpansEdit.Visible = False
            Else
                Me.NoOfContSpansEdit.Visible = True
            End If

            ' With no tie positions the span count has no effect, so it is left visible but
            ' locked.
            If m_ThisRule.Item("TiePositions").Value = "None" Then
                Me.NoOfContSpansEdit.Enabled = False
            Else
                Me.NoOfContSpansEdit.Enabled = True
            End If

            ' Set-outs are enabled in a chain, each one only when the one before it is above zero.
            ' For example, Setout1 = 1500 and Setout2 = 0 enables Setout1 and Setout2 but disables
            ' Setout3. Any tie position other than "UserDefined" locks all three.
            If m_ThisRule.Item("TiePositions").Value = "UserDefined" Then
                Me.Setout1_UDEdit.Enabled = True
                If Me.Setout1_UDEdit.DoubleValue > 0.0 Then
                    Me.Setout2_UDEdit.Enabled = True
                    If Me.Setout2_UDEdit.DoubleValue > 0.0 Then
                        Me.Setout3_UDEdit.Enabled = True
                    Else
                        Me.Setout3_UDEdit.Enabled = False
                    End If
                Else
                    Me.Setout2_UDEdit.Enabled = False
                    Me.Setout3_UDEdit.Enabled = False
                End If
            Else
                Me.Setout1_UDEdit.Enabled = False
                Me.Setout2_UDEdit.Enabled = False
                Me.Setout3_UDEdit.Enabled = False
            End If

        Catch ex As System.Exception
            ASBaseLibrary.GeneralHelpers.AsBaseAcadCommandPrompt(ex.Message)
        End Try
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Each handler follows the same order: store the value, save the joint, then rebuild the
    ''' construction. The error indicator is cleared only when all three succeed.
    ''' </summary>
    Private Sub TiePositionsList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TiePositionsList.SelChange
        Try
            m_ThisRule.Item("TiePositions").Value = Me.TiePositionsList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.TiePositionsList, "")
        Catch Ex As Exception
            ' Shows the failure beside the control instead of raising it; the rule item may
            ' already hold the new value.
            InvalidInputIndicator.SetError(Me.TiePositionsList, Ex.Message)
        End Try
    End Sub
    Private Sub Setout1_UDEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Setout1_UDEdit.ValueChanged
        Try
            m_ThisRule.Item("Setout1-UD").Value = CDbl(Me.Setout1_UDEdit.DoubleValue)
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.Setout1_UDEdit, "")
        Catch Ex As Exception
            InvalidInputIndicator.SetError(Me.Setout1_UDEdit, Ex.Message)
        End Try
    End Sub
    Private Sub Setout2_UDEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Setout2_UDEdit.ValueChanged
        Try
            m_ThisRule.Item("Setout2-UD").Value = CDbl(Me.Setout2_UDEdit.DoubleValue)
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.Setout2_UDEdit, "")
        Catch Ex As Exception
            InvalidInputIndicator.SetError(Me.Setout2_UDEdit, Ex.Message)
        End Try
    End Sub
    Private Sub Setout3_UDEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Setout3_UDEdit.ValueChanged
        Try
            m_ThisRule.Item("Setout3-UD").Value = CDbl(Me.Setout3_UDEdit.DoubleValue)
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.Setout3_UDEdit, "")
        Catch Ex As Exception
            InvalidInputIndicator.SetError(Me.Setout3_UDEdit, Ex.Message)
        End Try
    End Sub
    Private Sub NoOfContSpansEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoOfContSpansEdit.ValueChanged
        Try
            ' Stores the integer directly, whereas the set-out handlers convert their values with
            ' CDbl first.
            m_ThisRule.Item("NoOfContSpans").Value = Me.NoOfContSpansEdit.IntegerValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.NoOfContSpansEdit, "")
        Catch Ex As Exception
            InvalidInputIndicator.SetError(Me.NoOfContSpansEdit, Ex.Message)
        End Try
    End Sub
#End Region


End Class
