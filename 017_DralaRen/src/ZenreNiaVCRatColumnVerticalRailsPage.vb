' Shows a ZenreNiaVCRatColumn rule's fixing face and top-hat settings as a property page, and
' writes the user's edits back to it. Assigning CurrentRule refreshes the controls through
' UpdateDisplay. Each control handler copies its value into the rule, saves through Joint, calls
' UpdateDrivenConstruction and then refreshes again. m_IsInitialising is shared by all of them, so
' events raised during a refresh are ignored.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Public Class ZenreNiaVCRatColumnVerticalRailsPage

    Inherits ASBaseLibrary.ASPropertyPageBase

    'able to set the current rule that this page will look at.
    Private m_IsInitialising As Boolean = False
    Dim m_ThisRule As ZenreNiaVCRatColumn
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            CurrentRule = m_ThisRule
        End Get
        Set(ByVal Rule As ASBaseLibrary.ASRuleBase)
            ' Option Strict Off makes this an implicit narrowing cast; a rule that is not a
            ' ZenreNiaVCRatColumn throws InvalidCastException here.
            m_ThisRule = Rule
            ' A Nothing rule leaves the controls showing whatever they held before.
            If m_ThisRule Is Nothing Then
                Return
            End If
            UpdateDisplay()
        End Set
    End Property


    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' LoadData runs before any rule property is read, so the controls show the values after
        ' Joint loads them.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' The bitmap key follows UseTopHat: True gives 21051, False gives 21050.
        If m_ThisRule.UseTopHat = True Then
            Me.Sheet1Bitmap.Key = 21051
        Else
            Me.Sheet1Bitmap.Key = 21050
        End If
        Me.VerticalRailFixingFaceList.stringKey = m_ThisRule.VCRatColumnFixingFace
        Me.UseTopHatCheck.Value = m_ThisRule.UseTopHat
        Me.TopHatUpperProjectionEdit.DoubleValue = m_ThisRule.TopHatUpperProjection
        Me.TopHatLowerProjectionEdit.DoubleValue = m_ThisRule.TopHatLowerProjection
        ' Both projection values are loaded either way, but they can only be edited when top hat
        ' is on.
        If m_ThisRule.UseTopHat = True Then
            TopHatLowerProjectionEdit.Enabled = True
            TopHatUpperProjectionEdit.Enabled = True
        Else
            TopHatLowerProjectionEdit.Enabled = False
            TopHatUpperProjectionEdit.Enabled = False
        End If


        Finally
            ' Finally clears the flag even when loading throws, so later user edits still reach
            ' the rule.
            m_IsInitialising = False
        End Try
    End Sub


    Private Sub VerticalRailFixingFaceList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailFixingFaceList.SelChange
        If m_IsInitialising = True Then Exit Sub
        ' An unchanged value, such as reselecting the current face, skips the save and the
        ' rebuild.
        If m_ThisRule.VCRatColumnFixingFace = Me.VerticalRailFixingFaceList.stringKey Then Exit Sub
        m_ThisRule.VCRatColumnFixingFace = Me.VerticalRailFixingFaceList.stringKey
        ' Save runs before UpdateDrivenConstruction, and UpdateDisplay runs last so it reloads the
        ' saved state.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub UseTopHatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseTopHatCheck.ClickEvent
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.UseTopHat = Me.UseTopHatCheck.Value Then Exit Sub
        ' The refresh at the end swaps the bitmap and turns the projection edits on or off.
        m_ThisRule.UseTopHat = Me.UseTopHatCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub TopHatLowerProjectionEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopHatLowerProjectionEdit.ValueChanged
        If m_IsInitialising = True Then Exit Sub
        ' The Doubles are compared exactly, so any difference at all triggers a save.
        If m_ThisRule.TopHatLowerProjection = Me.TopHatLowerProjectionEdit.DoubleValue Then Exit Sub
        m_ThisRule.TopHatLowerProjection = Me.TopHatLowerProjectionEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub TopHatUpperProjectionEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopHatUpperProjectionEdit.ValueChanged
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.TopHatUpperProjection = Me.TopHatUpperProjectionEdit.DoubleValue Then Exit Sub
        m_ThisRule.TopHatUpperProjection = Me.TopHatUpperProjectionEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
End Class
