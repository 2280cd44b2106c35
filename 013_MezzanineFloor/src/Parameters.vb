' A property page that edits the spacing settings of a mezzanine floor rule. Setting CurrentRule
' copies the rule's values, read by string key, into the edit controls, then calls UpdateDisplay.
' UpdateDisplay reloads the rule from its joint and sets which controls are enabled or visible.
' Each control's change handler writes its value back under the same key, saves the rule through
' the joint, and rebuilds the driven construction. Any failure is shown as an error next to that
' control.
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports System.Math

Public Class Parameters : Inherits ASPropertyPageBase

    ''' <summary>
    ''' Set only by the CurrentRule setter, and used by every handler and by UpdateDisplay.
    ''' </summary>
    Private m_ThisRule As MezzFloor

    ''' <summary>
    ''' -1 means no error on the cleat-holes checkbox. Any other value is a message id that
    ''' setErrorAdjustEqCleatHoles resolves to text.
    ''' </summary>
    Private m_ErrAdjusEqCleatHoles As Integer = -1

    ''' <summary>
    ''' Message id stored in m_ErrAdjusEqCleatHoles when the cleat-holes option is on but cannot be
    ''' changed.
    ''' </summary>
    Const ERR_ADJUST_EQ_CLEAT_HOLES As Integer = 83243

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Updates the current object display controls based on memebers of the class LoadData
    ''' </summary>
    Public Overrides Sub UpdateDisplay()
        ' Exceptions are sent to the command prompt, not passed to the caller.
        Try

            ' Load the rule data from the joint
            Me.m_ThisRule.Joint.LoadData(m_ThisRule)


            ' Disable the centres between pairs if the pairs are equally spaced
            If (Me.IsEquispacedCheck.Value = True) Then
                ' Only the control is disabled. The stored CenBTWpairs value stays as it is.
                Me.CenBTWpairsEdit.Enabled = False
            Else
                Me.CenBTWpairsEdit.Enabled = True
            End If

            ' Reset on every call so that an error from an earlier call is not shown again.
            Me.m_ErrAdjusEqCleatHoles = -1


            ' The cleat-holes option is shown only for inset floors. For any other type it is
            ' hidden and its error is cleared.
            If (Me.m_ThisRule.FloorType = eMezzanineFloorTypes.kMezzInset) Then

                Me.AdjEqCleatHolesCheck.Visible = True

                ' The result of GetLegGaugeLine decides whether the user may change the option.
                If Me.m_ThisRule.GetLegGaugeLine() Then
                    Me.AdjEqCleatHolesCheck.Enabled = True
                Else
                    Me.AdjEqCleatHolesCheck.Enabled = False
                    ' Example: an inset floor where GetLegGaugeLine is false and AdjEqCleatHoles
                    ' is stored as 1. The checkbox is disabled, the error id becomes 83243, and
                    ' its message is shown.
                    If Me.m_ThisRule("AdjEqCleatHoles").Value <> 0 Then
                        Me.m_ErrAdjusEqCleatHoles = ERR_ADJUST_EQ_CLEAT_HOLES
                    End If
                End If
            Else
                Me.AdjEqCleatHolesCheck.Visible = False
            End If

            ' Runs after every branch above, so the indicator always matches the error state just
            ' worked out.
            Me.setErrorAdjustEqCleatHoles()


        Catch ex As Exception
            AsBaseAcadCommandPrompt(ex.Message)

        End Try
    End Sub

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return Me.m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            Try
                ' Set Basic References
                Me.m_ThisRule = DirectCast((Value), MezzFloor)
                ' A non-MezzFloor value makes DirectCast throw, and the Catch below handles it.
                ' Nothing leaves before any control is touched.
                If Me.m_ThisRule Is Nothing Then Exit Property
                ' Picks a page image key for each floor type. For any other type the key is left
                ' unchanged.
                Select Case Me.m_ThisRule.FloorType
                    Case eMezzanineFloorTypes.kMezzOverSail : Me.PageBmp.Key = 20444
                    Case eMezzanineFloorTypes.kMezzDirect : Me.PageBmp.Key = 20434
                    Case eMezzanineFloorTypes.kMezzInset : Me.PageBmp.Key = 20439
                End Select

                ' The keys read here are the ones the change handlers write back.
                Me.StartGapEdit.DoubleValue = Me.m_ThisRule("StartGap").Value

                Me.StartCentresEdit.DoubleValue = Me.m_ThisRule("StartCentres").Value

                Me.CentersOfPairsEdit.DoubleValue = Me.m_ThisRule("CentersOfPairs").Value

                Me.CenBTWpairsEdit.DoubleValue = Me.m_ThisRule("CenBTWpairs").Value

                ' The flag is stored as a number. Only 1 shows as checked, and any other value
                ' shows as unchecked.
                If Me.m_ThisRule("IsEquispaced").Value = 1 Then
                    Me.IsEquispacedCheck.Value = True
                Else
                    Me.IsEquispacedCheck.Value = False
                End If

                Me.EndGapEdit.DoubleValue = Me.m_ThisRule("EndGap").Value

                If Me.m_ThisRule("AdjEqCleatHoles").Value = 1 Then
                    Me.AdjEqCleatHolesCheck.Value = True
                Else
                    Me.AdjEqCleatHolesCheck.Value = False
                End If

                ' Called last so that enabled and visible states reflect the values just loaded.
                Me.UpdateDisplay()

            Catch ex As Exception
                AsBaseAcadCommandPrompt(ex.Message)

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Starting  Gap
    ''' </summary>
    Private Sub StartGapEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartGapEdit.ValueChanged
        ' Order is assign, save, then rebuild. If either call throws, the rebuild is skipped and
        ' the exception message appears beside this control.
        Try
            ' Assign data to the rule
            Me.m_ThisRule("StartGap").Value = Me.StartGapEdit.DoubleValue
            ' Save the joint object to the database
            Me.m_ThisRule.Joint.SaveData(Me.m_ThisRule)

            ' Rebuilds the construction from the joint after the save has succeeded.
            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(Me.StartGapEdit, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.StartGapEdit, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Starting Centres
    ''' </summary>
    Private Sub StartCentresEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartCentresEdit.ValueChanged
        Try
            ' Assign data to the rule
            Me.m_ThisRule("StartCentres").Value = Me.StartCentresEdit.DoubleValue
            ' Save the joint object to the database
            Me.m_ThisRule.Joint.SaveData(Me.m_ThisRule)

            ' Same sequence as StartGap. A successful pass clears any error shown earlier on this
            ' control.
            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(Me.StartCentresEdit, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.StartCentresEdit, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Centres Of Pairs
    ''' </summary>
    Private Sub CentersOfPairsEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CentersOfPairsEdit.ValueChanged
        Try
            ' Assign data to the rule
            Me.m_ThisRule("CentersOfPairs").Value = Me.CentersOfPairsEdit.DoubleValue
            ' Save the joint object to the database
            Me.m_ThisRule.Joint.SaveData(Me.m_ThisRule)

            ' Runs only when SaveData did not throw.
            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(Me.CentersOfPairsEdit, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.CentersOfPairsEdit, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Centres Between Pairs
    ''' </summary>
    Private Sub CenBTWpairsEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenBTWpairsEdit.ValueChanged
        Try
            ' Assign data to the rule
            Me.m_ThisRule("CenBTWpairs").Value = Me.CenBTWpairsEdit.DoubleValue
            ' Save the joint object to the database
            Me.m_ThisRule.Joint.SaveData(Me.m_ThisRule)

            ' This value is still saved when equal spacing is on. UpdateDisplay only disables the
            ' control.
            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(Me.CenBTWpairsEdit, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.CenBTWpairsEdit, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Is Equally Spaced
    ''' </summary>
    Private Sub IsEquispacedCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsEquispacedCheck.ClickEvent
        Try
            ' Assign data to the rule
            If Me.IsEquispacedCheck.Value = True Then
                ' Written as 1 or 0, which the CurrentRule setter reads back, with 1 meaning
                ' checked.
                Me.m_ThisRule("IsEquispaced").Value = 1
            Else
                Me.m_ThisRule("IsEquispaced").Value = 0
            End If

            ' Save the joint object to the database
            Me.m_ThisRule.Joint.SaveData(Me.m_ThisRule)

            ' The enabled state of CenBTWpairsEdit is set in UpdateDisplay, not here.
            m_ThisRule.Joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(Me.IsEquispacedCheck, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.IsEquispacedCheck, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Last Centre From End
    ''' </summary>
    Private Sub EndGapEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndGapEdit.ValueChanged
        Try
            ' Assign data to the rule
            Me.m_ThisRule("EndGap").Value = Me.EndGapEdit.DoubleValue
            ' Save the joint object to the database
            Me.m_ThisRule.Joint.SaveData(Me.m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()

            ' Clears any earlier error once the save and rebuild both succeed.
            InvalidInputIndicator.SetError(Me.EndGapEdit, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.EndGapEdit, ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Adjust Equi Spaced Cleat Holes
    ''' </summary>
    Private Sub AdjEqCleatHolesCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdjEqCleatHolesCheck.ClickEvent
        Try
            ' Assign data to the rule
            If Me.AdjEqCleatHolesCheck.Value = True Then
                ' Stored as 1 or 0, the same way IsEquispaced is stored.
                Me.m_ThisRule("AdjEqCleatHoles").Value = 1
            Else
                Me.m_ThisRule("AdjEqCleatHoles").Value = 0
            End If

            ' Save the joint object to the database
            Me.m_ThisRule.Joint.SaveData(Me.m_ThisRule)
            ' Rebuild only after the saved value has been written through the joint.
            m_ThisRule.Joint.UpdateDrivenConstruction()

            ' This replaces any message that setErrorAdjustEqCleatHoles put on this checkbox.
            InvalidInputIndicator.SetError(Me.AdjEqCleatHolesCheck, "")

        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.AdjEqCleatHolesCheck, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or clears the cleat-holes error from m_ErrAdjusEqCleatHoles, which UpdateDisplay must
    ''' set first.
    ''' </summary>
    Private Sub setErrorAdjustEqCleatHoles()
        If Me.m_ErrAdjusEqCleatHoles = -1 Then
            InvalidInputIndicator.SetError(Me.AdjEqCleatHolesCheck, "")
        Else
            ' GetUPSString turns the stored message id into the text shown beside the checkbox.
            InvalidInputIndicator.SetError(Me.AdjEqCleatHolesCheck, GeneralHelpers.DatabaseUtilities.GetUPSString(Me.m_ErrAdjusEqCleatHoles))
        End If
    End Sub
End Class
