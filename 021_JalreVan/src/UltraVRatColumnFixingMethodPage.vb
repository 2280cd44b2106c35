' A property page that shows and edits three settings of an UltraVRatColumn rule: its fixing
' method, its change-handing flag and its offset. Assigning CurrentRule loads the joint's data
' into the rule and fills the controls. While the controls are filled, a flag makes the change
' handlers ignore the events they raise. Each handler writes a changed value to the rule, saves it
' through the joint, rebuilds the driven construction, then refreshes the page.
Option Explicit On
Option Strict On

Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib


Public Class UltraVRatColumnFixingMethodPage : Inherits ASPropertyPageBase


#Region "Generic page Implementations "
    Private m_ThisRule As UltraVRatColumn
    ''' <summary>
    ''' True only while UpdateDisplay is filling the controls.
    ''' </summary>
    Private m_IsInitialising As Boolean

    Public Sub New()
        MyBase.New()
        m_IsInitialising = False
        InitializeComponent()

    End Sub

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASRuleBase)
            m_ThisRule = CType(value, UltraVRatColumn)
            ' Given Nothing, the page keeps its current display.
            If (m_ThisRule Is Nothing) Then
                Return
            End If
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' Finally clears the flag even if loading throws, so later user edits still reach the
        ' rule.
        Try
        m_ThisRule.Joint.LoadData(m_ThisRule)

        FixingMethodList.stringKey = CType(m_ThisRule.VRatColumnFixingMethod, String)
        ChangeHandingCheck.Value = m_ThisRule.VRatColumnChangeHanding
        OffsetEdit.DoubleValue = m_ThisRule.VRatColumnOffset
        Finally
            m_IsInitialising = False
        End Try

    End Sub

    Private Sub FixingMethodList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixingMethodList.SelChange
        If (m_IsInitialising = True) Then Exit Sub
        ' An unchanged key returns early, so no save or rebuild runs.
        If (CType(m_ThisRule.VRatColumnFixingMethod, String) = FixingMethodList.stringKey) Then Exit Sub

        m_ThisRule.VRatColumnFixingMethod = CType(FixingMethodList.stringKey, String)
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' Reloads the rule from the joint, so the controls show the values after the rebuild.
        UpdateDisplay()
    End Sub
    Private Sub ChangeHandingCheck_ClickEvent(sender As Object, e As System.EventArgs) Handles ChangeHandingCheck.ClickEvent
        If (m_IsInitialising = True) Then Exit Sub
        If (m_ThisRule.VRatColumnChangeHanding = ChangeHandingCheck.Value) Then Exit Sub

        m_ThisRule.VRatColumnChangeHanding = ChangeHandingCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub OffsetEdit_ValueChanged(sender As Object, e As System.EventArgs) Handles OffsetEdit.ValueChanged
        If (m_IsInitialising = True) Then Exit Sub
        If (m_ThisRule.VRatColumnOffset = OffsetEdit.DoubleValue) Then Exit Sub

        m_ThisRule.VRatColumnOffset = OffsetEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
#End Region

End Class
