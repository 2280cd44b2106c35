''' <summary>
''' A property page that shows and edits the fixing-bolt settings of a TrimmerConnectionBaseCleat
''' rule. Assigning CurrentRule has the rule's joint load its data, then copies the bolt choice,
''' length and distances into the page's controls while an initialising flag is set. Each change
''' handler copies control values back into the rule and calls joint.SaveData, then
''' joint.UpdateDrivenConstruction. Any exception is shown against the control that raised it, and a
''' successful change clears that message. For a standard cleat, the bolt diameter and countersunk
''' bolt standards cannot be changed, and the three distance boxes are disabled.
''' </summary>
Public Class FixingBoltsPage
    Inherits ASBaseLibrary.ASPropertyPageBase
    ''' <summary>
    ''' True only while UpdateDisplay is filling the controls. The four bolt list handlers return
    ''' early while it is set, so values pushed into FixBoltList are not written back into the rule
    ''' as if the user chose them.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

#Region "Class Member Variables"
    Private m_ThisRule As TrimmerConnectionBaseCleat
#End Region

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal aRule As ASBaseLibrary.ASRuleBase)
            ' CType throws InvalidCastException for a rule of any other type. Nothing passes
            ' through and skips the display update.
            m_ThisRule = CType(aRule, TrimmerConnectionBaseCleat)
            If m_ThisRule Is Nothing Then Return
            UpdateDisplay()
        End Set
    End Property

#Region "Update Display"
    Public Overrides Sub UpdateDisplay()

        ' 10-02-2010   The property page was triggered to update more than once. This caused change in the page
        '              to causes a form update disabled so looking at a better method of setting the
        '              initial loading variables.
        m_IsInitialising = True
        ' The Finally clears the flag even if LoadData or a control setter throws. Otherwise every
        ' later bolt list change would be ignored.
        Try

        ' 11/02/2010 the values on the property page were not being updated correctly, prehaps because the refresh on
        'the rules is outsde the standard
        m_ThisRule.joint.LoadData(m_ThisRule)

        ' 27/10/2009 The bolt list is always visible in this page.
        'Updating this page has been slightly modified.
        FixBoltList.BoltDiameter = m_ThisRule.FixingBoltDiameter
        FixBoltList.BoltStandard = m_ThisRule.FixingBoltType
        FixBoltList.BoltMaterial = m_ThisRule.FixingBoltGrade
        FixBoltList.BoltSet = m_ThisRule.BoltFixingAssembly
        ' The length handler turns this value back into an Integer with CInt.
        BoltLengthText.DoubleValue = m_ThisRule.FixingBoltLength
        FixBoltCentText.DoubleValue = m_ThisRule.FixingBoltCentres
        EdgeDist_Text.DoubleValue = m_ThisRule.EdgeDistance
        Backmark_Text.DoubleValue = m_ThisRule.BackMark

        ' 01/07/2011 Update enabled state for distance fields
        If m_ThisRule.StandardCleat = True Then
            ' Each of the three distance boxes is disabled for a standard cleat and enabled
            ' otherwise, so their values are only shown there, not edited.
            FixBoltCentText.Enabled = False
        Else
            FixBoltCentText.Enabled = True
        End If
        If m_ThisRule.StandardCleat = True Then
            EdgeDist_Text.Enabled = False
        Else
            EdgeDist_Text.Enabled = True
        End If
        If m_ThisRule.StandardCleat = True Then
            Backmark_Text.Enabled = False
        Else
            Backmark_Text.Enabled = True
        End If

        ' Initialising complete.
        Finally
            ' From here on, bolt list events count as user edits.
            m_IsInitialising = False
        End Try

    End Sub
#End Region

#Region "Fix Bolt list changes"
    ''' <summary>
    ''' Unlike the other three bolt list handlers, this one lets a standard cleat override the
    ''' user's choice.
    ''' </summary>
    Private Sub FixBoltList_BoltDiameterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixBoltList.BoltDiameterChanged

        Try
            ' Return nothing if called by initialising routine.
            If m_IsInitialising = True Then Return

            ' For a standard cleat, the joint reloads the rule and the list is reset to the rule's
            ' diameter, so the rule's value wins. Otherwise the list's diameter is stored.
            If m_ThisRule.StandardCleat = True Then
                m_ThisRule.joint.LoadData(m_ThisRule)
                FixBoltList.BoltDiameter = m_ThisRule.FixingBoltDiameter
            Else
                m_ThisRule.FixingBoltDiameter = FixBoltList.BoltDiameter
            End If

            ' The other three list values are copied as well, so the rule matches the whole list
            ' before it is saved.
            m_ThisRule.FixingBoltType = FixBoltList.BoltStandard
            m_ThisRule.FixingBoltGrade = FixBoltList.BoltMaterial
            m_ThisRule.BoltFixingAssembly = FixBoltList.BoltSet

            ' In every handler, saving comes before UpdateDrivenConstruction, so the rebuild runs
            ' after the rule's new values are stored.
            m_ThisRule.joint.SaveData(m_ThisRule)
            m_ThisRule.joint.UpdateDrivenConstruction()

            ' An empty message clears any error left on the list by an earlier failed change.
            InvalidInputIndicator.SetError(FixBoltList, "")

        Catch ex As System.Exception
            ' Exceptions from the rule setters or the joint calls are shown against the list and
            ' go no further.
            InvalidInputIndicator.SetError(FixBoltList, ex.Message)
        End Try

    End Sub

    Private Sub FixBoltList_BoltStandardChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixBoltList.BoltStandardChanged

        Try
            ' Return nothing if called by initialising routine.
            If m_IsInitialising = True Then Return

            ' A standard cleat rejects the "CSK" and "CSK SCREW" standards, and the list reverts
            ' to the rule's type. Any other standard, or any standard on a non-standard cleat, is
            ' accepted.
            If m_ThisRule.StandardCleat = True AndAlso (FixBoltList.BoltStandard = "CSK" OrElse FixBoltList.BoltStandard = "CSK SCREW") Then
                FixBoltList.BoltStandard = m_ThisRule.FixingBoltType
            Else
                m_ThisRule.FixingBoltType = FixBoltList.BoltStandard
            End If

            m_ThisRule.FixingBoltDiameter = FixBoltList.BoltDiameter
            m_ThisRule.FixingBoltGrade = FixBoltList.BoltMaterial
            m_ThisRule.BoltFixingAssembly = FixBoltList.BoltSet

            m_ThisRule.joint.SaveData(m_ThisRule)
            m_ThisRule.joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(FixBoltList, "")

        Catch ex As System.Exception
            InvalidInputIndicator.SetError(FixBoltList, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies all four list values with no standard-cleat check, the same as the bolt set handler.
    ''' </summary>
    Private Sub FixBoltList_BoltMaterialChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixBoltList.BoltMaterialChanged

        Try
            ' Return nothing if called by initialising routine.
            If m_IsInitialising = True Then Return

            m_ThisRule.FixingBoltGrade = FixBoltList.BoltMaterial
            m_ThisRule.FixingBoltDiameter = FixBoltList.BoltDiameter
            m_ThisRule.FixingBoltType = FixBoltList.BoltStandard
            m_ThisRule.BoltFixingAssembly = FixBoltList.BoltSet

            m_ThisRule.joint.SaveData(m_ThisRule)
            m_ThisRule.joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(FixBoltList, "")

        Catch ex As System.Exception
            InvalidInputIndicator.SetError(FixBoltList, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as the material handler, led by the bolt set value.
    ''' </summary>
    Private Sub FixBoltList_BoltSetChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixBoltList.BoltSetChanged

        Try
            ' Return nothing if called by initialising routine.
            If m_IsInitialising = True Then Return

            m_ThisRule.BoltFixingAssembly = FixBoltList.BoltSet
            m_ThisRule.FixingBoltDiameter = FixBoltList.BoltDiameter
            m_ThisRule.FixingBoltType = FixBoltList.BoltStandard
            m_ThisRule.FixingBoltGrade = FixBoltList.BoltMaterial

            m_ThisRule.joint.SaveData(m_ThisRule)
            m_ThisRule.joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(FixBoltList, "")

        Catch ex As System.Exception
            InvalidInputIndicator.SetError(FixBoltList, ex.Message)
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' None of the four text box handlers checks m_IsInitialising.
    ''' </summary>
    Private Sub BoltLengthText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoltLengthText.ValueChanged

        Try
            ' CInt rounds to the nearest whole number, so 45.6 is stored as 46 and 45.5 as 46 (the
            ' nearest even number). A value outside the Integer range throws OverflowException,
            ' which is caught and shown against the box.
            m_ThisRule.FixingBoltLength = CInt(BoltLengthText.DoubleValue)

            m_ThisRule.joint.SaveData(m_ThisRule)
            m_ThisRule.joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(BoltLengthText, "")

        Catch ex As System.Exception
            InvalidInputIndicator.SetError(BoltLengthText, ex.Message)
        End Try

    End Sub


    Private Sub FixBoltCentText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixBoltCentText.ValueChanged

        Try
            ' Stored unrounded as a Double. For a standard cleat this box is disabled.
            m_ThisRule.FixingBoltCentres = FixBoltCentText.DoubleValue
            m_ThisRule.joint.SaveData(m_ThisRule)
            m_ThisRule.joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(FixBoltCentText, "")

        Catch ex As System.Exception
            InvalidInputIndicator.SetError(FixBoltCentText, ex.Message)
        End Try

    End Sub

    Private Sub EdgeDist_Text_valuechanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EdgeDist_Text.ValueChanged

        Try
            ' Stored as entered. For a standard cleat this box is disabled.
            m_ThisRule.EdgeDistance = EdgeDist_Text.DoubleValue
            m_ThisRule.joint.SaveData(m_ThisRule)
            m_ThisRule.joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(EdgeDist_Text, "")

        Catch ex As System.Exception
            InvalidInputIndicator.SetError(EdgeDist_Text, ex.Message)
        End Try

    End Sub

    Private Sub Backmark_Text_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Backmark_Text.ValueChanged

        Try
            ' Stored as entered. For a standard cleat this box is disabled, like the centres and
            ' edge distance boxes.
            m_ThisRule.BackMark = Backmark_Text.DoubleValue
            m_ThisRule.joint.SaveData(m_ThisRule)
            m_ThisRule.joint.UpdateDrivenConstruction()

            InvalidInputIndicator.SetError(Backmark_Text, "")

        Catch ex As System.Exception
            InvalidInputIndicator.SetError(Backmark_Text, ex.Message)
        End Try

    End Sub

End Class
