Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib


Public Class UltraVRatColumnFixingparametersPage : Inherits ASPropertyPageBase


#Region "Generic page Implementations "
    ''' <summary>
    ''' Rule being edited, set through CurrentRule. UpdateDisplay, Rebuild and every handler
    ''' dereference it, so a rule must be set before any control raises ValueChanged.
    ''' </summary>
    Private m_ThisRule As UltraVRatColumn
    ''' <summary>
    ''' True while UpdateDisplay writes the edit boxes. The ValueChanged events fired by those
    ''' writes then return at once instead of saving to the joint and rebuilding again.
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
            ' CType throws if the value is a different rule type. Nothing passes through and
            ' leaves the page without refreshing its display.
            m_ThisRule = CType(value, UltraVRatColumn)
            If (m_ThisRule Is Nothing) Then
                Return
            End If
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The Finally clears the flag even if LoadData or a property read throws. Without it,
        ' later user edits would be ignored.
        Try
        ' Loads the joint's stored data into the rule before its values are copied into the boxes.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        PlateThicknessEdit.DoubleValue = m_ThisRule.VRatColumnPlateThickness
        PlateWidthEdit.DoubleValue = m_ThisRule.VRatColumnPlateWidth
        PlateEndDistanceEdit.DoubleValue = m_ThisRule.VRatColumnPlateEndDistance
        WeldSizeEdit.DoubleValue = m_ThisRule.FinPlateWeldSize
        VerticalRailGapEdit.DoubleValue = m_ThisRule.VRatColumnGap
        VerticalRailEndDistanceEdit.DoubleValue = m_ThisRule.VRatColumnEndDistance

        ' The fin plate values are used only when the rails are fixed with fin plates.
        Dim IsFinPlate As Boolean = (m_ThisRule.VRatColumnFixingMethod = "FinPlate")
        PlateThicknessEdit.Enabled = IsFinPlate
        PlateWidthEdit.Enabled = IsFinPlate
        PlateEndDistanceEdit.Enabled = IsFinPlate
        WeldSizeEdit.Enabled = IsFinPlate
        VerticalRailGapEdit.Enabled = IsFinPlate
        VerticalRailEndDistanceEdit.Enabled = IsFinPlate
        Finally
            m_IsInitialising = False
        End Try

    End Sub

    ''' <summary>
    ''' Saving first lets UpdateDrivenConstruction build from the new value. The closing
    ''' UpdateDisplay reloads from the joint and resets the enabled state.
    ''' </summary>
    Private Sub Rebuild()
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Each handler follows the same steps: ignore events raised during display, ignore a value
    ''' equal to the rule's, then store it and rebuild. Example: retyping 10 when the rule already
    ''' holds 10 does nothing.
    ''' </summary>
    Private Sub PlateThicknessEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateThicknessEdit.ValueChanged
        If (m_IsInitialising = True) Then Exit Sub
        If (m_ThisRule.VRatColumnPlateThickness = PlateThicknessEdit.DoubleValue) Then Exit Sub
        m_ThisRule.VRatColumnPlateThickness = PlateThicknessEdit.DoubleValue
        Rebuild()
    End Sub

    Private Sub PlateWidthEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateWidthEdit.ValueChanged
        If (m_IsInitialising = True) Then Exit Sub
        If (m_ThisRule.VRatColumnPlateWidth = PlateWidthEdit.DoubleValue) Then Exit Sub
        m_ThisRule.VRatColumnPlateWidth = PlateWidthEdit.DoubleValue
        Rebuild()
    End Sub

    Private Sub PlateEndDistanceEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateEndDistanceEdit.ValueChanged
        If (m_IsInitialising = True) Then Exit Sub
        If (m_ThisRule.VRatColumnPlateEndDistance = PlateEndDistanceEdit.DoubleValue) Then Exit Sub
        m_ThisRule.VRatColumnPlateEndDistance = PlateEndDistanceEdit.DoubleValue
        Rebuild()
    End Sub

    Private Sub WeldSizeEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WeldSizeEdit.ValueChanged
        If (m_IsInitialising = True) Then Exit Sub
        If (m_ThisRule.FinPlateWeldSize = WeldSizeEdit.DoubleValue) Then Exit Sub
        m_ThisRule.FinPlateWeldSize = WeldSizeEdit.DoubleValue
        Rebuild()
    End Sub

    Private Sub VerticalRailGapEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailGapEdit.ValueChanged
        If (m_IsInitialising = True) Then Exit Sub
        If (m_ThisRule.VRatColumnGap = VerticalRailGapEdit.DoubleValue) Then Exit Sub
        m_ThisRule.VRatColumnGap = VerticalRailGapEdit.DoubleValue
        Rebuild()
    End Sub

    ''' <summary>
    ''' The last handler applies the same equality test. A changed value therefore triggers exactly
    ''' one Rebuild, and the redisplay it runs cannot trigger another.
    ''' </summary>
    Private Sub VerticalRailEndDistanceEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailEndDistanceEdit.ValueChanged
        If (m_IsInitialising = True) Then Exit Sub
        If (m_ThisRule.VRatColumnEndDistance = VerticalRailEndDistanceEdit.DoubleValue) Then Exit Sub
        m_ThisRule.VRatColumnEndDistance = VerticalRailEndDistanceEdit.DoubleValue
        Rebuild()
    End Sub
#End Region

End Class
